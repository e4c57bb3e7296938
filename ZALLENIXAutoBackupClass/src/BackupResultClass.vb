Imports ZALLENIX.ZallenixLib
Imports System.Data
Imports Strukturen

''' <summary>
''' Keeps the backup record in one dsErgData held in memory. Controllers, plans, runs and results
''' take their ids as the current maximum plus one, or 0 for an empty table. Changes reach the file
''' only through SaveResultXmlFile.
''' </summary>
Public Class BackupResultClass

    Dim m_ResultData As New dsErgData
    Dim m_ResultFileName As String

    Dim m_LB As LogBuch
    Dim m_BackupRunId As Integer

    ''' <summary>
    ''' Without a LogBuch, Log(ex) rethrows, so exceptions caught inside this class reach the
    ''' caller. With a LogBuch they are only logged.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        LoadResultXmlFile(fileName)
    End Sub

    Public Sub New(ByVal fileName As String, ByRef log As LogBuch)
        m_LB = log
        LoadResultXmlFile(fileName)
    End Sub


    Public Sub LoadResultXmlFile(ByVal name As String)
        m_ResultFileName = name
        Dim FI As New IO.FileInfo(m_ResultFileName)
        If FI.Exists Then
            Try
                ' Clearing first makes a reload replace the data instead of merging the file into
                ' rows already held.
                m_ResultData.Clear()
                m_ResultData.ReadXml(m_ResultFileName)
            Catch ex As Exception
                If Not IsNothing(m_LB) Then
                    m_LB.Log(ex)
                End If
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
                ' An unreadable file is shown in a message box and then deleted, so the next
                ' SaveResultXmlFile starts a new file.
                FI.Delete()
                If Not IsNothing(m_LB) Then
                    m_LB.Log(String.Format("{0} not readable. -> deleted.", m_ResultFileName))
                End If
            End Try
        Else
            Log(String.Format("{0} does not exist - can't load Parameter Backup Information.", m_ResultFileName), LogLevelEnum.enInfo)
        End If
    End Sub
    ''' <summary>save ResultFile To XML
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveResultXmlFile()
        m_ResultData.WriteXml(m_ResultFileName)
    End Sub
    ''' <summary>BackupResultClass.AddControllerBackupInfo
    ''' add result of parameter backup to DB ds_ErgData
    ''' </summary>
    ''' <param name="ip">ip address of host</param>
    ''' <param name="name">name of host</param>
    ''' <param name="time">next Runtime</param>
    ''' <param name="status">status of parameter backup</param>
    ''' <param name="interval">interval to do backup</param>
    ''' <remarks></remarks>
    Public Sub AddControllerBackupInfo(ByVal ip As String, ByVal name As String, ByVal time As DateTime,
                                       ByVal status As enParameterBackupState, ByVal interval As Integer)
        Dim controllerId As Integer
        Dim BackupResultId As Integer = 0
        Try

            ' GetControllerId inserts the controller when it is not yet known, so a new host gets
            ' a Controllers row here.
            controllerId = GetControllerId(ip, name)
            If controllerId >= 0 Then
                Dim maxId As Object
                maxId = m_ResultData.BackupResults.Compute("MAX(BackupResultId)", "")
                If Not (IsNothing(maxId)) Then
                    If Not IsDBNull(maxId) Then
                        ' Example: existing ids 0, 1 and 4 give 5.
                        BackupResultId = Convert.ToInt32(maxId) + 1
                    End If
                End If
                ' The result is tied to m_BackupRunId. AddBackupRunToDatabase or
                ' ProcessIfBackupRunIdIsZero has to run first, or results land on run 0 or on an
                ' older run.
                m_ResultData.BackupResults.Rows.Add(BackupResultId, m_BackupRunId, controllerId, time, status)
            Else
                Throw New Exception(String.Format("Host Index = {0} von Station (Adresse:{1}, Name:{2}) konnte nicht ermittelt werden.", controllerId, ip, name))
            End If

        Catch ex As Exception
            Log(ex)
        End Try
    End Sub
    ''' <summary>BackupResultClass.DeleteOldBackupResults
    ''' delete all results from DB that are older than 30 days
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteOldBackupResults()
        'old rows to be deleted
        Dim cutoff As DateTime = Now.Subtract(New TimeSpan(30, 0, 0, 0))

        ' The cutoff is cut to a date, so only runs that started before midnight of that day
        ' match. Example: Now = 31 May 10:00 gives 1 May 10:00, which removes runs started before
        ' 1 May 00:00.
        Dim rows() As dsErgData.BackupRunsRow = m_ResultData.BackupRuns.Select("StartDate < #" & cutoff.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#")
        Dim RowsBSLDeleted As Integer = 0
        Dim RowsBSDeleted As Integer = 0
        For Each r As dsErgData.BackupRunsRow In rows
            Try
                ' Rows already removed from the table are skipped.
                If Not r.RowState = DataRowState.Detached Then
                    'delete children in 2nd table first 
                    Dim Children() As DataRow = m_ResultData.BackupResults.Select("BackupRun = " & r.BackupRunId)
                    For Each cp As DataRow In Children
                        Try
                            cp.Delete()
                            RowsBSLDeleted += 1
                        Catch ex As Exception
                            If Not IsNothing(m_LB) Then
                                m_LB.Log(ex)
                            End If
                        End Try
                    Next

                    'then delete parent table row
                    r.Delete()
                    RowsBSDeleted += 1
                End If
            Catch ex As Exception
                If Not IsNothing(m_LB) Then
                    m_LB.Log(ex)
                End If
            End Try

        Next
        If RowsBSLDeleted > 0 Or RowsBSDeleted > 0 Then
            If Not IsNothing(m_LB) Then
                m_LB.Log(String.Format("Deleted {0} rows in BackupState and {1} rows in BackupRuns.", RowsBSLDeleted, RowsBSDeleted), LogLevelEnum.enInfo)
            End If
        End If

    End Sub
    ''' <summary>
    ''' refresh the ParameterBackupInfo and InfoTime, because the backup can last longer then one loop
    ''' </summary>
    ''' <param name="HostAdress">IP of Host</param>
    ''' <param name="HostName">name of Host</param>
    ''' <param name="BackupTime">time of ParameterBackup End</param>
    ''' <param name="NewBackupState">state of parameter backup (success or error)</param>
    ''' <remarks></remarks>
    Public Sub RefreshBackupInfo(ByVal HostAdress As String, ByVal HostName As String, ByVal BackupTime As DateTime, ByVal NewBackupState As enParameterBackupState)
        Dim ControlerId As Integer
        Dim BackupResultId As Integer
        Dim rowCount As Integer = 0
        Try
            ControlerId = GetControllerId(HostAdress, HostName)
            Dim rows() As DataRow
            ' The time is matched exactly in round-trip format. It has to be the same value given
            ' to AddControllerBackupInfo for the current run, or no row is found.
            rows = m_ResultData.Tables("BackupResults").Select(String.Format("Controller = {0} AND BackupRun = {1} AND BackupTime = '{2:o}'", ControlerId, m_BackupRunId, BackupTime))
            ' Anything but exactly one matching row leaves the state unchanged and raises a
            ' DataException, which is logged or rethrown.
            If rows.Length = 1 Then
                BackupResultId = CType(rows(0)("BackupResultId"), Integer)
                rows(0)("BackupState") = NewBackupState
                Log(String.Format("Changed State to {3} for ResultID {4} (ControllerId {0} {1}/{2})", ControlerId, HostAdress, HostName, NewBackupState, BackupResultId), LogLevelEnum.enInfo)
            Else
                Throw New DataException("No / too many results found in BackupResults")
            End If

        Catch ex As Exception
            Me.Log(ex)
        End Try
    End Sub


    ''' <summary>
    ''' After a new instance loads the file, the run id is 0. This adopts the highest stored run id
    ''' so later results attach to the latest run. If no run exists, the id stays 0.
    ''' </summary>
    Public Sub ProcessIfBackupRunIdIsZero()
        If m_BackupRunId = 0 Then
            Dim maxRunId As Object
            maxRunId = m_ResultData.BackupRuns.Compute("MAX(BackupRunId)", "")
            If Not (IsNothing(maxRunId)) Then
                If Not IsDBNull(maxRunId) Then
                    m_BackupRunId = Convert.ToInt32(maxRunId)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' add BackupRunId to Database
    ''' </summary>
    ''' <param name="plan">plan with all attributes</param>
    ''' <param name="startDate">start date of backup</param>
    ''' <remarks></remarks>
    Public Sub AddBackupRunToDatabase(ByVal plan As stAutoBackupData, ByVal startDate As DateTime)
        ' Reset first so the first run in an empty table gets id 0.
        m_BackupRunId = 0
        Try
            ' GetBackupPlanId adds the plan when it is not yet stored, so a new plan row can
            ' appear before the run row.
            Dim backupPlanId As Integer = GetBackupPlanId(plan)
            Dim maxRunId As Object
            maxRunId = m_ResultData.BackupRuns.Compute("MAX(BackupRunId)", "")
            If Not (IsNothing(maxRunId)) Then
                If Not IsDBNull(maxRunId) Then
                    m_BackupRunId = Convert.ToInt32(maxRunId) + 1
                End If
            End If
            m_ResultData.Tables("BackupRuns").Rows.Add(m_BackupRunId, backupPlanId, startDate)
        Catch ex As Exception
            Log(ex)
        End Try
    End Sub

    ''' <summary>get the LastControllerBackupState of one station.
    ''' search for the newest backup time (time of last loop) and then get the last backup state for this time.
    ''' </summary>
    ''' <param name="ip">hostIP of Station</param>
    ''' <param name="name">HostName of Station</param>
    ''' <returns>enParameterBackupState : last state of parameter backup for this controller or nothing</returns>
    ''' <remarks></remarks>
    Public Function GetLastControllerBackupState(ByVal ip As String, ByVal name As String) As enParameterBackupState
        Dim lastState As enParameterBackupState = enParameterBackupState.Unbekannt
        Dim BackupTime As DateTime = Nothing
        Dim Criteria As String
        Dim rows() As DataRow
        ' This lookup is outside the Try. A duplicate controller raises a DataException to the
        ' caller even when a LogBuch is set.
        Dim ControllerIdx As Integer = GetExistingControllerId(ip, name)
        Try
            ' Unbekannt is returned when there are no results or the controller is
            ' unknown. It is also returned after an error that was logged.
            If Not m_ResultData.BackupResults.Rows.Count = 0 Then

                If Not ControllerIdx < 0 Then
                    'if controllerId exist get the lastState of parameter backup for this Id
                    Dim maxTime As Object
                    ' Only the newest result counts. Its time is then used to fetch that one row.
                    maxTime = m_ResultData.BackupResults.Compute("MAX(BackupTime)", String.Format("Controller = {0}", ControllerIdx))
                    If Not (IsNothing(maxTime)) Then
                        If Not IsDBNull(maxTime) Then
                            BackupTime = Convert.ToDateTime(maxTime)

                            ' The time is formatted with the table's Locale so the filter reads
                            ' the same way as the stored value.
                            Criteria = String.Format(m_ResultData.Tables("BackupResults").Locale, "Controller = {0} AND BackupTime = '{1:o}'", ControllerIdx, BackupTime)
                            rows = m_ResultData.Tables("BackupResults").Select(Criteria)

                            If rows.Length = 1 Then
                                lastState = CType(CInt(rows(0)("BackupState")), enParameterBackupState)
                            Else
                                ' Two results with the same newest time for one controller raise
                                ' this exception.
                                Throw New DataException()
                            End If
                        End If
                    End If
                Else
                    'keinen state setzen, da der Controller noch nicht in der Datenbank steht
                End If
            End If
        Catch ex As Exception
            Log(ex)
        End Try
        Return lastState
    End Function
    ''' <summary>get the lastbackupTime for one specific controller
    ''' </summary>
    ''' <param name="HostAdress"></param>
    ''' <param name="HostName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastHostBackupTime(ByVal HostAdress As String, ByVal HostName As String) As DateTime
        ' Returns the default DateTime when nothing is found. An unknown controller gives id -1,
        ' which matches no row.
        Dim backupTime As DateTime = Nothing
        Try
            If Not m_ResultData.BackupResults.Rows.Count = 0 Then
                Dim Criteria As String
                Criteria = String.Format("Controller = '{0}'", GetExistingControllerId(HostAdress, HostName))
                Dim maxTime As Object
                maxTime = m_ResultData.BackupResults.Compute("MAX(BackupTime)", Criteria)
                If Not (IsNothing(maxTime)) Then
                    If Not IsDBNull(maxTime) Then
                        backupTime = Convert.ToDateTime(maxTime)
                    End If
                End If
            End If
        Catch ex As Exception
            Log(ex)
        End Try
        Return backupTime
    End Function
    ''' <summary> BackupResultClass.GetLastBackupTime
    ''' get last BackupTime of BackupPlan
    ''' </summary>
    ''' <returns>DateTime:  date of last run</returns>
    ''' <remarks></remarks>
    Public Function GetLastBackupTime(ByVal plan As stAutoBackupData) As DateTime
        Dim backupDate As DateTime = Nothing
        Dim backupPlanIdx As Integer = -1
        Try
            ' GetBackupPlanId adds an unknown plan, so this query can insert a plan row.
            backupPlanIdx = GetBackupPlanId(plan)
            If (Not backupPlanIdx = -1) Then
                If Not m_ResultData.BackupRuns.Rows.Count = 0 Then
                    Dim Criteria As String
                    Criteria = String.Format("PlanId = '{0}'", backupPlanIdx)
                    Dim maxStartDate As Object
                    maxStartDate = m_ResultData.BackupRuns.Compute("MAX(StartDate)", Criteria)
                    If Not (IsNothing(maxStartDate)) Then
                        If Not IsDBNull(maxStartDate) Then
                            backupDate = Convert.ToDateTime(maxStartDate)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Log(ex)
        End Try
        Return backupDate
    End Function


    ''' <summary> BackupResultClass.GetControllerId
    ''' get Controllerdataset
    ''' </summary>
    ''' <param name="ip">ip address of host</param>
    ''' <param name="name">name of host</param>
    ''' <returns>Integer: Controllerdataset Id</returns>
    ''' <remarks></remarks>
    Private Function GetControllerId(ByVal ip As String, ByVal name As String) As Integer
        ' Never returns -1 for a new host, because the host is inserted. Its id is unknown only if
        ' the lookup throws.
        Dim controllerId As Integer = -1

        'check for existing of the controller in DB 
        controllerId = GetExistingControllerId(ip, name)

        'if the controller is not in DB -> add
        If controllerId = -1 Then
            controllerId = InsertController(ip, name)
        End If

        Return controllerId
    End Function

    ''' <summary>BackupResultClass.GetExistingControllerId
    ''' Check for existing controller in the DB-Table (ds_ErgData.Controllers)
    ''' </summary>
    ''' <param name="ip">IP of the Controller</param>
    ''' <param name="name">Name of the Controller</param>
    ''' <returns>Integer: ControllerId or -1 if controller is not in the DB</returns>
    ''' <remarks></remarks>
    Private Function GetExistingControllerId(ByVal ip As String, ByVal name As String) As Integer
        Dim controllerId As Integer = -1
        Dim Criteria As String
        Dim rows() As DataRow
        Criteria = String.Format("HostAddress = '{0}' AND HostName = '{1}'", Replace(ip, "'", "''"), Replace(name, "'", "''"))
        If Not m_ResultData.Controllers.Rows.Count = 0 Then
            rows = m_ResultData.Controllers.Select(Criteria)
            If rows.Length > 1 Then 'more than one controller found
                ' Two rows for one address and name raise this exception instead of choosing one.
                Throw New DataException()
            ElseIf rows.Length = 1 Then 'only one controller found
                controllerId = CInt(rows(0)("ControllerId"))
            End If
        End If
        Return controllerId
    End Function

    ''' <summary>BackupResultClass.InsertController
    ''' insert Controller in DB-table ds_ErgData.Contriollers, if Controller is not in the DB
    ''' </summary>
    ''' <param name="ip">ip of the Controller</param>
    ''' <param name="name">hostname of the controller</param>
    ''' <returns>Integer: Id of the new controller</returns>
    ''' <remarks>to avoid dupplicate insert - check first if controller is in DB</remarks>
    Private Function InsertController(ByVal ip As String, ByVal name As String) As Integer
        Dim controllerId As Integer = 0

        'add controller and get new controller Id
        Dim maxId As Object
        maxId = m_ResultData.Controllers.Compute("MAX(ControllerId)", "")
        If Not (IsNothing(maxId)) Then
            If Not IsDBNull(maxId) Then
                controllerId = Convert.ToInt32(maxId) + 1
            End If
        End If
        m_ResultData.Tables("Controllers").Rows.Add(controllerId, ip, name)
        Return controllerId
    End Function
    ''' <summary>BackupResultClass.GetBackupPlanId
    ''' GetIndex of backupPlan
    ''' </summary>
    ''' <param name="plan">Struct of backupPlan</param>
    ''' <returns>Integer: index of plan</returns>
    Private Function GetBackupPlanId(ByVal plan As stAutoBackupData) As Integer
        Dim BPId As Integer
        Dim Criteria As String
        Dim rows() As DataRow

        ' StartTime ({3}) is not part of the filter, so plans that differ only in start time all
        ' match. The loop below picks among them by StartTime, else the first is kept. PlanNo is
        ' stored one-based as Index + 1.
        Criteria = String.Format("PlanNo = '{0}' AND PlanName = '{1}' AND Interval = '{2}' AND BackupPath = '{4}' AND PathInfo = '{5}' ", plan.Index + 1, Replace(plan.PlanName, "'", "''"), plan.PlanInterval, plan.StartTime, Replace(plan.DestinationPath, "'", "''"), plan.Format)

        If Not m_ResultData.BackupPlans.Rows.Count = 0 Then
            rows = m_ResultData.Tables("BackupPlans").Select(Criteria)
            If rows.Length > 1 Then 'more than one plan found (should never be the case)
                'this weg extra check, because it can happen that a plan was added with an wrong startTimeSpan and shown twice in the Table
                BPId = CInt(rows(0)("PlanId"))
                For Each row In rows
                    Dim st As TimeSpan = CType(row("StartTime"), TimeSpan)
                    If st = plan.StartTime Then
                        BPId = CInt(row("PlanId"))
                    End If
                Next
            ElseIf rows.Length = 1 Then 'exact one plan found -> perfect
                BPId = CInt(rows(0)("PlanId"))
            Else 'plan not found -> add new plan
                BPId = InsertPlanIdx(plan)
                Log(String.Format("Plan (No: {1}, PlanName: {2}, PlanPeriode: {3}, NextRunTime: {4}, BackupPath: {5}, PathInfo: {6}) added to Database new ID = {0})", BPId, plan.Index + 1, plan.PlanName, plan.PlanInterval, plan.StartTime, plan.DestinationPath, plan.Format), LogLevelEnum.enInfo)
            End If
        Else 'no plans found -> add new plan
            BPId = InsertPlanIdx(plan)
            Log(String.Format("Plan (No: {1}, PlanName: {2}, PlanPeriode: {3}, NextRunDate: {4}, BackupPath: {5}, PathInfo: {6}) added to Database new ID = {0})", BPId, plan.Index + 1, plan.PlanName, plan.PlanInterval, plan.StartTime, plan.DestinationPath, plan.Format), LogLevelEnum.enInfo)
        End If

        Return BPId
    End Function
    ''' <summary>BackupResultClass.InsertPlanIdx
    ''' </summary>
    ''' <param name="plan"></param>
    ''' <returns></returns>
    Private Function InsertPlanIdx(ByVal plan As stAutoBackupData) As Integer
        Dim backupPlanId As Integer = 0
        Dim maxId As Object
        maxId = m_ResultData.BackupPlans.Compute("MAX(PlanId)", "")
        If Not (IsNothing(maxId)) Then
            If Not IsDBNull(maxId) Then
                backupPlanId = Convert.ToInt32(maxId) + 1
            End If
        End If
        ' Column order must match the BackupPlans table: PlanId, PlanNo, PlanName, Interval,
        ' StartTime, BackupPath, PathInfo.
        m_ResultData.Tables("BackupPlans").Rows.Add(backupPlanId, plan.Index + 1, plan.PlanName, plan.PlanInterval, plan.StartTime, plan.DestinationPath, plan.Format)
        Return backupPlanId
    End Function

    ''' <summary>
    ''' LogFunktion für Fehler in der Klasse BackupResultClass
    ''' </summary>
    ''' <param name="LogMessage">String: Log to write</param>
    ''' <param name="ll">LogLevelEnum: level of log</param>
    ''' <remarks>overloaded function </remarks>
    Private Sub Log(ByVal LogMessage As String, ByVal ll As LogLevelEnum)
        If Not IsNothing(m_LB) Then
            m_LB.Log(LogMessage, ll)
        End If
    End Sub

    ''' <summary>
    ''' LogFunktion für Fehler in der Klasse BackupResultClass
    ''' </summary>
    ''' <param name="ex">Exception: excpetion to write -> level = error</param>
    ''' <remarks></remarks>
    Private Sub Log(ByVal ex As Exception)
        ' Without a LogBuch the exception is rethrown, so callers see it instead of the default
        ' return value.
        If Not IsNothing(m_LB) Then
            m_LB.Log(ex.ToString, LogLevelEnum.enExeption)
        Else
            Throw ex
        End If
    End Sub

End Class
