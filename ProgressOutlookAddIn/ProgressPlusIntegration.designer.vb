<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressPlusIntegration
    Inherits AddinExpress.OL.ADXOlForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpdatePP = New Janus.Windows.EditControls.UIButton()
        Me.txtEmail = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Email to Update in Progress Plus"
        '
        'btnUpdatePP
        '
        Me.btnUpdatePP.Location = New System.Drawing.Point(408, 5)
        Me.btnUpdatePP.Name = "btnUpdatePP"
        Me.btnUpdatePP.Size = New System.Drawing.Size(103, 23)
        Me.btnUpdatePP.TabIndex = 2
        Me.btnUpdatePP.Text = "Update PP"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(211, 7)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(191, 20)
        Me.txtEmail.TabIndex = 3
        '
        'ProgressPlusIntegration
        '
        Me.ClientSize = New System.Drawing.Size(517, 32)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.btnUpdatePP)
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "ProgressPlusIntegration"
        Me.Text = "ProgressPlusIntegration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUpdatePP As Janus.Windows.EditControls.UIButton
    Friend WithEvents txtEmail As Janus.Windows.GridEX.EditControls.EditBox
End Class
