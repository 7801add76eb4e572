<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressContactPick_frm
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
        Dim mcboContactMatches_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressContactPick_frm))
        Me.txtEmailAddress = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.txtID = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtContact = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtCompany = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtType = New Janus.Windows.GridEX.EditControls.EditBox
        Me.btnUpdate = New Janus.Windows.EditControls.UIButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnClose = New Janus.Windows.EditControls.UIButton
        Me.mcboContactMatches = New Janus.Windows.GridEX.EditControls.MultiColumnCombo
        Me.txtSubject = New Janus.Windows.GridEX.EditControls.EditBox
        Me.rtxtMessage = New System.Windows.Forms.RichTextBox
        Me.chkShowAll = New Janus.Windows.EditControls.UICheckBox
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.mcboContactMatches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(91, 12)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.ReadOnly = True
        Me.txtEmailAddress.Size = New System.Drawing.Size(279, 20)
        Me.txtEmailAddress.TabIndex = 1
        Me.txtEmailAddress.Text = "name.surname@companyname.com"
        Me.txtEmailAddress.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Email Address"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Controls.Add(Me.txtID)
        Me.UiGroupBox1.Controls.Add(Me.Label4)
        Me.UiGroupBox1.Controls.Add(Me.txtContact)
        Me.UiGroupBox1.Controls.Add(Me.Label3)
        Me.UiGroupBox1.Controls.Add(Me.txtCompany)
        Me.UiGroupBox1.Controls.Add(Me.Label2)
        Me.UiGroupBox1.Controls.Add(Me.txtType)
        Me.UiGroupBox1.Location = New System.Drawing.Point(15, 65)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(355, 100)
        Me.UiGroupBox1.TabIndex = 4
        Me.UiGroupBox1.Text = "Contact In Progres Plus"
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2007
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(318, 19)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(29, 20)
        Me.txtID.TabIndex = 2
        Me.txtID.Visible = False
        Me.txtID.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Contact"
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(94, 71)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.ReadOnly = True
        Me.txtContact.Size = New System.Drawing.Size(253, 20)
        Me.txtContact.TabIndex = 6
        Me.txtContact.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Company"
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(94, 45)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(253, 20)
        Me.txtCompany.TabIndex = 4
        Me.txtCompany.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Type"
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(94, 19)
        Me.txtType.Name = "txtType"
        Me.txtType.ReadOnly = True
        Me.txtType.Size = New System.Drawing.Size(104, 20)
        Me.txtType.TabIndex = 1
        Me.txtType.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(295, 171)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(67, 23)
        Me.btnUpdate.TabIndex = 8
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(115, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Progress Plus Matches"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(222, 171)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        Me.btnClose.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'mcboContactMatches
        '
        mcboContactMatches_DesignTimeLayout.LayoutString = resources.GetString("mcboContactMatches_DesignTimeLayout.LayoutString")
        Me.mcboContactMatches.DesignTimeLayout = mcboContactMatches_DesignTimeLayout
        Me.mcboContactMatches.Location = New System.Drawing.Point(149, 39)
        Me.mcboContactMatches.Name = "mcboContactMatches"
        Me.mcboContactMatches.SelectedIndex = -1
        Me.mcboContactMatches.SelectedItem = Nothing
        Me.mcboContactMatches.Size = New System.Drawing.Size(221, 20)
        Me.mcboContactMatches.TabIndex = 3
        Me.mcboContactMatches.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'txtSubject
        '
        Me.txtSubject.Enabled = False
        Me.txtSubject.Location = New System.Drawing.Point(149, 168)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(28, 20)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Visible = False
        Me.txtSubject.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'rtxtMessage
        '
        Me.rtxtMessage.Location = New System.Drawing.Point(185, 168)
        Me.rtxtMessage.Name = "rtxtMessage"
        Me.rtxtMessage.Size = New System.Drawing.Size(28, 20)
        Me.rtxtMessage.TabIndex = 6
        Me.rtxtMessage.Text = ""
        Me.rtxtMessage.Visible = False
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoCheck = False
        Me.chkShowAll.Location = New System.Drawing.Point(15, 171)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(104, 23)
        Me.chkShowAll.TabIndex = 9
        Me.chkShowAll.Text = "Show All"
        Me.chkShowAll.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'ProgressContactPick_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 200)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.rtxtMessage)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.mcboContactMatches)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ProgressContactPick_frm"
        Me.Text = "Outlook/ProgressPlus.Net"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        Me.UiGroupBox1.PerformLayout()
        CType(Me.mcboContactMatches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEmailAddress As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtContact As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCompany As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtType As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents btnUpdate As Janus.Windows.EditControls.UIButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnClose As Janus.Windows.EditControls.UIButton
    Friend WithEvents mcboContactMatches As Janus.Windows.GridEX.EditControls.MultiColumnCombo
    Friend WithEvents txtSubject As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents rtxtMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents txtID As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents chkShowAll As Janus.Windows.EditControls.UICheckBox
End Class
