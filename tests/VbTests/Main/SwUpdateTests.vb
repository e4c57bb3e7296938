Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixRemoteInstallLib

''' <summary>
''' Software update of controllers from the main window, against the controller stand-in on
''' 127.0.0.6x. SwUpdate_Tree ends at the licence refusal, so the update is started where the
''' code behind the check starts it: EditTree with TreeCommands.SwUpdate, then tmrCheckSwUpdate.
''' </summary>
<Collection("MainWindow")>
Public Class SwUpdateTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "SwUpdateTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Disk As String = Path.Combine(m_Folder, "disk")
    Private ReadOnly m_Package As String = Path.Combine(m_Folder, "Update.cptsw")
    Private ReadOnly m_Form As frmMain
    ' Every modal window the code shows on the test thread is answered "Yes" by this timer, as
    ' the user would, and noted as "type:caption".
    Private WithEvents m_Answer As New Timer With {.Interval = 100}
    Private ReadOnly m_Shown As New List(Of String)
    ' The licence store of the licensing stand-in (Friend settings of CssLicensing).
    Private ReadOnly m_LicenceSettings As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
    Private ReadOnly m_LicenceStore As Object = m_LicenceSettings("LicenseStorageLocation")
    Private ReadOnly m_XdgConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        ' Controller with software 1.0.0 and the SwUpdate modules; a package with software 2.0.1.
        Directory.CreateDirectory(Path.Combine(m_Disk, "h0", "MPRO", "SwUpdate"))
        Directory.CreateDirectory(Path.Combine(m_Disk, "h0", "temp"))
        File.WriteAllText(Path.Combine(m_Disk, "h0", "MPRO", "version"), "1.0.0")
        File.WriteAllText(Path.Combine(m_Disk, "h0", "MPRO", "SwUpdate", "swUpdateGenerateReport"), "module")
        Dim Content As String = Path.Combine(m_Folder, "content")
        Directory.CreateDirectory(Content)
        File.WriteAllText(Path.Combine(Content, "version"), "2.0.1")
        System.IO.Compression.ZipFile.CreateFromDirectory(Content, m_Package)

        ' AppData (logs, tree layout) and the licence store in the test's folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(m_Folder, "config"))
        m_LicenceSettings("LicenseStorageLocation") = Path.Combine(m_Folder, "licences")
        m_Form = New frmMain
        ' The window handle lets the update threads hand their reports to this thread.
        m_Form.Handle.ToString()
        m_Answer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Answer.Dispose()
        m_Form.Dispose()
        m_LicenceSettings("LicenseStorageLocation") = m_LicenceStore
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_XdgConfig)
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    Private Sub m_Answer_Tick(sender As Object, e As EventArgs) Handles m_Answer.Tick
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Shown.Modal AndAlso Not Shown.InvokeRequired AndAlso Shown.DialogResult = DialogResult.None Then
                m_Shown.Add(Shown.GetType().Name & ":" & Shown.Text)
                Shown.DialogResult = DialogResult.Yes
            End If
        Next
    End Sub

    Private Function Member(ByVal Owner As Object, ByVal Name As String) As Object
        Dim Field As FieldInfo = Owner.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic)
        If Field IsNot Nothing Then Return Field.GetValue(Owner)
        Return Owner.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Owner)
    End Function

    Private Function Run(ByVal Name As String, ParamArray Args() As Object) As Object
        Return GetType(frmMain).GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_Form, Args)
    End Function

    ''' <summary>
    ''' A station tree loaded as the program loads it, with one online (checked) station whose
    ''' controller reported the given MPPCC version.
    ''' </summary>
    Private Function AddStation(ByVal Host As String, ByVal MppccVersion As String) As UltraTreeNode
        Dim TreeFile As String = Path.Combine(m_Folder, "mProTree.xml")
        Dim Tree As New UltraTree
        Tree.Nodes.Add("mn_Line", "Line").Nodes.Add("STATION;Host:" & Host, "Station " & Host)
        Tree.SaveAsXml(TreeFile)
        Run("LoadTreeConfig", TreeFile, False)
        Dim Station As UltraTreeNode = CType(Member(m_Form, "TreeAuswahl"), UltraTree).Nodes(0).Nodes(0)
        Station.Cells("sControllerMppccVersion").Value = MppccVersion
        Station.CheckedState = CheckState.Checked
        Return Station
    End Function

    ''' <summary>
    ''' What SwUpdate_Tree does once the licence, the service password and the package are given.
    ''' </summary>
    Private Sub StartUpdate(ByVal Station As UltraTreeNode)
        Run("EditTree", New Object() {New Object() {Station, Station, frmMain.TreeCommands.SwUpdate, m_Package, False}})
        CType(Member(m_Form, "tmrCheckSwUpdate"), Timer).Start()
    End Sub

    Private Sub WaitForUpdatesFinished()
        Dim Till As Date = Now.AddSeconds(60)
        Do Until CBool(Member(m_Form, "m_boUpdatesFinished")) OrElse Now > Till
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(CBool(Member(m_Form, "m_boUpdatesFinished")))
    End Sub

    Private Function Tiles() As ucSwUpdate()
        Return CType(Member(m_Form, "pnlOnlineÜbersicht"), Panel).Controls.OfType(Of ucSwUpdate).ToArray()
    End Function

    ''' <summary>
    ''' Whether the station shows the status image with this index of the window's image list.
    ''' </summary>
    Private Function ShowsImage(ByVal Station As UltraTreeNode, ByVal Index As Integer) As Boolean
        Dim Png = Function(Shown As Object)
                      Using Stream As New MemoryStream
                          CType(Shown, Drawing.Image).Save(Stream, Drawing.Imaging.ImageFormat.Png)
                          Return Convert.ToBase64String(Stream.ToArray())
                      End Using
                  End Function
        Return Png(CType(Member(m_Form, "ImageList"), ImageList).Images(Index)) = Png(Station.Cells("sIconBennung").Appearance.Image)
    End Function

    Private Function StateText(ByVal State As EnumRemoteUpdateState) As String
        Return CStr(Run("GetUpdateInfoMessage", State))
    End Function

    <Fact>
    Public Sub UpdateOfACheckedStationRunsToInstallCompleted()
        Dim Bar As Control
        Dim Station As UltraTreeNode = AddStation("127.0.0.60", "1.29.1")
        Using New Controller.StandIn("127.0.0.60", m_Disk)
            StartUpdate(Station)
            Dim Tile As ucSwUpdate = Tiles().Single()
            Bar = Tile.Controls.Find("progBarUpdate", True).Single()
            Assert.False(CBool(Member(m_Form, "m_boUpdatesFinished")))
            WaitForUpdatesFinished()
        End Using

        Assert.Equal({"MessageBoxForm:Software Update"}, m_Shown)
        Assert.Equal(100, CType(Bar, Infragistics.Win.UltraWinProgressBar.UltraProgressBar).Value)
        Assert.Equal(StateText(EnumRemoteUpdateState.InstallCompleted), Bar.Text)
        Assert.Equal("2.0.1", File.ReadAllText(Path.Combine(m_Disk, "h0", "MPRO", "version")))
        Assert.True(ShowsImage(Station, 9))
        ' The finished update is cleared from the lists and its tile from the panel.
        Assert.Empty(Tiles())
        Assert.Null(Member(m_Form, "m_SwUpdate"))
        Assert.Empty(CType(Member(m_Form, "m_ActiveUpdatedStationsNodes"), Array))
    End Sub

    <Fact>
    Public Sub StopOnTheTileAbortsTheUpdate()
        Dim Bar As Control
        Dim Update As SwUpdateClass
        Dim Station As UltraTreeNode = AddStation("127.0.0.61", "1.30.0")
        Using New Controller.StandIn("127.0.0.61", m_Disk)
            StartUpdate(Station)
            Update = CType(Member(m_Form, "m_SwUpdate"), SwUpdateClass()).Single()
            Dim Tile As ucSwUpdate = Tiles().Single()
            Bar = Tile.Controls.Find("progBarUpdate", True).Single()
            ' The click on Stop (the hidden window's button takes no PerformClick).
            GetType(ucSwUpdate).GetMethod("btnStop_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tile, {Tile.Controls.Find("btnStop", True).Single(), EventArgs.Empty})
            ' Closing the window is refused while the update runs.
            m_Form.Close()
            Assert.False(m_Form.IsDisposed)
            Assert.Equal(2, m_Shown.Count)
            WaitForUpdatesFinished()
        End Using

        Assert.Equal(StateText(EnumRemoteUpdateState.Aborted), Bar.Text)
        Assert.Equal("Software update aborted", Update.GetErrorMsg)
        Assert.True(ShowsImage(Station, 8))
        Assert.Equal("1.0.0", File.ReadAllText(Path.Combine(m_Disk, "h0", "MPRO", "version")))
        Assert.Empty(Tiles())
    End Sub

    <Fact>
    Public Sub UnreachableControllerShowsTheErrorAndTurnsRed()
        Dim Station As UltraTreeNode = AddStation("127.0.0.64", "1.29.1")
        StartUpdate(Station)
        Dim Bar As Control = Tiles().Single().Controls.Find("progBarUpdate", True).Single()
        WaitForUpdatesFinished()

        ' The confirmation, then the error message of SwUpdate_Error.
        Assert.Equal(2, m_Shown.Count)
        Assert.Equal(StateText(EnumRemoteUpdateState.ErrorOnSwUpdate), Bar.Text)
        Assert.True(ShowsImage(Station, 8))
        Assert.Empty(Tiles())
    End Sub

    <Fact>
    Public Sub ControllerBelowMppcc1291IsNotUpdated()
        StartUpdate(AddStation("127.0.0.63", "1.29.0"))

        ' The "not supported" message instead of the confirmation, and no update is started.
        Assert.Equal(1, m_Shown.Count)
        Assert.DoesNotContain("MessageBoxForm:Software Update", m_Shown)
        Assert.Empty(Tiles())
        Assert.Null(Member(m_Form, "m_SwUpdate"))
        Assert.True(CBool(Member(m_Form, "m_boUpdatesFinished")))
    End Sub

    <Fact>
    Public Sub SwUpdateTreeEndsAtTheLicenceRefusal()
        AddStation("127.0.0.62", "1.29.1")
        Dim Toolbars As UltraToolbarsManager = CType(Member(m_Form, "ToolbarsManager"), UltraToolbarsManager)

        Run("ToolbarsManager_ToolClick", Toolbars, New ToolClickEventArgs(Toolbars.Tools("SwUpdate_Tree")))

        ' Only the refusal is shown: no login, no package dialog, no update.
        Assert.Equal({"MessageBoxForm:No license found"}, m_Shown)
        Assert.True(CBool(Member(m_Form, "m_boUpdatesFinished")))
        Assert.Empty(Tiles())
    End Sub

End Class
