Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.mProRemote

''' <summary>
''' The program's start: the main window is My.Application's form (My.Forms.frmMain, as
''' MyApplication.OnCreateMainForm takes it), shown with its ribbon tools, station tree, event list
''' and status bar, its text translated from the Strings resources.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub MainWindowStartsWithItsTools()
        ' The licensing keeps its storage in CommonDocuments, which Mono lacks; its My.Settings is
        ' Friend and reached through its Default instance.
        Dim Settings As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
        Dim Storage As String = Path.Combine(Path.GetTempPath(), "MainWindowTests_" & Guid.NewGuid().ToString("N"))
        Settings("LicenseStorageLocation") = Storage

        Dim Language As String = ZALLENIX.mProRemote.My.MySettings.Default.CultureInfo
        ZALLENIX.mProRemote.My.MySettings.Default.CultureInfo = "en-US"
        Dim AutoBackup As Boolean = ZALLENIX.mProRemote.My.MySettings.Default.AutoBackup
        ZALLENIX.mProRemote.My.MySettings.Default.AutoBackup = False
        Dim Form As frmMain = ZALLENIX.mProRemote.My.MyProject.Forms.frmMain
        Try
            Form.Show()
            Application.DoEvents()

            Assert.True(Form.Visible)
            Dim Toolbars As UltraToolbarsManager = CType(Member(Form, "ToolbarsManager"), UltraToolbarsManager)
            For Each Key As String In {"Ping", "Remote_TCP_IP", "Remote_Serial", "PingTree", "RemoteTree", "Einstellungen", "Info", "Beenden"}
                Assert.True(Toolbars.Tools.Exists(Key), Key)
            Next
            ' The parameter backup switch is off, with no backup service on this machine.
            Assert.False(Toolbars.Tools("Parameter_Backup_mn").SharedProps.Visible)
            ' Captions come from the Strings resources of the chosen language (en-US here).
            Assert.Equal("Exit", Toolbars.Tools("Beenden").SharedProps.Caption)
            Assert.True(CType(Member(Form, "TreeAuswahl"), UltraTree).Visible)
            Assert.True(Form.EventList.Visible)
            Assert.True(CType(Member(Form, "StatusBar"), Control).Visible)
        Finally
            Form.Close()
            ZALLENIX.mProRemote.My.MySettings.Default.CultureInfo = Language
            ZALLENIX.mProRemote.My.MySettings.Default.AutoBackup = AutoBackup
            If Directory.Exists(Storage) Then Directory.Delete(Storage, True)
        End Try
    End Sub

    Private Function Member(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Owner)
    End Function

End Class
