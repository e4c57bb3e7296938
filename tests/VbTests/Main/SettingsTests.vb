Imports System.Configuration
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.ServiceProcess
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.AutoBackupClass
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib

''' <summary>
''' The settings dialog as the main window opens it: each tab driven through its own handlers, the modal
''' dialogs it opens (and its message boxes) answered by a timer, the values read back after OK and a reload.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "SettingsTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Settings As ApplicationSettingsBase = CType(Type.GetType("ZALLENIX.mProRemote.My.MySettings, ZALLENIX.mProRemote").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    Private ReadOnly m_Saved As New Dictionary(Of String, Object)
    Private ReadOnly m_App As Object = Type.GetType("ZALLENIX.mProRemote.My.MyProject, ZALLENIX.mProRemote").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
    Private ReadOnly m_ConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private m_Log As New LogBuch
    Private m_Translate As ZallenixTranslate
    ' Answers for the modal dialogs and message boxes, in the order they open; message texts seen.
    Private ReadOnly m_Answers As New Queue(Of Action(Of Form))
    Private ReadOnly m_Messages As New List(Of String)
    Private WithEvents m_Driver As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        ' Allgemein.AppDataPathCurrentUser (mProTree.xml, Benutzerrechte.xml) below the test folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Folder)
        For Each p As SettingsProperty In m_Settings.Properties
            If p.Attributes(GetType(UserScopedSettingAttribute)) IsNot Nothing Then m_Saved(p.Name) = m_Settings(p.Name)
        Next
        m_Settings("StationenPath") = ""
        m_Settings("UserPath") = ""
        m_Settings("OpcOn") = False
        ' The licensing keeps its storage below CommonDocuments, which Mono lacks.
        CType(Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)("LicenseStorageLocation") = Path.Combine(m_Folder, "CLS")
        ' My.Application.Info as in the program (version 1.0); its company names the folder of
        ' AutoBackupParameters.xml below CommonDocuments (empty on Mono), here the test folder.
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
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_ConfigHome)
        Directory.Delete(m_Folder, True)
    End Sub

    Private Sub AppInfo(info As ApplicationServices.AssemblyInfo)
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Flags).SetValue(m_App, info)
    End Sub

    Private ReadOnly Property ParaFile As String
        Get
            Return Path.Combine(m_Folder, "mProRemote Professional", "AutoBackupParameters.xml")
        End Get
    End Property

    Private Sub Driver_Tick(sender As Object, e As EventArgs) Handles m_Driver.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible AndAlso f.Tag Is Nothing Then
                f.Tag = "answered"
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", Flags)
                If text IsNot Nothing Then m_Messages.Add(CStr(text.GetValue(f)))
                If m_Answers.Count > 0 Then m_Answers.Dequeue()(f) Else f.DialogResult = DialogResult.OK
                Exit For
            End If
        Next
    End Sub

    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Dim p As PropertyInfo = o.GetType().GetProperty(name, Flags)
        Return CType(If(p IsNot Nothing, p.GetValue(o), o.GetType().GetField(name, Flags).GetValue(o)), T)
    End Function

    Private Shared Function Run(o As Object, name As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, Flags).Invoke(o, args)
    End Function

    ''' <summary>Shows the tab pages holding the button, as a user does before clicking it.</summary>
    Private Shared Sub Click(o As Object, button As String)
        Dim c As Control = Member(Of Control)(o, button)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        End While
        Application.DoEvents()
        CType(c, Button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Function OpenSettings(Optional state As ServiceControllerStatus = ServiceControllerStatus.Stopped) As frmEinstellungen
        Dim f As New frmEinstellungen(m_Log, m_Translate, state)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Answers the next dialog: fills its text boxes (name → text) and clicks its button.</summary>
    Private Sub Answer(button As String, ParamArray texts() As String)
        m_Answers.Enqueue(Sub(f)
                              For i As Integer = 0 To texts.Length - 1 Step 2
                                  Member(Of Control)(f, texts(i)).Text = texts(i + 1)
                              Next
                              Click(f, button)
                          End Sub)
    End Sub

    Private Function Tree(f As frmEinstellungen) As UltraTree
        Return Member(Of UltraTree)(f, "TreeConfig")
    End Function

    ''' <summary>A line with a group and a station, as the Stationen tab builds them.</summary>
    Private Sub BuildStations(f As frmEinstellungen, ParamArray hosts() As String)
        Answer("btnOk", "txtName", "Line1")
        Click(f, "btnAddMain")
        Answer("btnOk", "txtName", "Cell1")
        Click(f, "btnAddNode")
        For Each h As String In hosts
            Tree(f).GetNodeByKey("mn_Line1_n_Cell1").Selected = True
            Answer("btnOk", "txtName", "Station " & h, "txtHost", h, "txtOfflineExe", "offline.exe", "txtDefaultFolder", "/h0")
            Click(f, "btnAddMPro")
        Next
    End Sub

    <Fact>
    Public Sub AllgemeinValuesSurviveOkAndRestart()
        Dim f As frmEinstellungen = OpenSettings()
        Dim level As Infragistics.Win.UltraWinEditors.UltraComboEditor = Member(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(f, "ceLogLevel")
        level.SelectedItem = level.Items.Cast(Of Infragistics.Win.ValueListItem).First(Function(i) CInt(i.DataValue) = LogLevelEnum.Debug)
        Member(Of CheckBox)(f, "chkHexDumps").Checked = True
        Member(Of Control)(f, "txtSyslogServer").Text = "127.0.0.41"
        Member(Of Control)(f, "txtOpcServer").Text = "Test.OPCServer"
        Member(Of Control)(f, "txtOpcUserKey").Text = "Level"
        Member(Of Control)(f, "txtStationPfad").Text = Path.Combine(m_Folder, "net")
        Click(f, "btnOK")
        m_Settings.Save()
        m_Settings.Reload()

        Assert.Equal(CByte(LogLevelEnum.Debug), m_Settings("LbLogLevel"))
        Assert.True(CBool(m_Settings("LbHexDumps")))
        Assert.Equal("127.0.0.41", m_Settings("SyslogServer"))
        Assert.Equal("Test.OPCServer", m_Settings("OpcServer"))
        Assert.Equal("Level", m_Settings("OpcUserLevelKey"))
        Assert.Equal(Path.Combine(m_Folder, "net") & "\mProTree.xml", m_Settings("StationenPath"))
        Dim g As frmEinstellungen = OpenSettings()
        Assert.Equal(LogLevelEnum.Debug, CType(Member(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(g, "ceLogLevel").SelectedItem.DataValue, LogLevelEnum))
        Assert.Equal("Test.OPCServer", Member(Of Control)(g, "txtOpcServer").Text)
    End Sub

    <Fact>
    Public Sub StationenTreeIsEditedAndWrittenOnOk()
        Dim f As frmEinstellungen = OpenSettings()
        BuildStations(f, "127.0.0.40", "127.0.0.41")
        Dim cell As UltraTreeNode = Tree(f).GetNodeByKey("mn_Line1_n_Cell1")
        Assert.Equal({"STATION;Host:127.0.0.40;Offline:offline.exe;Folder:/h0", "STATION;Host:127.0.0.41;Offline:offline.exe;Folder:/h0"},
                     cell.Nodes.Cast(Of UltraTreeNode).Select(Function(n) n.Key).ToArray())
        ' Edit: a new host changes the key; down, up; delete through the context menu.
        cell.Nodes(0).Selected = True
        Answer("btnOk", "txtName", "Press", "txtHost", "127.0.0.42")
        Click(f, "btnEdit")
        Assert.Equal("STATION;Host:127.0.0.42;Offline:offline.exe;Folder:/h0", cell.Nodes(0).Key)
        Click(f, "btnDown")
        Assert.Equal("Press", cell.Nodes(1).Text)
        Click(f, "btnUp")
        Assert.Equal("Press", cell.Nodes(0).Text)
        Dim menu As ContextMenuStrip = Tree(f).ContextMenuStrip
        menu.Show(Tree(f), 5, 5)
        menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = m_Translate.TranslateText("Löschen")).PerformClick()
        Application.DoEvents()
        Assert.Equal({"Station 127.0.0.41"}, cell.Nodes.Cast(Of UltraTreeNode).Select(Function(n) n.Text).ToArray())
        ' TorqueNet import below the line: groups from the name path, stations by address.
        Dim import As String = Path.Combine(m_Folder, "torquenet.xml")
        File.WriteAllText(import, "<Rows><Row><Name>Hall/Robot</Name><Ip_Address>127.0.0.43</Ip_Address></Row></Rows>")
        Tree(f).GetNodeByKey("mn_Line1").Selected = True
        m_Answers.Enqueue(Sub(d) d.DialogResult = DialogResult.OK)
        m_Answers.Enqueue(Sub(d)
                              ' Mono's file dialog form: its owner's file name box and Open button.
                              Dim owner As Object = d.GetType().GetField("owner", Flags).GetValue(d)
                              Member(Of Control)(owner, "fileNameComboBox").Text = import
                              Member(Of Button)(owner, "openSaveButton").PerformClick()
                          End Sub)
        Click(f, "btnTorqueNetImport")
        Dim robot As UltraTreeNode = Tree(f).GetNodeByKey("STATION;Host:127.0.0.43")
        Assert.Equal({"Robot", "Hall"}, {robot.Text, robot.Parent.Text})
        Member(Of Control)(f, "txtStationPfad").Text = Path.Combine(m_Folder, "net", "mProTree.xml")
        Directory.CreateDirectory(Path.Combine(m_Folder, "net"))
        Click(f, "btnOK")

        Dim written As String = File.ReadAllText(Path.Combine(Allgemein.AppDataPathCurrentUser(), "mProTree.xml"))
        Assert.Contains("STATION;Host:127.0.0.41;Offline:offline.exe;Folder:/h0", written)
        Assert.DoesNotContain("PARAMETER:", written)
        Assert.Equal(written, File.ReadAllText(Path.Combine(m_Folder, "net", "mProTree.xml")))
    End Sub
End Class
