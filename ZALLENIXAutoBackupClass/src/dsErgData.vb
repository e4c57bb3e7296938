Imports System.Data

''' <summary>
''' Typed DataSet of the backup record (AutoBackupStatus.xml): Controllers, BackupPlans, BackupRuns
''' and BackupResults, with columns in the order BackupResultClass adds rows.
''' </summary>
Public Class dsErgData
    Inherits DataSet

    ''' <summary>
    ''' Tables are added in a fixed order, so their positions in Tables are Controllers 0,
    ''' BackupPlans 1, BackupRuns 2 and BackupResults 3.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsErgData"
        Tables.Add(NewTable(New DataTable("Controllers"), "ControllerId", GetType(Integer), "HostAddress", GetType(String), "HostName", GetType(String)))
        Tables.Add(NewTable(New DataTable("BackupPlans"), "PlanId", GetType(Integer), "PlanNo", GetType(Integer), "PlanName", GetType(String), "Interval", GetType(Integer),
                            "StartTime", GetType(TimeSpan), "BackupPath", GetType(String), "PathInfo", GetType(Integer)))
        ' BackupRuns uses BackupRunsDataTable so that its rows are BackupRunsRow objects.
        Tables.Add(NewTable(New BackupRunsDataTable(), "BackupRunId", GetType(Integer), "PlanId", GetType(Integer), "StartDate", GetType(DateTime)))
        Tables.Add(NewTable(New DataTable("BackupResults"), "BackupResultId", GetType(Integer), "BackupRun", GetType(Integer), "Controller", GetType(Integer),
                            "BackupTime", GetType(DateTime), "BackupState", GetType(Integer)))
    End Sub

    ''' <summary>
    ''' Columns come as name/type pairs and keep the pair order, e.g. for BackupResults
    ''' "BackupState" is the fifth pair and so column 4.
    ''' </summary>
    Private Shared Function NewTable(ByVal table As DataTable, ByVal ParamArray columns() As Object) As DataTable
        For i As Integer = 0 To columns.Length - 1 Step 2
            table.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
        Return table
    End Function

    Public ReadOnly Property Controllers As DataTable
        Get
            ' Each table property looks its table up by name and returns the table the constructor
            ' added.
            Return Tables("Controllers")
        End Get
    End Property

    Public ReadOnly Property BackupPlans As DataTable
        Get
            Return Tables("BackupPlans")
        End Get
    End Property

    Public ReadOnly Property BackupRuns As BackupRunsDataTable
        Get
            ' The cast holds because the constructor registers a BackupRunsDataTable under the
            ' name "BackupRuns".
            Return CType(Tables("BackupRuns"), BackupRunsDataTable)
        End Get
    End Property

    Public ReadOnly Property BackupResults As DataTable
        Get
            Return Tables("BackupResults")
        End Get
    End Property

    Public Class BackupRunsDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("BackupRuns")
        End Sub

        ''' <summary>
        ''' DataTable builds each new row through NewRowFromBuilder, so NewRow and Rows.Add both
        ''' give a BackupRunsRow; GetRowType names that type for typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(BackupRunsRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New BackupRunsRow(builder)
        End Function
    End Class

    Public Class BackupRunsRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property BackupRunId As Integer
            Get
                ' A row whose BackupRunId is DBNull throws InvalidCastException here.
                Return CInt(Me("BackupRunId"))
            End Get
        End Property
    End Class

End Class
