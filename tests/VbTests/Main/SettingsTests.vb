Imports System.Reflection
Imports System.Reflection.Emit
Imports System.ServiceProcess
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.AutoBackupClass
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib

''' <summary>The settings dialog driven through its handlers; a timer answers its dialogs and message boxes in order.</summary>
<Collection("MainWindow")>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' These flags reach public and non-public instance members alike, letting the tests read the
    ''' form's private controls and call its handlers.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "SettingsTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' S is the process-wide default settings object. The constructor saves its user-scoped values
    ''' and Dispose writes them back, so tests may change and save settings freely.
    ''' </summary>
    Private ReadOnly S As ZALLENIX.mProRemote.My.MySettings = ZALLENIX.mProRemote.My.MySettings.Default
    Private ReadOnly m_Saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' The environment variable and the UI culture are captured before the constructor changes
    ''' them, so Dispose can restore both.
    ''' </summary>
    Private ReadOnly m_ConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
    Private m_Log As New LogBuch
    Private m_Translate As ZallenixTranslate
    ''' <summary>
    ''' Each queued action answers the next modal form in the order the forms open; once the queue
    ''' is empty, the driver just closes a form with OK.
    ''' </summary>
    Private ReadOnly m_Answers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' Holds the modal forms already given an answer, so a form that stays open is not answered
    ''' again on later ticks.
    ''' </summary>
    Private ReadOnly m_Answered As New List(Of Form)
    ''' <summary>
    ''' Records each modal message box by its text, and each other dialog by its type name, in order
    ''' of appearance; the tests assert on this sequence.
    ''' </summary>
    Private ReadOnly m_Seen As New List(Of String)
    ''' <summary>
    ''' The timer polls every 50 ms for modal forms. It fires only while a message loop runs on this
    ''' thread, including the loop a modal ShowDialog runs itself.
    ''' </summary>
    Private WithEvents m_Driver As New Timer With {.Interval = 50}

    Public Sub New()
        ' Allgemein.AppDataPathCurrentUser (mProTree.xml, Benutzerrechte.xml) lies below XDG_CONFIG_HOME.
        Directory.CreateDirectory(m_Folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Folder)
        For Each p As Configuration.SettingsProperty In S.Properties
            ' Only user-scoped values are saved, because those are the ones Save writes back.
            If p.Attributes(GetType(Configuration.UserScopedSettingAttribute)) IsNot Nothing Then m_Saved(p.Name) = S(p.Name)
        Next
        ' An empty stations path and a user path inside the test folder give each test a fresh
        ' start without files from earlier runs.
        S.StationenPath = ""
        S.UserPath = m_Folder
        S.OpcOn = False
        S.CultureInfo = "de-DE"
        ' Mono has no CommonDocuments: the licence storage goes to the test folder, and My.Application.Info
        ' (version 1.0 as the program's) names it as company, the folder of AutoBackupParameters.xml.
        Dim licensing As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
        ' The licensing settings are reached by reflection through the type's name, with no
        ' compile-time reference to that assembly.
        licensing("LicenseStorageLocation") = Path.Combine(m_Folder, "CLS")
        ' The run-only dynamic assembly exists only to supply version 1.0 and the test folder as
        ' the company to the AssemblyInfo built from it below.
        Dim asm As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("SettingsTestsApp") With {.Version = New Version(1, 0, 0, 0)}, AssemblyBuilderAccess.Run,
            {New CustomAttributeBuilder(GetType(AssemblyCompanyAttribute).GetConstructor({GetType(String)}), {m_Folder.TrimStart("/"c)})})
        ' AppInfo swaps the assembly info cached in the program's My.Application, so code asking
        ' it for company or version sees these values; Dispose sets it back to Nothing.
        AppInfo(New ApplicationServices.AssemblyInfo(asm))
        ' The tests compare status-bar and message texts against this German translator, so they
        ' do not depend on literal strings.
        m_Translate = New ZallenixTranslate(m_Log, "ZALLENIX.mProRemote.Strings", "de-DE", "1.0.0.0")
        m_Driver.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The driver is stopped first, so it answers no more forms while they are being closed.
        m_Driver.Dispose()
        ' OpenForms is copied with ToArray because disposing a form removes it from that
        ' collection during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        ' A 200 ms pump lets queued messages of the closed forms run before the settings are
        ' restored and saved.
        Pump(200)
        For Each kv In m_Saved
            S(kv.Key) = kv.Value
        Next
        S.Save()
        AppInfo(Nothing)
        Threading.Thread.CurrentThread.CurrentUICulture = m_Culture
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_ConfigHome)
        Directory.Delete(m_Folder, True)
    End Sub

    Private Shared Sub AppInfo(info As ApplicationServices.AssemblyInfo)
        ' This sets the private m_AssemblyInfo field of ApplicationBase on the program's
        ' application object.
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Flags).SetValue(ZALLENIX.mProRemote.My.MyProject.Application, info)
    End Sub

    Private Sub Driver_Tick(sender As Object, e As EventArgs) Handles m_Driver.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' Only a visible modal form that has not been answered is handled, and Exit For limits
            ' each tick to one form, so answers are used strictly in queue order.
            If f.Modal AndAlso f.Visible AndAlso Not m_Answered.Contains(f) Then
                m_Answered.Add(f)
                ' When the form hides, it leaves m_Answered, so the same form shown again as a
                ' dialog gets a new answer.
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then m_Answered.Remove(f)
                ' Where the form has a field named msgbox_text, its value is recorded; otherwise
                ' the form's type name is.
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", Flags)
                m_Seen.Add(If(text Is Nothing, f.GetType().Name, CStr(text.GetValue(f))))
                ' Run from the message queue, so that message boxes the answer opens are answered too.
                Dim act As Action(Of Form) = If(m_Answers.Count > 0, m_Answers.Dequeue(), Sub(d) d.DialogResult = DialogResult.OK)
                f.BeginInvoke(New Action(Sub() act(f)))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches up the base types, because GetProperty and GetField with these flags do not return
    ''' private members declared in a base class. A name found on no type leaves c as Nothing and
    ''' throws.
    ''' </summary>
    Private Shared Function M(o As Object, name As String) As Object
        Dim c As Type = o.GetType()
        While c.GetProperty(name, Flags) Is Nothing AndAlso c.GetField(name, Flags) Is Nothing
            c = c.BaseType
        End While
        Return If(c.GetProperty(name, Flags) IsNot Nothing, c.GetProperty(name, Flags).GetValue(o), c.GetField(name, Flags).GetValue(o))
    End Function

    Private Shared Function Run(o As Object, name As String, ParamArray args() As Object) As Object
        ' Only the runtime type is searched, so the method must be declared on that type; the
        ' arguments are passed as given.
        Return o.GetType().GetMethod(name, Flags).Invoke(o, args)
    End Function

    ''' <summary>Shows the tab pages holding the control, as a user does before using it.</summary>
    Private Shared Function Reveal(o As Object, name As String) As Object
        ' Walking up from the control, every TabPage ancestor is selected in its TabControl, so a
        ' control inside nested tabs ends up on screen.
        Dim c As Control = M(o, name)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = p
            p = p.Parent
        End While
        ' DoEvents lets the tab switch run its handlers before the caller uses the control.
        Application.DoEvents()
        Return c
    End Function

    Private Shared Sub Click(o As Object, button As String)
        ' This is a late-bound call, so the named control must offer PerformClick, as a button
        ' does.
        Reveal(o, button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Sub Pump(ms As Integer)
        ' Waits by wall-clock time, calling DoEvents every 20 ms so timers and the driver's
        ' BeginInvoke answers keep running in the meantime.
        Dim until As Date = Now.AddMilliseconds(ms)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Answer to the next dialog: text boxes (name, text, ...), then a button.</summary>
    Private Sub Answer(button As String, ParamArray texts() As String)
        ' The texts come in pairs of a control name and its text: ("txtName", "Line1") sets
        ' txtName to Line1 before the button is clicked. An odd count fails at texts(i + 1).
        m_Answers.Enqueue(Sub(f)
                              For i As Integer = 0 To texts.Length - 1 Step 2
                                  M(f, texts(i)).Text = texts(i + 1)
                              Next
                              Click(f, button)
                          End Sub)
    End Sub

    Private Function OpenSettings(Optional state As ServiceControllerStatus = ServiceControllerStatus.Stopped) As frmEinstellungen
        ' The form is shown modeless, so the test drives it directly while the driver answers the
        ' modal dialogs it opens.
        Dim f As New frmEinstellungen(m_Log, m_Translate, state)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Node(f As Object, key As String, Optional tree As String = "TreeConfig") As UltraTreeNode
        ' GetNodeByKey returns Nothing when no node has that key; several tests use ?. on the
        ' result for that case.
        Return CType(M(f, tree), UltraTree).GetNodeByKey(key)
    End Function

    Private Function Plans() As stAutoBackupData()
        ' Reads the plans from the file under the company folder that the constructor set up,
        ' which is where OK writes them; the 4 is passed unchanged.
        Return New BackupParameterClass(Path.Combine(m_Folder, "mProRemote Professional", "AutoBackupParameters.xml"), 4).AutoBackupSettings
    End Function

    Private Shared Function Ips(plan As stAutoBackupData) As String()
        Return plan.Controllers.Select(Function(c) c.IpAddress).ToArray()
    End Function

    Private Const Station40 As String = "STATION;Host:127.0.0.40;Offline:offline.exe;Folder:/h0"

    ''' <summary>Line1 / Cell1 with one station per host (offline program and folder set).</summary>
    Private Function BuildStations(ParamArray hosts() As String) As frmEinstellungen
        Dim f As frmEinstellungen = OpenSettings()
        ' Each Answer is queued before the click that opens its dialog, because the driver takes
        ' the answer when the dialog appears.
        Answer("btnOk", "txtName", "Line1")
        Click(f, "btnAddMain")
        Answer("btnOk", "txtName", "Cell1")
        Click(f, "btnAddNode")
        For Each h As String In hosts
            ' Cell1 is selected again before each add, so every station lands under that cell.
            Node(f, "mn_Line1_n_Cell1").Selected = True
            Answer("btnOk", "txtName", "Station " & h, "txtHost", h, "txtOfflineExe", "offline.exe", "txtDefaultFolder", "/h0")
            Click(f, "btnAddMPro")
        Next
        ' One dialog each for the line and the cell plus one per host; a different count means a
        ' dialog was missing or an extra message box appeared.
        Assert.Equal(2 + hosts.Length, m_Seen.Count)
        Return f
    End Function

    Private Shared Sub Assign(f As frmEinstellungen, plan As Integer, key As String)
        ' The plan's tab (0-based) is selected first and then the tree node, so btnAddPlan adds
        ' that node to that plan.
        Reveal(f, "TabControlBackup").SelectedIndex = plan
        Node(f, key, "TreeBackup").Selected = True
        Click(f, "btnAddPlan")
    End Sub

    <Fact>
    Public Sub AllgemeinValuesSurviveOkAndRestart()
        Dim f As frmEinstellungen = OpenSettings()
        Dim level As Object = Reveal(f, "ceLogLevel")
        ' The Debug entry is found by its DataValue rather than by its position in the list.
        level.SelectedItem = CType(level.Items, IEnumerable).Cast(Of Infragistics.Win.ValueListItem).First(Function(i) i.DataValue = LogLevelEnum.Debug)
        M(f, "chkHexDumps").Checked = True
        M(f, "txtSyslogServer").Text = "127.0.0.41"
        M(f, "txtOpcServer").Text = "Test.OPCServer"
        M(f, "txtOpcUserKey").Text = "Level"
        M(f, "txtStationPfad").Text = m_Folder
        Click(f, "btnOK")
        ' Save followed by Reload round-trips the values through storage, so the asserts see what
        ' a restart would see.
        S.Save()
        S.Reload()

        ' The stations path, typed as a folder, is expected back with "\mProTree.xml" appended.
        Assert.Equal({CObj(LogLevelEnum.Debug), True, "127.0.0.41", "Test.OPCServer", "Level", m_Folder & "\mProTree.xml"},
                     {CType(S.LbLogLevel, LogLevelEnum), S.LbHexDumps, S.SyslogServer, S.OpcServer, S.OpcUserLevelKey, S.StationenPath})
    End Sub

    <Fact>
    Public Sub StationenTreeIsEditedImportedAndWrittenOnOk()
        Dim f As frmEinstellungen = BuildStations("127.0.0.40", "127.0.0.41")
        Dim cell As UltraTreeNode = Node(f, "mn_Line1_n_Cell1")
        cell.Nodes(0).Selected = True
        Answer("btnOk", "txtName", "Press", "txtHost", "127.0.0.42")
        Click(f, "btnEdit")
        ' The edit changes only Host in the key and keeps the offline program and folder.
        Assert.Equal("STATION;Host:127.0.0.42;Offline:offline.exe;Folder:/h0", cell.Nodes(0).Key)
        Click(f, "btnDown")
        Assert.Equal("Press", cell.Nodes(1).Text)
        Click(f, "btnUp")
        Dim menu As ContextMenuStrip = M(f, "TreeConfig").ContextMenuStrip
        menu.Show(M(f, "TreeConfig"), 5, 5)
        ' The delete entry is found by its translated caption.
        menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = m_Translate.TranslateText("Löschen")).PerformClick()
        Application.DoEvents()
        Assert.Equal({"Station 127.0.0.41"}, cell.Nodes.Cast(Of UltraTreeNode).Select(Function(n) n.Text).ToArray())
        ' TorqueNet import into a new line (confirmed, then the file chosen in Mono's file dialog).
        Dim import As String = Path.Combine(m_Folder, "torquenet.xml")
        File.WriteAllText(import, "<Rows><Row><Name>Hall/Robot</Name><Ip_Address>127.0.0.43</Ip_Address></Row></Rows>")
        Answer("btnOk", "txtName", "Line2")
        Click(f, "btnAddMain")
        ' Two answers are queued: OK for the confirmation, then the file dialog, whose controls
        ' are reached through its "owner" object.
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.OK)
        m_Answers.Enqueue(Sub(d)
                              M(M(d, "owner"), "fileNameComboBox").Text = import
                              M(M(d, "owner"), "openSaveButton").PerformClick()
                          End Sub)
        Click(f, "btnTorqueNetImport")
        ' The name "Hall/Robot" is split: Hall becomes the parent node, and Robot becomes the
        ' station text checked in the written file below.
        Assert.Equal("Hall", Node(f, "STATION;Host:127.0.0.43").Parent.Text)
        ' OK writes the tree for this user and, allowed to overwrite it, the network copy.
        M(f, "txtStationPfad").Text = Path.Combine(m_Folder, "net.xml")
        ' An existing file at the network path triggers the overwrite question, which the next
        ' answer confirms with Yes.
        File.WriteAllText(Path.Combine(m_Folder, "net.xml"), "old")
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.Yes)
        Click(f, "btnOK")

        Dim written As String = File.ReadAllText(Path.Combine(Allgemein.AppDataPathCurrentUser(), "mProTree.xml"))
        Assert.Contains("Key=""STATION;Host:127.0.0.43"" Text=""Robot""", written)
        Assert.DoesNotContain("PARAMETER:", written)
        Assert.Equal(written, File.ReadAllText(Path.Combine(m_Folder, "net.xml")))
    End Sub

    <Fact>
    Public Sub RemoteControlSwitchesLanguageAndFoldersSurviveOk()
        Dim f As frmEinstellungen = OpenSettings()
        Dim language As Object = Reveal(f, "ceLanguage")
        ' The language list holds exactly these three cultures in this order, so index 2 selects
        ' fr-FR.
        Assert.Equal({"de-DE", "en-US", "fr-FR"}, CType(language.Items, IEnumerable).Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) CStr(i.DataValue)).ToArray())
        language.SelectedIndex = 2
        M(f, "cbAutoClose").Checked = False
        M(f, "cbSystrayLaunch").Checked = True
        M(f, "txtSoftwareRefreshTime").Text = "30"
        M(f, "txtSoftwareSource").Text = "/sw"
        M(f, "txtBackupDest").Text = "/backup"
        M(f, "cbIpAddress").Checked = False
        M(f, "cbDate").Checked = True
        ' With the IP address unticked and the date ticked, the example path shows the controller
        ' name and the date only; this combination is expected to be stored as format 5.
        Assert.Equal("[ Controllername ]_[ YYYY-MM-DD ]", M(f, "lblPathExample").Text)
        Click(f, "btnOK")
        S.Save()
        S.Reload()

        Assert.Equal({CObj("fr-FR"), False, True, 30, "/sw", "/backup", 5},
                     {S.CultureInfo, S.CloseClientOnStop, S.SystrayLaunch, S.SwInfoRefreshTime, S.DefaultInstallPath, S.DefaultParameterBackupPath, S.ParameterBackupFolderFormat})
    End Sub

    <Fact>
    Public Sub UserRightsGridIsReadFromAndWrittenToItsFile()
        Dim f As frmEinstellungen = OpenSettings()
        ' With the dialog open on Allgemein, the box shows and hides the Benutzerrecht tab.
        Dim box As Object = Reveal(f, "chkOpcUserKennung")
        Dim tabs As TabControl = M(f, "TabControlEinstellungen")
        Dim allgemein As TabPage = tabs.SelectedTab
        Dim rights As TabPage = M(f, "gridBenutzerrechte").Parent
        ' Ticking True, False, True checks that the tab appears and disappears each time while the
        ' Allgemein tab stays selected.
        For Each ticked As Boolean In {True, False, True}
            box.Focus()
            box.Checked = ticked
            Pump(300)
            Assert.Equal(ticked, tabs.TabPages.Contains(rights))
            Assert.Same(allgemein, tabs.SelectedTab)
        Next
        ' Toggling the box must not raise any message box or dialog.
        Assert.Empty(m_Seen)
        Assert.Equal(9, Reveal(f, "gridBenutzerrechte").Rows.Count)
        ' Row 2 is changed so that the reopened dialog can show whether the file was read back;
        ' its first three values are expected to be 3, True, False.
        f.DsBenutzerRecht.Benutzerecht(2)("Prozessprogrammierung") = True
        Click(f, "btnOK")

        ' The box was left ticked, so OK is expected to store OpcOn as True.
        Assert.True(S.OpcOn)
        Assert.True(File.Exists(Path.Combine(m_Folder, "Benutzerrechte.xml")))
        ' The stored rights path shows as it is, and an OK without a change keeps it.
        Dim again As frmEinstellungen = OpenSettings()
        Assert.Equal({3, True, False}, again.DsBenutzerRecht.Benutzerecht(2).ItemArray.Take(3).ToArray())
        Dim stored As String = S.UserPath
        Assert.Equal(stored, M(again, "txtBenutzerRechtePfad").Text)
        Click(again, "btnOK")
        Assert.Equal(stored, S.UserPath)
    End Sub

    <Fact>
    Public Sub BackupPlansStoreControllersAndTheTestBackupShowsTheServiceResult()
        Click(BuildStations("127.0.0.40", "127.0.0.41"), "btnOK")
        ' The master side of the shared memory acts as the service: it sees the plan number the
        ' form writes, and the test writes results through it.
        Dim service As New SharedMemoryClass(enProcessTyp.enProcessMaster)
        Dim f As frmEinstellungen = OpenSettings(ServiceControllerStatus.Running)
        Assign(f, 1, "mn_Line1_n_Cell1")
        ' Moving a controller of plan 2 to plan 1 is confirmed in frmAcceptCopy.
        Answer("btnZuweisen")
        Assign(f, 0, Station40)
        f.UcBackupPlan1.nudPeriode.Value = 7
        f.UcBackupPlan1.txtBackupZielpfad.Text = m_Folder
        ' The test backup ends at the licence, which the stand-in refuses.
        f.UcBackupPlan1.btnTest.PerformClick()
        Assert.Equal(m_Translate.TranslateText("ParameterBackupLicenseNotInstalled"), f.StatusBarPlanBackupState.Text)
        ' Behind the check: the plan goes to the service (polling every 500 ms), which reports the result.
        M(f, "m_SharedMemory").BackupPlanNoActive = 1
        Run(f, "UpdateActiveBackupInfo")
        Assert.True(M(f, "m_TestBackupActivated"))
        Pump(800)
        Assert.Equal(1, service.BackupPlanNoActive)
        ' The service resets both plan numbers; the memory may hold a test plan of a former run.
        service.TestBackupPlanState = SharedMemoryClass.BackupStatusEnum.Succeeded
        service.TestPlanNo = 0
        service.BackupPlanNoActive = 0
        Pump(800)
        ' The timeout handler is called directly so the result is shown at once instead of after
        ' the timer fires.
        Run(f, "tmrTimeout_Tick", Nothing, EventArgs.Empty)
        Assert.Equal(m_Translate.TranslateText("ParameterBackupSucceeded"), f.StatusBarPlanBackupState.Text)
        Click(f, "btnOK")

        Assert.Equal({"127.0.0.40"}, Ips(Plans(0)))
        Assert.Equal({"127.0.0.41"}, Ips(Plans(1)))
        Assert.Equal({CObj(7), m_Folder}, {Plans(0).PlanInterval, Plans(0).DestinationPath})
    End Sub

    <Fact>
    Public Sub DeletedStationLeavesItsPlanAndRenamedLineKeepsItsName()
        Click(BuildStations("127.0.0.40", "127.0.0.41"), "btnOK")
        Dim f As frmEinstellungen = OpenSettings()
        Assign(f, 0, "mn_Line1")
        Node(f, Station40).Selected = True
        Click(f, "btnDelete")
        Assert.Equal(1, Node(f, "mn_Line1_n_Cell1").Nodes.Count)
        Click(f, "btnOK")
        Assert.Equal({"127.0.0.41"}, Ips(Plans(0)))
        ' A line renamed to Line9 takes the key of a line Line9; a new line Line9 is refused by its name.
        Node(f, "mn_Line1").Selected = True
        Answer("btnOk", "txtName", "Line9")
        Click(f, "btnEdit")
        ' After the rename, a new main node named Line9 is refused, and the status bar names the
        ' duplicate.
        Answer("btnOk", "txtName", "Line9")
        Click(f, "btnAddMain")
        Assert.Equal(String.Format(m_Translate.TranslateText("MainNodeNameAlreadyExists"), "Line9"), M(f, "StatusBarEinstellungen").Text)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsStoredEncodedAndOpensTheSettings()
        ' The old password "alt" is stored encoded with the program's code, in the form the change
        ' dialog compares against.
        S.UserPasswort = New CptPassword().EncodeString("alt", frmMain.PasswortCode)
        ' A wrong old password, then a differing repeat, are refused while the dialog stays open.
        m_Answers.Enqueue(Sub(d)
                              ' Three tries are made in one dialog: a wrong old password, a
                              ' differing repeat, and the correct pair; the sequence of forms and
                              ' messages seen is asserted below.
                              For Each entry As String() In {({"falsch", "neu"}), ({"alt", "neo"}), ({"alt", "neu"})}
                                  M(d, "txtOldPw").Text = entry(0)
                                  M(d, "txtNewPw").Text = "neu"
                                  M(d, "txtNewPwRe").Text = entry(1)
                                  Click(d, "btnOk")
                              Next
                          End Sub)
        Click(OpenSettings(), "btnPwChange")
        Assert.Equal({"frmChangePassword", m_Translate.TranslateText("PasswordAccessDenied"), m_Translate.TranslateText("PasswordConfirm")}, m_Seen.ToArray())
        Assert.Equal("neu", New CptPassword().DecodeString(S.UserPasswort, frmMain.PasswortCode))
        ' The stored value must not be the plain text, while decoding it gives "neu".
        Assert.NotEqual("neu", S.UserPasswort)

        ' Einstellungen in the main window: a wrong password asks again, the new one opens the settings.
        Dim main As New frmMain()
        ' Queued answers: the now-wrong "alt" first, then a check of the AccessDenied text and the
        ' entry of "neu", and finally Cancel for the settings form; Skip(3) passes over the
        ' entries of the first part.
        Answer("OK", "PasswordTextBox", "alt")
        m_Answers.Enqueue(Sub(d)
                              Assert.Equal(m_Translate.TranslateText("AccessDenied"), M(d, "txtInfo").Text)
                              M(d, "PasswordTextBox").Text = "neu"
                              Click(d, "OK")
                          End Sub)
        Answer("btnCancel")
        Run(main, "ShowSettings")
        Assert.Equal({"frmLogin", "frmLogin", "frmEinstellungen"}, m_Seen.Skip(3).ToArray())
        main.Dispose()
    End Sub

    <Fact>
    Public Sub OpcLevelNineOpensTheSettingsAndTheMainWindowReloadsItsTree()
        Click(BuildStations("127.0.0.40"), "btnOK")
        S.OpcOn = True
        S.OpcUserLevelKey = "Level"
        ' The rights file the settings name is there already.
        File.Copy(Path.Combine(Allgemein.AppDataPathCurrentUser(), "Benutzerrechte.xml"), Path.Combine(m_Folder, "Benutzerrechte.xml"))
        OPCAutomation.OPCServer.Items("Level") = "9"
        Dim main As New frmMain()
        Dim opc As New CPTOPC(S.OpcServer, {"Level"}, m_Log)
        opc.ConnectOpc()
        ' The OPC connection reading Level 9 is put into the main window's m_OpcServer property by
        ' reflection; the test then expects the settings to open with no login dialog before them.
        main.GetType().GetProperty("m_OpcServer", Flags).SetValue(main, opc)
        ' OK asks before it overwrites the rights file the settings name; a new language asks
        ' whether to end the program for the restart.
        m_Answers.Enqueue(Sub(d)
                              Reveal(d, "ceLanguage").SelectedIndex = 1
                              Click(d, "btnOK")
                          End Sub)
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.No)
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.Cancel)
        Run(main, "ShowSettings")
        opc.DisconnectOpc()
        M(main, "m_OpcServer").DisconnectOpc()
        OPCAutomation.OPCServer.Items.TryRemove("Level", Nothing)
        Assert.Equal("frmEinstellungen", m_Seen(3))
        Assert.Equal(String.Format(m_Translate.TranslateText("FileExistsOverwrite"), S.UserPath), m_Seen(4))
        Assert.StartsWith("Die Spracheinstellung wurde geändert", m_Seen(5))
        Assert.Equal("en-US", S.CultureInfo)
        ' After the settings close, the main window's tree is expected to show the station built
        ' at the start.
        Assert.Equal("Station 127.0.0.40", Node(main, "mn_Line1_n_Cell1", "TreeAuswahl").Nodes(0).Text)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub RenamedLineAndGroupTakeTheKeysOfTheirAdding()
        ' With no hosts, only Line1 and Cell1 are created.
        Dim f As frmEinstellungen = BuildStations()
        Node(f, "mn_Line1_n_Cell1").Selected = True
        Answer("btnOk", "txtName", "Sub1")
        Click(f, "btnAddNode")
        Answer("btnOk", "txtName", "Sub2")
        Click(f, "btnEdit")
        Node(f, "mn_Line1").Selected = True
        Answer("btnOk", "txtName", "Line9")
        Click(f, "btnEdit")
        ' The keys are expected to follow the new names; ?. yields Nothing for a missing node, so
        ' the assert shows which key did not match.
        Assert.Equal({"Sub2", "Line9"}, {Node(f, "mn_Line1_n_Cell1_n_Sub2")?.Text, Node(f, "mn_Line9")?.Text})
    End Sub

    <Fact>
    Public Sub ImportedStationsKeepTheirPlanOnOkAndLeaveItWhenDeleted()
        Click(BuildStations("127.0.0.40", "127.0.0.41"), "btnOK")
        Dim f As frmEinstellungen = OpenSettings()
        Assign(f, 0, "mn_Line1")
        ' The import replaces the cell's stations by ones with the same addresses, without parameter nodes.
        Dim import As String = Path.Combine(m_Folder, "torquenet.xml")
        ' The rows reuse the two addresses under new names, replacing the cell's stations.
        File.WriteAllText(import, "<Rows><Row><Name>Robot</Name><Ip_Address>127.0.0.40</Ip_Address></Row>" &
                                  "<Row><Name>Press</Name><Ip_Address>127.0.0.41</Ip_Address></Row></Rows>")
        Node(f, "mn_Line1_n_Cell1").Selected = True
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.OK)
        m_Answers.Enqueue(Sub(d)
                              M(M(d, "owner"), "fileNameComboBox").Text = import
                              M(M(d, "owner"), "openSaveButton").PerformClick()
                          End Sub)
        Click(f, "btnTorqueNetImport")
        Node(f, "STATION;Host:127.0.0.40").Selected = True
        Click(f, "btnDelete")
        ' After the imported station is deleted, it is expected to have no plan, which the form
        ' reports as -1.
        Assert.Equal(-1, Run(f, "GetBackupPlanForController", "Robot", "127.0.0.40"))
        Click(f, "btnOK")

        Assert.Equal({"127.0.0.41"}, Ips(Plans(0)))
    End Sub

    <Fact>
    Public Sub BackupPlanFolderFormatIsLoadedAsStored()
        Dim f As frmEinstellungen = OpenSettings()
        ' Switching to tab 1 and back loads plan 0 again before its folder format is read.
        Reveal(f, "TabControlBackup").SelectedIndex = 1
        Reveal(f, "TabControlBackup").SelectedIndex = 0
        ' A new plan shows the controller name alone; a stored date-only format replaces it.
        Assert.Equal(1, f.UcBackupPlan1.GetBackupFolderFormatForService())
        f.UcBackupPlan1.SetBackupFolderSettingsForService(4)
        Assert.Equal(4, f.UcBackupPlan1.GetBackupFolderFormatForService())
    End Sub

    <Fact>
    Public Sub ConfirmedOverwriteWritesTheRightsFile()
        S.OpcOn = True
        Dim network As String = Path.Combine(m_Folder, "Benutzerrechte.xml")
        ' An existing file at the user path triggers the overwrite question; the test expects it
        ' to be the first message and expects the user's copy to be written over the file once it
        ' is confirmed with Yes.
        File.WriteAllText(network, "old")
        Dim f As frmEinstellungen = OpenSettings()
        f.DsBenutzerRecht.Benutzerecht(4)("Verwaltung") = True
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.Yes)
        Click(f, "btnOK")

        Assert.Equal(String.Format(m_Translate.TranslateText("FileExistsOverwrite"), S.UserPath), m_Seen(0))
        Assert.Equal(File.ReadAllText(Path.Combine(Allgemein.AppDataPathCurrentUser(), "Benutzerrechte.xml")), File.ReadAllText(network))
    End Sub
End Class
