Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.AutoBackupClass
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib

''' <summary>
''' The main window's controller info (software report and last backup per station), the export of
''' a controller's exception log and the parameter backup, against controller stand-ins on
''' 127.0.0.52-60 (none on 127.0.0.150). The tree is the user's mProTree.xml under a temporary AppData folder.
''' </summary>
<Collection("MainWindow")>
Public Class ControllerInfoTests
    Implements IDisposable

    ''' <summary>
    ''' Everything a test creates (config, licence store, controller disks, log, output files) lives
    ''' under this GUID folder, deleted last in Dispose.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "ControllerInfoTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every controller started by StartStandIn is kept here so Dispose can stop them all.
    ''' </summary>
    Private ReadOnly m_StandIns As New List(Of Controller.StandIn)
    ''' <summary>
    ''' Kept so Dispose can restore the variable after the constructor redirects it.
    ''' </summary>
    Private ReadOnly m_XdgConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    ' Where the program reads the backup record (CommonDocuments is empty under Mono, MONO_IOMAP maps the rest).
    Private ReadOnly m_BackupStatus As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\ZALLENIX\mProRemote Professional\AutoBackupStatus.xml"
    ''' <summary>
    ''' The record's bytes from before the test, or Nothing if there was no record; Dispose restores
    ''' the bytes or deletes the file accordingly.
    ''' </summary>
    Private ReadOnly m_BackupStatusBefore As Byte()
    Private ReadOnly m_Xsd As String = Path.Combine(Application.StartupPath, "ZallenixAssemblyData-1.0.xsd")
    ''' <summary>
    ''' True only if the constructor copied the schema, so Dispose deletes only a copy it made
    ''' itself.
    ''' </summary>
    Private ReadOnly m_XsdAdded As Boolean
    ''' <summary>
    ''' Reached by reflection because MySettings is Friend in CssLicensing; m_LicenceStore keeps the
    ''' setting's value before the constructor changes it.
    ''' </summary>
    Private ReadOnly m_LicenceSettings As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
    Private ReadOnly m_LicenceStore As Object = m_LicenceSettings("LicenseStorageLocation")
    ''' <summary>
    ''' A Debug-level log in the test folder, passed with m_Translate to the backup forms the tests
    ''' build directly.
    ''' </summary>
    Private ReadOnly m_Log As New LogBuch("ControllerInfoTests", m_Folder, "", LogLevelEnum.Debug, 30, 30, False)
    ''' <summary>
    ''' Translations for de-DE, so the expected texts come from the same tables the forms use.
    ''' </summary>
    Private ReadOnly m_Translate As New ZallenixTranslate(m_Log, "ZALLENIX.mProRemote.Strings", "de-DE", GetType(frmMain).Assembly.GetName().Version.ToString())
    Private m_Main As frmMain

    Public Sub New()
        ' Points the per-user configuration folder into the test folder, so the AppData folder
        ' where OpenMain writes mProTree.xml lies there too.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(m_Folder, "config"))
        ' The licensing keeps its storage below CommonDocuments, which Mono lacks.
        m_LicenceSettings("LicenseStorageLocation") = Path.Combine(m_Folder, "licence")
        If File.Exists(m_BackupStatus) Then m_BackupStatusBefore = File.ReadAllBytes(m_BackupStatus)
        ' The report is checked against the schema in Application.StartupPath, here the test runner's folder.
        m_XsdAdded = Not File.Exists(m_Xsd)
        ' Copied from the program's folder only when the runner's folder lacks it.
        If m_XsdAdded Then File.Copy(Path.Combine(Allgemein.AppPath(), "ZallenixAssemblyData-1.0.xsd"), m_Xsd)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only tests that went through OpenMain have a main window to close.
        If m_Main IsNot Nothing Then
            m_Main.Close()
            m_Main.Dispose()
        End If
        For Each standIn As Controller.StandIn In m_StandIns
            standIn.Dispose()
        Next
        ' Puts the user's backup record back as it was, or removes the one a test made.
        If m_BackupStatusBefore IsNot Nothing Then File.WriteAllBytes(m_BackupStatus, m_BackupStatusBefore) Else File.Delete(m_BackupStatus)
        If m_XsdAdded Then File.Delete(m_Xsd)
        ' Licence store and config folder go back before the test folder is deleted.
        m_LicenceSettings("LicenseStorageLocation") = m_LicenceStore
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_XdgConfig)
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub PeriodicRefreshFillsTheStationCellsAndStartNextRunRunsItAgain()
        ' Two hours back; the station cell is expected to show this time formatted for de-DE.
        Dim backupTime As Date = Now.AddHours(-2)
        ' Creates the record's folder; Call is needed because a New expression cannot stand alone
        ' as a statement.
        Call New FileInfo(m_BackupStatus).Directory.Create()
        ' Removes any earlier record so the new BackupResultClass starts empty.
        File.Delete(m_BackupStatus)
        Dim record As New BackupResultClass(m_BackupStatus)
        record.AddBackupRunToDatabase(New stAutoBackupData With {.PlanName = "Nacht", .PlanInterval = 1}, backupTime)
        ' Station 52 gets a failed run (NokTcpError), expected as an OrangeRed cell; Station 53
        ' gets none and is expected to show "---".
        record.AddControllerBackupInfo("127.0.0.52", "Station 52", backupTime, enParameterBackupState.NokTcpError, 1)
        record.SaveResultXmlFile()

        Dim station As UltraTreeNode = OpenMain("127.0.0.52", "127.0.0.53")(0)

        ' The expected values match the assembly folders from StartStandIn: SN1001 from
        ' ControllerComplete, 4500200 from ControllerMainboard, 2.4 and 1.2 from the two Software
        ' folders.
        Assert.Equal({"SN1001", "4500200", "2.4", "1.2", "Sysdisk 2.4"},
                     {"sControllerSeriellNumber", "sControllerSapNumber", "sControllerSysdiskVersion", "sControllerMppccVersion", "sControllerSoftwareInfo"}.Select(Function(c) CStr(station.Cells(c).Value)))
        Assert.Equal(backupTime.ToString(CultureInfo.GetCultureInfo("de-DE")), station.Cells("dtControllerParaBackupInfo").Value)
        Assert.Equal(Color.OrangeRed, station.Cells("dtControllerParaBackupInfo").Appearance.BackColor)
        Assert.Equal("---", Tree().GetNodeByKey("STATION;Host:127.0.0.53").Cells("dtControllerParaBackupInfo").Value)
        ' After the run the progress panel text ends in a time of the form hh:mm.
        Assert.Matches(" \d\d:\d\d$", m_Main.TreeStatusBar.Panels("ProgressBarInfo").Text)

        ' Changes the serial the controller reports, so only a fresh run can show SN1002.
        RenameSerial("127.0.0.52", "SN1002")
        Dim lastRun As String = m_Main.TreeStatusBar.Panels("LastRunTime").Text
        Dim panels As List(Of Object) = m_Main.TreeStatusBar.Panels.Cast(Of Object).ToList()
        ' The button's index in Panels picks the matching entry in Items; clicking it starts a run
        ' at once instead of waiting for the period.
        m_Main.TreeStatusBar.Items(panels.IndexOf(m_Main.TreeStatusBar.Panels("btnStartNextRun"))).PerformClick()
        ' A changed LastRunTime text marks that the run has ended.
        Assert.True(WaitFor(Function() m_Main.TreeStatusBar.Panels("LastRunTime").Text <> lastRun))
        Assert.Equal("SN1002", station.Cells("sControllerSeriellNumber").Value)
    End Sub

    <Fact>
    Public Sub ExpandingAFolderRefreshesItsStations()
        Dim station As UltraTreeNode = OpenMain("127.0.0.54")(0)
        RenameSerial("127.0.0.54", "SN1004")

        ' Collapsing and expanding the folder starts the refresh of its stations on
        ' m_SwInfoNodeUpdateThread.
        station.Parent.Expanded = False
        station.Parent.Expanded = True

        ' Read after the expansion, so this is the thread the expansion started.
        Dim refresh As Threading.Thread = CType(Field(m_Main, "m_SwInfoNodeUpdateThread"), Threading.Thread)
        Assert.True(WaitFor(Function() Not refresh.IsAlive))
        Assert.Equal("SN1004", station.Cells("sControllerSeriellNumber").Value)
    End Sub

    <Fact>
    Public Sub ExportExceptionLogSavesTheControllersLogWhereTheUserChooses()
        Dim station As UltraTreeNode = OpenMain("127.0.0.55")(0)
        Dim target As String = Path.Combine(m_Folder, "exception.log")
        ' The export tool works on the selected station.
        station.Selected = True

        ' The answer passes over modal windows until it finds the save dialog, then types the file
        ' name and presses Save through the dialog's private fields.
        Answer(Sub() ClickTool("Export_Exception_Log_Tree"),
               Function(dialog)
                   ' The modal Form found keeps the dialog object in its owner field; other modal
                   ' windows return False and are tried again.
                   Dim owner As Object = Field(dialog, "owner")
                   If TypeOf owner IsNot SaveFileDialog Then Return False
                   CType(Field(owner, "fileNameComboBox"), ComboBox).Text = target
                   CType(Field(owner, "openSaveButton"), Button).PerformClick()
                   Return True
               End Function)

        ' The saved file holds exactly the controller's exception.log written by StartStandIn.
        Assert.Equal("Exception at 127.0.0.55" & vbLf, File.ReadAllText(target))

        ' Without the log on the controller the user gets the ExceptionLogError message.
        File.Delete(Path.Combine(m_Folder, "127.0.0.55", "h0", "LOG", "exception.log"))
        ' Filled by the answer with the message box text.
        Dim message As String = Nothing
        Answer(Sub() ClickTool("Export_Exception_Log_Tree"),
               Function(dialog)
                   Dim owner As Object = Field(dialog, "owner")
                   ' The save dialog is answered but False is returned, so the timer keeps looking
                   ' for the message box that follows it.
                   If TypeOf owner Is SaveFileDialog Then
                       CType(Field(owner, "fileNameComboBox"), ComboBox).Text = target & ".new"
                       CType(Field(owner, "openSaveButton"), Button).PerformClick()
                       Return False
                   End If
                   message = CStr(Field(dialog, "msgbox_text"))
                   dialog.Close()
                   Return True
               End Function)
        ' The message is built from the ExceptionLogError text with the station name and the log's
        ' path on the controller.
        Assert.Equal(String.Format(m_Translate.TranslateText("ExceptionLogError", ""), "Station 55", "/h0/LOG/exception.log"), message)
    End Sub

    <Fact>
    Public Sub ParameterBackupEndsAtTheLicenceRefusal()
        ' Selects the Halle folder, the station's parent, as the backup works on a folder.
        OpenMain("127.0.0.56")(0).Parent.Selected = True
        Dim caption As String = Nothing

        Answer(Sub() ClickTool("Parameter_Backup_mn"),
               Function(dialog)
                   caption = dialog.Text
                   dialog.Close()
                   Return True
               End Function)

        ' The licence store is an empty folder, so the backup ends at the licence check with this
        ' caption.
        Assert.Equal("No license found", caption)
    End Sub

    <Fact>
    Public Sub ParameterBackupCopiesEachStationShowsItsRowAbortsARowAndCloses()
        ' A tree shown in no window, built only to hand the Halle folder to the form.
        Dim hall As UltraTreeNode = New UltraTree().Nodes.Add("mn_Werk", "Werk").Nodes.Add("mn_Werk_n_Halle", "Halle")
        StartStandIn("127.0.0.58")
        ' A controller that takes the connection and never answers keeps its row connecting.
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.60"), 22)
        silent.Start()
        For Each host As String In {"127.0.0.58", "127.0.0.59", "127.0.0.60"}
            hall.Nodes.Add("STATION;Host:" & host, "Station " & host)
        Next
        Dim target As String = Path.Combine(m_Folder, "Parameter")
        Directory.CreateDirectory(target)

        ' Credentials are frmMain's shared fields, as the main window passes them.
        Using form As New frmLoadParameterBackup(hall, target, frmMain.mPro400User, frmMain.mPro400Password, m_Log, m_Translate)
            form.Show()
            Dim grid As DataGridView = form.dgParameterBackupState
            Assert.True(WaitFor(Function() grid.RowCount = 3 AndAlso CStr(grid.Item("Message", 2).Value) = m_Translate.TranslateText("ZallenixRemoteBackupStateRunning_Connecting")))
            ' Close is off while a row is still running; it comes on once the abort below ends the
            ' last row.
            Assert.False(form.btnClose.Enabled)
            ' The private click handler is called directly with the Abort column of row 2, as a
            ' click on that button.
            Dim abortClick As MethodInfo = GetType(frmLoadParameterBackup).GetMethod("dgParameterBackupState_Click", BindingFlags.Instance Or BindingFlags.NonPublic)
            abortClick.Invoke(form, {grid, New DataGridViewCellEventArgs(grid.Columns("Abort").Index, 2)})
            Assert.True(WaitFor(Function() form.btnClose.Enabled))

            Assert.Equal({m_Translate.TranslateText("ZallenixRemoteBackupStateReady"), m_Translate.TranslateText("ZallenixRemoteBackupStateAbort")},
                         {grid.Item("Message", 0).Value, grid.Item("Message", 2).Value})
            Assert.StartsWith(m_Translate.TranslateText("Error_DP"), CStr(grid.Item("Message", 1).Value))
            ' Green only for the row that copied; the failed and the aborted rows are OrangeRed.
            Assert.Equal({Color.LimeGreen, Color.OrangeRed, Color.OrangeRed}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.DefaultCellStyle.BackColor))
            ' The parameter file from mypara/sub is found once somewhere below the target, with
            ' its content intact.
            Assert.Equal("charlie", File.ReadAllText(Directory.GetFiles(target, "c.cfg", SearchOption.AllDirectories).Single()))
            form.btnClose.PerformClick()
            Assert.False(form.Visible)
        End Using
        ' Stopped only after the form is disposed, so the aborted row never sees the connection
        ' drop.
        silent.Stop()
    End Sub

    <Fact>
    Public Sub ParameterBackupOfAFolderWithoutStationsClosesOnCancel()
        ' A folder without station nodes.
        Dim empty As UltraTreeNode = New UltraTree().Nodes.Add("mn_Leer", "Leer")

        Using form As New frmLoadParameterBackup(empty, m_Folder, frmMain.mPro400User, frmMain.mPro400Password, m_Log, m_Translate)
            form.Show()
            Answer(Sub() form.btnCancel.PerformClick(),
                   Function(dialog)
                       ' Answering Yes to the confirmation lets the cancel close the form.
                       dialog.DialogResult = DialogResult.Yes
                       Return True
                   End Function)
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub StationWithoutTheReportModuleIsDisconnectedAfterTheRefresh()
        Dim station As UltraTreeNode = OpenMain("127.0.0.57")(0)
        ' Without the report module the refresh must still end and leave no session to the
        ' controller open.
        File.Delete(Path.Combine(m_Folder, "127.0.0.57", "h0", "MPRO", "SwUpdate", "swUpdateGenerateReport"))

        Dim lastRun As String = m_Main.TreeStatusBar.Panels("LastRunTime").Text
        Dim panels As List(Of Object) = m_Main.TreeStatusBar.Panels.Cast(Of Object).ToList()
        ' Starts a run at once by the button's matching index, as in the first test.
        m_Main.TreeStatusBar.Items(panels.IndexOf(m_Main.TreeStatusBar.Panels("btnStartNextRun"))).PerformClick()
        Assert.True(WaitFor(Function() m_Main.TreeStatusBar.Panels("LastRunTime").Text <> lastRun))

        ' No telnet session to the controller is left open.
        Assert.DoesNotContain(Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections(),
                              Function(c) c.RemoteEndPoint.Equals(New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.57"), 23)) AndAlso c.State = Net.NetworkInformation.TcpState.Established)
    End Sub

    <Fact>
    Public Sub ReportRecordOfAKnownComponentWithoutAssembledComponentsIsRead()
        ' Parses report strings directly, without a window or controller.
        Dim data As New clZallenixAssemblyData
        ' The second record has the mainboard, a component of the first, as its base and no
        ' assembled components; reading must not fail on it.
        data.ReadXmlDataString(Report(Record("ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002"),
                                      Record("ControllerMainboard,4500200,MB2002")))

        Assert.Equal({"SN1001", "4500200"}, {data.getControllerSerialNumber, data.getControllerSapNumber})
    End Sub

    <Fact>
    Public Sub ReportSoftwareWithoutSapNumberBelowSoftwareIsSkipped()
        Dim data As New clZallenixAssemblyData
        ' "Software,," has no SAP number and is skipped; the MPPCC 1.2 entry after it must still
        ' be read.
        data.ReadXmlDataString(Report(Record("ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002"),
                                      Record("ControllerMainboard,4500200,MB2002", "Software,Sysdisk 2.4,"),
                                      Record("Software,Sysdisk 2.4,", "Software,,", "Software,MPPCC 1.2,")))

        Assert.Equal("1.2", data.getControllerMppccVersion)
    End Sub

    <Fact>
    Public Sub ValidReportIsReadAfterOneThatFailedValidation()
        Dim data As New clZallenixAssemblyData
        ' An unknown element, expected to fail schema validation; the same instance must still
        ' read the next report.
        data.ReadXmlDataString("<ZallenixAssemblyData><Unknown/></ZallenixAssemblyData>")
        data.ReadXmlDataString(Report(Record("ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002")))

        Assert.Equal("SN1001", data.getControllerSerialNumber)
    End Sub

    <Fact>
    Public Sub SecondReportBringsItsOwnDate()
        Dim data As New clZallenixAssemblyData
        ' The first report is dated 2026-01-04, the second 2026-01-05 10:00; getDate must give the
        ' second.
        data.ReadXmlDataString(Report(Record("ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002")).Replace("2026-01-05", "2026-01-04"))
        data.ReadXmlDataString(Report(Record("ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002")))

        Assert.Equal(New Date(2026, 1, 5, 10, 0, 0), data.getDate)
    End Sub

    <Fact>
    Public Sub TranslatedButtonColumnKeepsItsOwnHeader()
        Using form As New Form, grid As New DataGridView
            ' HeaderText and Text are both translation keys; after TranslateForm each must hold
            ' its own translation.
            grid.Columns.Add(New DataGridViewButtonColumn With {.Name = "Abort", .HeaderText = "IP_Adresse", .Text = "Abbruch"})
            form.Controls.Add(grid)
            m_Translate.TranslateForm(form)

            Dim column As DataGridViewButtonColumn = CType(grid.Columns("Abort"), DataGridViewButtonColumn)
            Assert.Equal({m_Translate.TranslateText("IP_Adresse"), m_Translate.TranslateText("Abbruch")}, {column.HeaderText, column.Text})
        End Using
    End Sub

    ''' <summary>An assembly report as swUpdateGenerateReport -c gives it.</summary>
    Private Shared Function Report(ParamArray records() As String) As String
        Return "<ZallenixAssemblyData>" & String.Concat(records) & "</ZallenixAssemblyData>"
    End Function

    ''' <summary>
    ''' A record dated 2026-01-05 10:00 of a base component and its assembled components, each given
    ''' as "PartType,SapNumber,UniqueSerialNumber" (an empty part gives an empty element).
    ''' </summary>
    Private Shared Function Record(base As String, ParamArray components() As String) As String
        ' Splits "PartType,SapNumber,UniqueSerialNumber": "Software,MPPCC 1.2," gives PartType
        ' Software, SapNumber "MPPCC 1.2" and an empty serial; fewer than two commas makes f(2)
        ' throw.
        Dim component = Function(tag As String, parts As String)
                            Dim f() As String = parts.Split(","c)
                            Return "<" & tag & "><UniqueSerialNumber>" & f(2) & "</UniqueSerialNumber><SapNumber>" & f(1) & "</SapNumber><PartType>" & f(0) & "</PartType></" & tag & ">"
                        End Function
        ' AssembledComponents is left out entirely when no components are given.
        Return "<Record><Date>2026-01-05T10:00:00</Date>" & component("BaseComponent", base) &
            If(components.Length = 0, "", "<AssembledComponents>" & String.Concat(components.Select(Function(c) component("Component", c))) & "</AssembledComponents>") & "</Record>"
    End Function

    <Fact>
    Public Sub ParameterBackupClosedWhileAStationWaitsForItsTurnLetsThatStationEnd()
        Dim hall As UltraTreeNode = New UltraTree().Nodes.Add("mn_Werk", "Werk").Nodes.Add("mn_Werk_n_Halle", "Halle")
        ' No controller answers at 127.0.0.150.
        hall.Nodes.Add("STATION;Host:127.0.0.150", "Station 150")
        Dim target As String = Path.Combine(m_Folder, "Parameter")
        Directory.CreateDirectory(target)
        Dim station As Object
        Dim slots As Threading.Semaphore

        Using form As New frmLoadParameterBackup(hall, target, frmMain.mPro400User, frmMain.mPro400Password, m_Log, m_Translate)
            ' The ten slots are taken, as by ten stations still copying, so the station waits.
            slots = CType(Field(form, "semaphore"), Threading.Semaphore)
            For i As Integer = 1 To 10
                slots.WaitOne()
            Next
            form.Show()
            ' The first entry of the form's station array, kept so its thread can be checked after
            ' the form is gone.
            station = CType(Field(form, "strBackupStations_m"), Array).GetValue(0)
            Answer(Sub() form.btnCancel.PerformClick(),
                   Function(dialog)
                       dialog.DialogResult = DialogResult.Yes
                       Return True
                   End Function)
            Assert.False(form.Visible)
        End Using

        ' The slots come free after the close; the station takes its turn and reports to the closed form.
        slots.Release(10)
        ' The station's own backup thread, read by reflection.
        Dim thread As Threading.Thread = CType(Field(station, "BackupThread"), Threading.Thread)
        Assert.True(WaitFor(Function() Not thread.IsAlive))
        ' The last message is the connection failure, so the station ran and ended after its form
        ' was closed.
        Assert.Equal("Connecting to 127.0.0.150 not possible!", CType(Field(station, "ParameterBackup"), ZALLENIX.IxnoLor.ZallenixRemoteBackup).LastInfoMsg)
    End Sub

    ''' <summary>
    ''' Starts the main window as the program does, on a tree Werk / Halle / one station per address
    ''' (each with a stand-in), and waits for the first refresh run. Returns the station nodes.
    ''' </summary>
    Private Function OpenMain(ParamArray hosts() As String) As List(Of UltraTreeNode)
        ' Built and saved only as the tree file frmMain loads at start.
        Dim file As New UltraTree
        Dim hall As UltraTreeNode = file.Nodes.Add("mn_Werk", "Werk").Nodes.Add("mn_Werk_n_Halle", "Halle")
        For Each host As String In hosts
            hall.Nodes.Add("STATION;Host:" & host, "Station " & host.Substring(host.LastIndexOf("."c) + 1))
            StartStandIn(host)
        Next
        ' Saved in the user's AppData folder, which the constructor moved into the test folder.
        file.SaveAsXml(Path.Combine(Allgemein.AppDataPathCurrentUser(), "mProTree.xml"))

        m_Main = New frmMain
        m_Main.Show()
        ' LastRunTime becomes visible once the first refresh run has ended.
        Assert.True(WaitFor(Function() m_Main.TreeStatusBar.Panels("LastRunTime").Visible))
        ' The nodes are looked up in the window's own tree by key, since the ones added above
        ' belong to the tree saved to file.
        Return hosts.Select(Function(host) Tree().GetNodeByKey("STATION;Host:" & host)).ToList()
    End Function

    ''' <summary>A stand-in controller whose disk holds an assembly tree, the SwUpdate modules, parameters and an exception log.</summary>
    Private Sub StartStandIn(address As String)
        ' Each address gets its own disk root under the test folder; h0 starts the paths on the
        ' controller, e.g. /h0/LOG/exception.log.
        Dim h0 As String = Path.Combine(m_Folder, address, "h0")
        Directory.CreateDirectory(Path.Combine(h0, "MPRO", "SwUpdate"))
        File.WriteAllText(Path.Combine(h0, "MPRO", "SwUpdate", "SwUpdate"), "module")
        File.WriteAllText(Path.Combine(h0, "MPRO", "SwUpdate", "swUpdateGenerateReport"), "module")
        Directory.CreateDirectory(Path.Combine(h0, "temp"))
        ' The nested folder names hold the assembly tree, each level in the
        ' PartType,SapNumber,Serial form Record also uses.
        Directory.CreateDirectory(Path.Combine(h0, "SYS", "Assembly", "ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002", "Software,Sysdisk 2.4,", "Software,MPPCC 1.2,"))
        Directory.CreateDirectory(Path.Combine(h0, "mypara", "sub"))
        File.WriteAllText(Path.Combine(h0, "mypara", "sub", "c.cfg"), "charlie")
        Directory.CreateDirectory(Path.Combine(h0, "LOG"))
        File.WriteAllText(Path.Combine(h0, "LOG", "exception.log"), "Exception at " & address & vbLf)
        ' The controller serves this address from the folder just filled.
        m_StandIns.Add(New Controller.StandIn(address, Path.Combine(m_Folder, address)))
    End Sub

    Private Sub RenameSerial(address As String, serial As String)
        Dim assembly As String = Path.Combine(m_Folder, address, "h0", "SYS", "Assembly")
        ' The source name is fixed, so a second rename of the same address would fail.
        Directory.Move(Path.Combine(assembly, "ControllerComplete,4500100,SN1001"), Path.Combine(assembly, "ControllerComplete,4500100," & serial))
    End Sub

    Private Function Tree() As UltraTree
        ' The main window's private tree field, found through Field.
        Return CType(Field(m_Main, "_TreeAuswahl"), UltraTree)
    End Function

    Private Sub ClickTool(key As String)
        Dim toolbars As UltraToolbarsManager = CType(Field(m_Main, "_ToolbarsManager"), UltraToolbarsManager)
        ' Calls the private handler with a click event for the tool of that key, as if the user
        ' had clicked it.
        GetType(frmMain).GetMethod("ToolbarsManager_ToolClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_Main, {toolbars, New ToolClickEventArgs(toolbars.Tools(key))})
    End Sub

    ''' <summary>Runs action; the first modal window it opens is handed to answer, which closes it and returns True.</summary>
    Private Shared Sub Answer(action As Action, answer As Func(Of Form, Boolean))
        ' The timer ticks on this thread while action shows a modal window, since the modal loop
        ' keeps handling messages; the Using stops it afterwards.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       ' ToList copies the open forms because answer may close one
                                       ' during the loop.
                                       For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           ' Stops at the first window answered with True; False
                                           ' leaves the timer running for later ticks.
                                           If open.Modal AndAlso answer(open) Then
                                               timer.Stop()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>Lets the window work (its threads report through Invoke) until condition holds, for at most 30 s.</summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            ' Gives up with False after 30 seconds so a hanging window fails the assert instead of
            ' blocking the run.
            If watch.ElapsedMilliseconds > 30000 Then Return False
            ' DoEvents lets the Invoke calls from the window's threads run on this thread between
            ' checks.
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return True
    End Function

    Private Shared Function Field(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            ' Private fields of a base class are not returned for the derived type, so the loop
            ' walks up BaseType; Nothing if no class has the field.
            Dim info As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If info IsNot Nothing Then Return info.GetValue(target)
            type = type.BaseType
        End While
        Return Nothing
    End Function
End Class
