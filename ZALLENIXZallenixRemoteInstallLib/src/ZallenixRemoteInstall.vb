''' <summary>
''' Installs a software package (*.cptsw, a zip file) on a controller. Commands go over
''' WelvaLia (SSH or Telnet), the package goes over DravaRo (SFTP or FTP).
''' </summary>
Public Class ZallenixRemoteInstall

    Public Event OnStatusUpdate(ByVal percent As Integer, ByVal state As EnumRemoteUpdateState, ByVal canBeAborted As Boolean)
    Public Event OnError(ByVal message As String)
    Public Event OnMessage(ByVal message As String)

    Private Const DefaultTempFolder As String = "/h0/temp"
    Private Const SoftwareFolder As String = "/h0/MPRO"
    Private Const CommandTimeout As Integer = 60

    Private RemoteShell_m As WelvaLia.WelvaLia
    Private FileTransfer_m As DravaRo.DravaRo
    Private SyncLockAbort_m As New Object
    Private boAbort_m As Boolean = False
    Private Percent_m As Integer = 0
    Private LastErrorMessage_m As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Runs the whole update on the calling thread and returns when it has ended: True once
    ''' the package is installed and verified, False on an error or an abort (see
    ''' GetLastErrorMessage). Each step is reported through OnStatusUpdate.
    ''' </summary>
    ''' <param name="tempFolder">Folder on the controller for the package; empty means /h0/temp.</param>
    ''' <param name="paramUpload">Also install the parameter files of the package (param/).</param>
    ''' <param name="createBackup">Copy the installed software to a backup before installing.</param>
    Public Function Start(ByVal hostAddress As String,
                          ByVal user As String,
                          ByVal password As String,
                          ByVal swUpdateFile As String,
                          ByVal tempFolder As String,
                          ByVal paramUpload As Boolean,
                          ByVal createBackup As Boolean) As Boolean
        Dim retVal As Boolean = False
        Dim RemoteFile As String
        Dim PackageVersion As String
        Dim InstalledVersion As String
        Dim Report As String
        ' Commands are sent outside RaiseEvent: without a handler its arguments are not evaluated.
        Dim Message As String

        Try
            If String.IsNullOrEmpty(tempFolder) Then tempFolder = DefaultTempFolder
            RemoteFile = tempFolder.TrimEnd("/"c) & "/" & Path.GetFileName(swUpdateFile)

            If Not NextState(0, EnumRemoteUpdateState.WaitForStart) Then Return False

            If Not NextState(5, EnumRemoteUpdateState.ConnectToController) Then Return False
            Connect(hostAddress, user, password)

            If Not NextState(10, EnumRemoteUpdateState.CheckFreeSpaceForCptsw) Then Return False
            CheckFreeSpace(New FileInfo(swUpdateFile).Length)

            If Not NextState(15, EnumRemoteUpdateState.SendData) Then Return False
            If FileTransfer_m.ZallenixFileUpload(swUpdateFile, RemoteFile) <> New FileInfo(swUpdateFile).Length Then
                Throw New Exception("Sending " & swUpdateFile & " to " & RemoteFile & " failed")
            End If

            ' The package is unpacked on the controller, so its unpacked size must fit as well.
            If Not NextState(40, EnumRemoteUpdateState.CheckFreeSpaceForUnzip) Then Return False
            Using Package As ZipArchive = ZipFile.OpenRead(swUpdateFile)
                CheckFreeSpace(Package.Entries.Sum(Function(entry) entry.Length))
            End Using

            If createBackup Then
                If Not NextState(45, EnumRemoteUpdateState.CreateBackup) Then Return False
                Message = Command("swUpdateBackup " & SoftwareFolder)
                RaiseEvent OnMessage(Message)
            End If

            ' The controller unpacks the package and answers with the version it contains.
            If Not NextState(55, EnumRemoteUpdateState.CheckingSoftwarePackage) Then Return False
            PackageVersion = Command("swUpdateCheck " & RemoteFile)

            If Not NextState(60, EnumRemoteUpdateState.CheckingSoftwareVersion) Then Return False
            If PackageVersion = String.Empty Then Throw New Exception("The software package " & swUpdateFile & " has no version")
            InstalledVersion = Command("swUpdateVersion " & SoftwareFolder)
            RaiseEvent OnMessage(hostAddress & ": installed software " & InstalledVersion & ", new software " & PackageVersion)

            ' As on logon, the SwUpdate modules are loaded when swUpdateGenerateReport is missing.
            If Not NextState(65, EnumRemoteUpdateState.GeneratingInstallReport) Then Return False
            If Command("mdir |grep swUpdateGenerateReport") = String.Empty Then Command("load -d " & SoftwareFolder & "/SwUpdate")
            Report = Command("swUpdateGenerateReport -c")
            If Report = String.Empty Then Throw New Exception("No install report generated on " & hostAddress)
            RaiseEvent OnMessage(Report)

            NextState(70, EnumRemoteUpdateState.InstallPackage)
            Message = Command("swUpdateInstall " & If(paramUpload, "-p ", "") & RemoteFile & " " & SoftwareFolder)
            RaiseEvent OnMessage(Message)

            NextState(90, EnumRemoteUpdateState.VerifyingInstallationProcess)
            InstalledVersion = Command("swUpdateVersion " & SoftwareFolder)
            If InstalledVersion <> PackageVersion Then
                Throw New Exception("Installed version " & InstalledVersion & " differs from package version " & PackageVersion)
            End If

            NextState(100, EnumRemoteUpdateState.InstallCompleted)
            retVal = True

        Catch ex As Exception
            LastErrorMessage_m = ex.Message
            RaiseEvent OnError(ex.Message)
            RaiseEvent OnStatusUpdate(Percent_m, EnumRemoteUpdateState.ErrorOnSwUpdate, False)
        Finally
            Disconnect()
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Stops the update at its next step, as long as that step can still be aborted.
    ''' Called before Start, the update ends at WaitForStart.
    ''' </summary>
    Public Sub AbortUpdate()
        SyncLock SyncLockAbort_m
            boAbort_m = True
        End SyncLock
    End Sub

    Public Function GetLastErrorMessage() As String
        Return LastErrorMessage_m
    End Function

    ''' <summary>
    ''' Reports the next state. Before the installation has begun an abort ends the update
    ''' here: Aborted is reported and False returned.
    ''' </summary>
    Private Function NextState(ByVal percent As Integer, ByVal state As EnumRemoteUpdateState) As Boolean
        Dim CanBeAborted As Boolean = state < EnumRemoteUpdateState.InstallPackage
        Dim Abort As Boolean

        SyncLock SyncLockAbort_m
            Abort = boAbort_m And CanBeAborted
        End SyncLock

        If Abort Then
            LastErrorMessage_m = "Software update aborted"
            RaiseEvent OnMessage(LastErrorMessage_m)
            RaiseEvent OnStatusUpdate(Percent_m, EnumRemoteUpdateState.Aborted, False)
            Return False
        End If

        Percent_m = percent
        RaiseEvent OnStatusUpdate(percent, state, CanBeAborted)
        Return True
    End Function

    Private Sub Connect(ByVal hostAddress As String, ByVal user As String, ByVal password As String)
        Dim Message As String

        RemoteShell_m = New WelvaLia.WelvaLia(hostAddress, user, password)
        Message = RemoteShell_m.Connect
        If RemoteShell_m.GetState <> WelvaLia.ConnectionType.CONNECTION_TYPE_SSH And
           RemoteShell_m.GetState <> WelvaLia.ConnectionType.CONNECTION_TYPE_TELNET Then
            Throw New Exception("Can't connect to " & hostAddress & ":" & vbNewLine & Message)
        End If

        FileTransfer_m = New DravaRo.DravaRo(hostAddress, user, password)
        Message = FileTransfer_m.Connect
        If FileTransfer_m.GetState <= 0 Then
            Throw New Exception("No file transfer to " & hostAddress & ":" & vbNewLine & Message)
        End If
    End Sub

    Private Sub Disconnect()
        If RemoteShell_m IsNot Nothing Then RemoteShell_m.Disconnect()
        If FileTransfer_m IsNot Nothing Then FileTransfer_m.Disconnect()
    End Sub

    ''' <summary>
    ''' Sends a command and returns its output. An output starting with "Error" is thrown.
    ''' </summary>
    Private Function Command(ByVal strCommand As String) As String
        Dim Result As String

        RemoteShell_m.SendCommand(strCommand, CommandTimeout)
        Result = RemoteShell_m.GetLastReturnValue.Trim
        If Result.StartsWith("Error") Then Throw New Exception(strCommand & ": " & Result)
        Return Result
    End Function

    ''' <summary>
    ''' "free /h0" answers with the free bytes of the controller's disk.
    ''' </summary>
    Private Sub CheckFreeSpace(ByVal needed As Long)
        Dim Free As Long

        If Not Long.TryParse(Command("free /h0"), Free) Then Throw New Exception("free /h0: no free space figure")
        If Free < needed Then
            Throw New Exception(String.Format("Not enough free space on the controller: {0} bytes needed, {1} bytes free", needed, Free))
        End If
    End Sub

End Class
