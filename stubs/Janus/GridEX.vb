' Stand-in for Janus.Windows.GridEX: a grid on Windows Forms' DataGridView that binds a DataTable,
' whose rows' cells read and write the table, and whose selector column the user can tick.
Namespace Windows.GridEX

    Public Enum VisualStyle
        Office2007
    End Enum

    Public Enum InheritableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum ComboStyle
        Combo
        DropDownList
    End Enum

    Public Enum CellToolTip
        [Default]
    End Enum

    Public Class GridEXLayout
        Public Property LayoutString As String
    End Class

    Public Class GridEX
        Inherits DataGridView
        Implements ISupportInitialize

        Private m_objTable As DataTable
        Private m_objRootTable As GridEXTable
        Friend m_intCurrentRow As Integer = -1

        Public Property AllowEdit As InheritableBoolean
        Public Property GroupByBoxVisible As Boolean
        Public Property VisualStyle As VisualStyle
        Public Property AllowColumnDrag As Boolean
        Public Property ColumnAutoResize As Boolean
        Public Property ColumnHeaders As InheritableBoolean
        Public Property CellToolTip As CellToolTip

        Public Sub New()
            MyBase.New()
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            m_objRootTable = New GridEXTable(Me)
        End Sub

        Public ReadOnly Property RootTable As GridEXTable
            Get
                Return m_objRootTable
            End Get
        End Property

        Public Property FrozenColumns As Integer
            Get
                ' This stub always reads back 0, unlike Janus's GridEX, which returns the count
                ' that was set. Its setter only freezes columns that already exist.
                Return 0
            End Get
            Set(ByVal value As Integer)
                For intCol As Integer = 0 To Math.Min(value, Columns.Count) - 1
                    Columns(intCol).Frozen = True
                Next
            End Set
        End Property

        Public Sub SetDataBinding(ByVal objDataSource As Object, ByVal strDataMember As String)
            ' This stub ignores strDataMember and casts the source to DataTable, so a DataSet
            ' throws here. Janus instead binds the member that is named.
            m_objTable = CType(objDataSource, DataTable)
            m_intCurrentRow = If(m_objTable.Rows.Count > 0, 0, -1)
            DataSource = m_objTable
        End Sub

        ''' <summary>
        ''' One column for each column of the bound table, in its order.
        ''' </summary>
        Public Sub RetrieveStructure()
            Columns.Clear()
            For Each objCol As DataColumn In m_objTable.Columns
                Dim objGridCol As New GridEXColumn(objCol)
                objGridCol.ReadOnly = (AllowEdit = InheritableBoolean.False)
                Columns.Add(objGridCol)
            Next
        End Sub

        Public Function GetRows() As GridEXRow()
            Dim colRows As New List(Of GridEXRow)
            For Each objRow As DataRowView In m_objTable.DefaultView
                colRows.Add(New GridEXRow(objRow.Row))
            Next
            Return colRows.ToArray
        End Function

        Public Shadows ReadOnly Property CurrentRow As GridEXRow
            Get
                ' In this stub, CurrentRow follows only SetDataBinding and the MultiColumnCombo's
                ' selection, never a row the user clicks in the grid. In Janus it is the grid's
                ' current row.
                If m_intCurrentRow < 0 OrElse m_intCurrentRow >= m_objTable.DefaultView.Count Then Return Nothing
                Return New GridEXRow(m_objTable.DefaultView(m_intCurrentRow).Row)
            End Get
        End Property

        ''' <summary>
        ''' A tick is written to the table at once, not when the row is left.
        ''' </summary>
        Protected Overrides Sub OnCurrentCellDirtyStateChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty Then CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class GridEXTable
        Private m_objGrid As GridEX

        Public Sub New(ByVal objGrid As GridEX)
            m_objGrid = objGrid
        End Sub

        Public ReadOnly Property Columns As GridEXColumnCollection
            Get
                Return New GridEXColumnCollection(m_objGrid)
            End Get
        End Property
    End Class

    Public Class GridEXColumnCollection
        Implements IEnumerable

        Private m_objGrid As GridEX

        Public Sub New(ByVal objGrid As GridEX)
            m_objGrid = objGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal strKey As String) As GridEXColumn
            Get
                Return m_objGrid.Columns(strKey)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_objGrid.Columns.GetEnumerator
        End Function
    End Class

    Public Class GridEXColumn
        Inherits DataGridViewColumn

        Public Sub New(ByVal objCol As DataColumn)
            MyBase.New(If(objCol.DataType Is GetType(Boolean), CType(New DataGridViewCheckBoxCell, DataGridViewCell), New DataGridViewTextBoxCell))
            Name = objCol.ColumnName
            DataPropertyName = objCol.ColumnName
            HeaderText = objCol.ColumnName
        End Sub

        Public Property Caption As String
            Get
                Return HeaderText
            End Get
            Set(ByVal value As String)
                HeaderText = value
            End Set
        End Property

        Public Sub AutoSize()
            AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End Sub

        ''' <summary>
        ''' The selector column is the one the user may tick while the rest stay read-only.
        ''' </summary>
        Public Property ActAsSelector As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        ''' <summary>
        ''' The columns are added again in the new order: Mono's DataGridView does not keep a
        ''' DisplayIndex set in code.
        ''' </summary>
        Public Property Position As Integer
            Get
                Return Index
            End Get
            Set(ByVal value As Integer)
                Dim objGrid As DataGridView = DataGridView
                Dim colColumns As New List(Of DataGridViewColumn)
                For Each objCol As DataGridViewColumn In objGrid.Columns
                    If objCol IsNot Me Then colColumns.Add(objCol)
                Next
                colColumns.Insert(value, Me)
                objGrid.Columns.Clear()
                objGrid.Columns.AddRange(colColumns.ToArray)
            End Set
        End Property
    End Class

    Public Class GridEXRow
        Private m_objRow As DataRow

        Public Sub New(ByVal objRow As DataRow)
            m_objRow = objRow
        End Sub

        Public ReadOnly Property Cells(ByVal strKey As String) As GridEXCell
            Get
                Return New GridEXCell(m_objRow, strKey)
            End Get
        End Property
    End Class

    Public Class GridEXCell
        Private m_objRow As DataRow
        Private m_strKey As String

        Public Sub New(ByVal objRow As DataRow, ByVal strKey As String)
            m_objRow = objRow
            m_strKey = strKey
        End Sub

        Public Property Value As Object
            Get
                Return m_objRow(m_strKey)
            End Get
            Set(ByVal value As Object)
                m_objRow(m_strKey) = value
            End Set
        End Property
    End Class

End Namespace
