Imports OPCAutomation
Imports ZALLENIX.mProRemote
Imports ZALLENIX.ZallenixLib

''' <summary>
''' CPTOPC against the OPC stand-in, and mPro starting the remote client stand-ins XiBase9.exe and
''' XiLinkS.exe that the build puts into &lt;program folder&gt;/XIBASE9/BIN32.
''' </summary>
<Collection("MainWindow")>
Public Class OpcAndClientTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary folder, named with a GUID without hyphens, so log files
    ''' of repeated or parallel runs never collide; Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "OpcAndClientTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Log As LogBuch
    ''' <summary>
    ''' The client executables are run from this folder, and they write their ".args" files here;
    ''' Start, StartIn and Started all use it.
    ''' </summary>
    Private ReadOnly m_Bin32 As String = Path.Combine(Allgemein.AppPath(), "XIBASE9", "BIN32")
    ''' <summary>
    ''' Process ids of the clients and servers this instance saw started, kept so that Dispose can
    ''' kill them and no test leaves processes running.
    ''' </summary>
    Private ReadOnly m_Started As New List(Of Integer)

    Public Sub New()
        m_Log = New LogBuch("OpcAndClientTests", m_Folder, "", LogLevelEnum.Debug, 30, 30, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each id As Integer In m_Started
            Try
                ' GetProcessById throws ArgumentException for a process that has already gone, and
                ' Kill throws InvalidOperationException if it exits in between; both are swallowed
                ' so cleanup goes on with the next id.
                Process.GetProcessById(id).Kill()
            Catch ex As ArgumentException
            Catch ex As InvalidOperationException
                ' The client ended between the two calls.
            End Try
        Next
        ' The debug flag is a shared user setting, so it is reset here; otherwise a later test
        ' expecting the server arguments "-log" alone would see "-debug -log".
        ZALLENIX.mProRemote.My.MySettings.Default.StartXiSeverWithDebug = False
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub CptOpcReadsUserLevelAndName()
        ' Items is one table shared by every test, so the keys carry the class name to keep tests
        ' from overwriting each other's items.
        OPCServer.Items("OpcAndClientTests.Level") = 7
        OPCServer.Items("OpcAndClientTests.Name") = "Otto"
        Dim opc As New CPTOPC("OpcStandIn", {"OpcAndClientTests.Level", "OpcAndClientTests.Name"}, m_Log)
        Dim level As String = Nothing, name As String = Nothing, err As String = Nothing

        Assert.True(opc.ConnectOpc())
        ' ReadValue returns False when the read works and hands the value back as a string, so the
        ' stored integer 7 is expected as "7".
        Assert.False(opc.ReadValue("OpcAndClientTests.Level", level, err))
        Assert.False(opc.ReadValue("OpcAndClientTests.Name", name, err))
        opc.DisconnectOpc()

        Assert.Equal("7", level)
        Assert.Equal("Otto", name)
    End Sub

    <Fact>
    Public Sub CptOpcReportsAMissingItem()
        OPCServer.Items("OpcAndClientTests.Level2") = 3
        Dim errors As New List(Of String)
        Dim opc As New CPTOPC("OpcStandIn", {"OpcAndClientTests.Level2", "OpcAndClientTests.Missing"}, m_Log)
        AddHandler opc.ErrorMsg, Sub(message) errors.Add(message)
        Dim value As String = Nothing, err As String = Nothing

        opc.ConnectOpc()
        ' Here a True result marks the failure; the test then expects an empty value, and both err
        ' and the ErrorMsg event must name the missing item.
        Assert.True(opc.ReadValue("OpcAndClientTests.Missing", value, err))
        opc.DisconnectOpc()

        Assert.Equal("", value)
        Assert.Contains("OpcAndClientTests.Missing", err)
        Assert.Contains(errors, Function(message) message.Contains("OpcAndClientTests.Missing"))
    End Sub

    <Fact>
    Public Sub CptOpcKeepsPollingAfterATickThatFailed()
        OPCServer.Items("OpcAndClientTests.Polled") = 1
        ' An item without a value makes each tick fail after the first item was read.
        OPCServer.Items("OpcAndClientTests.Empty") = Nothing
        Dim updates As New List(Of String)
        Dim opc As New CPTOPC("OpcStandIn", {"OpcAndClientTests.Polled", "OpcAndClientTests.Empty"}, m_Log)
        AddHandler opc.UpdateValues, Sub(key, value) updates.Add(key & "=" & value)

        opc.ConnectOpc()
        ' Polled pumps window messages so the polling timer can tick on this thread; seeing
        ' Polled=1 shows the first item was reported even though Empty failed later in the same
        ' tick.
        Dim first As Boolean = Polled(updates, "OpcAndClientTests.Polled=1")
        ' The value is changed only after a tick has already failed, so seeing "=2" proves the
        ' failure did not stop the timer.
        OPCServer.Items("OpcAndClientTests.Polled") = 2
        Dim second As Boolean = Polled(updates, "OpcAndClientTests.Polled=2")
        opc.DisconnectOpc()

        Assert.True(first)
        Assert.True(second)
    End Sub

    <Fact>
    Public Sub StartRemoteTcpIpStartsServerAndClientWithUserRightsAndStopRemoteEndsTheClient()
        ZALLENIX.mProRemote.My.MySettings.Default.StartXiSeverWithDebug = True
        Dim controller As New mPro(m_Log) With {.HostName = "127.0.0.50"}
        ' The test expects rights level 5 to appear as -u=5 and the user name as -b=Otto_Normal,
        ' with its space turned into an underscore.
        controller.SetUserRights("Otto Normal", 5)

        Dim server As String = Start(controller, "XiBase9")
        ' Each client writes its arguments on a line keyed by its own process id, so Started finds
        ' the line of exactly this client.
        Dim client As String = Started("XiLinkS", controller.ClientProcessID)

        Assert.Equal("-debug -log", server)
        Assert.Equal("-host=127.0.0.50 -e ofmpro -u=5 -b=Otto_Normal", client)
        Assert.False(controller.ProcessExited())
        ' The id is taken before StopRemote so the test can wait on that process itself and
        ' confirm it really ended within 5 s.
        Dim id As Integer = controller.ClientProcessID
        controller.StopRemote()
        Assert.True(controller.ProcessExited())
        Assert.True(Process.GetProcessById(id).WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub ProcessExitedReportsAClientWhoseHostStoppedAnswering()
        ' The test expects this address to be unreachable from the test machine, so ProcessExited
        ' must turn True within 15 s although the client was started.
        Dim controller As New mPro(m_Log) With {.HostName = "198.51.100.1"}

        Assert.Equal("-log", Start(controller, "XiBase9"))
        Assert.Equal("-host=198.51.100.1 -e ofmpro", Started("XiLinkS", controller.ClientProcessID))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' The loop checks every 200 ms for up to 15 s instead of sleeping a fixed time; the assert
        ' after it catches a timeout.
        While Not controller.ProcessExited() AndAlso watch.ElapsedMilliseconds < 15000
            Threading.Thread.Sleep(200)
        End While
        Assert.True(controller.ProcessExited())
    End Sub

    <Fact>
    Public Sub StartRemoteTcpIpWithoutAHostStartsNoClient()
        ' No HostName is set, so the test expects StartRemoteTCPIP to return False and
        ' ProcessExited to report no running client.
        Dim controller As New mPro(m_Log)

        Assert.False(StartIn(controller))
        Assert.True(controller.ProcessExited())
    End Sub

    <Fact>
    Public Sub StartRemoteTcpIpToAnUnresolvableHostAfterAnEarlierSessionReportsFailure()
        Dim controller As New mPro(m_Log) With {.HostName = "127.0.0.152"}
        Start(controller, "XiBase9")
        Dim id As Integer = controller.ClientProcessID

        ' A name under ".invalid" cannot be resolved, so the second start fails; the test expects
        ' ClientProcessID to keep the id of the first session.
        controller.HostName = "station-unknown.invalid"
        Assert.False(StartIn(controller))
        Assert.Equal(id, controller.ClientProcessID)
    End Sub

    <Fact>
    Public Sub PingControllerAnswersForALocalAddressAndFailsForAnUnreachableOne()
        Dim controller As New mPro(m_Log) With {.HostName = "127.0.0.51"}
        Assert.True(controller.PingController(True))
        controller.HostName = "198.51.100.1"
        Assert.False(controller.PingController(True))
    End Sub

    ''' <summary>
    ''' Starts the client as the program does, with BIN32 as the working folder (see the README's
    ''' start command), and returns the arguments of the server started with it.
    ''' </summary>
    Private Function Start(controller As mPro, server As String) As String
        ' Every server start appends a line of the form "pid args" to this file; counting the
        ' lines first lets the loop below read only the lines added by this start.
        Dim serverArgs As String = Path.Combine(m_Bin32, server & ".args")
        Dim before As Integer = If(File.Exists(serverArgs), File.ReadAllLines(serverArgs).Length, 0)
        Dim current As String = Environment.CurrentDirectory
        ' The working folder is restored in Finally, so a failing assert cannot leave the whole
        ' test run inside BIN32.
        Environment.CurrentDirectory = m_Bin32
        Try
            Assert.True(controller.StartRemoteTCPIP())
        Finally
            Environment.CurrentDirectory = current
        End Try
        ' The client is recorded at once, so Dispose kills it even when the server lookup below
        ' times out.
        m_Started.Add(controller.ClientProcessID)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            ' Mono names every managed process mono-sgen, so the server is started each time.
            For Each line As String In If(File.Exists(serverArgs), File.ReadAllLines(serverArgs), New String() {}).Skip(before)
                ' The split gives at most two parts. For example, "4711 -debug -log" yields the id
                ' 4711 and the arguments "-debug -log", and a line holding only an id yields "".
                ' The first new line returns at once.
                Dim parts() As String = line.Split(New Char() {" "c}, 2)
                m_Started.Add(CInt(parts(0)))
                Return If(parts.Length > 1, parts(1), "")
            Next
            Threading.Thread.Sleep(100)
        Loop While watch.ElapsedMilliseconds < 10000
        ' After 10 s without a new line the result is Nothing, so the caller's Assert.Equal fails
        ' rather than hangs.
        Return Nothing
    End Function

    ''' <summary>Lets the one-second polling timer tick (on this thread) until the update arrived, for at most 5 s.</summary>
    Private Shared Function Polled(updates As List(Of String), update As String) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not updates.Contains(update)
            ' Giving up after 5 s returns False instead of throwing, so the test still reaches
            ' DisconnectOpc before it asserts.
            If watch.ElapsedMilliseconds > 5000 Then Return False
            ' DoEvents handles pending window messages, which is what lets a Windows Forms timer
            ' owned by this thread fire.
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return True
    End Function

    ''' <summary>StartRemoteTCPIP from BIN32 as the working folder; a client it starts is ended by Dispose.</summary>
    Private Function StartIn(controller As mPro) As Boolean
        Dim current As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = m_Bin32
        Try
            Return controller.StartRemoteTCPIP()
        Finally
            Environment.CurrentDirectory = current
            ' This runs in Finally, so a client that was started and is still running is recorded
            ' once for Dispose, whether the call returned True or False.
            If Not controller.ProcessExited() AndAlso Not m_Started.Contains(controller.ClientProcessID) Then m_Started.Add(controller.ClientProcessID)
        End Try
    End Function

    ''' <summary>The arguments the stand-in with that name and process id wrote.</summary>
    Private Function Started(name As String, id As Integer) As String
        Dim file As String = Path.Combine(m_Bin32, name & ".args")
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            If IO.File.Exists(file) Then
                For Each line As String In IO.File.ReadAllLines(file)
                    ' Lines look like "<pid> <args>". Requiring the trailing space keeps id 12
                    ' from matching a line of id 123, and the Substring skips the id and the
                    ' space, so "123 -log" gives "-log".
                    If line.StartsWith(id & " ") Then Return line.Substring(id.ToString().Length + 1)
                Next
            End If
            Threading.Thread.Sleep(100)
        Loop While watch.ElapsedMilliseconds < 10000
        Return Nothing
    End Function
End Class
