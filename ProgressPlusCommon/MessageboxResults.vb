''' <summary>
''' Holds the text answer picked in a message box; the constructor defaults it to "Cancel", so a
''' prompt closed without a button click reads as cancelled.
''' </summary>
Public Class MessageboxResults


#Region "Declarations"
    Private m_strAnswer As String

#End Region

#Region "Properties"

    Public Property blnAnswer() As String
        Get
            Return m_strAnswer
        End Get
        Set(ByVal value As String)
            m_strAnswer = value
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New()
        blnAnswer = "Cancel"
    End Sub

#End Region

End Class
