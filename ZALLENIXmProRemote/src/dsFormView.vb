''' <summary>
''' Typed DataSet of the main window's layout file (clSaveLoadTreeView): the station tree columns
''' (StationTreeView) and named sizes such as splitter distances (Sizes).
''' </summary>
Public Class dsFormView
    Inherits DataSet

    ''' <summary>
    ''' Both tables are created with the DataSet and added in the constructor, so loading the layout
    ''' file fills these same objects by table name.
    ''' </summary>
    Private m_StationTreeView As New StationTreeViewDataTable
    Private m_Sizes As New SizesDataTable

    Public Sub New()
        DataSetName = "dsFormView"
        Tables.Add(m_StationTreeView)
        Tables.Add(m_Sizes)
    End Sub

    Public ReadOnly Property StationTreeView As StationTreeViewDataTable
        Get
            Return m_StationTreeView
        End Get
    End Property

    Public ReadOnly Property Sizes As SizesDataTable
        Get
            Return m_Sizes
        End Get
    End Property

    Public Class StationTreeViewDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("StationTreeView")
            ' The column order matches the value order AddStationTreeViewRow passes to Rows.Add.
            Columns.Add("ID", GetType(Integer))
            Columns.Add("ColumnName", GetType(String))
            Columns.Add("ColumnIdx", GetType(Integer))
            Columns.Add("ColumnWidth", GetType(Integer))
        End Sub

        Public Function AddStationTreeViewRow(ByVal ID As Integer, ByVal ColumnName As String, ByVal ColumnIdx As Integer, ByVal ColumnWidth As Integer) As StationTreeViewRow
            ' The cast holds because every row of this table is created by NewRowFromBuilder.
            Return CType(Rows.Add(ID, ColumnName, ColumnIdx, ColumnWidth), StationTreeViewRow)
        End Function

        ''' <summary>
        ''' This includes rows added by ReadXml, so every row in the table is a StationTreeViewRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New StationTreeViewRow(builder)
        End Function

        ''' <summary>
        ''' GetRowType names the row class, so arrays of rows from this table are typed as
        ''' StationTreeViewRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(StationTreeViewRow)
        End Function
    End Class

    Public Class StationTreeViewRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' ID and ColumnName are read only through the row indexer; a DBNull value here throws
        ''' InvalidCastException.
        ''' </summary>
        Public ReadOnly Property ColumnIdx As Integer
            Get
                Return CInt(Me("ColumnIdx"))
            End Get
        End Property

        Public ReadOnly Property ColumnWidth As Integer
            Get
                Return CInt(Me("ColumnWidth"))
            End Get
        End Property
    End Class

    Public Class SizesDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Sizes")
            ' The column order ID, Name, Size matches the value order AddSizesRow passes.
            Columns.Add("ID", GetType(Integer))
            Columns.Add("Name", GetType(String))
            Columns.Add("Size", GetType(Integer))
        End Sub

        ''' <summary>
        ''' Rows.Count includes rows marked Deleted until AcceptChanges is called.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Public Function AddSizesRow(ByVal ID As Integer, ByVal Name As String, ByVal Size As Integer) As SizesRow
            ' The cast holds because NewRowFromBuilder creates every row as a SizesRow.
            Return CType(Rows.Add(ID, Name, Size), SizesRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New SizesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(SizesRow)
        End Function
    End Class

    Public Class SizesRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' Setting Size writes into the row, so a row that has been accepted becomes Modified;
        ''' reading a DBNull Size throws InvalidCastException.
        ''' </summary>
        Public Property Size As Integer
            Get
                Return CInt(Me("Size"))
            End Get
            Set(ByVal value As Integer)
                Me("Size") = value
            End Set
        End Property
    End Class

End Class
