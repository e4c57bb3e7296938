Imports ZALLENIX.ZallenixRemoteInstallLib

''' <summary>
''' A software update as SwUpdateClass starts it, against the controller stand-in (telnet + FTP on a
''' 127.0.0.x address, a temp folder as its disk).
''' </summary>
Public Class ZallenixRemoteInstallTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp path, because xUnit builds a new instance of
    ''' the class for every test.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "RemoteInstallTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Disk As String = Path.Combine(m_Folder, "disk")
    Private ReadOnly m_Package As String = Path.Combine(m_Folder, "Update.cptsw")
    ''' <summary>
    ''' Only the state of each status report is kept, in arrival order, so a test can compare the
    ''' whole sequence.
    ''' </summary>
    Private ReadOnly m_States As New List(Of EnumRemoteUpdateState)
    Private ReadOnly m_Errors As New List(Of String)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this installer's events.
    ''' </summary>
    Private WithEvents m_Install As New ZallenixRemoteInstall

    Public Sub New()
        ' Disk with software 1.0.0 and the SwUpdate modules; a package with software 2.0.1.
        Directory.CreateDirectory(Path.Combine(m_Disk, "h0", "MPRO", "SwUpdate"))
        Directory.CreateDirectory(Path.Combine(m_Disk, "h0", "temp"))
        File.WriteAllText(Path.Combine(m_Disk, "h0", "MPRO", "version"), "1.0.0")
        File.WriteAllText(Path.Combine(m_Disk, "h0", "MPRO", "SwUpdate", "swUpdateGenerateReport"), "module")
        Dim content As String = Path.Combine(m_Folder, "content")
        ' The param folder and para.txt go into the package so the first test can show that
        ' parameters are not installed.
        Directory.CreateDirectory(Path.Combine(content, "param"))
        File.WriteAllText(Path.Combine(content, "version"), "2.0.1")
        File.WriteAllText(Path.Combine(content, "mpro.bin"), "new software")
        File.WriteAllText(Path.Combine(content, "param", "para.txt"), "parameters")
        ' The package must be a zip; the first test expects it under h0/temp on the controller as
        ' Update.cptsw.
        System.IO.Compression.ZipFile.CreateFromDirectory(content, m_Package)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes the disk, the package and the zip content together.
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    Private Sub StatusUpdate(percent As Integer, state As EnumRemoteUpdateState, canBeAborted As Boolean) Handles m_Install.OnStatusUpdate
        m_States.Add(state)
    End Sub

    ''' <summary>
    ''' Each message raised through OnError is collected here so a test can check how often it fires
    ''' and with what text.
    ''' </summary>
    Private Sub ErrorMessage(message As String) Handles m_Install.OnError
        m_Errors.Add(message)
    End Sub

    <Fact>
    Public Sub UpdateRunsThroughTheStatesToInstallCompleted()
        Using New Controller.StandIn("127.0.0.20", m_Disk)
            Assert.True(m_Install.Start("127.0.0.20", "user", "pw", m_Package, "", False, True), m_Install.GetLastErrorMessage)
        End Using

        ' The twelve states must arrive exactly in this order; any added, dropped or reordered
        ' state fails this test.
        Assert.Equal({EnumRemoteUpdateState.WaitForStart, EnumRemoteUpdateState.ConnectToController,
                      EnumRemoteUpdateState.CheckFreeSpaceForCptsw, EnumRemoteUpdateState.SendData,
                      EnumRemoteUpdateState.CheckFreeSpaceForUnzip, EnumRemoteUpdateState.CreateBackup,
                      EnumRemoteUpdateState.CheckingSoftwarePackage, EnumRemoteUpdateState.CheckingSoftwareVersion,
                      EnumRemoteUpdateState.GeneratingInstallReport, EnumRemoteUpdateState.InstallPackage,
                      EnumRemoteUpdateState.VerifyingInstallationProcess, EnumRemoteUpdateState.InstallCompleted}, m_States.ToArray())
        Assert.Equal(File.ReadAllBytes(m_Package), File.ReadAllBytes(Path.Combine(m_Disk, "h0", "temp", "Update.cptsw")))
        Assert.Equal("2.0.1", File.ReadAllText(Path.Combine(m_Disk, "h0", "MPRO", "version")))
        ' The backup keeps the old software, version 1.0.0.
        Assert.Equal("1.0.0", File.ReadAllText(Path.Combine(m_Disk, "h0", "MPRO_Backup", "version")))
        ' Without paramUpload the controller keeps its parameters.
        Assert.False(File.Exists(Path.Combine(m_Disk, "h0", "MPRO", "param", "para.txt")))
        Assert.Empty(m_Errors)
    End Sub

    <Fact>
    Public Sub UnreachableControllerEndsInError()
        Assert.False(m_Install.Start("127.0.0.21", "user", "pw", m_Package, "", False, True))

        Assert.Equal(EnumRemoteUpdateState.ErrorOnSwUpdate, m_States.Last())
        Assert.Contains("127.0.0.21", m_Install.GetLastErrorMessage)
        ' OnError fires once, with the same text that GetLastErrorMessage returns.
        Assert.Equal({m_Install.GetLastErrorMessage}, m_Errors.ToArray())
    End Sub

    <Fact>
    Public Sub AbortBeforeSendingEndsInAborted()
        ' This handler is added besides the Handles one and asks for an abort when the free-space
        ' check for the package is reported, before anything is sent.
        AddHandler m_Install.OnStatusUpdate, Sub(percent, state, canBeAborted)
                                                 If state = EnumRemoteUpdateState.CheckFreeSpaceForCptsw Then m_Install.AbortUpdate()
                                             End Sub
        Using New Controller.StandIn("127.0.0.22", m_Disk)
            Assert.False(m_Install.Start("127.0.0.22", "user", "pw", m_Package, "", False, True))
        End Using

        Assert.Equal(EnumRemoteUpdateState.Aborted, m_States.Last())
        Assert.DoesNotContain(EnumRemoteUpdateState.SendData, m_States)
        ' After that abort no package reaches the controller and its version stays 1.0.0.
        Assert.False(File.Exists(Path.Combine(m_Disk, "h0", "temp", "Update.cptsw")))
        Assert.Equal("1.0.0", File.ReadAllText(Path.Combine(m_Disk, "h0", "MPRO", "version")))
    End Sub

End Class
