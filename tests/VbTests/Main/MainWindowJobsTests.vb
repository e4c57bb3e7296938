Imports System.Collections.ObjectModel
Imports System.Configuration
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Microsoft.VisualBasic.ApplicationServices
Imports OPCAutomation
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib
Imports Program = ZALLENIX.mProRemote.My

''' <summary>
''' The main window's jobs through frmMain's own handlers. 127.0.0.31-35 answer pings (no controller
''' behind), 198.51.100.x does not. Clients are the XiBase9/XiLinkS stand-ins, started from BIN32 as
''' the working folder, as the README's start command does.
''' </summary>
<Collection("MainWindow")>
Public Class MainWindowJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Instance members of any visibility, so reflection reaches the form's Friend WithEvents
    ''' properties, its private handlers and fields, and the private fields declared on FileDialog.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test gets its own folder for the XDG
    ''' directories, the licence store and the Temp files; Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "MainWindowJobsTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The XDG variables' values before the test, put back in Dispose; a variable that was unset is
    ''' stored as Nothing, and setting Nothing removes it again.
    ''' </summary>
    Private ReadOnly m_Environment As New Dictionary(Of String, String)
    ''' <summary>
    ''' Every setting's value before the test, so changes such as OpcOn, SwInfoRefreshTime or the
    ''' WindowSize written by Beenden are undone in Dispose.
    ''' </summary>
    Private ReadOnly m_Saved As New Dictionary(Of String, Object)
    Private Shared ReadOnly Settings As Program.MySettings = Program.MySettings.Default
    ''' <summary>
    ''' How many lines each client's .args file already held when the test began; Dispose skips
    ''' these lines and kills only the processes that were started after them.
    ''' </summary>
    Private ReadOnly m_ArgsLines As Dictionary(Of String, Integer) = {"XiBase9", "XiLinkS"}.ToDictionary(Function(Name) Name, Function(Name) Lines(Name).Length)
    ''' <summary>
    ''' Read when the field initializes, before the constructor body moves the working folder to
    ''' BIN32, so Dispose can restore the caller's folder.
    ''' </summary>
    Private ReadOnly m_CurrentDirectory As String = Environment.CurrentDirectory
    ' The licensing stand-in's store (Mono has no CommonDocuments).
    Private ReadOnly m_Licensing As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
    ''' <summary>
    ''' The licence location before the constructor redirects it into m_Folder; Dispose writes it
    ''' back.
    ''' </summary>
    Private ReadOnly m_LicenceStore As Object = m_Licensing("LicenseStorageLocation")
    ''' <summary>
    ''' Keys this test put into OPCServer.Items, removed again in Dispose so later tests start
    ''' without them.
    ''' </summary>
    Private ReadOnly m_OpcItems As New List(Of String)
    ''' <summary>
    ''' Created by Open unless a test assigns it first; the shortcut test uses My.Forms' instance so
    ''' that the application's next-instance handler works on the same window.
    ''' </summary>
    Private m_Form As frmMain
    ' Modal windows are answered in turn: a path fills a file dialog and presses Open/Save, a
    ' DialogResult closes any other window. Each is noted by its type.
    Private ReadOnly m_Answers As New Queue(Of Object)
    ''' <summary>
    ''' Type names of the modal windows answered, in order; for a file dialog the FileDialog's type
    ''' is noted, not its form's.
    ''' </summary>
    Private ReadOnly m_Shown As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread. While a ToolClick handler waits in ShowDialog,
    ''' the modal loop keeps pumping messages, so the tick still fires and can answer that dialog.
    ''' </summary>
    Private WithEvents m_Answer As New Timer With {.Interval = 100}

    Public Sub New()
        ' Both folders are redirected under m_Folder so the desktop and configuration folders that
        ' the tests read from are fresh and are thrown away afterwards.
        For Each Name As String In {"XDG_CONFIG_HOME", "XDG_DESKTOP_DIR"}
            m_Environment(Name) = Environment.GetEnvironmentVariable(Name)
            ' CreateDirectory returns the new folder's DirectoryInfo, so the folder already exists
            ' when the variable starts pointing to it.
            Environment.SetEnvironmentVariable(Name, Directory.CreateDirectory(Path.Combine(m_Folder, Name)).FullName)
        Next
        ' Indexing by name reads each setting's current value, which gives the snapshot that
        ' Dispose restores.
        For Each Setting As SettingsProperty In Settings.Properties
            m_Saved(Setting.Name) = Settings(Setting.Name)
        Next
        ' The captions and texts the tests compare come from the English resources.
        Settings.CultureInfo = "en-US"
        ' Tests that wait for the LastRunTime panel raise this to 15 before calling Open.
        Settings.SwInfoRefreshTime = 0
        ' Lines reads the .args files from this same folder.
        Environment.CurrentDirectory = Path.Combine(Allgemein.AppPath(), "XIBASE9", "BIN32")
        m_Licensing("LicenseStorageLocation") = Temp("licences")
        ' The tree file as the settings dialog writes it: Werk / Linie / stations.
        Dim Tree As New UltraTree
        ' Node looks nodes up by these keys; "mn_Werk_n_Linie" is the line node that several tests
        ' select.
        Dim Line As UltraTreeNode = Tree.Nodes.Add("mn_Werk", "Werk").Nodes.Add("mn_Werk_n_Linie", "Linie")
        For Each Host As String In {"127.0.0.31", "127.0.0.33", "198.51.100.7"}
            Line.Nodes.Add("STATION;Host:" & Host, "Station" & Host.Substring(Host.LastIndexOf("."c) + 1))
        Next
        ' Written before any form opens, so the window starts with this tree, and SaveKonfig's
        ' output can be compared against it.
        Tree.SaveAsXml(AppData("mProTree.xml"))
        m_Answer.Start()
    End Sub

    ''' <summary>
    ''' The timer stops first so it cannot answer windows that appear while the form closes. The
    ''' form is then closed, and any clients that are still running are killed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Answer.Dispose()
        ' The Beenden test has already disposed the form, so Close is called only on a live
        ' window.
        If m_Form IsNot Nothing AndAlso Not m_Form.IsDisposed Then m_Form.Close()
        m_Form?.Dispose()
        For Each Name As String In m_ArgsLines.Keys
            ' Each new line is "pid arguments"; the first token is the process id.
            For Each Line As String In Lines(Name).Skip(m_ArgsLines(Name))
                Try
                    ' GetProcessById throws ArgumentException when no process has that id any
                    ' more.
                    Process.GetProcessById(CInt(Line.Split(" "c)(0))).Kill()
                Catch ex As ArgumentException
                Catch ex As InvalidOperationException
                    ' The client ended between the two calls.
                End Try
            Next
        Next
        Environment.CurrentDirectory = m_CurrentDirectory
        For Each Item As String In m_OpcItems
            OPCServer.Items.TryRemove(Item, Nothing)
        Next
        m_Licensing("LicenseStorageLocation") = m_LicenceStore
        For Each Setting As KeyValuePair(Of String, Object) In m_Saved
            ' The values are restored in memory, in the same order they were read.
            Settings(Setting.Key) = Setting.Value
        Next
        For Each Variable As KeyValuePair(Of String, String) In m_Environment
            Environment.SetEnvironmentVariable(Variable.Key, Variable.Value)
        Next
        ' Recursive, so the XDG folders, the licence store and every Temp file go with it.
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub StationTreeShowsColumnsAndSelectingAStationFillsItsPanel()
        ' Set before Open so the window starts its software-info refresh, whose end makes the
        ' LastRunTime panel visible.
        Settings.SwInfoRefreshTime = 15
        Open()
        Assert.True(WaitFor(Function() m_Form.TreeStatusBar.Panels("LastRunTime").Visible))
        Dim Station As UltraTreeNode = Node("STATION;Host:127.0.0.31")
        ' The tree's address column is filled from the host in the station key.
        Assert.Equal("127.0.0.31", Station.Cells("sIpAddress").Value)

        Station.Selected = True
        Assert.Equal("Station31", Member("lblName").Text)
        Assert.Equal("127.0.0.31", Member("lblHostname").Text)
        Assert.True(Member("gbStationsÜbersicht").Visible)
        ' For a station, SwUpdate_Tree is enabled exactly when that station is checked.
        Assert.Equal(Station.CheckedState = CheckState.Checked, Tools("SwUpdate_Tree").SharedProps.Enabled)
        Node("STATION;Host:198.51.100.7").Selected = True
        Assert.False(Tools("SwUpdate_Tree").SharedProps.Enabled)
        ' A line node clears the station panel but leaves SwUpdate_Tree enabled.
        Node("mn_Werk_n_Linie").Selected = True
        Assert.False(Member("gbStationsÜbersicht").Visible)
        Assert.Equal("", Member("lblHostname").Text)
        Assert.True(Tools("SwUpdate_Tree").SharedProps.Enabled)
    End Sub

    <Fact>
    Public Sub PingColoursTheRibbonAndMarksTheStations()
        Open()
        Tools("IP_Adress").Text = "127.0.0.31"
        ' Click runs the handler synchronously, so the ribbon group is already Lime when the click
        ' returns; the next assert allows 8 s for it to turn Transparent again.
        Click("Ping")
        Assert.Equal(Color.Lime, RibbonColour())
        Assert.Contains("127.0.0.31", Member("StatusBar").Panels(0).Text)
        Assert.True(WaitFor(Function() RibbonColour() = Color.Transparent, 8000))

        Node("mn_Werk_n_Linie").Selected = True
        ' With the line node selected, PingTree checks each station below it according to its
        ' ping.
        Click("PingTree")
        Assert.Equal(CheckState.Checked, Node("STATION;Host:127.0.0.31").CheckedState)
        Assert.Equal(CheckState.Unchecked, Node("STATION;Host:198.51.100.7").CheckedState)
        Node("STATION;Host:198.51.100.7").Selected = True
        ' The panel's own ping button colours the group box OrangeRed for a host that does not
        ' answer.
        Member("btnPing").PerformClick()
        Assert.Equal(Color.OrangeRed, Member("gbStationsÜbersicht").Appearance.BackColor)
    End Sub

    <Fact>
    Public Sub AStatusBarMessageFromAJobThreadAfterTheWindowClosedEndsQuietly()
        Open()
        ' The window is closed first, so the status bar message reaches a closed form from a
        ' thread that is not the UI thread.
        m_Form.Close()
        Dim Failure As Exception = Nothing
        Dim Job As New Threading.Thread(Sub()
                                            Try
                                                ' Invoke wraps any exception from the method in a
                                                ' TargetInvocationException, which the Catch below
                                                ' still takes.
                                                GetType(frmMain).GetMethod("LogStatusBarMsg", Flags).Invoke(m_Form, {"Ping 127.0.0.31"})
                                            Catch ex As Exception
                                                Failure = ex
                                            End Try
                                        End Sub)
        Job.Start()
        ' Join ensures that Failure is read only after the thread has ended.
        Job.Join()
        Assert.Null(Failure)
    End Sub

    <Fact>
    Public Sub RemoteStartsTheClientWithATileThatStopsItAndAsksBeforeASecondStart()
        Open()
        Remote("127.0.0.33")
        Dim Tile As ucStation = Assert.Single(Tiles())
        Assert.Equal("127.0.0.33", Tile.txtIP.Text)
        ' Polled, because the client writes its "pid -host=... -e ofmpro" line only after it has
        ' started; the pid must match the tile's ProcessId.
        Assert.True(WaitFor(Function() Lines("XiLinkS").Contains(Tile.ProcessId & " -host=127.0.0.33 -e ofmpro")))

        Node("STATION;Host:127.0.0.33").Selected = True
        ' A second start of a running station asks first; the queued No answers that question, so
        ' exactly one window is recorded and no second controller is added.
        m_Answers.Enqueue(DialogResult.No)
        Member("btnRemote").PerformClick()
        Assert.Single(m_Shown)
        Assert.Single(Member("m_mProController"))

        ' The process is looked up before the tile is stopped, because the tile and its ProcessId
        ' go away when it stops.
        Dim Client As Process = Process.GetProcessById(CInt(Tile.ProcessId))
        Tile.btnStop.PerformClick()
        Assert.True(Client.WaitForExit(5000))
        Assert.Empty(Member("m_mProController"))
        Assert.Empty(Tiles())

        ' XiLinkS ends when its host does not answer; tmrStOnline then drops its tile.
        Remote("198.51.100.8")
        Assert.Single(Tiles())
        ' Up to 30 s for the client to give up on the silent host and for the tile to be dropped.
        Assert.True(WaitFor(Function() Tiles().Count = 0, 30000))
    End Sub

    <Fact>
    Public Sub RemoteSerialOnAPortThatCannotBeOpenedEndsInTheLoggedRefusal()
        Open()
        ' The port number is typed into the ribbon field just as the user would type it; the
        ' handler forms "COM7" from it.
        Tools("COM_Port").Text = "7"
        Click("Remote_Serial")
        Assert.Empty(Member("m_mProController"))
        Assert.Empty(Tiles())
        ' The port's own error (from mPro) and the refusal of the start.
        Assert.Contains(Events(), Function(Line) Line.StartsWith("0|"))
        Assert.Contains(Events(), Function(Line) Line.StartsWith("4|") AndAlso Line.Contains("COM7"))
    End Sub

    <Fact>
    Public Sub ShortcutsWriteConnectionFilesThatASecondStartConnects()
        m_Form = Program.MyProject.Forms.frmMain
        Open()
        Tools("IP_Adress").Text = "127.0.0.34"
        ' The TCP/IP shortcut is named after the address, "127.0.0.34.atgr", and the serial one
        ' after the port, "COM3.atgr"; both land in the redirected desktop folder.
        Click("Desktopverknüpfung_erstellen_TCP_IP")
        Tools("COM_Port").Text = "3"
        Click("Desktopverknüpfung_erstellen_seriell")
        Node("STATION;Host:127.0.0.31").Selected = True
        ' The tree shortcut asks where to save; the queued path fills its save dialog.
        m_Answers.Enqueue(Temp("Station31.atgr"))
        Click("Verknüpfung_erstellen_Tree")

        Dim Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' Station reads the named child elements of the file root's first element.
        Assert.Equal({"127.0.0.34", "127.0.0.34"}, Station(Path.Combine(Desktop, "127.0.0.34.atgr"), "Name", "IP"))
        Assert.Equal({"COM3", "3"}, Station(Path.Combine(Desktop, "COM3.atgr"), "Name", "Com"))
        Assert.Equal({"Station31", "127.0.0.31"}, Station(Temp("Station31.atgr"), "Name", "IP"))

        ' A second start with the file hands its command line to the running window.
        Dim App As Object = Program.MyProject.Application
        ' The private handler is called with the shortcut path as the next instance's only
        ' argument and False for bringing the window to the front; it opens a tile for the address
        ' stored in the file.
        App.GetType().GetMethod("MyApplication_StartupNextInstance", Flags).Invoke(App, {App, New StartupNextInstanceEventArgs(New ReadOnlyCollection(Of String)({Path.Combine(Desktop, "127.0.0.34.atgr")}), False)})
        Assert.Equal("127.0.0.34", Assert.Single(Tiles()).txtIP.Text)
    End Sub

    <Fact>
    Public Sub SavedAndLoadedConfigurationBecomesTheCurrentTree()
        Open()
        m_Answers.Enqueue(Temp("saved.xml"))
        Click("SaveKonfig")
        ' Saving writes the current tree file out unchanged.
        Assert.Equal(File.ReadAllText(AppData("mProTree.xml")), File.ReadAllText(Temp("saved.xml")))

        Dim Other As String = Temp("other.xml")
        ' A minimal tree with one hall and one station and no Werk node.
        File.WriteAllText(Other, "<UltraTree><Node Key=""mn_Halle"" Text=""Halle""><Node Key=""STATION;Host:127.0.0.32"" Text=""Station32"" /></Node></UltraTree>")
        m_Answers.Enqueue(Other)
        Click("LoadConfig")
        Assert.NotNull(Node("STATION;Host:127.0.0.32"))
        Assert.Null(Node("mn_Werk"))
        ' Loading replaces the tree file in AppData with the loaded file's text.
        Assert.Equal(File.ReadAllText(Other), File.ReadAllText(AppData("mProTree.xml")))
    End Sub

    <Fact>
    Public Sub WithOpcTheUserLevelAndNameFillTheOpcPanelAndTheRightsFileIsSavedAndRead()
        Settings.OpcOn = True
        ' These settings hold the OPC item names; the user level item gets "5" and the name and
        ' key items get the same name text.
        For Each Key As String In {"OpcUserLevelKey", "OpcUserNameKey", "OpcKey1", "OpcKey2", "OpcKey3"}
            m_OpcItems.Add(CStr(Settings(Key)))
            OPCServer.Items(m_OpcItems.Last) = If(Key = "OpcUserLevelKey", "5", "Otto Normal")
        Next
        ' The rights file is written before Open so that the window reads it at startup.
        WriteRights(AppData("Benutzerrechte.xml"), 5)
        Open()
        Dim Info() As ucOpcInfo = Member("m_OpcInfo")
        Assert.True(WaitFor(Function() Info(0).TxtWert.Text = "5" AndAlso Info(1).TxtWert.Text = "Otto Normal"))
        Dim Rights As ucOpcUserInfo = Member("m_UserInfo")
        ' With From = 5, level 5 has only Prozess and Verwaltung granted, which matches the status
        ' text "-P- -V- ".
        Assert.Equal({True, False, False, True, False}, {Rights.cbProzess.Checked, Rights.cbSystem.Checked, Rights.cbStatistik.Checked, Rights.cbVerwaltung.Checked, Rights.cbSystemtest.Checked})
        Assert.Equal("-P- -V- ", Member("StatusBar").Panels("UserKey").Text)

        m_Answers.Enqueue(Temp("rights.xml"))
        Click("saveUserAlloc")
        Assert.Equal(File.ReadAllText(AppData("Benutzerrechte.xml")), File.ReadAllText(Temp("rights.xml")))
        ' With From = 1, every level grants Prozess and Verwaltung.
        WriteRights(Temp("rights.xml"), 1)
        m_Answers.Enqueue(Temp("rights.xml"))
        Click("readUserAlloc")
        Assert.Equal(File.ReadAllText(Temp("rights.xml")), File.ReadAllText(AppData("Benutzerrechte.xml")))
        ' A file that is not XML is refused like one without the nine levels; the current rights stay.
        File.WriteAllText(Temp("broken.xml"), "no rights")
        m_Answers.Enqueue(Temp("broken.xml"))
        ' The path answers the open dialog; OK closes the message box that refuses the file.
        m_Answers.Enqueue(DialogResult.OK)
        Click("readUserAlloc")
        Assert.Equal("MessageBoxForm", m_Shown.Last)
        ' The dataset still holds the nine levels read earlier.
        Assert.Equal(9, Member("DsBenutzerRecht").Benutzerecht.Count)
        Assert.Equal(File.ReadAllText(Temp("rights.xml")), File.ReadAllText(AppData("Benutzerrechte.xml")))
    End Sub

    <Fact>
    Public Sub ExcelExportInfoTrayModeAndBeenden()
        Settings.SwInfoRefreshTime = 15
        Open()
        Assert.True(WaitFor(Function() m_Form.TreeStatusBar.Panels("LastRunTime").Visible))
        Node("mn_Werk_n_Linie").Selected = True
        ' With the line node selected, the export covers the stations below it.
        m_Answers.Enqueue(Temp("export.xls"))
        Click("Excel_Export")
        Dim Export As String = File.ReadAllText(Temp("export.xls"))
        Assert.Contains("127.0.0.33", Export)
        Assert.Contains("198.51.100.7", Export)

        m_Answers.Enqueue(DialogResult.OK)
        Click("Info")
        ' The first entry in m_Shown is the export's save dialog; Info adds only frmAbout, which
        ' the queued OK closes.
        Assert.Equal({"frmAbout"}, m_Shown.Skip(1).ToArray())

        ' Xvfb has no window manager to minimize the window; it is hidden as frmMain_Resize hides it
        ' in tray mode, and the tray icon's first item brings it back.
        m_Form.ShowInTaskbar = False
        m_Form.Hide()
        ' The tray menu's first item shows the window again.
        Member("m_NotifyIcon").ContextMenuStrip.Items(0).PerformClick()
        Assert.True(m_Form.Visible AndAlso m_Form.ShowInTaskbar)

        ' Beenden saves the window, tree and toolbar files and stops running clients.
        Remote("127.0.0.33")
        Dim Client As Process = Process.GetProcessById(CInt(Assert.Single(Tiles()).ProcessId))
        ' After Beenden the settings store the size as "width;height".
        m_Form.Size = New Size(900, 700)
        Click("Beenden")
        Assert.True(m_Form.IsDisposed AndAlso Client.WaitForExit(5000))
        Assert.Equal("900;700", Settings.WindowSize)
        Assert.True(File.Exists(AppData("mProRemoteToolbarProf.xml")))
        Assert.Contains("<Name>StationTree</Name>", File.ReadAllText(AppData("mProRemoteTreeView.xml")))
    End Sub

    <Fact>
    Public Sub SoftwareInfoDropsDownTheProgramInfoWithItsDocumentation()
        ' The folder lies under BIN32, outside m_Folder, so Finally removes it itself.
        Dim Docs As String = Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "Dokumentation")).FullName
        File.WriteAllText(Path.Combine(Docs, "Handbuch_de.pdf"), "%PDF-1.4")
        Try
            Open()
            ' The first item of the top dock area's ToolStrip is the drop-down that holds the
            ' TestInfo entry.
            Dim Datei As ToolStripDropDownButton = CType(Member("_frmMain_Toolbars_Dock_Area_Top"), Control).Controls.OfType(Of ToolStrip).Single().Items(0)
            Datei.ShowDropDown()
            ' The entry is found by the TestInfo tool's caption, which is in the chosen language.
            Datei.DropDownItems.Cast(Of ToolStripItem).Single(Function(Item) Item.Text = Tools("TestInfo").SharedProps.Caption).PerformClick()
            Dim Help As ucSoftwareHelp = m_Form.ucSoftwareHelp
            Assert.True(WaitFor(Function() Help.Visible AndAlso Help.LabelVersion.Text <> ""))
            Assert.Equal("Version " & GetType(frmMain).Assembly.GetName().Version.ToString(), Help.LabelVersion.Text)
            Assert.Equal("Handbuch_de.pdf", Help.DokuBar.Groups(0).Items(0).Text)
        Finally
            Directory.Delete(Docs, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses a form a test has already assigned; DoEvents lets the load and show handlers run
    ''' before the asserts.
    ''' </summary>
    Private Sub Open()
        If m_Form Is Nothing Then m_Form = New frmMain
        m_Form.Show()
        Application.DoEvents()
    End Sub

    Private Sub m_Answer_Tick(sender As Object, e As EventArgs) Handles m_Answer.Tick
        ' The list is copied first, because answering a window can close it while the loop is
        ' still running.
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' A form whose private owner field holds a FileDialog is that dialog's window; for any
            ' other form, Dialog is Nothing.
            Dim Dialog As FileDialog = TryCast(Shown.GetType().GetField("owner", Flags)?.GetValue(Shown), FileDialog)
            ' A file dialog's window is shown again with the DialogResult of its last use.
            If Not Shown.Modal OrElse If(Dialog Is Nothing, Shown.DialogResult <> DialogResult.None, Not Shown.Visible) OrElse m_Answers.Count = 0 Then Continue For
            m_Shown.Add(If(CObj(Dialog), Shown).GetType().Name)
            Dim Answer As Object = m_Answers.Dequeue()
            If Dialog IsNot Nothing Then
                ' The queued path goes into the name box, and Open/Save is pressed as the user
                ' would press it.
                Field(Dialog, "fileNameComboBox").Text = Answer
                Field(Dialog, "openSaveButton").PerformClick()
            Else
                ' Setting DialogResult on a modal form ends its ShowDialog.
                Shown.DialogResult = Answer
            End If
        Next
    End Sub

    ''' <summary>
    ''' The controls are private fields declared on FileDialog itself, whichever dialog type owns
    ''' them.
    ''' </summary>
    Private Shared Function Field(Owner As Object, Name As String) As Object
        Return GetType(FileDialog).GetField(Name, Flags).GetValue(Owner)
    End Function

    ''' <summary>A control (its WithEvents property) or a field of the main window.</summary>
    Private Function Member(Name As String) As Object
        ' WithEvents controls are properties, so a property is looked up first; if the name is
        ' neither a property nor a field, GetField returns Nothing and the call fails.
        Dim Control As PropertyInfo = GetType(frmMain).GetProperty(Name, Flags)
        Return If(Control IsNot Nothing, Control.GetValue(m_Form), GetType(frmMain).GetField(Name, Flags).GetValue(m_Form))
    End Function

    Private Function Tools(Key As String) As Object
        Return Member("ToolbarsManager").Tools(Key)
    End Function

    Private Sub Click(Key As String)
        ' Calls the ribbon's handler directly with no sender, as a click on that tool would.
        GetType(frmMain).GetMethod("ToolbarsManager_ToolClick", Flags).Invoke(m_Form, {Nothing, New ToolClickEventArgs(Tools(Key))})
    End Sub

    ''' <summary>Remote_TCP_IP on the typed address.</summary>
    Private Sub Remote(Address As String)
        Tools("IP_Adress").Text = Address
        Click("Remote_TCP_IP")
    End Sub

    Private Function Node(Key As String) As UltraTreeNode
        ' Returns Nothing for a key that is not in the tree, which the loaded-configuration test
        ' asserts.
        Return Member("TreeAuswahl").GetNodeByKey(Key)
    End Function

    Private Function Tiles() As List(Of ucStation)
        Return m_Form.pnlOnlineÜbersicht.Controls.OfType(Of ucStation).ToList()
    End Function

    Private Function RibbonColour() As Color
        Return Member("ToolbarsManager").Ribbon.Tabs.All(0).Groups.All(0).Settings.Appearance.BackColor
    End Function

    ''' <summary>The event list as "level number|text", newest first.</summary>
    Private Function Events() As List(Of String)
        ' lvEvents is private to the event list control; column 1 holds the level's enum name,
        ' which is turned into its number.
        Dim List As ListView = GetType(ZALLENIX.EventList.ucEventList).GetField("lvEvents", Flags).GetValue(m_Form.EventList)
        Return List.Items.Cast(Of ListViewItem).Select(Function(Item) CByte([Enum].Parse(GetType(LogLevelEnum), Item.SubItems(1).Text)) & "|" & Item.SubItems(2).Text).ToList()
    End Function

    Private Function Temp(Name As String) As String
        Return Path.Combine(m_Folder, Name)
    End Function

    Private Function AppData(Name As String) As String
        Return Path.Combine(Allgemein.AppDataPathCurrentUser(), Name)
    End Function

    ''' <summary>The "pid arguments" lines the client stand-in of that name wrote.</summary>
    Private Shared Function Lines(Name As String) As String()
        Dim Args As String = Path.Combine(Allgemein.AppPath(), "XIBASE9", "BIN32", Name & ".args")
        ' A missing file gives an empty array, so the count is 0 and every line a client writes
        ' later counts as new.
        Return If(File.Exists(Args), File.ReadAllLines(Args), {})
    End Function

    Private Shared Function Station(FileName As String, ParamArray Names() As String) As String()
        Dim Element As XElement = XDocument.Load(FileName).Root.Elements().First()
        Return Names.Select(Function(Name) Element.Element(Name).Value).ToArray()
    End Function

    ''' <summary>A rights file with levels 1..9; from level From on Prozess and Verwaltung are granted.</summary>
    Private Shared Sub WriteRights(FileName As String, From As Integer)
        Dim Rights As New dsBenutzerRechtClass
        For Level As Integer = 1 To 9
            ' The arguments are the level, then Prozess, System, Statistik, Verwaltung and
            ' Systemtest.
            Rights.Benutzerecht.AddBenutzerechtRow(Level, Level >= From, False, False, Level >= From, False)
        Next
        Rights.WriteXml(FileName)
    End Sub

    Private Shared Function WaitFor(Condition As Func(Of Boolean), Optional ByVal Milliseconds As Integer = 15000) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        ' The condition is checked before any wait, so a condition that already holds returns at
        ' once; otherwise messages are pumped every 50 ms so that UI timers and invokes can run,
        ' and False is returned once the time limit is passed.
        Do Until Condition()
            If Watch.ElapsedMilliseconds > Milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return True
    End Function

End Class
