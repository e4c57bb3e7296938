''' <summary>
''' Runs a remote software update on one controller, first checking that the controller's Mppcc
''' version is at least 1.29.1 and asking the user to confirm. DoSWUpdate does both checks on the
''' calling thread, then starts StartSwUpdate on a background thread. That thread waits on the
''' shared semaphore, calls Start on the install object with the stored host, credentials, file and
''' flags, and keeps any error text. Status, error and message events from the install object are
''' passed on as OnNewUpdateState, as OnError (with controller name and address added) and to the
''' log book. Two lock objects guard the finished flag and the abort flag, which are read from
''' threads other than the worker.
''' </summary>
Public Class SwUpdateClass

    Public Event OnNewUpdateState(ByVal SwUpdateClass As SwUpdateClass, ByVal newState As Integer, ByVal StateInfo As ZallenixRemoteInstallLib.EnumRemoteUpdateState, ByVal CanBeAborted As Boolean)
    Public Event OnError(ByVal SwUpdateClass As SwUpdateClass, ByVal message As String)
    Private WithEvents ZallenixRemoteInstall_m As ZallenixRemoteInstallLib.ZallenixRemoteInstall
    Private UpdateThread_m As System.Threading.Thread
    ''' <summary>
    ''' Guards boIsFinished_m, which the worker thread writes and GetFinished reads.
    ''' </summary>
    Private SyncLockIsFinished_m As New Object
    ''' <summary>
    ''' Guards boCanBeAborted_m, which the status handler writes and Abort reads.
    ''' </summary>
    Private SyncLockCanBeAborted_m As New Object

    ''' <summary>
    ''' Only the install object is created here; host, user, password, file and semaphore must then
    ''' be set through the properties before DoSWUpdate.
    ''' </summary>
    Public Sub New()
        ZallenixRemoteInstall_m = New ZallenixRemoteInstallLib.ZallenixRemoteInstall
    End Sub


    ''' <summary>
    ''' Stores every setting for a later DoSWUpdate; the translator and log book passed ByRef are
    ''' only kept as references, not reassigned.
    ''' </summary>
    Public Sub New(ByVal semaphore As System.Threading.Semaphore,
                   ByVal mPro400User As String,
                   ByVal mPro400Password As String,
                   ByVal HostName As String,
                   ByVal HostAdress As String,
                   ByVal SwUpdateFile As String,
                   ByVal CurrentSoftwareVersion As String,
                   ByVal CurrentMppccVersion As String,
                   ByRef ZallenixTranslate As ZallenixTranslate,
                   ByRef Logbuch As ZallenixLib.LogBuch)

        semaphore_m = semaphore
        mPro400User_m = mPro400User
        mPro400Password_m = mPro400Password
        HostName_m = HostName
        HostAddress_m = HostAdress
        SwUpdateFile_m = SwUpdateFile
        CurrentSoftwareVersion_m = CurrentSoftwareVersion
        CurrentMppccVersion_m = CurrentMppccVersion
        ZallenixTranslate_m = ZallenixTranslate
        ZallenixRemoteInstall_m = New ZallenixRemoteInstallLib.ZallenixRemoteInstall
        Logbuch_m = Logbuch

    End Sub

    Public Property GetSetHostAddress As String
        Get
            Return HostAddress_m
        End Get
        Set(ByVal value As String)
            HostAddress_m = value
        End Set
    End Property

    Public WriteOnly Property SetPath As String
        Set(ByVal value As String)
            SwUpdateFile_m = value
        End Set
    End Property

    Public WriteOnly Property SetCreatebackup As Boolean
        Set(ByVal value As Boolean)
            boCreateBackup_m = value
        End Set
    End Property

    ''' <summary>
    ''' The text is turned into a Boolean with CBool, so "True", "False" and numeric text such as
    ''' "0" or "1" are accepted; other text throws InvalidCastException.
    ''' </summary>
    Public WriteOnly Property SetboParamUpload As String
        Set(ByVal value As String)
            boParamUpload_m = CBool(value)
        End Set
    End Property

    Public WriteOnly Property SetSemaphore As System.Threading.Semaphore
        Set(ByVal value As System.Threading.Semaphore)
            semaphore_m = value
        End Set
    End Property

    Public WriteOnly Property SetPassword As String
        Set(ByVal value As String)
            mPro400Password_m = value
        End Set
    End Property
    Public Property GetSetUser As String
        Get
            Return mPro400User_m
        End Get
        Set(ByVal value As String)
            mPro400User_m = value
        End Set
    End Property

    Public ReadOnly Property GetErrorMsg As String
        Get
            Return ErrorMsg_m
        End Get
    End Property

    ''' <summary>
    ''' False before the first run and while the worker runs; the worker's Finally block sets it
    ''' True whether Start succeeded, failed or threw.
    ''' </summary>
    Public ReadOnly Property GetFinished As Boolean
        Get
            Dim retVal As Boolean

            SyncLock SyncLockIsFinished_m
                retVal = boIsFinished_m
            End SyncLock

            Return retVal
        End Get
    End Property
    Public Property GetSetControllerName() As String
        Get
            Return HostName_m
        End Get
        Set(value As String)
            HostName_m = value
        End Set
    End Property

    Private semaphore_m As System.Threading.Semaphore = Nothing
    Private ZallenixTranslate_m As ZallenixTranslate
    Private Logbuch_m As ZallenixLib.LogBuch

    Private HostAddress_m As String
    Private HostName_m As String
    Private SwUpdateFile_m As String
    Private CurrentSoftwareVersion_m As String
    Private CurrentMppccVersion_m As String
    Private mPro400User_m As String
    Private mPro400Password_m As String
    Private ErrorMsg_m As String = String.Empty
    Private boCreateBackup_m As Boolean = True
    Private boParamUpload_m As Boolean = False
    Private boIsFinished_m As Boolean = False
    Private boCanBeAborted_m As Boolean = True


    ''' <summary>
    ''' Together these three constants give the minimum version 1.29.1, which
    ''' GetNeededSwUpdateVersion returns as that same text.
    ''' </summary>
    Private Const RequiredSwUpdateMppccMajorVersion As Integer = 1
    Private Const RequiredSwUpdateMppccMinorVersion As Integer = 29
    Private Const RequiredSwUpdateMppccPatchLevel As Integer = 1

    Public ReadOnly Property GetNeededSwUpdateVersion As String
        Get
            Return RequiredSwUpdateMppccMajorVersion & "." &
                   RequiredSwUpdateMppccMinorVersion & "." &
                   RequiredSwUpdateMppccPatchLevel
        End Get
    End Property


    ''' <summary>
    ''' Returns True only when both checks pass and the worker thread is still alive right after
    ''' Start. Exceptions, including ones from parsing the version text, end up in ErrorMsg_m and
    ''' are raised as OnError.
    ''' </summary>
    Public Function DoSWUpdate() As Boolean
        Dim retval As Boolean = False

        Try

            If (CheckStartSoftwareUpdate(CurrentMppccVersion_m)) Then

                UpdateThread_m = New System.Threading.Thread(AddressOf StartSwUpdate)
                ' As a background thread it does not keep the process running when the application
                ' exits.
                UpdateThread_m.IsBackground = True
                UpdateThread_m.Name = "Thread mPro Update" & HostName_m & " (" & HostAddress_m & ")"
                UpdateThread_m.Start()
                retval = UpdateThread_m.IsAlive
            End If


        Catch ex As Exception
            ErrorMsg_m = ex.ToString
            SwUpdateClass_ErrorEvent(ex.ToString())
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' AbortUpdate is forwarded only if the last status event allowed aborting; before any status
    ''' arrives the flag starts as True.
    ''' </summary>
    Public Sub Abort()

        Try

            SyncLock SyncLockCanBeAborted_m
                If boCanBeAborted_m Then
                    ZallenixRemoteInstall_m.AbortUpdate()
                End If
            End SyncLock

        Catch ex As Exception
            SwUpdateClass_ErrorEvent(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Compares major, then minor, then patch against 1.29.1. For example, 1.29.0 gives False,
    ''' 1.29.1 and 1.30.0 give True, 2.0.0 gives True, and 0.99.99 gives False.
    ''' </summary>
    Public Function RequiredSwUpdateVersionAvailable(ByVal MajorVersion As Integer, ByVal MinorVersion As Integer, ByVal PatchLevel As Integer) As Boolean
        Dim retVal As Boolean = False


        If MajorVersion > RequiredSwUpdateMppccMajorVersion Then
            retVal = True
        ElseIf (MajorVersion = RequiredSwUpdateMppccMajorVersion And _
                 MinorVersion > RequiredSwUpdateMppccMinorVersion) Then
            retVal = True
        ElseIf (MajorVersion = RequiredSwUpdateMppccMajorVersion And _
                 MinorVersion = RequiredSwUpdateMppccMinorVersion And _
                 PatchLevel >= RequiredSwUpdateMppccPatchLevel) Then
            retVal = True
        Else 'Keine Software Update Unterstützung

        End If


        Return retVal
    End Function

    Public Function RequiredSwUpdateVersionAvailable(ByVal strMppccVersion As String) As Boolean
        Dim retVal As Boolean = False
        Dim Major As Integer = 0
        Dim Minor As Integer = 0
        Dim Patch As Integer = 0

        If (ConvertSwUpdateVersionsFromString(strMppccVersion, Major, Minor, Patch)) Then
            retVal = RequiredSwUpdateVersionAvailable(Major, Minor, Patch)
        End If

        Return retVal
    End Function

    Private Sub StartSwUpdate()
        Try
            SyncLock SyncLockIsFinished_m
                boIsFinished_m = False
            End SyncLock

            ' Blocks until a slot is free, which limits how many instances that share this
            ' semaphore update at the same time; the Finally block gives the slot back.
            semaphore_m.WaitOne()


            'mPRO Update
            If (Not ZallenixRemoteInstall_m.Start(HostAddress_m,
                                              mPro400User_m,
                                              mPro400Password_m,
                                              SwUpdateFile_m,
                                              "",
                                              boParamUpload_m,
                                              boCreateBackup_m)) Then
                ' On a False return, only the install object's last error text is kept; this
                ' method raises no OnError of its own for that case.
                ErrorMsg_m = ZallenixRemoteInstall_m.GetLastErrorMessage
            End If

        Catch ex As Exception
            ErrorMsg_m = ex.ToString
            SwUpdateClass_ErrorEvent(ex.ToString())
        Finally
            ' Set in Finally so that callers polling GetFinished stop waiting even after an
            ' exception.
            SyncLock SyncLockIsFinished_m
                boIsFinished_m = True
            End SyncLock

            semaphore_m.Release(1)
        End Try
    End Sub

    ''' <summary>
    ''' Splits on dots and converts the first three parts with CType. A non-numeric part such as
    ''' "1-beta" throws InvalidCastException, which reaches the catch in DoSWUpdate.
    ''' </summary>
    Private Function ConvertSwUpdateVersionsFromString(ByVal Version As String, ByRef MajorVersion As Integer, ByRef MinorVersion As Integer, ByRef PatchLevel As Integer) As Boolean
        Dim retVal As Boolean = False
        Dim Versions() As String

        Versions = Version.Split("."c)

        If (Versions.Length >= 3) Then
            MajorVersion = CType(Versions(0), Integer)
            MinorVersion = CType(Versions(1), Integer)
            PatchLevel = CType(Versions(2), Integer)
            retVal = True
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Runs on the calling thread before any worker thread starts, so a refusal or an unsupported
    ''' version means no update thread is created.
    ''' </summary>
    Private Function CheckStartSoftwareUpdate(ByVal strMppccVersion As String) As Boolean
        Dim retVal As Boolean = RequiredSwUpdateVersionAvailable(strMppccVersion)


        'Mppcc dükt Softwareupdate unterstützen
        'Mindestens ab Mppcc 1.29.1 und später
        If (retVal) Then
            retVal = RequiredSwUpdateVersionAvailable(strMppccVersion)
        Else
            ' The translated text receives the controller name and address as its first two format
            ' arguments.
            MsgBox(String.Format(ZallenixTranslate_m.TranslateText("SwUpdateNotSuported", ""), HostName_m, HostAddress_m), MsgBoxStyle.Information)
        End If


        'User fragen, ob Software Updat durchgeführt werden soll
        If (retVal) Then
            retVal = AskDoSoftwareUpdate()
        End If

        Return retVal
    End Function


    ''' <summary>
    ''' Builds a modal confirmation that shows name, address, installed software and source file,
    ''' and blocks until the user answers; only Yes returns True.
    ''' </summary>
    Private Function AskDoSoftwareUpdate() As Boolean
        Dim retVal As Boolean = False
        Dim SwUpdateInfo As String

        SwUpdateInfo = ZallenixTranslate_m.TranslateText("MsgInstallSwOnController", "")
        SwUpdateInfo &= vbNewLine
        SwUpdateInfo &= vbNewLine & ZallenixTranslate_m.TranslateText("Controller", "") & ":" & vbTab & vbTab & HostName_m
        SwUpdateInfo &= vbNewLine & ZallenixTranslate_m.TranslateText("sIpAddress", "") & ":" & vbTab & vbTab & vbTab & HostAddress_m
        SwUpdateInfo &= vbNewLine & ZallenixTranslate_m.TranslateText("installierte_Software_DP", "") & ":" & vbTab & vbTab & CurrentSoftwareVersion_m
        SwUpdateInfo &= vbNewLine
        SwUpdateInfo &= vbNewLine & ZallenixTranslate_m.TranslateText("Quelldatei", "") & ":" & vbNewLine & SwUpdateFile_m

        If (MessageBox.Show(SwUpdateInfo, "Software Update", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes) Then
            retVal = True
        End If

        Return retVal
    End Function


    ''' <summary>
    ''' The abort flag is stored before the event is raised again, so Abort called from a handler
    ''' already sees the new value. Handlers run on the thread that raised OnStatusUpdate.
    ''' </summary>
    Private Sub SwUpdateClass_StatusUpdateEvent(ByVal status As Integer, ByVal UpdateState As ZallenixRemoteInstallLib.EnumRemoteUpdateState, ByVal CanBeAborted As Boolean) Handles ZallenixRemoteInstall_m.OnStatusUpdate

        SyncLock SyncLockCanBeAborted_m
            boCanBeAborted_m = CanBeAborted
        End SyncLock

        RaiseEvent OnNewUpdateState(Me, status, UpdateState, CanBeAborted)
    End Sub

    ''' <summary>
    ''' Also called directly from this class's catch blocks with ex.ToString; name, address and
    ''' message fill the first three format arguments of the translated text.
    ''' </summary>
    Private Sub SwUpdateClass_ErrorEvent(ByVal message As String) Handles ZallenixRemoteInstall_m.OnError
        RaiseEvent OnError(Me, String.Format(ZallenixTranslate_m.TranslateText("ErrorOnSwUpdate", "SwUpdateClass_ErrorEvent"), HostName_m, HostAddress_m, message))

    End Sub

    ''' <summary>
    ''' Every message from the install object is written to the log book at Info level.
    ''' </summary>
    Private Sub SwUpdateClass_MessageEvent(ByVal message As String) Handles ZallenixRemoteInstall_m.OnMessage
        Logbuch_m.Log(message, ZallenixLib.LogLevelEnum.Info, "")
    End Sub

End Class
