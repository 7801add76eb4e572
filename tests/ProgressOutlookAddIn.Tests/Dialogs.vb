Imports System.Reflection

''' <summary>
''' Answers, in order, the modal windows that the code under test opens. A timer on the test's
''' thread, kept running by the modal loop, hands each new one to the next step; one with no step
''' left is cancelled. Messages holds each message box's text and each other window's name.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_colSteps As New Queue(Of Action(Of Form))
    Private ReadOnly m_colSeen As New List(Of Form)
    Private m_dteSeen As Date
    Private WithEvents m_objTimer As New Timer With {.Interval = 50}

    Public Sub New(ByVal ParamArray arrSteps() As Action(Of Form))
        For Each objStep As Action(Of Form) In arrSteps
            m_colSteps.Enqueue(objStep)
        Next
        m_objTimer.Start()
    End Sub

    Public Shared Function Answer(ByVal objResult As DialogResult) As Action(Of Form)
        Return Sub(objForm) objForm.DialogResult = objResult
    End Function

    Public Shared Function Click(ByVal strButton As String) As Action(Of Form)
        Return Sub(objForm) CType(objForm.Controls.Find(strButton, True)(0), Button).PerformClick()
    End Function

    Private Sub m_objTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_objTimer.Tick
        Dim objTop As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(objForm) objForm.Modal AndAlso objForm.Visible)
        If objTop Is Nothing Then
            Exit Sub
        ElseIf m_colSeen.Contains(objTop) Then
            ' A window its step left open for long is closed, so that no test waits for ever.
            If Now > m_dteSeen.AddSeconds(20) Then objTop.Close()
            Exit Sub
        End If
        m_colSeen.Add(objTop)
        m_dteSeen = Now
        Dim objText As FieldInfo = objTop.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Messages.Add(If(objText Is Nothing, objTop.Name, CStr(objText.GetValue(objTop))))
        Dim objStep As Action(Of Form) = If(m_colSteps.Count > 0, m_colSteps.Dequeue, Answer(DialogResult.Cancel))
        objTop.BeginInvoke(New Action(Sub()
                                          Try
                                              objStep(objTop)
                                          Catch ex As Exception
                                              Messages.Add("Step failed: " & ex.Message)
                                              objTop.Close()
                                          End Try
                                      End Sub))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objTimer.Dispose()
    End Sub
End Class
