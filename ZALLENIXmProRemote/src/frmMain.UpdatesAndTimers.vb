' Holds the main window's background update logic: status callbacks from remote software installs,
' OPC value changes, several WinForms timers and a background loop that refreshes controller
' software info in the tree. Callbacks and the background loop can run off the UI thread, so each
' UI-touching method checks InvokeRequired and re-invokes itself through a matching delegate.
' Running installs are tracked in m_SwUpdate, m_mProUpdateList and m_ActiveUpdatedStationsNodes,
' which are shrunk together at the same index. tmrCheckSwUpdate polls those installs and ends the
' yellow blinking when none are left. TreeUpdateThread and the status bar button share
' m_LastRunEndTime under m_SyncLockLastRunEndTime to schedule refresh runs.
Imports System.IO
Imports System.Threading
Imports ZALLENIX.ZallenixLib
Imports ZALLENIX.ZallenixRemoteInstallLib
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Member variables"

    ''' <summary>
    ''' Lock object taken around every read and resize of m_SwUpdate in tmrCheckSwUpdate_Tick,
    ''' including when it is set to Nothing.
    ''' </summary>
    Private m_SyncLockSwUpdate As Object
    ''' <summary>
    ''' Lock object taken when tmrCheckSwUpdate_Tick sets m_boUpdatesFinished.
    ''' </summary>
    Private m_SyncLockboUpdatesFinished As Object
    ''' <summary>
    ''' Created by SetSemaphore with as many free slots as its size argument.
    ''' </summary>
    Private m_semaphore As Threading.Semaphore
    ''' <summary>
    ''' Blink phase for tmrYellowBlink_Tick; each tick flips it, so the tree symbol alternates
    ''' between the two update states.
    ''' </summary>
    Private m_boSwitchSymbolToYellow As Boolean
    Private m_SwInfoNodeUpdateThread As Thread

    ''' <summary>
    ''' Group box background that tmrPingColorReset_Tick restores once the highlight period ends.
    ''' </summary>
    Private m_gbColor As Color

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tmrYellowBlink As System.Windows.Forms.Timer
    Friend WithEvents UltraGridExcelExporter As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
#End Region

#Region "private RemoteInstall Methoden"

    ''' <summary>
    ''' Anhand des UpdateState den passenden Text für das gridUpdates raussuchen.
    ''' </summary>
    ''' <param name="UpdateState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUpdateInfoMessage(UpdateState As EnumRemoteUpdateState) As String
        ' Each known state uses its own enum name as the translation key under the
        ' "GetUpdateInfoMessage" context; any other value falls through to a single fallback key.
        Dim strRet As String = String.Empty
        Select Case UpdateState
            Case EnumRemoteUpdateState.WaitForStart
                strRet = m_ZallenixTranslate.TranslateText("WaitForStart", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.ConnectToController
                strRet = m_ZallenixTranslate.TranslateText("ConnectToController", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.CheckFreeSpaceForCptsw
                strRet = m_ZallenixTranslate.TranslateText("CheckFreeSpaceForCptsw", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.SendData
                strRet = m_ZallenixTranslate.TranslateText("SendData", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.CheckFreeSpaceForUnzip
                strRet = m_ZallenixTranslate.TranslateText("CheckFreeSpaceForUnzip", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.CreateBackup
                strRet = m_ZallenixTranslate.TranslateText("CreateBackup", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.CheckingSoftwarePackage
                strRet = m_ZallenixTranslate.TranslateText("CheckingSoftwarePackage", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.CheckingSoftwareVersion
                strRet = m_ZallenixTranslate.TranslateText("CheckingSoftwareVersion", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.GeneratingInstallReport
                strRet = m_ZallenixTranslate.TranslateText("GeneratingInstallReport", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.InstallPackage
                strRet = m_ZallenixTranslate.TranslateText("InstallPackage", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.VerifyingInstallationProcess
                strRet = m_ZallenixTranslate.TranslateText("VerifyingInstallationProcess", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.InstallCompleted
                strRet = m_ZallenixTranslate.TranslateText("InstallCompleted", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.Aborted
                strRet = m_ZallenixTranslate.TranslateText("Aborted", "GetUpdateInfoMessage")
            Case EnumRemoteUpdateState.ErrorOnSwUpdate
                strRet = m_ZallenixTranslate.TranslateText("ErrorOnSwUpdate", "GetUpdateInfoMessage")
            Case Else
                strRet = m_ZallenixTranslate.TranslateText("Not_defined_enumRemoteUpdateState", "GetUpdateInfoMessage")
        End Select
        Return strRet
    End Function

    ''' <summary>
    ''' Export ausgewählten Knoten incl. untergeordnete Knoten
    ''' </summary>
    ''' <param name="nodes"></param>
    ''' <param name="sFullFileName"></param>
    ''' <remarks></remarks>
    Private Sub ExportSelectedNodeToExcel(ByVal nodes As Infragistics.Win.UltraWinTree.SelectedNodesCollection, ByVal sFullFileName As String)
        ' The column names below match the cell keys read in AddNodeToDataSource, so the same
        ' strings link tree cells to table columns.
        Dim MyTable As New System.Data.DataTable("TreeTable")

        ' With no selected nodes the table is never bound, and the export below writes whatever
        ' UltraGrid1 is already showing.
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then

            MyTable.Columns.Add("sIconBennung")
            MyTable.Columns.Add("sIpAddress")
            MyTable.Columns.Add("sControllerSoftwareInfo")
            MyTable.Columns.Add("sControllerSysdiskVersion")
            MyTable.Columns.Add("sControllerSeriellNumber")
            MyTable.Columns.Add("dInfoDate")

            For Each Col As DataColumn In MyTable.Columns
                ' Only the captions are translated; the column names stay as they are, because
                ' AddNodeToDataSource looks cells up by those names.
                Col.Caption = m_ZallenixTranslate.TranslateText(Col.ColumnName, "")
            Next
            MyTable.Clear()

            For Each Node As Infragistics.Win.UltraWinTree.UltraTreeNode In nodes
                AddNodeToDataSource(Node, MyTable)
            Next

            Dim dv As New DataView(MyTable)
            ' The grid acts only as the carrier for the exporter; binding a DataView of the filled
            ' table is what the Excel export then writes out.
            UltraGrid1.DataSource = dv
        End If
        UltraGridExcelExporter.Export(UltraGrid1, sFullFileName)

    End Sub

    ''' <summary>
    ''' Füge Knoten zur Excel Ausgabe hinzu
    ''' </summary>
    ''' <param name="AktNode"></param>
    ''' <param name="table"></param>
    ''' <remarks></remarks>
    Private Sub AddNodeToDataSource(ByVal AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByRef table As DataTable)
        ' Six slots (indexes 0 to 5), in the same order as the columns added in
        ' ExportSelectedNodeToExcel.
        Dim row(5) As Object
        ' A node without cells adds no row, but its children are still visited by the loop below.
        If Not IsNothing(AktNode.Cells) AndAlso AktNode.Cells.Count <> 0 Then
            row(0) = AktNode.Cells("sIconBennung").Value
            row(1) = AktNode.Cells("sIpAddress").Value
            row(2) = AktNode.Cells("sControllerSoftwareInfo").Value
            row(3) = AktNode.Cells("sControllerSysdiskVersion").Value
            row(4) = AktNode.Cells("sControllerSeriellNumber").Value
            row(5) = AktNode.Cells("dInfoDate").Value

            table.Rows.Add(row)

        End If

        ' Depth-first recursion: each node's row comes before its children's rows. A selected node
        ' whose parent is also selected is therefore added twice.
        For Each Node As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
            AddNodeToDataSource(Node, table)
        Next

    End Sub

#Region "Update Software Controller"

    'delegate für SwUpdate_Error
    Private Delegate Sub dlgSwUpdate_Error(ByVal SwUpdateClass As SwUpdateClass, ByVal message As String)

    ''' <summary>
    ''' Ausgabe von Fehlermeldungen SwUpdate bei Erzeugung der Instanz RemoteInstallClass
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub SwUpdate_Error(SwUpdateClass As SwUpdateClass, ByVal message As String)
        ' Install callbacks can arrive on a worker thread; Invoke runs this same method again on
        ' the UI thread and waits for it, so the message box and log run only on the UI thread.
        If Me.InvokeRequired Then
            Dim args() As Object = New Object() {SwUpdateClass, message}
            Invoke(New dlgSwUpdate_Error(AddressOf SwUpdate_Error), args)
        Else
            MsgBox(message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Title:=vbNullString)
            Log(message, LogLevelEnum.Error)
        End If
    End Sub

    ''' <summary>
    ''' Einrichtung einer Semaphoren mit der Gesamtzahl <param name="size"> </param> der Verbindungen.
    ''' </summary>
    ''' <param name="size"></param>
    ''' <remarks></remarks>
    Private Sub SetSemaphore(ByVal size As Integer)
        ' Starts with no free slots, then Release(size) opens all of them, e.g. size 4 gives 4
        ' free slots and a maximum of 4. The constructor rejects a size below 1.
        m_semaphore = New Threading.Semaphore(0, size)
        m_semaphore.Release(size)
    End Sub

    'Delegate für SwUpdate_StatusUpdate
    Private Delegate Sub dlgSwUpdate_StatusUpdate(ByVal SwUpdateClass As SwUpdateClass, ByVal value As Integer, UpdateState As EnumRemoteUpdateState, CanBeAborted As Boolean)

    ''' <summary>
    ''' Laufbalken im Updates Tab für RemoteInstallClass aktualisieren
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub SwUpdate_StatusUpdate(SwUpdateClass As SwUpdateClass, ByVal value As Integer, UpdateState As EnumRemoteUpdateState, CanBeAborted As Boolean)
        ' Marshals to the UI thread the same way as SwUpdate_Error, passing all four arguments in
        ' the order of the delegate's parameters.
        If Me.InvokeRequired Then
            Dim args() As Object = New Object() {SwUpdateClass, value, UpdateState, CanBeAborted}
            Invoke(New dlgSwUpdate_StatusUpdate(AddressOf SwUpdate_StatusUpdate), args)

        Else
            ' Controls are matched to the install by IP address against the install's host
            ' address, and every matching control is updated, not just the first.
            For Each mProUpdate As ucSwUpdate In m_mProUpdateList
                If mProUpdate.IpAddress = SwUpdateClass.GetSetHostAddress Then
                    mProUpdate.SetStatus = value
                    mProUpdate.SetStatusMessage = GetUpdateInfoMessage(UpdateState)
                    ' The stop button follows the install's own CanBeAborted flag on every
                    ' progress update, so it can be turned off partway through an install.
                    mProUpdate.btnStop.Enabled = CanBeAborted
                End If
            Next
        End If
    End Sub

#End Region

#Region "OPC Methoden"
    Private Sub Controller_LogMeldung(ByVal Meldung As String, ByVal ll As LogLevelEnum) Handles m_Controller.LogMeldung
        Log(Meldung, ll)
    End Sub

    Private Sub OpcServer_ErrorMsg(ByVal Meldung As String) Handles m_OpcServer.ErrorMsg
        Log(Meldung, LogLevelEnum.Error)
    End Sub

    ''' <summary>
    ''' Aktualisieren der OPC Registerkarte
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub OpcServer_UpdateValues(ByVal Key As String, ByVal value As String) Handles m_OpcServer.UpdateValues
        Try
            Dim rights As String = String.Empty
            Dim ToolTips As String = String.Empty
            ' Every incoming key/value pair is logged, including pairs for keys that have no row
            ' in m_OpcInfo.
            Log(String.Format(m_ZallenixTranslate.TranslateText("ReadOpcKey", ""), Key, value), LogLevelEnum.Info)

            For index As Integer = 0 To m_OpcInfo.Length - 1

                ' Rows are found by the text of their key label; the first match is updated and
                ' the search stops.
                If m_OpcInfo(index).lblKey.Text = Key Then
                    'wenn AlS Level auf < 0 steht, wollen wir sofort aussteigen wenn möglich.
                    If My.Settings.OpcUserLevelKey = Key Then
                        '18.03.2010 hier wollen wir nur behandeln wenn OpcWert unterschiedlich zum bereits übergebenem (und bekannten) Wert ist.
                        '           Hiermit geht es darum dass der AltsLevel nicht alle 4 Sekunden abgefragt wird. 
                        If m_OpcInfo(index).TxtWert.Text <> value Then
                            ' CInt throws on a value that is not a number; the outer Catch only
                            ' logs it, and the stored text then keeps its old value. Example: a
                            ' change from "3" to "0" stops all remote sessions, while a repeated
                            ' "0" is skipped by the check above.
                            If CInt(value) <= 0 Then
                                StopRemoteAll()
                                Log(m_ZallenixTranslate.TranslateText("RemovedOpcKey", ""), LogLevelEnum.Warning)
                            End If

                            ' The rights and tooltip strings passed here are what the UserKey
                            ' status bar panel shows next.
                            m_UserInfo.SetOpcRechte(GetUserRight(rights, ToolTips))

                            'hier wird direkt die Information in der Statusbar angepasst.
                            StatusBar.Panels("UserKey").Text = rights
                            StatusBar.Panels("UserKey").ToolTipText = ToolTips
                        End If
                    End If
                    ' Assigned only after the comparison above, because that check must see the
                    ' previous value to detect a change.
                    m_OpcInfo(index).TxtWert.Text = value
                    'wir wollen nicht alle Kontroller abarbeiten, daher springen wir raus...
                    Exit For
                End If
            Next
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Sub
#End Region

#Region "Timers"
    Private Sub tmrStatusBar_Tick(sender As System.Object, e As System.EventArgs) Handles tmrStatusBar.Tick
        ' One-shot timer: it clears the first status bar panel once and stops itself until it is
        ' started again.
        tmrStatusBar.Enabled = False
        tmrStatusBar.Stop()
        StatusBar.Panels.Item(0).Text = String.Empty
    End Sub

    ''' <summary>
    ''' Öffnen und Schließen von Verbindungen blinken lassen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrPingColorReset_Tick(sender As Object, e As EventArgs) Handles tmrPingColorReset.Tick
        ' One-shot reset: it restores the saved group box color and clears the highlight on the
        ' first group of ribbon tabs 0 and 1, then stops itself.
        gbStationsÜbersicht.Appearance.BackColor = m_gbColor
        'deaktivieren des Blinkens des Menubuttons wenn mindestens eine Startverbindung erfolgt
        'oder eine Verbindung getrennt wird.
        CType(CType(ToolbarsManager.Ribbon.Tabs.All(1), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.Transparent
        CType(CType(ToolbarsManager.Ribbon.Tabs.All(0), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.Transparent
        tmrPingColorReset.Enabled = False
        tmrPingColorReset.Stop()
    End Sub

    ''' <summary>
    ''' Anpassung der Zeilen in der OnlineListe.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tmrStOnline_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStOnline.Tick
        Try

            'auf geschlossene clients überprüfen
            If My.Settings.CloseClientOnStop = True Then
                'Clients die das Programm beendet haben aus Liste entfernen
                For Each client As mPro In m_mProController
                    ' Only one exited client is handled per tick; leaving both loops right after
                    ' Remove keeps enumeration from going on over a collection that has just
                    ' changed. Further exited clients are removed on later ticks.
                    If client.ProcessExited Then
                        m_mProController.Remove(client)
                        Log(String.Format(m_ZallenixTranslate.TranslateText("RemoteClosed", ""), client.HostName), LogLevelEnum.Info)

                        'Clientcontrols in SteuerungsÜbersicht  löschen wenn prozess beendet 
                        For Each item As ucStation In m_mProOnlineList
                            If item.ProcessId = client.ClientProcessID Then
                                m_mProOnlineList.Remove(item)
                                RefreshOnlineStatus()
                                Exit For
                            End If
                        Next

                        'Abbruch bei erstem gelöschten Prozess 
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prüfung und Aktualisierung der Software Updates
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrCheckSwUpdate_Tick(sender As Object, e As EventArgs) Handles tmrCheckSwUpdate.Tick
        Try
            Dim allFinished As Boolean = False
            ' The timer is stopped while a tick runs, so ticks cannot overlap; the Finally block
            ' starts it again unless all updates have finished.
            tmrCheckSwUpdate.Stop()
            tmrCheckSwUpdate.Enabled = False
            If IsNothing(m_SwUpdate) = False Then
                SyncLock m_SyncLockSwUpdate

                    If m_SwUpdate.Count > 0 Then
                        For index As Integer = 0 To m_SwUpdate.Count - 1

                            ' An empty slot counts the same as a finished install and is removed
                            ' the same way; the error text decides whether the tree shows Offline
                            ' or Online.
                            If IsNothing(m_SwUpdate(index)) Or (IsNothing(m_SwUpdate(index)) = False AndAlso m_SwUpdate(index).GetFinished = True) Then
                                If IsNothing(m_SwUpdate(index)) = False AndAlso m_SwUpdate(index).GetErrorMsg <> String.Empty Then
                                    Log(String.Format(m_ZallenixTranslate.TranslateText("SwUpdateError", ""), m_SwUpdate(index).GetSetControllerName, m_SwUpdate(index).GetSetHostAddress, m_SwUpdate(index).GetErrorMsg), LogLevelEnum.Error)
                                    SetTreeStatus(TreeStatus.Offline, False)
                                Else
                                    SetTreeStatus(TreeStatus.Online, False)
                                End If
                                Try
                                    ' The update control list is assumed to use the same positions
                                    ' as m_SwUpdate, so the same index removes the matching
                                    ' control. A failure here is logged, and the array removal
                                    ' still goes on.
                                    m_mProUpdateList.RemoveAt(index)
                                Catch ex As Exception
                                    m_Log.Log(ex, LogLevelEnum.Exception, "")
                                End Try

                                RefreshSwUpdateStatus()

                                'index übergibt den Anfang des Sourcefeldes. index +1 entspricht der für umzukopierenden Elemente
                                Array.Copy(m_ActiveUpdatedStationsNodes, index + 1, m_ActiveUpdatedStationsNodes, index, m_ActiveUpdatedStationsNodes.Length - index - 1)
                                'damit wir nicht ein Buffer overrun produzieren, müssen wir das Array an die richtige Größe anpassen.
                                ReDim Preserve m_ActiveUpdatedStationsNodes(m_ActiveUpdatedStationsNodes.Length - 2)

                                'index übergibt den Anfang des Sourcefeldes. index +1 entspricht der für umzukopierenden Elemente
                                Array.Copy(m_SwUpdate, index + 1, m_SwUpdate, index, m_SwUpdate.Length - index - 1)
                                'damit wir nicht ein Buffer overrun produzieren, müssen wir das Array an die richtige Größe anpassen.
                                ReDim Preserve m_SwUpdate(m_SwUpdate.Length - 2)

                                ' The For bound was fixed when the loop started, at old Count - 1.
                                ' Setting index to the new Count (old Count - 1) makes Next step
                                ' past that bound. Example: 3 installs with index 1 finished
                                ' leaves 2, index = 2, and Next gives 3, which is past bound 2. So
                                ' at most one install is removed per tick.
                                index = m_SwUpdate.Count
                            End If
                        Next
                    End If
                End SyncLock
                ' Read after the lock is released. An empty array (or no array at all) is what
                ' ends the polling.
                If m_SwUpdate.Count = 0 Then allFinished = True
            Else
                allFinished = True
            End If

            ' On completion the blinking stops, the finished flag is set under its lock, and the
            ' array reference is dropped, so the next run has to create a new m_SwUpdate.
            If allFinished = True Then
                tmrYellowBlink.Stop()

                SyncLock m_SyncLockboUpdatesFinished
                    m_boUpdatesFinished = True
                End SyncLock

                If IsNothing(m_SwUpdate) = False Then
                    SyncLock m_SyncLockSwUpdate
                        m_SwUpdate = Nothing
                    End SyncLock
                End If
            End If
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Error)
        Finally
            ' Also runs after an exception, so a failing tick does not stop the polling; only the
            ' finished flag ends it.
            If m_boUpdatesFinished = False Then
                tmrCheckSwUpdate.Enabled = True
                tmrCheckSwUpdate.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Symbol in der Baumstruktur während der Software Updates blinken lassen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrYellowBlink_Tick(sender As Object, e As EventArgs) Handles tmrYellowBlink.Tick
        ' Each tick switches between the UpdateRunning and UpdateAvailable symbols, so the tree
        ' icon blinks while updates run.
        If m_boSwitchSymbolToYellow Then
            SetTreeStatus(TreeStatus.UpdateRunning, False)
            m_boSwitchSymbolToYellow = False
        Else
            m_boSwitchSymbolToYellow = True
            SetTreeStatus(TreeStatus.UpdateAvailable, False)
        End If
    End Sub

    ''' <summary>
    ''' Aktualisierung der Baumstruktür (Wände <>WZ)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeUpdateThread()
        ' Runs as a long-lived loop off the UI thread; all UI output goes through
        ' UpdateTreeUpdateInfo, which marshals to the form.
        Dim LastStartTime As DateTime = Now()
        Dim LastEndTime As DateTime = Now()
        Dim AwaitedTimeSpan As TimeSpan

        m_boTreeUpdateThreadStop = False
        Do Until m_boTreeUpdateThreadStop
            SyncLock m_SyncLockLastRunEndTime
                ' Time left until the next run: last end plus the interval, minus now. It turns
                ' negative once the interval has passed.
                AwaitedTimeSpan = m_LastRunEndTime.AddMinutes(My.Settings.SwInfoRefreshTime) - DateTime.Now
            End SyncLock

            ' A refresh interval of zero or less sets the stop flag, so the loop ends after its
            ' current one-second sleep.
            If My.Settings.SwInfoRefreshTime > 0 Then
                ' Interval seconds minus time left is the elapsed time, so this is true only when
                ' the time left is negative. Example: interval 5 min with the last end 6 min ago
                ' gives 300 - (-60) = 360 > 300, so a run starts.
                If (My.Settings.SwInfoRefreshTime * 60 - AwaitedTimeSpan.TotalSeconds) > My.Settings.SwInfoRefreshTime * 60 Then
                    LastStartTime = Now()
                    UpdateTreeUpdateInfo(LastStartTime, m_ZallenixTranslate.TranslateText("RunningStationinfo", ""), AwaitedTimeSpan, 0, 0)

                    ' The backup status file sits in the common documents folder, under the
                    ' application's company name.
                    Dim AutoBackupResultFile As FileInfo = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\" & My.Application.Info.CompanyName & "\mProRemote Professional\AutoBackupStatus.xml")
                    ' The first run builds the result object from the file. If that fails, the
                    ' file's read-only flag is cleared, the file is deleted and the object is
                    ' rebuilt; later runs only reload the existing object.
                    If IsNothing(m_BackupResult) = True Then
                        Try
                            m_BackupResult = New AutoBackupClass.BackupResultClass(AutoBackupResultFile.FullName, m_Log)
                        Catch ex As Exception
                            Dim ErrorText As String = String.Format(Strings.Cannot_load_0, AutoBackupResultFile.Name) & ":" & vbNewLine & vbNewLine & ex.ToString() & vbNewLine & vbNewLine
                            ErrorText &= Strings.Deleting_unusable_file
                            MsgBox(ErrorText, MsgBoxStyle.Information)

                            AutoBackupResultFile.IsReadOnly = False
                            AutoBackupResultFile.Delete()
                            m_BackupResult = New AutoBackupClass.BackupResultClass(AutoBackupResultFile.FullName, m_Log)
                        End Try

                    Else
                        m_BackupResult.LoadResultXmlFile(AutoBackupResultFile.FullName)
                    End If

                    For Each ComputerNode As Infragistics.Win.UltraWinTree.UltraTreeNode In TreeAuswahl.Nodes
                        ' Each top-level computer node gets a software version read, passing the
                        ' tree's top node and the computer node as the first two arguments.
                        EditTree({TreeAuswahl.TopNode, ComputerNode, TreeCommands.ReadSwVersion, Nothing, False})
                    Next

                    SyncLock m_SyncLockLastRunEndTime
                        ' The end time is stamped after all nodes have been processed, so the next
                        ' interval counts from the end of this run, not its start.
                        m_LastRunEndTime = Now()
                        LastEndTime = m_LastRunEndTime
                    End SyncLock
                Else
                    ' Shows the countdown. Example: interval 5 min with 180 s left gives progress
                    ' 300 - 180 = 120 of a maximum of 300.
                    UpdateTreeUpdateInfo(LastEndTime, m_ZallenixTranslate.TranslateText("NextRunIn", ""), AwaitedTimeSpan, CInt(My.Settings.SwInfoRefreshTime * 60 - AwaitedTimeSpan.TotalSeconds), My.Settings.SwInfoRefreshTime * 60)
                End If
            Else
                m_boTreeUpdateThreadStop = True
            End If

            ' A one-second pause between checks sets the countdown refresh rate and the longest
            ' wait after a stop request or a button click.
            Thread.Sleep(1000)
        Loop
    End Sub

    'delegate aktualisieren Baumstruktur (Wände <> WZ)
    Private Delegate Sub dlgUpdateTreeUpdateInfo(ByVal LastEndDate As DateTime, sInfo As String, tsTimeSpan As System.TimeSpan, NextRunProgressBarValue As Integer, NextRunProgressBarMaxValue As Integer)

    ''' <summary>
    ''' Darstellen der Timer für die Baumstruktur (Wände <> WZ) unten Rechts in der Statusbar.
    ''' </summary>
    ''' <param name="LastEndDate"></param>
    ''' <param name="sInfo"></param>
    ''' <param name="tsTimeSpan"></param>
    ''' <param name="NextRunProgressBarValue"></param>
    ''' <param name="NextRunProgressBarMaxValue"></param>
    ''' <remarks></remarks>
    Private Sub UpdateTreeUpdateInfo(ByVal LastEndDate As DateTime, sInfo As String, tsTimeSpan As System.TimeSpan, NextRunProgressBarValue As Integer, NextRunProgressBarMaxValue As Integer)

        ' The background loop may still call this while the form is closing; a disposed form makes
        ' Invoke throw ObjectDisposedException, which is logged as a warning and not raised
        ' further.
        If Me.InvokeRequired Then
            Dim args() As Object = New Object() {LastEndDate, sInfo, tsTimeSpan, NextRunProgressBarValue, NextRunProgressBarMaxValue}
            Try
                Invoke(New dlgUpdateTreeUpdateInfo(AddressOf UpdateTreeUpdateInfo), args)
            Catch ex As ObjectDisposedException
                m_Log.Log(ex.ToString, LogLevelEnum.Warning, "")
            End Try
        Else
            Try
                ' A maximum of 0 marks a run in progress: only the text is shown, and the progress
                ' bar, last run time and start button are hidden.
                If NextRunProgressBarMaxValue = 0 Then
                    TreeStatusBar.Panels("ProgressBarInfo").Text = sInfo
                    TreeStatusBar.Panels("NextRunProgressBar").Visible = False
                    TreeStatusBar.Panels("LastRunTime").Visible = False
                    TreeStatusBar.Panels("btnStartNextRun").Visible = False
                Else
                    TreeStatusBar.Panels("NextRunProgressBar").Visible = True
                    ' When progress has reached the maximum, only the bar's visibility is set and
                    ' the rest of the panel keeps its previous content.
                    If NextRunProgressBarValue < NextRunProgressBarMaxValue Then
                        ' Hours are folded into minutes so the countdown shows total minutes under
                        ' a day, e.g. 1 h 5 min 7 s shows as "65:07".
                        TreeStatusBar.Panels("ProgressBarInfo").Text = sInfo & String.Format(" {0:D2}:{1:D2}", tsTimeSpan.Minutes + (tsTimeSpan.Hours * 60), tsTimeSpan.Seconds)
                        TreeStatusBar.Panels("NextRunProgressBar").ProgressBarInfo.Maximum = NextRunProgressBarMaxValue
                        TreeStatusBar.Panels("NextRunProgressBar").ProgressBarInfo.Value = NextRunProgressBarValue
                        TreeStatusBar.Panels("NextRunProgressBar").ProgressBarInfo.Label = String.Format(" {0:D2}:{1:D2}", tsTimeSpan.Minutes + (tsTimeSpan.Hours * 60), tsTimeSpan.Seconds)
                        TreeStatusBar.Panels("LastRunTime").Visible = True
                        TreeStatusBar.Panels("LastRunTime").Text = m_ZallenixTranslate.TranslateText("Stand", "") & " " & LastEndDate.ToString()
                        TreeStatusBar.Panels("btnStartNextRun").Visible = True
                    End If
                End If
            Catch err As Exception
                Log(err.Message, LogLevelEnum.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The "start next run" panel: the last run counts as a full interval ago, so TreeUpdateThread
    ''' starts the next run at its next check.
    ''' </summary>
    Private Sub TreeStatusBar_ButtonClick(sender As Object, e As Infragistics.Win.UltraWinStatusBar.PanelEventArgs) Handles TreeStatusBar.ButtonClick
        SyncLock m_SyncLockLastRunEndTime
            ' Moves the last end time back by one full interval, so the time left becomes at most
            ' zero and the loop starts a run at its next check.
            m_LastRunEndTime = Now.AddMinutes(-My.Settings.SwInfoRefreshTime)
        End SyncLock
    End Sub
#End Region

#Region "ComputerTree Methoden"

    Private Sub TreeAuswahl_AfterExpand(sender As Object, e As NodeEventArgs) Handles TreeAuswahl.AfterExpand
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = e.TreeNode
        ' Each expansion starts its own thread that reads software versions for the expanded node,
        ' passing that node as both tree arguments. The field keeps only the most recently started
        ' thread.
        If node.Expanded Then
            m_SwInfoNodeUpdateThread = New Thread(AddressOf EditTree)
            ' The worker uses the translator's culture, so text it formats matches the UI
            ' language.
            m_SwInfoNodeUpdateThread.CurrentCulture = m_ZallenixTranslate.GetCultureInfo
            m_SwInfoNodeUpdateThread.Name = "ThreadSwInfoUpdateForNode" & node.Text
            m_SwInfoNodeUpdateThread.Start({node, node, TreeCommands.ReadSwVersion, Nothing, False})
        End If
    End Sub

#End Region

#Region "tlbMainMenu Handling"

    Private Sub frmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the window and its taskbar button only when launching to the system
        ' tray is enabled; the notify icon or the open menu item shows it again.
        If Me.WindowState = FormWindowState.Minimized And My.Settings.SystrayLaunch Then
            Me.ShowInTaskbar = False
            Hide()
        End If
    End Sub

#Region "NotifyIconTaskbar"

    Private Sub menuItemOpenOnClick()
        ShowInTaskbar = True
        Me.Show()
    End Sub

    ''' <summary>
    ''' Restores both the taskbar button and the window that frmMain_Resize hid.
    ''' </summary>
    Private Sub NotifyIconOnClick() Handles m_NotifyIcon.Click
        ShowInTaskbar = True
        Me.Show()
    End Sub

    Private Sub menuItemExitOnClick()
        Me.Close()
    End Sub

#End Region

#End Region

#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The designer's component container is disposed only on an explicit Dispose call; the
            ' base form is disposed in Finally, so it runs even if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
