''' <summary>
''' Shows a caller-supplied message and records which of four buttons was pressed. The caller sets
''' strLabel before the form loads and objMessageboxResults before any click; Load copies the label
''' into lblMessage, and a click writes that button's caption into the results object and closes the
''' form.
''' </summary>
Public Class Messagebox_frm
    
#Region "Declarations"

    Private m_strLabel As String
    Private m_objMessageboxResults As Object

#End Region

#Region "Properties"

    Public Property strLabel() As String
        Get
            Return m_strLabel
        End Get
        Set(ByVal Value As String)
            m_strLabel = Value
        End Set
    End Property

    Public Property objMessageboxResults() As MessageboxResults
        Get
            Return m_objMessageboxResults
        End Get
        Set(ByVal value As MessageboxResults)
            m_objMessageboxResults = value
        End Set
    End Property

#End Region

#Region "Command Button Click Events"

    Private Sub Messagebox_frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.lblMessage.Text = strLabel
        Catch ex As Exception
            MsgBox("Error In ProgressPlus.Messagebox_frm.Messagebox_frm_Load" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnEdit.Click, btnCatchAll.Click, btnNew.Click
        Dim btn As Janus.Windows.EditControls.UIButton
        btn = sender
        Try
            ' The answer is the button's Text, so changing a caption changes what callers receive;
            ' if no results object is set, this throws and the catch shows an error without
            ' closing.
            objMessageboxResults.blnAnswer = btn.Text
            Me.Close()
        Catch ex As Exception
            MsgBox("Error In ProgressPlus.Messagebox_frm.btnYes_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub
#End Region

End Class
