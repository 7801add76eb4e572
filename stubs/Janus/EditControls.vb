' Stand-in for the Janus edit controls (Janus.Windows.GridEX.EditControls, Janus.Windows.EditControls)
' and the style enums of Janus.Windows.UI, on the Windows Forms controls they resemble.
Namespace Windows.GridEX.EditControls

    Public Class EditBox
        Inherits TextBox
        Public Property VisualStyle As VisualStyle
    End Class

    ''' <summary>
    ''' A combo listing a table's rows by DisplayMember; DropDownList holds the table's columns and its
    ''' current row follows the chosen item.
    ''' </summary>
    Public Class MultiColumnCombo
        Inherits ComboBox
        Implements ISupportInitialize

        Private m_objDropDownList As New GridEX
        Private m_objValue As Object
        Private m_blnEntered As Boolean

        Public Event ValueChanged As EventHandler

        Public Property DesignTimeLayout As GridEXLayout
        Public Property VisualStyle As VisualStyle
        Public Property SelectInDataSource As Boolean

        Public ReadOnly Property DropDownList As GridEX
            Get
                Return m_objDropDownList
            End Get
        End Property

        Public Property ComboStyle As ComboStyle
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList, ComboStyle.DropDownList, ComboStyle.Combo)
            End Get
            Set(ByVal value As ComboStyle)
                DropDownStyle = If(value = ComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                m_objDropDownList.SetDataBinding(value, "")
                MyBase.DataSource = value
            End Set
        End Property

        ''' <summary>
        ''' This stub ignores strDataMember and binds the source as given, unlike Janus, which uses
        ''' the data member to pick the list within the source.
        ''' </summary>
        Public Sub SetDataBinding(ByVal objDataSource As Object, ByVal strDataMember As String)
            DataSource = objDataSource
        End Sub

        ''' <summary>
        ''' True when typed text matches no item of the list.
        ''' </summary>
        Public ReadOnly Property NotInList As Boolean
            Get
                Return Text <> "" AndAlso FindStringExact(Text) < 0
            End Get
        End Property

        ''' <summary>
        ''' A drop-down list with no item selected shows no text.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                If DropDownStyle = ComboBoxStyle.DropDownList AndAlso SelectedIndex < 0 Then Return ""
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            m_objDropDownList.m_intCurrentRow = SelectedIndex
            MyBase.OnSelectedIndexChanged(e)
        End Sub

        ''' <summary>
        ''' Validation follows the user leaving the control, so it is raised only once the control
        ''' has been entered.
        ''' </summary>
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            m_blnEntered = True
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If m_blnEntered Then MyBase.OnValidating(e)
        End Sub

        Protected Overrides Sub OnValidated(ByVal e As EventArgs)
            If m_blnEntered Then MyBase.OnValidated(e)
            m_blnEntered = False
        End Sub

        Protected Overrides Sub OnSelectedValueChanged(ByVal e As EventArgs)
            m_objDropDownList.m_intCurrentRow = SelectedIndex
            MyBase.OnSelectedValueChanged(e)
            If Not Object.Equals(m_objValue, SelectedValue) Then
                m_objValue = SelectedValue
                RaiseEvent ValueChanged(Me, e)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Windows.EditControls

    Public Class UIButton
        Inherits Button
        Public Property VisualStyle As UI.VisualStyle
    End Class

    Public Class UICheckBox
        Inherits CheckBox
        Public Property VisualStyle As UI.VisualStyle
    End Class

    Public Class UIGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Public Property BorderColor As System.Drawing.Color
        Public Property VisualStyle As UI.Dock.PanelVisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Windows.UI

    Public Enum VisualStyle
        Office2007
    End Enum

    Namespace Dock
        Public Enum PanelVisualStyle
            Office2007
        End Enum
    End Namespace

End Namespace
