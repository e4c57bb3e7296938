' Starts and stops remote sessions to controllers over TCP/IP or a COM port, and runs tree
' commands (ping, software version read, software update) on the station nodes of TreeAuswahl.
' Each started session is an mPro in m_mProController and, when CloseClientOnStop is set, a
' ucStation tile. Each running update is a SwUpdateClass in m_SwUpdate with a ucSwUpdate tile, and
' RefreshOnlineStatus stacks both kinds of tile into pnlOnlineÜbersicht. The constructor creates
' the lists and locks before InitializeComponent, and Load restores translation, tree and layout.
' FormClosing refuses to close while an update runs, then saves toolbar, tree and window layout,
' and every message goes through Log to the status bar, the log book and the event list.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars
Imports ZALLENIX.ZallenixLib
Imports System.IO
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports System.ServiceProcess

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Replaced by a new mPro on every Ping call, so it only holds the controller of the most
    ''' recent ping; started sessions are kept in m_mProController instead.
    ''' </summary>
    Private WithEvents m_Controller As mPro

    Private m_Log As ZallenixLib.LogBuch
    ''' <summary>
    ''' One mPro per remote session started from this form. StartRemoteTCP and StartRemoteSerial
    ''' search it by host name before adding, StopRemote removes one entry by client process id, and
    ''' StopRemoteAll empties it.
    ''' </summary>
    Private m_mProController As List(Of mPro)
    ''' <summary>
    ''' Tiles of running sessions. A tile is added only when CloseClientOnStop is set, and it is
    ''' tied to its controller through ProcessId, which StopRemote matches against ClientProcessID.
    ''' </summary>
    Private m_mProOnlineList As List(Of ucStation)
    ''' <summary>
    ''' Tiles of running software updates; in pnlOnlineÜbersicht they are always stacked after the
    ''' session tiles.
    ''' </summary>
    Private m_mProUpdateList As List(Of ucSwUpdate)
    ''' <summary>
    ''' Started updates, grown by one element under m_SyncLockSwUpdate for each update that EditTree
    ''' starts; StopUpdate scans it by host address. It stays Nothing until the first update starts.
    ''' </summary>
    Private m_SwUpdate() As SwUpdateClass
    Private WithEvents m_NotifyIcon As NotifyIcon
    ''' <summary>
    ''' True while no update runs. EditTree clears it under m_SyncLockboUpdatesFinished when an
    ''' update starts, and FormClosing cancels the close while it is False.
    ''' </summary>
    Private m_boUpdatesFinished As Boolean
    ''' <summary>
    ''' Aborted in FormClosing when it has been assigned.
    ''' </summary>
    Private m_SwInfoUpdateThread As Threading.Thread
    ''' <summary>
    ''' Status of the parameter backup service as last read by ActivatemProParaBackupFunction or
    ''' DeactivatemProParaBackupFunction.
    ''' </summary>
    Private m_BackupServiceState As ServiceProcess.ServiceControllerStatus
    Private m_boTreeUpdateThreadStop As Boolean
    Private m_ZallenixTranslate As ZallenixTranslate
    Private m_StartCulture As System.Globalization.CultureInfo

    ''' <summary>
    ''' SaveFormStatus stores the three splitter distances under the keys EventList
    ''' (SplitContainer1), StationTree (SplitContainer2) and OnlineOverview (scOpc_Online), and
    ''' LoadFormStatus restores them.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents EventList As ZALLENIX.EventList.ucEventList
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Enabled and started again by LogStatusBarMsg for every status message.
    ''' </summary>
    Friend WithEvents tmrStatusBar As System.Windows.Forms.Timer
    Friend WithEvents scOpc_Online As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Holds the session and update tiles, stacked 33 pixels apart starting at y = 10.
    ''' </summary>
    Friend WithEvents pnlOnlineÜbersicht As System.Windows.Forms.Panel
    Private WithEvents ToolbarsManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Private WithEvents TreeAuswahl As Infragistics.Win.UltraWinTree.UltraTree
    ''' <summary>
    ''' Shown and hidden together with the Excel_Export tool by CheckFunctionActivated.
    ''' </summary>
    Private WithEvents lblSoftwareversion As Infragistics.Win.Misc.UltraLabel
    ''' <summary>
    ''' Visible only when LoadTreeConfig finds SwInfoRefreshTime above zero.
    ''' </summary>
    Friend WithEvents TreeStatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar

#Region "Private Functions"

    ''' <summary>
    ''' Refuses to close while an update runs, and does so before anything is stopped or saved, so a
    ''' cancelled close leaves all state untouched. Otherwise it aborts the info thread, sets
    ''' m_boTreeUpdateThreadStop and optionally ends all remote sessions. It then writes the toolbar
    ''' layout, the tree and the window layout to the per-user data folder and removes the tray
    ''' icon.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not m_boUpdatesFinished Then
            MsgBox(m_ZallenixTranslate.TranslateText("UpdateStillInProgress"), MsgBoxStyle.Exclamation)
            e.Cancel = True
            Return
        End If

        If Not IsNothing(m_SwInfoUpdateThread) Then
            m_SwInfoUpdateThread.Abort()
        End If
        m_boTreeUpdateThreadStop = True

        If My.Settings.CloseClientOnStop Then StopRemoteAll()

        Dim DirInfo As New IO.DirectoryInfo(ZallenixLib.Allgemein.AppDataPathCurrentUser())
        ' The folder must exist before the toolbar layout file is written into it.
        If Not DirInfo.Exists Then DirInfo.Create()
        ' Save Toolbarmanager file
        Dim fnToolbarMnFile As String = ZallenixLib.Allgemein.AppDataPathCurrentUser() & "\mProRemoteToolbarProf.xml"
        ' The toolbar layout is saved only when the language is still the one in force at start.
        ' After a language change the saved file is deleted instead, so no layout saved under the
        ' old language remains for the next start.
        If m_StartCulture.IetfLanguageTag = m_ZallenixTranslate.GetCultureInfo.IetfLanguageTag Then
            ToolbarsManager.SaveAsXml(fnToolbarMnFile, True)
        Else
            Dim fnToolbarMnFileInfo As New IO.FileInfo(fnToolbarMnFile)
            If fnToolbarMnFileInfo.Exists Then fnToolbarMnFileInfo.Delete()
        End If

        ' Speichern des Bäumchens
        Dim TreeViewFile As New clSaveLoadTreeView
        TreeViewFile.SaveMProTreeView(TreeAuswahl)

        SaveFormStatus()
        If My.Settings.DeleteXiBaseCache Then DeleteXiBase9Cache()
        ' Disposing the NotifyIcon removes it from the notification area when the form closes.
        If m_NotifyIcon IsNot Nothing Then
            If m_NotifyIcon.Icon IsNot Nothing Then
                m_NotifyIcon.Dispose()
            End If
        End If

        m_Log.Log(m_ZallenixTranslate.TranslateText("frmClose"), ZallenixLib.LogLevelEnum.Info)
    End Sub


    ''' <summary>
    ''' Each tool is visible only when its own setting is on and SwInfoRefreshTime is not 0. For
    ''' example, SwUpdate = True with SwInfoRefreshTime = 0 still hides SwUpdate_Tree.
    ''' </summary>
    Private Sub CheckFunctionActivated()
        ' SwInfo Service ab und anschalten 
        Dim Tool As ToolBase = Me.ToolbarsManager.Tools("SwUpdate_Tree")
        If (Not My.Settings.SwUpdate) Or My.Settings.SwInfoRefreshTime = 0 Then
            Tool.SharedProps.Visible = False
        Else
            Tool.SharedProps.Visible = True
        End If
        Tool = Me.ToolbarsManager.Tools("Excel_Export")
        If (Not My.Settings.ExcelExport) Or My.Settings.SwInfoRefreshTime = 0 Then
            Tool.SharedProps.Visible = False
            Me.lblSoftwareversion.Visible = False
        Else
            Tool.SharedProps.Visible = True
            Me.lblSoftwareversion.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Starts the parameter backup service when it is stopped, records its status, and shows the
    ''' Parameter_Backup_mn tool only when AutoBackup is set. A missing service
    ''' (InvalidOperationException) or a platform without services is logged, and the tool
    ''' visibility is still applied. Any other exception is rethrown to the outer handler, which
    ''' logs it through Log and skips the visibility step.
    ''' </summary>
    Private Sub ActivatemProParaBackupFunction()
        Dim Tool As ToolBase
        Try
            Dim sc As New ServiceController("ZALLENIX Parameter Backup Service")

            Tool = Me.ToolbarsManager.Tools("Parameter_Backup_mn")
            Try
                If Not IsNothing(sc.Status) Then
                    ' Update Backup Service when necessary
                    If sc.Status = ServiceControllerStatus.Stopped Then
                        m_Log.Log("ZALLENIX Parameter Backup Service is not started! Trying to start ZALLENIX Parameter Backup Service...", LogLevelEnum.Warnung)
                        sc.Start()
                        ' The TimeSpan counts 100 ns ticks: 5 * 10 ^ 6 = 5,000,000 ticks, so the
                        ' wait is half a second. WaitForStatus throws
                        ' System.ServiceProcess.TimeoutException when that passes; a service still
                        ' starting then is reported below and the toolbar visibility still applied.
                        Try
                            sc.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(5 * 10 ^ 6))
                        Catch ex As System.ServiceProcess.TimeoutException
                        End Try
                        sc.Refresh()
                        If sc.Status = ServiceControllerStatus.Running Then
                            m_Log.Log("ZALLENIX Parameter Backup Service started!", LogLevelEnum.Warnung)
                        Else
                            m_Log.Log("ZALLENIX Parameter Backup Service can't be started! Start Timeout.", LogLevelEnum.Warnung)
                        End If
                    End If
                End If

                ' Read after a possible start, so the stored value is the status after the start
                ' attempt.
                m_BackupServiceState = sc.Status
                ' Mono has no service manager: its ServiceController throws NotImplementedException
                ' where Windows reports a missing service with InvalidOperationException.
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is NotImplementedException
                m_Log.Log(ex.Message, LogLevelEnum.Fehler)
            Catch ex As Exception
                Throw
            End Try
            'check function activated
            If Not My.Settings.AutoBackup Then
                Tool.SharedProps.Visible = False
            Else
                Tool.SharedProps.Visible = True
            End If
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Fehler)
        End Try

    End Sub

    ''' <summary>
    ''' Stops the service when it is running and records its status; the toolbar tool is left as it
    ''' is. Here a timeout of WaitForStatus is not caught. Like every exception other than
    ''' InvalidOperationException, it leaves through the last Catch to the caller; only
    ''' InvalidOperationException is logged as a warning.
    ''' </summary>
    Private Sub DeactivatemProParaBackupFunction()
        Dim Tool As ToolBase
        Dim sc As New ServiceController("ZALLENIX Parameter Backup Service")
        Try
            Tool = Me.ToolbarsManager.Tools("Parameter_Backup_mn")

            If Not IsNothing(sc.Status) Then
                ' Update Backup Service when necessary
                If sc.Status = ServiceControllerStatus.Running Then
                    m_Log.Log("ZALLENIX Parameter Backup Service is running! Trying to stop ZALLENIX Parameter Backup Service.", LogLevelEnum.Warnung)
                    sc.Stop()
                    sc.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(5 * 10 ^ 6))
                    sc.Refresh()
                    If sc.Status = ServiceControllerStatus.Stopped Then
                        m_Log.Log("ZALLENIX Parameter Backup Service stopped!", LogLevelEnum.Warnung)
                    Else
                        m_Log.Log("ZALLENIX Parameter Backup Service can't be stopped!", LogLevelEnum.Warnung)
                    End If
                End If
            End If

            m_BackupServiceState = sc.Status
        Catch ex As InvalidOperationException
            m_Log.Log(ex, LogLevelEnum.Warnung)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sends one message to three places in a fixed order: status bar, log book, event list.
    ''' </summary>
    Private Sub Log(ByVal msg As String, ByVal ll As LogLevelEnum)
        LogStatusBarMsg(msg)
        m_Log.Log(msg, ll)
        EventList.addEvent(msg, ll)
    End Sub

    ''' <summary>
    ''' Can be reached from worker threads (EditTree runs as a thread start), so the panel text is
    ''' set through Invoke when needed. The text is the current date and time in the UI thread's
    ''' culture, then a space and the message.
    ''' </summary>
    Private Sub LogStatusBarMsg(ByVal msg As String)
        Try
            If Not IsNothing(StatusBar) Then
                ' Prüfen ob Anzeige schon aufgeräumt wurde
                If Me.InvokeRequired Then
                    Me.Invoke(Sub() StatusBar.Panels.Item(0).Text = String.Concat(Date.Now, " ", msg))
                Else
                    StatusBar.Panels.Item(0).Text = String.Concat(Date.Now, " ", msg)
                End If
                If Not IsNothing(tmrStatusBar) Then
                    tmrStatusBar.Enabled = True
                    tmrStatusBar.Start()
                End If
            End If
        Catch ex As Exception
            ' Only to the log book: Log would come back here and throw again.
            m_Log.Log(ex.ToString, LogLevelEnum.Fehler)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the result of PingController for Host, or False when anything throws. With
    ''' ShowInEventLog off, only an exception is written, and only to the log book. With it on, the
    ''' start is logged through Log, a successful reply appears only on the status bar, and an
    ''' exception goes through Log as well.
    ''' </summary>
    Private Function Ping(ByVal Host As String, ByVal ShowInEventLog As Boolean) As Boolean
        Dim boResult As Boolean = False
        Try
            If ShowInEventLog Then Log(String.Format(m_ZallenixTranslate.TranslateText("PingStart"), Host), LogLevelEnum.Info)
            m_Controller = New mPro(m_Log)
            m_Controller.HostName = Host
            boResult = m_Controller.PingController(ShowInEventLog)
            If boResult And ShowInEventLog Then
                LogStatusBarMsg(String.Format(m_ZallenixTranslate.TranslateText("PingIo"), Host))
            End If
        Catch ex As Exception
            If ShowInEventLog Then Log(ex.Message, LogLevelEnum.Fehler)
            m_Log.Log(ex.ToString, LogLevelEnum.Fehler)
        End Try
        Return boResult
    End Function

    ''' <summary>
    ''' Aborts every update whose host address equals HostAddress, so several updates to one host
    ''' all stop. The scan starts at -1 and ends when indx reaches the last index: with three
    ''' updates it visits 0, 1 and 2, and with an empty array Count - 1 is -1, so the body never
    ''' runs. No value is assigned, so it returns False; errors are logged and shown in a message
    ''' box.
    ''' </summary>
    Private Function StopUpdate(ByVal HostAddress As Object) As Boolean
        Dim indx As Integer = -1
        Try
            If Not IsNothing(m_SwUpdate) Then
                Do Until indx = m_SwUpdate.Count - 1
                    indx += 1
                    If m_SwUpdate(indx).GetSetHostAddress = HostAddress Then
                        m_SwUpdate(indx).Abort()
                    End If
                Loop
            End If
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Fehler)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Starts a TCP/IP session to HostName and returns True only when a new or restarted client
    ''' came up. If a session to the same host exists, the user is asked: Yes starts a second,
    ''' separate session. No restarts the existing one when its process has exited, or else only
    ''' logs that it is connected. An empty HostName never matches an existing session.
    ''' </summary>
    Private Function StartRemoteTCP(ByVal Name As String, ByVal HostName As String) As Boolean
        Dim controller As mPro = Nothing
        Dim result As Boolean = False
        Dim sResultTxt As String = String.Empty
        Dim bFoundRunningClients As Boolean = False

        ' A non-zero Count converts to True, so the search is skipped for an empty list.
        If m_mProController.Count Then
            ' The loop writes into the outer controller variable, so after Exit For it still holds
            ' the matching session used below. Without a match it ends on the last entry, which is
            ' not used because bFoundRunningClients stays False.
            For Each controller In m_mProController
                If Not HostName = String.Empty Then
                    If controller.HostName = HostName Then
                        bFoundRunningClients = True
                        Exit For
                    End If
                End If
            Next
        End If

        If bFoundRunningClients Then
            Dim sMsgTxt As String
            sMsgTxt = String.Format(m_ZallenixTranslate.TranslateText("RemoteConnected"), HostName)
            sMsgTxt &= Environment.NewLine & m_ZallenixTranslate.TranslateText("SindSieSicher")
            If MsgBox(sMsgTxt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                bFoundRunningClients = False
            End If
        End If

        If bFoundRunningClients Then
            ' Grafik anpassen, laufend
            If controller.ProcessExited Then
                Log(String.Format(m_ZallenixTranslate.TranslateText("RemoteRestart"), HostName), LogLevelEnum.Info)
                result = controller.StartRemoteTCPIP
            Else
                Log(String.Format(m_ZallenixTranslate.TranslateText("RemoteConnected"), HostName), LogLevelEnum.Info)
            End If
        Else
            ' Count before Add is the index the new controller gets; with two sessions already
            ' running it is 2.
            Dim NewIndex As Integer = m_mProController.Count
            m_mProController.Add(New mPro(m_Log))
            ' The handler is attached before the start, so messages raised while starting already
            ' reach Controller_LogMeldung.
            AddHandler m_mProController(NewIndex).LogMeldung, AddressOf Controller_LogMeldung
            If Not HostName = String.Empty Then
                m_mProController(NewIndex).HostName = HostName
                sResultTxt &= "Host = " & HostName & " "
            End If
            Log(String.Format(m_ZallenixTranslate.TranslateText("StartRemote"), sResultTxt), LogLevelEnum.Info)
            ' With OpcOn the user name and rights are handed to the controller before the client
            ' starts.
            If My.Settings.OpcOn Then m_mProController(NewIndex).SetUserRights(GetUserName(), GetUserRight("", ""))
            result = m_mProController(NewIndex).StartRemoteTCPIP()
            If result Then
                If My.Settings.CloseClientOnStop Then
                    Dim mProStation As New ucStation(Name, HostName)
                    mProStation.ProcessId = m_mProController(NewIndex).ClientProcessID
                    ' The tile goes below every tile already counted: with two session tiles and
                    ' one update tile it is placed at y = 3 * 33 + 10 = 109.
                    mProStation.Location = New Point(20, (m_mProOnlineList.Count + m_mProUpdateList.Count) * 33 + 10)
                    pnlOnlineÜbersicht.Controls.Add(mProStation)
                    ' The tile's StopRemote event is handled by StopRemote, which finds the
                    ' session by client process id.
                    AddHandler mProStation.StopRemote, AddressOf StopRemote
                    m_mProOnlineList.Add(mProStation)
                End If
            Else
                Log(String.Format(m_ZallenixTranslate.TranslateText("StartRemoteNoConnection"), HostName), LogLevelEnum.Warnung)
                ' NewIndex is still the index of the controller added above, because nothing else
                ' adds to the list in between; a failed start leaves no entry behind.
                m_mProController.RemoveAt(NewIndex)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Serial counterpart of StartRemoteTCP, using the name COM followed by the port number (port 3
    ''' gives COM3). A port of 0 or below is rejected with the IpNio message. An existing session
    ''' under that name is restarted when its process has exited; otherwise the user is only told it
    ''' is connected, without the choice of a second session.
    ''' </summary>
    Private Function StartRemoteSerial(ByVal Port As Short) As Boolean
        Dim controller As mPro = Nothing
        Dim boResult As Boolean = False
        Dim sResultTxt As String = "COM" & Port
        Dim isStarted As Boolean = False

        If Port > 0 Then
            If m_mProController.Count Then
                For Each controller In m_mProController
                    If controller.HostName = "COM" & Port Then
                        isStarted = True
                        Exit For
                    End If
                Next
            End If

            If isStarted Then
                ' Grafik anpassen, laufend
                If controller.ProcessExited Then
                    Log(String.Format(m_ZallenixTranslate.TranslateText("RemoteRestart"), sResultTxt), LogLevelEnum.Info)
                    boResult = controller.StartRemoteSeriell
                Else
                    Log(String.Format(m_ZallenixTranslate.TranslateText("RemoteConnected"), sResultTxt), LogLevelEnum.Info)
                    MsgBox(String.Format(m_ZallenixTranslate.TranslateText("RemoteConnected"), sResultTxt))
                End If
            Else
                Log(String.Format(m_ZallenixTranslate.TranslateText("StartRemote"), sResultTxt), LogLevelEnum.Info)
                Dim NewIndex As Integer = m_mProController.Count
                m_mProController.Add(New mPro(m_Log))
                AddHandler m_mProController(NewIndex).LogMeldung, AddressOf Controller_LogMeldung
                m_mProController(NewIndex).ComPortNo = Port
                If My.Settings.OpcOn Then m_mProController(NewIndex).SetUserRights(GetUserName(), GetUserRight("", ""))
                boResult = m_mProController(NewIndex).StartRemoteSeriell()
                If boResult Then
                    If My.Settings.CloseClientOnStop Then
                        Dim mProStation As New ucStation("Serial", "COM" & Port)
                        mProStation.ProcessId = m_mProController(NewIndex).ClientProcessID
                        mProStation.Location = New Point(20, (m_mProOnlineList.Count + m_mProUpdateList.Count) * 33 + 10)
                        pnlOnlineÜbersicht.Controls.Add(mProStation)
                        AddHandler mProStation.StopRemote, AddressOf StopRemote
                        m_mProOnlineList.Add(mProStation)
                    End If
                Else
                    Log(String.Format(m_ZallenixTranslate.TranslateText("StartRemoteNoConnection"), sResultTxt), LogLevelEnum.Warnung)
                    m_mProController.RemoveAt(NewIndex)
                End If
            End If
        Else
            Log(String.Format(m_ZallenixTranslate.TranslateText("IpNio"), sResultTxt), LogLevelEnum.Warnung)
            MsgBox(String.Format(m_ZallenixTranslate.TranslateText("IpNio"), sResultTxt))
        End If
        Return boResult
    End Function
    ''' <summary>
    ''' stop a remoteClient instance
    ''' </summary>
    ''' <param name="PocessId"></param>
    ''' <returns></returns>
    Private Function StopRemote(ByVal PocessId As Object) As Boolean
        Dim boResult As Boolean
        If m_mProController.Count Then
            For Each ctrl As mPro In m_mProController
                If ctrl.ClientProcessID = PocessId Then
                    ctrl.StopRemote()
                    ' Removing from the list being enumerated works here only because Exit For
                    ' follows before the enumerator moves on; another pass would throw
                    ' InvalidOperationException. The inner loop over the tiles relies on the same
                    ' exit.
                    m_mProController.Remove(ctrl)
                    Log(String.Format(m_ZallenixTranslate.TranslateText("StopRemote"), ctrl.HostName), LogLevelEnum.Info)
                    'Grafik anpassen, beendet
                    For Each Station As ucStation In m_mProOnlineList
                        If Station.ProcessId = PocessId Then
                            m_mProOnlineList.Remove(Station)
                            RefreshOnlineStatus()
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
        End If
        Return boResult
    End Function

    ''' <summary>
    ''' stops all remoteClients
    ''' </summary>
    Private Sub StopRemoteAll()
        ' Stops only sessions whose client process is still running, then empties both lists.
        ' RefreshOnlineStatus then leaves just the update tiles in the panel.
        For Each ctrl As mPro In m_mProController
            If ctrl.ProcessExited = False Then
                ctrl.StopRemote()
            End If
        Next
        m_mProOnlineList.Clear()
        m_mProController.Clear()
        RefreshOnlineStatus()
    End Sub

    ''' <summary>
    ''' Clears the panel and adds the session tiles and then the update tiles again. Each tile is
    ''' placed from the number of controls already added: 0 gives y = 10, 1 gives 43, 2 gives 76.
    ''' This closes the gaps left by removed tiles.
    ''' </summary>
    Private Sub RefreshOnlineStatus()
        'Grafik anpassen, beendet
        pnlOnlineÜbersicht.Controls.Clear()
        For i As Integer = 0 To m_mProOnlineList.Count - 1
            If Not m_mProOnlineList.Count = 0 Then
                m_mProOnlineList(i).Location = New Point(20, pnlOnlineÜbersicht.Controls.Count * 33 + 10)
                pnlOnlineÜbersicht.Controls.Add(m_mProOnlineList(i))
            End If
        Next
        For i As Integer = 0 To m_mProUpdateList.Count - 1
            If Not m_mProUpdateList.Count = 0 Then
                m_mProUpdateList.Item(i).Location = New Point(20, pnlOnlineÜbersicht.Controls.Count * 33 + 10)
                pnlOnlineÜbersicht.Controls.Add(m_mProUpdateList(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same layout as RefreshOnlineStatus: session tiles first, then update tiles, 33 pixels apart.
    ''' </summary>
    Private Sub RefreshSwUpdateStatus()
        'Grafik anpassen, beendet
        pnlOnlineÜbersicht.Controls.Clear()
        For i As Integer = 0 To m_mProOnlineList.Count - 1
            If Not m_mProOnlineList.Count = 0 Then
                m_mProOnlineList(i).Location = New Point(20, pnlOnlineÜbersicht.Controls.Count * 33 + 10)
                pnlOnlineÜbersicht.Controls.Add(m_mProOnlineList(i))
            End If
        Next
        For i As Integer = 0 To m_mProUpdateList.Count - 1
            If Not m_mProUpdateList.Count = 0 Then
                m_mProUpdateList.Item(i).Location = New Point(20, pnlOnlineÜbersicht.Controls.Count * 33 + 10)
                pnlOnlineÜbersicht.Controls.Add(m_mProUpdateList(i))
            End If
        Next
    End Sub

    Private Function IpAddressValid(ByVal IP As String) As Boolean
        Dim sRgx As String = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        Dim Rgx As New Regex(sRgx)
        Return Rgx.Match(IP).Success
    End Function

    Private Sub SaveFormStatus()
        Try
            ' Size and position are stored as width;height and x;y, the form LoadFormStatus splits
            ' on the semicolon.
            My.Settings.WindowState = WindowState
            My.Settings.WindowSize = Size.Width & ";" & Size.Height
            My.Settings.WindowPos = Location.X & ";" & Location.Y
            Dim TreeViewFile As New clSaveLoadTreeView
            TreeViewFile.SaveSizeInfo("EventList", SplitContainer1.SplitterDistance)
            TreeViewFile.SaveSizeInfo("StationTree", SplitContainer2.SplitterDistance)
            TreeViewFile.SaveSizeInfo("OnlineOverview", scOpc_Online.SplitterDistance)
            TreeViewFile.SaveXmlFile()
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Fehler)
        End Try
    End Sub

    ''' <summary>
    ''' Restores size and position only for the normal window state. A coordinate is reset to 0 when
    ''' it lies left of or above the virtual screen, or within 200 pixels of its right or bottom
    ''' edge. On a 1920-pixel-wide screen starting at X = 0, X = 1800 is past 1720 and becomes 0. A
    ''' malformed stored value throws in CInt or at the index and is logged, and the splitter
    ''' distances are then not restored.
    ''' </summary>
    Private Sub LoadFormStatus()
        Dim ScreenSize As Rectangle = SystemInformation.VirtualScreen
        Dim PosX As Integer = 0
        Dim PosY As Integer = 0
        Dim Width As Integer = 0
        Dim Heigth As Integer = 0
        Try
            WindowState = My.Settings.WindowState
            If WindowState = FormWindowState.Normal Then
                Dim sizes As String = My.Settings.WindowSize
                Dim sWidthHeigth() As String = sizes.Split(";"c)
                Width = CInt(sWidthHeigth(0))
                Heigth = CInt(sWidthHeigth(1))
                Dim positions As String = My.Settings.WindowPos
                Dim sposition() As String = positions.Split(";"c)
                PosX = CInt(sposition(0))
                PosY = CInt(sposition(1))
                If (ScreenSize.X > PosX) Or (((ScreenSize.Width + ScreenSize.X) - 200) < PosX) Then
                    PosX = 0
                End If
                If (ScreenSize.Y > PosY) Or (((ScreenSize.Height + ScreenSize.Y) - 200) < PosY) Then
                    PosY = 0
                End If
                Size = New Size(Width, Heigth)
                Location = New Point(PosX, PosY)
            End If

            Dim TreeViewFile As New clSaveLoadTreeView
            Dim splitterDistance As Integer = TreeViewFile.LoadSizeInfo("EventList")
            ' The EventList distance is applied only when above 0, the other two unless they are
            ' -1, so a stored 0 is applied to those two.
            If splitterDistance > 0 Then SplitContainer1.SplitterDistance = splitterDistance
            splitterDistance = TreeViewFile.LoadSizeInfo("StationTree")
            If Not splitterDistance = -1 Then SplitContainer2.SplitterDistance = splitterDistance
            splitterDistance = TreeViewFile.LoadSizeInfo("OnlineOverview")
            If Not splitterDistance = -1 Then scOpc_Online.SplitterDistance = splitterDistance
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Fehler)
        End Try
    End Sub

    ''' <summary>
    ''' configuration and loading of the statusbar informations 
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="formatOK"></param>
    Private Sub LoadTreeConfig(ByVal FileName As String, ByRef formatOK As Boolean)
        ' The file is first loaded into a throwaway tree to check it, and TreeAuswahl is loaded
        ' only when the first top node there has no cells. A missing file changes nothing and
        ' leaves formatOK False.
        Dim tmpTree As New UltraTree()
        Dim templateFile As FileInfo = New FileInfo(FileName)
        formatOK = False

        If templateFile.Exists Then
            Try
                tmpTree.LoadFromXml(FileName)
                'testing if the config file is a mProConfig with Client LinkData info,  
                If tmpTree.Nodes.Count > 0 AndAlso tmpTree.Nodes(0).Cells.Count > 0 Then
                    MsgBox(m_ZallenixTranslate.TranslateText("TreeLoadBadFormat"), MsgBoxStyle.Exclamation)
                    formatOK = False
                Else
                    formatOK = True
                End If

                If formatOK Then
                    TreeAuswahl.LoadFromXml(FileName)
                    'Treeview Configuration depends of statusbar refresh time
                    If My.Settings.SwInfoRefreshTime > 0 Then
                        TreeStatusBar.Visible = True
                        TreeAuswahl.Dock = DockStyle.Fill

                        'set the column informations 
                        Dim ColumnSet As New UltraTreeColumnSet
                        ' Eleven columns; their keys double as the translation keys for the header
                        ' texts set in the loop below.
                        ColumnSet.Columns.Add("sIconBennung")
                        ColumnSet.Columns.Add("iIdx")
                        ColumnSet.Columns.Add("sControllerName")
                        ColumnSet.Columns.Add("sIpAddress")
                        ColumnSet.Columns.Add("sControllerSoftwareInfo")
                        ColumnSet.Columns.Add("sControllerSysdiskVersion")
                        ColumnSet.Columns.Add("sControllerSeriellNumber")
                        ColumnSet.Columns.Add("sControllerSapNumber")
                        ColumnSet.Columns.Add("sControllerMppccVersion")
                        ColumnSet.Columns.Add("dInfoDate")
                        ColumnSet.Columns.Add("dtControllerParaBackupInfo")
                        ColumnSet.AllowSorting = DefaultableBoolean.False

                        For Each uctCol As UltraTreeNodeColumn In ColumnSet.Columns
                            uctCol.Text = m_ZallenixTranslate.TranslateText(uctCol.Key)
                        Next

                        TreeAuswahl.ColumnSettings.RootColumnSet = ColumnSet
                        ColumnSet.Columns("sIconBennung").CanShowExpansionIndicator = DefaultableBoolean.True

                        'TreeView ViewDefinition
                        TreeAuswahl.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.OutlookExpress

                        'Loop through all items and copy all columns nodeinfos into LoadTreeView
                        'Only Macro and all subnodes
                        For i As Integer = 0 To TreeAuswahl.Nodes.Count - 1
                            ' Both trees come from the same file, so the top-level counts normally
                            ' agree. If they differ, the loaded tree is cleared instead of copied
                            ' node by node; the loop bound was fixed at the start, so later passes
                            ' only find the counts unequal again.
                            If TreeAuswahl.Nodes.Count = tmpTree.Nodes.Count Then
                                If TreeAuswahl.Nodes(i).Cells.Count Then
                                    CopyNodesViewStyle(TreeAuswahl.Nodes(i), tmpTree.Nodes(i), i.ToString, ColumnSet)
                                End If
                            Else
                                TreeAuswahl.Nodes.Clear()
                            End If
                        Next

                        'Reload the Toplanguage text into the loaded tree (Translation)
                        Dim TreeViewFile As New clSaveLoadTreeView
                        TreeViewFile.LoadMProTreeView(TreeAuswahl)
                    Else
                        TreeStatusBar.Visible = False
                    End If

                    TreeAuswahl.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Automatic
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical)
                m_Log.Log(ex.ToString, LogLevelEnum.Fehler)
            End Try
        End If
    End Sub

#End Region

#Region "Start"

    Public Sub New()
        ' All lists, arrays and lock objects are created before InitializeComponent, and
        ' m_boUpdatesFinished starts True so a form with no update can close. The thread cultures
        ' are set from the translator, so dates in status messages follow the chosen language.
        m_Log = New LogBuch
        m_ZallenixTranslate = New ZallenixTranslate(m_Log, "ZALLENIX.mProRemote.Strings", My.Settings.CultureInfo, My.Application.Info.Version.ToString)
        ' The start-up language, compared on closing with the one then in force.
        m_StartCulture = m_ZallenixTranslate.GetCultureInfo
        Threading.Thread.CurrentThread.CurrentUICulture = m_StartCulture
        Threading.Thread.CurrentThread.CurrentCulture = m_StartCulture
        m_mProController = New List(Of mPro)
        m_mProOnlineList = New List(Of ucStation)
        m_mProUpdateList = New List(Of ucSwUpdate)
        m_ActiveUpdatedStationsNodes = New UltraTreeNode() {}
        m_OpcInfo = New ucOpcInfo() {}
        m_SyncLockLastRunEndTime = New Object
        m_SyncLockSwUpdate = New Object
        m_SyncLockboUpdatesFinished = New Object
        m_boUpdatesFinished = True
        m_LicenseManager = New CssLicensing.MimevexLicenseManager

        InitializeComponent()

        m_gbColor = gbStationsÜbersicht.Appearance.BackColor
        ' The tray icon is built after InitializeComponent because it copies the form's Icon and
        ' Text. It belongs to components, so it is disposed with the form.
        m_NotifyIcon = New NotifyIcon(components)
        m_NotifyIcon.Icon = Icon
        m_NotifyIcon.Text = Text
        m_NotifyIcon.ContextMenuStrip = New ContextMenuStrip(components)
        m_NotifyIcon.ContextMenuStrip.Items.Add(m_ZallenixTranslate.TranslateText("Öffnen"), Nothing, AddressOf menuItemOpenOnClick)
        m_NotifyIcon.ContextMenuStrip.Items.Add(m_ZallenixTranslate.TranslateText("Beenden"), Nothing, AddressOf menuItemExitOnClick)
        m_NotifyIcon.Visible = True
    End Sub

    ''' <summary>
    ''' Runs the start-up steps in a fixed order: folders and per-user data, translation of form and
    ''' toolbar, tree and user settings, window layout, the backup service check and then the online
    ''' timer. ActivatemProParaBackupFunction logs its own errors, so a missing service does not
    ''' keep tmrStOnline from starting.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetDefaultFolders()
        CopyFromRemoteNetOrCreateAppDataPathForCurrentUser()
        SetEnvironmentVariables()
        CopyTreeAndUserSettingsFromNetwork()
        m_ZallenixTranslate.TranslateForm(Me)
        m_ZallenixTranslate.TranslateUltraWinToolbarManager(ToolbarsManager)
        ReadTreeAndUserSettings()
        LoadFormStatus()
        ActivatemProParaBackupFunction()
        tmrStOnline.Start()
        ' A connection file (*.atgr) given on the command line of the first start connects at once.
        LoadConnectionValues(String.Empty)
    End Sub

    Private Sub TreeAuswahl_AfterSelect(sender As Object, e As SelectEventArgs) Handles TreeAuswahl.AfterSelect
        UpdateStationInfo()
        UpdateStationContextMenueEnabled()
    End Sub

    Private Sub btnPing_Click(sender As Object, e As EventArgs) Handles btnPing.Click
        ' Both buttons run the same code as the toolbar by passing a synthetic click for the tool
        ' keys PingTree and RemoteTree to ToolbarsManager_ToolClick.
        ToolbarsManager_ToolClick(ToolbarsManager, New ToolClickEventArgs(ToolbarsManager.Tools("PingTree")))
    End Sub

    Private Sub btnRemote_Click(sender As Object, e As EventArgs) Handles btnRemote.Click
        ToolbarsManager_ToolClick(ToolbarsManager, New ToolClickEventArgs(ToolbarsManager.Tools("RemoteTree")))
    End Sub

#End Region

#Region "Tree commands, connection files and configuration files"

    ''' <summary>
    ''' Path of the log on the controller. ExportExceptionLog downloads it and, after a failed
    ''' download, names it in the error message.
    ''' </summary>
    Private Const ControllerExceptionLog As String = "/h0/LOG/exception.log"

    Private Delegate Sub AktualisiereDelegate()

    ''' <summary>
    ''' Values SetTreeStatus maps to the station images 8, 9, 10 and 4.
    ''' </summary>
    Enum TreeStatus
        Offline = 0
        Online = 1
        UpdateRunning = 2
        UpdateAvailable = 3
    End Enum

    ''' <summary>
    ''' Redraws the station tree after nodes were added from another thread.
    ''' </summary>
    Private Sub ShowData()
        TreeAuswahl.Refresh()
    End Sub

    Private Function AppName() As String
        Return My.Application.Info.ProductName
    End Function

    ''' <summary>
    ''' Runs a TreeCommands job on every station at or below a node. Params: top node, node,
    ''' TreeCommands, software package file, show in event log. Also runs as a thread start.
    ''' </summary>
    Private Sub EditTree(ByVal Params As Object)
        ' Args holds the five values of the summary at indexes 0 to 4; index 0 is not read here.
        Dim Args() As Object = CType(Params, Object())
        Dim Stations As New List(Of UltraTreeNode)
        Try
            ' The given node counts too when it is a station, so either a station or a folder node
            ' can be passed.
            CollectStations(CType(Args(1), UltraTreeNode), Stations)
            Select Case CType(Args(2), TreeCommands)
                Case TreeCommands.Ping
                    For Each Station As UltraTreeNode In Stations
                        ' A reply gives image 9 and a check, no reply gives image 10 and no check.
                        ' A later SwUpdate takes only checked stations, so after a ping exactly
                        ' the stations that replied are selected, unless the user changes the
                        ' checks.
                        Dim Result As Boolean = Ping(GetHost(Station), CBool(Args(4)))
                        ' Tree changes go through RunOnUiThread because EditTree may run on a
                        ' worker thread.
                        RunOnUiThread(Sub()
                                          ChangeTreeNodeImage(Station, ImageList.Images(If(Result, 9, 10)))
                                          Station.CheckedState = If(Result, CheckState.Checked, CheckState.Unchecked)
                                      End Sub)
                    Next
                Case TreeCommands.ReadSwVersion
                    For Each Station As UltraTreeNode In Stations
                        RefreshNodeInfo(New Object() {GetHost(Station), Station})
                    Next
                Case TreeCommands.SwUpdate
                    ' Only checked stations are updated. With none checked the user is told, and
                    ' nothing starts, not even the tile layout.
                    Stations.RemoveAll(Function(Station) Station.CheckedState <> CheckState.Checked)
                    If Stations.Count = 0 Then
                        MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""), MsgBoxStyle.Information)
                        Exit Select
                    End If
                    ' The semaphore is set up for the number of checked stations before any update
                    ' object receives m_semaphore.
                    SetSemaphore(Stations.Count)
                    For Each Station As UltraTreeNode In Stations
                        ' CellText gives an empty string for nodes without columns, so updates on
                        ' a tree loaded with SwInfoRefreshTime = 0 get empty version texts.
                        Dim Update As New SwUpdateClass(m_semaphore, mPro400User, mPro400Password, Station.Text, GetHost(Station), CStr(Args(3)),
                                                        CellText(Station, "sControllerSoftwareInfo"), CellText(Station, "sControllerMppccVersion"), m_ZallenixTranslate, m_Log)
                        AddHandler Update.OnNewUpdateState, AddressOf SwUpdate_StatusUpdate
                        AddHandler Update.OnError, AddressOf SwUpdate_Error
                        ' A declined or unsupported update starts no thread and gets no tile.
                        If Update.DoSWUpdate() Then
                            Dim Tile As New ucSwUpdate(Station.Text, GetHost(Station))
                            AddHandler Tile.StopUpdate, AddressOf StopUpdate
                            SyncLock m_SyncLockSwUpdate
                                ' ReDim m_SwUpdate(-1) makes an empty array so the grow step works
                                ' the first time: length 0 becomes 1 and the update goes to index
                                ' 0. Both arrays and the tile list grow together inside this one
                                ' locked block.
                                If IsNothing(m_SwUpdate) Then ReDim m_SwUpdate(-1)
                                ReDim Preserve m_SwUpdate(m_SwUpdate.Length)
                                m_SwUpdate(m_SwUpdate.Length - 1) = Update
                                ReDim Preserve m_ActiveUpdatedStationsNodes(m_ActiveUpdatedStationsNodes.Length)
                                m_ActiveUpdatedStationsNodes(m_ActiveUpdatedStationsNodes.Length - 1) = Station
                                m_mProUpdateList.Add(Tile)
                            End SyncLock
                            ' Cleared once at least one update has started; from then on
                            ' FormClosing refuses to close.
                            SyncLock m_SyncLockboUpdatesFinished
                                m_boUpdatesFinished = False
                            End SyncLock
                        End If
                    Next
                    ' The tiles are laid out once after all stations are handled, and the blink
                    ' timer runs while an update is unfinished.
                    RefreshSwUpdateStatus()
                    If Not m_boUpdatesFinished Then tmrYellowBlink.Start()
            End Select
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Error)
        End Try
    End Sub

    Private Sub CollectStations(ByVal Node As UltraTreeNode, ByVal Stations As List(Of UltraTreeNode))
        ' Pre-order walk: the node, then each child subtree. A node without a key gives Nothing
        ' from the ?. operator, which If treats as False. For example, a folder with stations A
        ' and B, where B has a child station C, yields A, B, C.
        If Node.Key?.StartsWith("STATION;") Then Stations.Add(Node)
        For Each Child As UltraTreeNode In Node.Nodes
            CollectStations(Child, Stations)
        Next
    End Sub

    ''' <summary>
    ''' Host of a station node, from the "Host:" part of its key "STATION;Host:...[;...]".
    ''' </summary>
    Private Function GetHost(ByVal Station As UltraTreeNode) As String
        For Each KeyPart As String In Station.Key.Split(";"c)
            If KeyPart.StartsWith("Host:") Then Return KeyPart.Substring(5)
        Next
        Return String.Empty
    End Function

    Private Function CellText(ByVal Station As UltraTreeNode, ByVal Column As String) As String
        ' Nodes of a tree without columns have no cells; they give an empty string instead of a
        ' cell lookup by column key.
        If Station.Cells.Count = 0 Then Return String.Empty
        Return CStr(Station.Cells(Column).Value)
    End Function

    Private Sub RunOnUiThread(ByVal Work As MethodInvoker)
        ' Invoke blocks until the work has run on the UI thread, so the caller goes on only after
        ' the tree was changed.
        If InvokeRequired Then
            Invoke(Work)
        Else
            Work()
        End If
    End Sub

    ''' <summary>
    ''' Writes a connection file (*.atgr, read by LoadConnectionValues) for the typed IP address,
    ''' the chosen COM port or the selected station, on the desktop or where the user chooses.
    ''' </summary>
    Private Sub CreateShortcut(ByVal OnDesktop As Boolean, ByVal Serial As Boolean, ByVal FromTree As Boolean)
        Dim StationName As String
        Dim Address As String
        ' The address comes from the tree labels, the COM port box or the IP box. Only the serial
        ' and IP inputs are checked, and a failed check only logs a warning and writes nothing.
        If FromTree Then
            StationName = lblName.Text
            Address = lblHostname.Text.Trim
        ElseIf Serial Then
            ' Tools(20) and Tools(3) are taken by position in the Tools collection, so they depend
            ' on the order of tools in the toolbar manager.
            Address = CType(ToolbarsManager.Tools(20), ComboBoxTool).Text.Trim
            ' For a port 3 the name becomes COM3 and the file COM3.atgr.
            StationName = "COM" & Address
            If Not IsNumeric(Address) Then
                Log(String.Format(m_ZallenixTranslate.TranslateText("PortNio", ""), Address), LogLevelEnum.Warning)
                Return
            End If
        Else
            Address = CType(ToolbarsManager.Tools(3), TextBoxTool).Text.Trim
            StationName = Address
            If Not IpAddressValid(Address) Then
                Log(String.Format(m_ZallenixTranslate.TranslateText("IpNio", ""), Address), LogLevelEnum.Warning)
                Return
            End If
        End If

        ' Without OnDesktop the dialog replaces this default path, and cancelling it writes
        ' nothing.
        Dim FileName As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), StationName & ".atgr")
        If Not OnDesktop Then
            Dim Dialog As New SaveFileDialog With {.Filter = "mProRemote (*.atgr)|*.atgr", .FileName = StationName & ".atgr"}
            If Dialog.ShowDialog <> DialogResult.OK Then Return
            FileName = Dialog.FileName
        End If
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        ' The file holds a Connection element with one Station element containing Name and either
        ' Com for serial or IP otherwise; Save overwrites an existing file.
        Dim Station As New XElement("Station", New XElement("Name", StationName), New XElement(If(Serial, "Com", "IP"), Address))
        Call New XDocument(New XElement("Connection", Station)).Save(FileName)
        Log(String.Format(m_ZallenixTranslate.TranslateText("ShortcutCreated", ""), FileName), LogLevelEnum.Info)
    End Sub

    ''' <summary>
    ''' Loads a station tree file into the tree. With AskForFile the user picks the file, which then
    ''' becomes the current tree; otherwise the current tree is loaded again.
    ''' </summary>
    Private Sub LoadConfig(ByVal AskForFile As Boolean)
        Dim CurrentTree As String = Allgemein.AppDataPathCurrentUser() & "\mProTree.xml"
        ' Without AskForFile, FormatOK is not looked at and the current tree file is only
        ' reloaded.
        Dim FileName As String = CurrentTree
        If AskForFile Then
            If OpenFileDialog.ShowDialog <> DialogResult.OK Then Return
            FileName = OpenFileDialog.FileName
        End If
        Dim FormatOK As Boolean
        LoadTreeConfig(FileName, FormatOK)
        ' A picked file is copied over the current one only after it loaded with the accepted
        ' format, so a rejected file never replaces it.
        If FormatOK AndAlso AskForFile Then
            File.Copy(FileName, CurrentTree, True)
            Log(String.Format(m_ZallenixTranslate.TranslateText("ConfigLoaded", ""), FileName), LogLevelEnum.allg)
        End If
    End Sub

    ''' <summary>
    ''' Reads a user-rights file the user picks; only a file with the nine levels replaces the
    ''' current rights (Benutzerrechte.xml), otherwise the current rights are read back.
    ''' </summary>
    Private Sub loadUserConfig()
        Dim CurrentRights As String = Allgemein.AppDataPathCurrentUser() & "\Benutzerrechte.xml"
        If OpenFileDialog.ShowDialog <> DialogResult.OK Then Return
        DsBenutzerRecht.Clear()
        ' A file that cannot be read is logged and cleared, so it fails the row-count check below
        ' like any incomplete file.
        Try
            DsBenutzerRecht.ReadXml(OpenFileDialog.FileName)
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
            DsBenutzerRecht.Clear()
        End Try
        If DsBenutzerRecht.Benutzerecht.Count = 9 Then
            DsBenutzerRecht.WriteXml(CurrentRights)
            Log(String.Format(m_ZallenixTranslate.TranslateText("UserConfigLoaded", ""), OpenFileDialog.FileName), LogLevelEnum.allg)
        Else
            DsBenutzerRecht.Clear()
            ' The current rights file, when present, is read back so the data set is not left
            ' empty after a rejected file.
            If File.Exists(CurrentRights) Then DsBenutzerRecht.ReadXml(CurrentRights)
            Log(String.Format(m_ZallenixTranslate.TranslateText("UserPrivsReadError", ""), OpenFileDialog.FileName), LogLevelEnum.Error)
            MsgBox(String.Format(m_ZallenixTranslate.TranslateText("UserPrivsReadError", ""), OpenFileDialog.FileName), MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Fetches the exception log of the selected station from the controller (SFTP or FTP) into a
    ''' file the user chooses.
    ''' </summary>
    Private Sub ExportExceptionLog()
        ' Expects a selected node, since SelectedNodes(0) is read first; cancelling the dialog
        ' returns before any connection is made.
        Dim Station As UltraTreeNode = TreeAuswahl.SelectedNodes(0)
        Dim Dialog As New SaveFileDialog With {.Filter = "Log (*.log)|*.log|All files (*.*)|*.*", .FileName = Station.Text & "_" & Path.GetFileName(ControllerExceptionLog)}
        If Dialog.ShowDialog <> DialogResult.OK Then Return

        Dim Transfer As New ZALLENIX.DravaRo.DravaRo(GetHost(Station), mPro400User, mPro400Password)
        ' Connect returns an empty string on success; any other text becomes the error message.
        Dim Message As String = Transfer.Connect()
        If Message = String.Empty Then
            ' DravaRo finds the local folder at the last "\", as in the program's own paths.
            Dim Result As Long = -1
            Try
                Result = Transfer.ZallenixFileDownload(ControllerExceptionLog, Dialog.FileName.Replace(Path.DirectorySeparatorChar, "\"c))
            Catch ex As Exception
                m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
            End Try
            ' The connection is closed after a successful and after a failed download alike.
            Transfer.Disconnect()
            ' Result stays -1 when the download throws, so only a non-negative value counts as
            ' success. Otherwise the controller path is reported as the error text, both in the
            ' log and in a message box.
            If Result >= 0 Then
                Log(String.Format(m_ZallenixTranslate.TranslateText("ExceptionLogSaved", ""), Station.Text, Dialog.FileName), LogLevelEnum.Info)
                Return
            End If
            Message = ControllerExceptionLog
        End If
        Log(String.Format(m_ZallenixTranslate.TranslateText("ExceptionLogError", ""), Station.Text, Message), LogLevelEnum.Error)
        MsgBox(String.Format(m_ZallenixTranslate.TranslateText("ExceptionLogError", ""), Station.Text, Message), MsgBoxStyle.Exclamation)
    End Sub

#End Region

End Class
