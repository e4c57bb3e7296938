Imports System.Configuration
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.ServiceProcess
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.AutoBackupClass
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib

''' <summary>
''' The settings dialog driven through its own handlers; the modal dialogs and message boxes it opens are
''' answered by a timer, in order. Values are read back after OK and a reload of the settings.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "SettingsTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Settings As ApplicationSettingsBase = CType(Type.GetType("ZALLENIX.mProRemote.My.MySettings, ZALLENIX.mProRemote").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    Private ReadOnly m_Saved As New Dictionary(Of String, Object)
    Private ReadOnly m_App As Object = Type.GetType("ZALLENIX.mProRemote.My.MyProject, ZALLENIX.mProRemote").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
    Private ReadOnly m_ConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
    Private m_Log As New LogBuch
    Private m_Translate As ZallenixTranslate
    Private ReadOnly m_Answers As New Queue(Of Action(Of Form))
    Private ReadOnly m_Answered As New List(Of Form)
    Private ReadOnly m_Seen As New List(Of String)
    Private WithEvents m_Driver As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        ' Allgemein.AppDataPathCurrentUser (mProTree.xml, Benutzerrechte.xml) lies below XDG_CONFIG_HOME.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Folder)
        For Each p As SettingsProperty In m_Settings.Properties
            If p.Attributes(GetType(UserScopedSettingAttribute)) IsNot Nothing Then m_Saved(p.Name) = m_Settings(p.Name)
        Next
        m_Settings("StationenPath") = ""
        m_Settings("UserPath") = ""
        m_Settings("OpcOn") = False
        m_Settings("CultureInfo") = "de-DE"
        ' Mono has no CommonDocuments: the licensing storage goes to the test folder, and My.Application.Info
        ' (version 1.0 as the program's) names the test folder as company, the folder of AutoBackupParameters.xml.
        CType(Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)("LicenseStorageLocation") = Path.Combine(m_Folder, "CLS")
        Dim asm As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("SettingsTestsApp") With {.Version = New Version(1, 0, 0, 0)}, AssemblyBuilderAccess.Run,
            {New CustomAttributeBuilder(GetType(AssemblyCompanyAttribute).GetConstructor({GetType(String)}), {m_Folder.TrimStart("/"c)})})
        AppInfo(New ApplicationServices.AssemblyInfo(asm))
        m_Translate = New ZallenixTranslate(m_Log, "ZALLENIX.mProRemote.Strings", "de-DE", "1.0.0.0")
        m_Driver.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Driver.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        For Each kv In m_Saved
            m_Settings(kv.Key) = kv.Value
        Next
        m_Settings.Save()
        AppInfo(Nothing)
        Threading.Thread.CurrentThread.CurrentUICulture = m_Culture
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_ConfigHome)
        Directory.Delete(m_Folder, True)
    End Sub

    Private Sub AppInfo(info As ApplicationServices.AssemblyInfo)
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Flags).SetValue(m_App, info)
    End Sub

    ''' <summary>Answers each modal form once per showing; a message box is noted and, unless queued, confirmed.</summary>
    Private Sub Driver_Tick(sender As Object, e As EventArgs) Handles m_Driver.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible AndAlso Not m_Answered.Contains(f) Then
                m_Answered.Add(f)
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then m_Answered.Remove(f)
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", Flags)
                m_Seen.Add(If(text Is Nothing, f.GetType().Name, CStr(text.GetValue(f))))
                ' Run from the message queue, so that message boxes the answer opens are answered too.
                Dim act As Action(Of Form) = If(m_Answers.Count > 0, m_Answers.Dequeue(), Sub(d) d.DialogResult = DialogResult.OK)
                f.BeginInvoke(New Action(Sub() act(f)))
                Exit For
            End If
        Next
    End Sub

    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Dim p As PropertyInfo = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return CType(p.GetValue(o), T)
        Dim c As Type = o.GetType()
        While c.GetField(name, Flags) Is Nothing
            c = c.BaseType
        End While
        Return CType(c.GetField(name, Flags).GetValue(o), T)
    End Function

    Private Shared Function Run(o As Object, name As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, Flags).Invoke(o, args)
    End Function

    ''' <summary>Shows the tab pages holding the control, as a user does before using it.</summary>
    Private Shared Function Reveal(Of T As Control)(o As Object, name As String) As T
        Dim c As Control = Member(Of Control)(o, name)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        End While
        Application.DoEvents()
        Return CType(c, T)
    End Function

    Private Shared Sub Click(o As Object, button As String)
        Reveal(Of Button)(o, button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Queues the answer to the next dialog: fills its text boxes (name, text, ...) and clicks a button.</summary>
    Private Sub Answer(button As String, ParamArray texts() As String)
        m_Answers.Enqueue(Sub(f)
                              For i As Integer = 0 To texts.Length - 1 Step 2
                                  Member(Of Control)(f, texts(i)).Text = texts(i + 1)
                              Next
                              Click(f, button)
                          End Sub)
    End Sub

    Private Function OpenSettings(Optional state As ServiceControllerStatus = ServiceControllerStatus.Stopped) As frmEinstellungen
        Dim f As New frmEinstellungen(m_Log, m_Translate, state)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Tree(f As Object, Optional name As String = "TreeConfig") As UltraTree
        Return Member(Of UltraTree)(f, name)
    End Function

    Private ReadOnly Property Plans As BackupParameterClass
        Get
            Return New BackupParameterClass(Path.Combine(m_Folder, "mProRemote Professional", "AutoBackupParameters.xml"), 4)
        End Get
    End Property

    ''' <summary>Line1 / Cell1 with one station per host (offline program and folder set), saved with OK.</summary>
    Private Function BuildStations(ParamArray hosts() As String) As frmEinstellungen
        Dim f As frmEinstellungen = OpenSettings()
        Answer("btnOk", "txtName", "Line1")
        Click(f, "btnAddMain")
        Answer("btnOk", "txtName", "Cell1")
        Click(f, "btnAddNode")
        For Each h As String In hosts
            Tree(f).GetNodeByKey("mn_Line1_n_Cell1").Selected = True
            Answer("btnOk", "txtName", "Station " & h, "txtHost", h, "txtOfflineExe", "offline.exe", "txtDefaultFolder", "/h0")
            Click(f, "btnAddMPro")
        Next
        Assert.Equal(2 + hosts.Length, m_Seen.Count)
        Return f
    End Function

    ''' <summary>Assigns the station or group node of the backup tree to a plan (tab index) with the arrow button.</summary>
    Private Shared Sub Assign(f As frmEinstellungen, plan As Integer, nodeKey As String)
        Dim tabs As TabControl = Reveal(Of TabControl)(f, "TabControlBackup")
        tabs.SelectedIndex = plan
        Application.DoEvents()
        Tree(f, "TreeBackup").GetNodeByKey(nodeKey).Selected = True
        Click(f, "btnAddPlan")
    End Sub

    <Fact>
    Public Sub AllgemeinValuesSurviveOkAndRestart()
        Dim f As frmEinstellungen = OpenSettings()
        Dim level As UltraComboEditor = Reveal(Of UltraComboEditor)(f, "ceLogLevel")
        level.SelectedItem = level.Items.Cast(Of Infragistics.Win.ValueListItem).First(Function(i) CInt(i.DataValue) = LogLevelEnum.Debug)
        Member(Of CheckBox)(f, "chkHexDumps").Checked = True
        Member(Of Control)(f, "txtSyslogServer").Text = "127.0.0.41"
        Member(Of Control)(f, "txtOpcServer").Text = "Test.OPCServer"
        Member(Of Control)(f, "txtOpcUserKey").Text = "Level"
        Member(Of Control)(f, "txtStationPfad").Text = m_Folder
        Click(f, "btnOK")
        m_Settings.Save()
        m_Settings.Reload()

        Assert.Equal({CObj(CByte(LogLevelEnum.Debug)), True, "127.0.0.41", "Test.OPCServer", "Level", m_Folder & "\mProTree.xml"},
                     {m_Settings("LbLogLevel"), m_Settings("LbHexDumps"), m_Settings("SyslogServer"), m_Settings("OpcServer"), m_Settings("OpcUserLevelKey"), m_Settings("StationenPath")})
        Dim g As frmEinstellungen = OpenSettings()
        Assert.Equal(LogLevelEnum.Debug, CType(Member(Of UltraComboEditor)(g, "ceLogLevel").SelectedItem.DataValue, LogLevelEnum))
        Assert.Equal("Test.OPCServer", Member(Of Control)(g, "txtOpcServer").Text)
    End Sub

    <Fact>
    Public Sub StationenTreeIsEditedImportedAndWrittenOnOk()
        Dim f As frmEinstellungen = BuildStations("127.0.0.40", "127.0.0.41")
        Dim cell As UltraTreeNode = Tree(f).GetNodeByKey("mn_Line1_n_Cell1")
        Assert.Equal("STATION;Host:127.0.0.41;Offline:offline.exe;Folder:/h0", cell.Nodes(1).Key)
        cell.Nodes(0).Selected = True
        Answer("btnOk", "txtName", "Press", "txtHost", "127.0.0.42")
        Click(f, "btnEdit")
        Assert.Equal("STATION;Host:127.0.0.42;Offline:offline.exe;Folder:/h0", cell.Nodes(0).Key)
        Click(f, "btnDown")
        Assert.Equal("Press", cell.Nodes(1).Text)
        Click(f, "btnUp")
        Dim menu As ContextMenuStrip = Tree(f).ContextMenuStrip
        menu.Show(Tree(f), 5, 5)
        menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = m_Translate.TranslateText("Löschen")).PerformClick()
        Application.DoEvents()
        Assert.Equal({"Station 127.0.0.41"}, cell.Nodes.Cast(Of UltraTreeNode).Select(Function(n) n.Text).ToArray())
        ' TorqueNet import into a new line: groups from the name path, stations keyed by address.
        Dim import As String = Path.Combine(m_Folder, "torquenet.xml")
        File.WriteAllText(import, "<Rows><Row><Name>Hall/Robot</Name><Ip_Address>127.0.0.43</Ip_Address></Row></Rows>")
        Answer("btnOk", "txtName", "Line2")
        Click(f, "btnAddMain")
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.OK)
        m_Answers.Enqueue(Sub(d)
                              Dim dialog As Object = Member(Of Object)(d, "owner")
                              Member(Of Control)(dialog, "fileNameComboBox").Text = import
                              Member(Of Button)(dialog, "openSaveButton").PerformClick()
                          End Sub)
        Click(f, "btnTorqueNetImport")
        Assert.Equal("Hall", Tree(f).GetNodeByKey("STATION;Host:127.0.0.43").Parent.Text)
        ' OK writes the tree for this user and, asked to overwrite it, the network copy.
        Member(Of Control)(f, "txtStationPfad").Text = Path.Combine(m_Folder, "net.xml")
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
        Dim language As UltraComboEditor = Reveal(Of UltraComboEditor)(f, "ceLanguage")
        Assert.Equal({"de-DE", "en-US", "fr-FR"}, language.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) CStr(i.DataValue)).ToArray())
        language.SelectedIndex = 2
        Member(Of CheckBox)(f, "cbAutoClose").Checked = False
        Member(Of CheckBox)(f, "cbSystrayLaunch").Checked = True
        Member(Of CheckBox)(f, "cbAllowExcelExport").Checked = False
        Member(Of Control)(f, "txtSoftwareRefreshTime").Text = "30"
        Member(Of Control)(f, "txtSoftwareSource").Text = "/sw"
        Member(Of Control)(f, "txtBackupDest").Text = "/backup"
        Member(Of CheckBox)(f, "cbIpAddress").Checked = False
        Member(Of CheckBox)(f, "cbDate").Checked = True
        Assert.Equal("[ Controllername ]_[ YYYY-MM-DD ]", Member(Of Control)(f, "lblPathExample").Text)
        Click(f, "btnOK")
        m_Settings.Save()
        m_Settings.Reload()

        Assert.Equal({CObj("fr-FR"), False, True, False, 30, "/sw", "/backup", 5},
                     {m_Settings("CultureInfo"), m_Settings("CloseClientOnStop"), m_Settings("SystrayLaunch"), m_Settings("ExcelExport"),
                      m_Settings("SwInfoRefreshTime"), m_Settings("DefaultInstallPath"), m_Settings("DefaultParameterBackupPath"), m_Settings("ParameterBackupFolderFormat")})
    End Sub

    <Fact>
    Public Sub UserRightsGridIsReadFromAndWrittenToItsFile()
        Dim f As frmEinstellungen = OpenSettings()
        Member(Of CheckBox)(f, "chkOpcUserKennung").Checked = True
        Dim rights As DataSet = Member(Of DataSet)(f, "DsBenutzerRecht")
        Assert.Equal(9, Reveal(Of DataGridView)(f, "gridBenutzerrechte").Rows.Count)
        rights.Tables("Benutzerecht").Rows(2)("Prozessprogrammierung") = True
        Click(f, "btnOK")

        Dim g As frmEinstellungen = OpenSettings()
        Assert.True(m_Settings("OpcOn"))
        Assert.Equal({3, True, False}, Member(Of DataSet)(g, "DsBenutzerRecht").Tables("Benutzerecht").Rows(2).ItemArray.Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub BackupPlansAssignMoveAndStoreControllers()
        Click(BuildStations("127.0.0.40", "127.0.0.41"), "btnOK")
        Dim f As frmEinstellungen = OpenSettings()
        Assign(f, 1, "mn_Line1_n_Cell1")
        ' Moving a controller of plan 2 to plan 1 is confirmed in frmAcceptCopy.
        Answer("btnZuweisen")
        Assign(f, 0, "STATION;Host:127.0.0.40;Offline:offline.exe;Folder:/h0")
        Dim plan As ucBackupPlan = Member(Of ucBackupPlan)(f, "UcBackupPlan1")
        plan.nudPeriode.Value = 7
        plan.txtBackupZielpfad.Text = m_Folder
        ' The test backup ends at the licence, which the stand-in refuses.
        plan.btnTest.PerformClick()
        Assert.Equal(m_Translate.TranslateText("ParameterBackupLicenseNotInstalled"), Member(Of Control)(f, "StatusBarPlanBackupState").Text)
        Click(f, "btnOK")

        Dim stored As stAutoBackupData() = Plans.AutoBackupSettings
        Assert.Equal({"127.0.0.40"}, stored(0).Controllers.Select(Function(c) c.IpAddress).ToArray())
        Assert.Equal({"127.0.0.41"}, stored(1).Controllers.Select(Function(c) c.IpAddress).ToArray())
        Assert.Equal({CObj(7), m_Folder}, {stored(0).PlanInterval, stored(0).DestinationPath})
    End Sub

    <Fact>
    Public Sub DeletedStationLeavesItsPlanAndRenamedLineKeepsItsName()
        Click(BuildStations("127.0.0.40", "127.0.0.41"), "btnOK")
        Dim f As frmEinstellungen = OpenSettings()
        Assign(f, 0, "mn_Line1")
        Tree(f).GetNodeByKey("STATION;Host:127.0.0.40;Offline:offline.exe;Folder:/h0").Selected = True
        Click(f, "btnDelete")
        Assert.Equal(1, Tree(f).GetNodeByKey("mn_Line1_n_Cell1").Nodes.Count)
        Click(f, "btnOK")
        Assert.Equal({"127.0.0.41"}, Plans.AutoBackupSettings(0).Controllers.Select(Function(c) c.IpAddress).ToArray())
        ' A line renamed to Line9 keeps its key; a new line Line9 clashes by name, not by key.
        Tree(f).GetNodeByKey("mn_Line1").Selected = True
        Answer("btnOk", "txtName", "Line9")
        Click(f, "btnEdit")
        Answer("btnOk", "txtName", "Line9")
        Click(f, "btnAddMain")
        Assert.Equal(String.Format(m_Translate.TranslateText("MainNodeNameAlreadyExists"), "Line9"), Member(Of Control)(f, "StatusBarEinstellungen").Text)
    End Sub

    <Fact>
    Public Sub TestBackupHandsThePlanToTheServiceAndShowsItsResult()
        Click(BuildStations("127.0.0.40"), "btnOK")
        ' The backup service's side of the shared memory.
        Dim service As New SharedMemoryClass(enProcessTyp.enProcessMaster)
        Dim f As frmEinstellungen = OpenSettings(ServiceControllerStatus.Running)
        Assign(f, 0, "mn_Line1")
        Dim plan As ucBackupPlan = Member(Of ucBackupPlan)(f, "UcBackupPlan1")
        plan.txtBackupZielpfad.Text = m_Folder
        plan.DestPath = m_Folder
        ' Behind the licence check of UcBackupPlanAll_TestBackupPlan:
        Member(Of SharedMemoryClass)(f, "m_SharedMemory").BackupPlanNoActive = 1
        Run(f, "UpdateActiveBackupInfo")
        Assert.True(Member(Of Boolean)(f, "m_TestBackupActivated"))
        Assert.Equal(m_Folder, Plans.AutoBackupSettings(0).DestinationPath)
        service.TestBackupPlanState = SharedMemoryClass.BackupStatusEnum.Succeeded
        service.BackupPlanNoActive = 0
        Threading.Thread.Sleep(1200)
        Run(f, "tmrTimeout_Tick", Nothing, EventArgs.Empty)
        Assert.Equal(m_Translate.TranslateText("ParameterBackupSucceeded"), Member(Of Control)(f, "StatusBarPlanBackupState").Text)
        Assert.True(Member(Of Control)(f, "btnOK").Enabled)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsStoredEncodedAndOpensTheSettings()
        m_Settings("UserPasswort") = New CptPassword().EncodeString("alt", frmMain.PasswortCode)
        Dim f As frmEinstellungen = OpenSettings()
        ' A wrong old password, then a differing repeat, are refused while the dialog stays open.
        m_Answers.Enqueue(Sub(d)
                              For Each entry As String() In {({"falsch", "neu"}), ({"alt", "neo"}), ({"alt", "neu"})}
                                  Member(Of Control)(d, "txtOldPw").Text = entry(0)
                                  Member(Of Control)(d, "txtNewPw").Text = "neu"
                                  Member(Of Control)(d, "txtNewPwRe").Text = entry(1)
                                  Click(d, "btnOk")
                              Next
                          End Sub)
        Click(f, "btnPwChange")
        Assert.Equal({"frmChangePassword", m_Translate.TranslateText("PasswordAccessDenied"), m_Translate.TranslateText("PasswordConfirm")}, m_Seen.ToArray())
        Assert.Equal("neu", New CptPassword().DecodeString(CStr(m_Settings("UserPasswort")), frmMain.PasswortCode))
        Assert.NotEqual("neu", m_Settings("UserPasswort"))

        ' Einstellungen in the main window: a wrong password asks again, the new one opens the settings.
        Dim main As New frmMain()
        Answer("OK", "PasswordTextBox", "alt")
        m_Answers.Enqueue(Sub(d)
                              Assert.Equal(m_Translate.TranslateText("AccessDenied"), Member(Of Control)(d, "txtInfo").Text)
                              Member(Of Control)(d, "PasswordTextBox").Text = "neu"
                              Click(d, "OK")
                          End Sub)
        Answer("btnCancel")
        Run(main, "ShowSettings")
        Assert.Equal({"frmLogin", "frmLogin", "frmEinstellungen"}, m_Seen.Skip(3).ToArray())
        main.Dispose()
    End Sub
End Class
