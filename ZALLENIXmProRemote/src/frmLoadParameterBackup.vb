' Backs up the parameter files of every station found under a tree node, with several stations
' copying at once, and shows each station's progress in a grid. CreateParameterBackup walks the
' tree, adds one entry per station node and starts one thread per station. StartBackup waits on a
' semaphore, so at most SizeSemaphore copies run at a time, then subscribes to OnInfoMessage and
' copies. Each message is logged and calls RefreshInfoTable, which moves to the UI thread and
' redraws the grid. When every station has finished, Close is enabled and Cancel is disabled,
' while closing earlier offers to abort all stations.
Imports ZALLENIX.IxnoLor
Imports System.Threading

Public Class frmLoadParameterBackup

    Private Logbuch_m As ZALLENIX.ZallenixLib.LogBuch
    Private ZallenixTranslate_m As ZallenixTranslate
    ''' <summary>
    ''' One entry per station. Its index in strBackupStations_m is also its grid row and the value
    ''' passed to its thread.
    ''' </summary>
    Private Structure strBackupStation
        Public HostIP As String
        Public HostName As String
        Public ParameterBackup As IxnoLor.ZallenixRemoteBackup
        Public BackupThread As System.Threading.Thread
    End Structure
    ''' <summary>
    ''' Grows by one element for each station node found. It stays Nothing if the tree holds no
    ''' station.
    ''' </summary>
    Private strBackupStations_m() As strBackupStation
    Private DestFolder_m As String
    Private User_m As String
    Private Password_m As String

    Private semaphore As System.Threading.Semaphore = Nothing
    Private Const SizeSemaphore As Integer = 10 'Anzahl paralleler Threads
    Private TreeNode_m As Infragistics.Win.UltraWinTree.UltraTreeNode


    Public Sub New(TreeNode As Infragistics.Win.UltraWinTree.UltraTreeNode, DestFolder As String,
                   User As String, Password As String, ByRef Logbuch As ZALLENIX.ZallenixLib.LogBuch, ByRef ZallenixTranslate As ZallenixTranslate)
        InitializeComponent()
        User_m = User
        Password_m = Password
        DestFolder_m = DestFolder
        Logbuch_m = Logbuch
        ZallenixTranslate_m = ZallenixTranslate
        TreeNode_m = TreeNode
        ' The semaphore is created with no free slots and then released up to its maximum of 10.
        ' For example, with 12 stations, 10 threads pass WaitOne at once and 2 wait until a
        ' running copy releases its slot.
        semaphore = New Semaphore(0, SizeSemaphore)
        semaphore.Release(SizeSemaphore)
    End Sub

    Private Sub frmLoadParameterBackup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' btnClose is enabled only by RefreshInfoTable once all stations have finished. While it
        ' is disabled, backups are still in progress.
        If Not btnClose.Enabled Then
            If MsgBox(ZallenixTranslate_m.TranslateText("CloseAndAbortBackup", "frmLoadParameterBackup_FormClosing"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' When no station exists, the upper bound is -1 and the loop does not run.
                For i = 0 To If(IsNothing(strBackupStations_m), 0, strBackupStations_m.Length) - 1
                    If Not IsNothing(strBackupStations_m) AndAlso Not IsNothing(strBackupStations_m(i).ParameterBackup) Then
                        strBackupStations_m(i).ParameterBackup.AbortParaSave()
                    End If
                Next i
            Else
                ' Answering No keeps the form open and the backups running.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub frmLoadParameterBackup_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Backups start as soon as the form loads, using the node, folder and credentials given to
        ' the constructor.
        ZallenixTranslate_m.TranslateForm(Me)
        'Backup aller Parameterdateien starten
        CreateParameterBackup(TreeNode_m)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub dgParameterBackupState_Click(sender As Object, e As DataGridViewCellEventArgs) Handles dgParameterBackupState.CellContentClick
        Dim DataGridView As DataGridView = CType(sender, DataGridView)
        Dim column As DataGridViewColumn = DataGridView.Columns(e.ColumnIndex)
        ' Only clicks in the button column of a data row act. Header clicks arrive with row index
        ' -1.
        If TypeOf column Is DataGridViewButtonColumn AndAlso Not e.RowIndex < 0 Then
            If Not IsNothing(strBackupStations_m(e.RowIndex)) AndAlso Not IsNothing(strBackupStations_m(e.RowIndex).ParameterBackup) Then
                strBackupStations_m(e.RowIndex).ParameterBackup.AbortParaSave()
            End If
        End If
    End Sub

#Region "GUI-Update"
    Private Sub RefreshInfoTable()
        ' This is reached from backup threads through OnInfoMessage. Invoke runs it synchronously
        ' on the UI thread, so the grid is only touched there. Once the form is closed, stations
        ' still running or waiting report on; Invoke then throws and the message is only logged.
        If InvokeRequired Then
            Try
                Invoke(New dlgRefreshInfoTable(AddressOf RefreshInfoTable))
            Catch ex As InvalidOperationException
                Logbuch_m.Log(ex.ToString, ZallenixLib.LogLevelEnum.Warning, "")
            End Try
            Exit Sub
        End If
        ' Counts stations that are no longer in progress. These are stations whose thread is
        ' missing or has ended, plus those in the Done, Error or Abort state.
        Dim StationSave As Integer = 0
        Try
            For i = 0 To strBackupStations_m.Length - 1
                ' Rows are added lazily in array order. For example, when i = 2 and the grid has
                ' only 2 rows, one row is added, so row i always belongs to station i.
                If dgParameterBackupState.RowCount < i + 1 Then
                    dgParameterBackupState.Rows.Add(1)
                End If
                ' Only rows of live threads are rewritten. A finished station keeps its last shown
                ' values and counts as saved in the Else branch.
                If Not IsNothing(strBackupStations_m(i).BackupThread) AndAlso strBackupStations_m(i).BackupThread.IsAlive() Then
                    dgParameterBackupState.Item("Abort", i).Value = ZallenixTranslate_m.TranslateText("Abbruch", "RefreshInfoTable")
                    dgParameterBackupState.Item("HostName", i).Value = strBackupStations_m(i).HostName
                    dgParameterBackupState.Item("HostIP", i).Value = strBackupStations_m(i).HostIP
                    dgParameterBackupState.Item("DestFolder", i).Value = strBackupStations_m(i).ParameterBackup.FullDestinationFolder
                    Select Case strBackupStations_m(i).ParameterBackup.RemoteBackupState
                        Case ZallenixRemoteBackupState.None
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.Transparent
                            dgParameterBackupState.Item("Message", i).Value = ""
                        Case ZallenixRemoteBackupState.Running
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.LightYellow
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateRunning", "RefreshInfoTable")
                        Case ZallenixRemoteBackupState.Running_Connecting
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.LightYellow
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateRunning_Connecting", "RefreshInfoTable")
                        Case ZallenixRemoteBackupState.Running_Copying
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.LightYellow
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateRunning_Copying", "RefreshInfoTable")
                        Case ZallenixRemoteBackupState.Done
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.LimeGreen
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateReady", "RefreshInfoTable")
                            StationSave += 1
                            ' After Done, the handler is removed so this station no longer
                            ' triggers refreshes.
                            RemoveHandler strBackupStations_m(i).ParameterBackup.OnInfoMessage, AddressOf GetMessageFromBackupClass
                        Case ZallenixRemoteBackupState.Error
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.OrangeRed
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("Error_DP", "RefreshInfoTable") & " " & strBackupStations_m(i).ParameterBackup.LastInfoMsg
                            StationSave += 1
                        Case ZallenixRemoteBackupState.Abort
                            If Not IsNothing(strBackupStations_m(i)) AndAlso Not IsNothing(strBackupStations_m(i).ParameterBackup) Then
                                RemoveHandler strBackupStations_m(i).ParameterBackup.OnInfoMessage, AddressOf GetMessageFromBackupClass
                            End If
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateAbort", "RefreshInfoTable")
                            ' Ends the station's thread. The Finally block in StartBackup still
                            ' runs and frees its semaphore slot.
                            strBackupStations_m(i).BackupThread.Abort()
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.OrangeRed
                            StationSave += 1
                        Case ZallenixRemoteBackupState.Waiting
                            dgParameterBackupState.Item("Message", i).Value = ZallenixTranslate_m.TranslateText("ZallenixRemoteBackupStateWait", "RefreshInfoTable")
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.Transparent
                        Case Else
                            dgParameterBackupState.Item("Message", i).Value = ""
                            dgParameterBackupState.Rows(i).DefaultCellStyle.BackColor = Color.Transparent
                    End Select
                Else
                    StationSave += 1
                End If

            Next i
            ' For example, with 3 stations where 2 are Done and the third thread has ended,
            ' StationSave is 3 and the form can be closed.
            If StationSave >= strBackupStations_m.Length Then
                btnClose.Enabled = True
                btnCancel.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Lets RefreshInfoTable invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub dlgRefreshInfoTable()
#End Region


    Private Sub CreateParameterBackup(AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Try
            Dim SplittText() As String, AktText As String
            ' A station key starts with "STATION;" and holds fields separated by ";". A field
            ' "Host:xyz" sets HostIP to "xyz", and without such a field HostIP stays Nothing.
            AktText = AktNode.Key.ToString
            If AktText.StartsWith("STATION;") Then
                If IsNothing(strBackupStations_m) Then
                    ' ReDim Preserve on Nothing creates a one-element array. Otherwise, an upper
                    ' bound equal to the old length adds exactly one element.
                    ReDim Preserve strBackupStations_m(0)
                Else
                    ReDim Preserve strBackupStations_m(strBackupStations_m.Length)
                End If
                ' The new station's index is passed to its thread by Start(i).
                Dim i = strBackupStations_m.Length - 1
                SplittText = AktText.Split(";")
                ' AktText is reused as the loop variable. The original key is no longer needed at
                ' this point.
                For Each AktText In SplittText
                    If AktText.StartsWith("Host:") Then strBackupStations_m(i).HostIP = AktText.Substring(5)
                Next AktText
                strBackupStations_m(i).HostName = AktNode.Text
                strBackupStations_m(i).ParameterBackup = New IxnoLor.ZallenixRemoteBackup()
                strBackupStations_m(i).BackupThread = New System.Threading.Thread(AddressOf StartBackup)
                strBackupStations_m(i).BackupThread.Name = "ParameterbackupThread_" & strBackupStations_m(i).HostName
                strBackupStations_m(i).BackupThread.Start(i)
            Else
                ' A node that is not a station is searched through its children, so stations at
                ' any depth are found in tree order.
                For Each ChildNode As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
                    CreateParameterBackup(ChildNode)
                Next ChildNode
            End If
        Catch ex As Exception
            ' An exception ends only this node's processing. The caller's loop over its siblings
            ' continues, because each recursive call catches its own errors.
            Logbuch_m.Log(ex.ToString, ZallenixLib.LogLevelEnum.NormalInfo, "")
        End Try
    End Sub

    Private Sub StartBackup(ByVal data As Object)
        ' The boxed index from Thread.Start identifies this thread's station entry.
        Dim index As Integer = CInt(data)
        ' Blocks until one of the 10 slots is free. No handler is attached yet, so a waiting
        ' station sends no messages.
        semaphore.WaitOne()
        AddHandler strBackupStations_m(index).ParameterBackup.OnInfoMessage, AddressOf GetMessageFromBackupClass
        Logbuch_m.Log(String.Format("Creating a parameter backup from Controller {0} (IP: {1}) on {2}", strBackupStations_m(index).HostName, strBackupStations_m(index).HostIP, DestFolder_m), ZallenixLib.LogLevelEnum.Debug, "")
        Try
            ' Copies "/h0/mypara" from the station into DestFolder_m, using the folder name format
            ' from the settings.
            strBackupStations_m(index).ParameterBackup.CopyParameters(strBackupStations_m(index).HostIP, strBackupStations_m(index).HostName, User_m, Password_m, DestFolder_m, "/h0/mypara", My.Settings.ParameterBackupFolderFormat)
        Finally
            ' Frees the slot for the next waiting station, also when the copy throws or the
            ' station is aborted.
            semaphore.Release(1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on whichever thread raises OnInfoMessage, usually a backup thread. RefreshInfoTable
    ''' takes care of switching to the UI thread.
    ''' </summary>
    Private Sub GetMessageFromBackupClass(ZallenixRemoteBackup As IxnoLor.ZallenixRemoteBackup, message As String, ZallenixRemoteBackupState As IxnoLor.ZallenixRemoteBackupState)
        Logbuch_m.Log(String.Format("Parameter Backup - Controller {0} (IP: {1}) Message: {2}", ZallenixRemoteBackup.HostName, ZallenixRemoteBackup.HostIp, message), ZallenixLib.LogLevelEnum.Debug, "")
        RefreshInfoTable()
    End Sub

End Class
