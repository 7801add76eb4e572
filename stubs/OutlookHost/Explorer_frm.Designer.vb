' Example host: plays Outlook's explorer window with Add-in Express; the add-in's pane is docked
' at the bottom.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Explorer_frm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstMail = New System.Windows.Forms.ListBox
        Me.grpNew = New System.Windows.Forms.GroupBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.lblBody = New System.Windows.Forms.Label
        Me.txtBody = New System.Windows.Forms.TextBox
        Me.btnSend = New System.Windows.Forms.Button
        Me.grpIncoming = New System.Windows.Forms.GroupBox
        Me.lblFrom = New System.Windows.Forms.Label
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.lblInTo = New System.Windows.Forms.Label
        Me.txtInTo = New System.Windows.Forms.TextBox
        Me.lblInSubject = New System.Windows.Forms.Label
        Me.txtInSubject = New System.Windows.Forms.TextBox
        Me.lblInBody = New System.Windows.Forms.Label
        Me.txtInBody = New System.Windows.Forms.TextBox
        Me.btnDeliver = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.grpNew.SuspendLayout()
        Me.grpIncoming.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstMail
        '
        Me.lstMail.Location = New System.Drawing.Point(12, 12)
        Me.lstMail.Name = "lstMail"
        Me.lstMail.Size = New System.Drawing.Size(616, 147)
        Me.lstMail.TabIndex = 0
        '
        'grpNew
        '
        Me.grpNew.Controls.Add(Me.btnSend)
        Me.grpNew.Controls.Add(Me.txtBody)
        Me.grpNew.Controls.Add(Me.lblBody)
        Me.grpNew.Controls.Add(Me.txtSubject)
        Me.grpNew.Controls.Add(Me.lblSubject)
        Me.grpNew.Controls.Add(Me.txtTo)
        Me.grpNew.Controls.Add(Me.lblTo)
        Me.grpNew.Location = New System.Drawing.Point(12, 165)
        Me.grpNew.Name = "grpNew"
        Me.grpNew.Size = New System.Drawing.Size(304, 230)
        Me.grpNew.TabIndex = 1
        Me.grpNew.TabStop = False
        Me.grpNew.Text = "New e-mail"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(6, 22)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(50, 13)
        Me.lblTo.TabIndex = 0
        Me.lblTo.Text = "To"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(62, 19)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(236, 20)
        Me.txtTo.TabIndex = 1
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(6, 48)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(50, 13)
        Me.lblSubject.TabIndex = 2
        Me.lblSubject.Text = "Subject"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(62, 45)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(236, 20)
        Me.txtSubject.TabIndex = 3
        '
        'lblBody
        '
        Me.lblBody.Location = New System.Drawing.Point(6, 74)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(50, 13)
        Me.lblBody.TabIndex = 4
        Me.lblBody.Text = "Body"
        '
        'txtBody
        '
        Me.txtBody.Location = New System.Drawing.Point(62, 71)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Size = New System.Drawing.Size(236, 120)
        Me.txtBody.TabIndex = 5
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(223, 197)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 6
        Me.btnSend.Text = "Send"
        '
        'grpIncoming
        '
        Me.grpIncoming.Controls.Add(Me.btnDeliver)
        Me.grpIncoming.Controls.Add(Me.txtInBody)
        Me.grpIncoming.Controls.Add(Me.lblInBody)
        Me.grpIncoming.Controls.Add(Me.txtInSubject)
        Me.grpIncoming.Controls.Add(Me.lblInSubject)
        Me.grpIncoming.Controls.Add(Me.txtInTo)
        Me.grpIncoming.Controls.Add(Me.lblInTo)
        Me.grpIncoming.Controls.Add(Me.txtFrom)
        Me.grpIncoming.Controls.Add(Me.lblFrom)
        Me.grpIncoming.Location = New System.Drawing.Point(324, 165)
        Me.grpIncoming.Name = "grpIncoming"
        Me.grpIncoming.Size = New System.Drawing.Size(304, 230)
        Me.grpIncoming.TabIndex = 2
        Me.grpIncoming.TabStop = False
        Me.grpIncoming.Text = "Incoming e-mail"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(6, 22)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(50, 13)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "From"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(62, 19)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(236, 20)
        Me.txtFrom.TabIndex = 1
        '
        'lblInTo
        '
        Me.lblInTo.Location = New System.Drawing.Point(6, 48)
        Me.lblInTo.Name = "lblInTo"
        Me.lblInTo.Size = New System.Drawing.Size(50, 13)
        Me.lblInTo.TabIndex = 2
        Me.lblInTo.Text = "To"
        '
        'txtInTo
        '
        Me.txtInTo.Location = New System.Drawing.Point(62, 45)
        Me.txtInTo.Name = "txtInTo"
        Me.txtInTo.Size = New System.Drawing.Size(236, 20)
        Me.txtInTo.TabIndex = 3
        '
        'lblInSubject
        '
        Me.lblInSubject.Location = New System.Drawing.Point(6, 74)
        Me.lblInSubject.Name = "lblInSubject"
        Me.lblInSubject.Size = New System.Drawing.Size(50, 13)
        Me.lblInSubject.TabIndex = 4
        Me.lblInSubject.Text = "Subject"
        '
        'txtInSubject
        '
        Me.txtInSubject.Location = New System.Drawing.Point(62, 71)
        Me.txtInSubject.Name = "txtInSubject"
        Me.txtInSubject.Size = New System.Drawing.Size(236, 20)
        Me.txtInSubject.TabIndex = 5
        '
        'lblInBody
        '
        Me.lblInBody.Location = New System.Drawing.Point(6, 100)
        Me.lblInBody.Name = "lblInBody"
        Me.lblInBody.Size = New System.Drawing.Size(50, 13)
        Me.lblInBody.TabIndex = 6
        Me.lblInBody.Text = "Body"
        '
        'txtInBody
        '
        Me.txtInBody.Location = New System.Drawing.Point(62, 97)
        Me.txtInBody.Multiline = True
        Me.txtInBody.Name = "txtInBody"
        Me.txtInBody.Size = New System.Drawing.Size(236, 94)
        Me.txtInBody.TabIndex = 7
        '
        'btnDeliver
        '
        Me.btnDeliver.Location = New System.Drawing.Point(223, 197)
        Me.btnDeliver.Name = "btnDeliver"
        Me.btnDeliver.Size = New System.Drawing.Size(75, 23)
        Me.btnDeliver.TabIndex = 8
        Me.btnDeliver.Text = "Deliver"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 401)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(616, 13)
        Me.lblStatus.TabIndex = 3
        '
        'Explorer_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 455)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.grpIncoming)
        Me.Controls.Add(Me.grpNew)
        Me.Controls.Add(Me.lstMail)
        Me.Name = "Explorer_frm"
        Me.Text = "Outlook (example host)"
        Me.grpNew.ResumeLayout(False)
        Me.grpNew.PerformLayout()
        Me.grpIncoming.ResumeLayout(False)
        Me.grpIncoming.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstMail As System.Windows.Forms.ListBox
    Friend WithEvents grpNew As System.Windows.Forms.GroupBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblBody As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents grpIncoming As System.Windows.Forms.GroupBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblInTo As System.Windows.Forms.Label
    Friend WithEvents txtInTo As System.Windows.Forms.TextBox
    Friend WithEvents lblInSubject As System.Windows.Forms.Label
    Friend WithEvents txtInSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblInBody As System.Windows.Forms.Label
    Friend WithEvents txtInBody As System.Windows.Forms.TextBox
    Friend WithEvents btnDeliver As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
