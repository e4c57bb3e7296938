Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Timers
Imports System.Threading
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Runtime.InteropServices

''' <summary>
''' Whole structure is copied byte-for-byte to and from offset 0 of the shared view, so every
''' process attaching to the map must use this same field order and types; adding or reordering a
''' field changes the layout for all of them.
''' </summary>
Public Class SharedMemoryClass
    Private Structure stSharedMemory
        ''' <summary>
        ''' Change counter: every write increments it, and the polling timer compares it with the
        ''' last value read to detect updates.
        ''' </summary>
        Public Idx As Integer
        Public ActiveBackupPlanNumber As Integer
        Public TestPlanNumber As Integer
        Public ParameterEditMode As Boolean
        Public TestBackupState As BackupStatusEnum
    End Structure

    Private m_SharedMemory As stSharedMemory
    Public Enum BackupStatusEnum
        Started = 0
        Succeeded
        PartiallySucceeded
        NotSucceeded
    End Enum

    ''' <summary>
    ''' Raised from the timer's tick, which System.Timers.Timer runs on a thread-pool thread, so
    ''' handlers must marshal to a UI thread themselves.
    ''' </summary>
    Public Event OnSharedMemoryChanged(ByRef SharedMemory As SharedMemoryClass)
    Private WithEvents tmrSharedMemory As Timers.Timer


    Private m_MappedFile As MemoryMappedFile
    Private m_Accessor As MemoryMappedViewAccessor
    Private m_MutexLock As System.Threading.Mutex
    ''' <summary>
    ''' Receives the createdNew result of the Mutex constructor: True when this process created the
    ''' named mutex rather than opening an existing one.
    ''' </summary>
    Private m_LockedByMe As Boolean
    Private m_ProcessType As enProcessTyp = enProcessTyp.enProcessNotSet
    ''' <summary>
    ''' The Global\ prefix puts both names in the machine-wide Windows namespace, so processes in
    ''' different sessions see the same map and mutex.
    ''' </summary>
    Private Const m_MappedFileName As String = "Global\ATGmProRemoteBackupData"
    Private Const m_LockedName As String = "Global\ATGmProRemoteBackupParaLocked"
    ' Mono keeps named maps inside one process, so there the map is backed by a file in the
    ' temp folder that every process on the machine shares.
    Private Shared ReadOnly m_IsMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private Shared ReadOnly m_MonoMappedFile As String = Path.Combine(Path.GetTempPath(), m_MappedFileName.Replace("\", "_"))

    Public Sub New(ByVal ProcessTyp As enProcessTyp)
        ' Only master or slave is accepted; the type decides below whether the map is created or
        ' must already exist.
        If IsNothing(ProcessTyp) Or ProcessTyp = enProcessTyp.enProcessNotSet Then Throw New ArgumentException
        m_ProcessType = ProcessTyp
        If CreateSharedMemory() = True Then
            ' The initial read loads the current values and sets the baseline Idx, so the first
            ' tick reports only writes made after construction.
            CheckSharedMemoryChanged()
            tmrSharedMemory = New Timers.Timer
            StartTimer(500)
        End If
    End Sub

    Public Property TestBackupPlanState As BackupStatusEnum
        Get
            Return m_SharedMemory.TestBackupState
        End Get
        Set(ByVal value As BackupStatusEnum)
            ' Each setter takes the mutex, reloads all fields so values written by other processes
            ' are not overwritten, changes one field, then SharedMemoryChanged bumps Idx, writes
            ' and releases. ReadSharedMemory takes the mutex again; a Mutex may be re-entered by
            ' its owner, so its own release leaves the outer hold in place.
            If m_SharedMemory.TestBackupState <> value Then
                If Not IsNothing(m_MutexLock) Then
                    m_MutexLock.WaitOne()
                    ReadSharedMemory()
                    m_SharedMemory.TestBackupState = value
                    SharedMemoryChanged()
                End If
            End If
        End Set
    End Property

    Public Property BackupPlanNoActive As Integer
        Get
            Return m_SharedMemory.ActiveBackupPlanNumber
        End Get
        Set(ByVal value As Integer)
            If m_SharedMemory.ActiveBackupPlanNumber <> value Then
                If Not IsNothing(m_MutexLock) Then
                    m_MutexLock.WaitOne()
                    ReadSharedMemory()
                    m_SharedMemory.ActiveBackupPlanNumber = value
                    SharedMemoryChanged()
                End If
            End If
        End Set
    End Property

    Public Property TestPlanNo As Integer
        Get
            Return m_SharedMemory.TestPlanNumber
        End Get
        Set(ByVal value As Integer)
            If m_SharedMemory.TestPlanNumber <> value Then
                If Not IsNothing(m_MutexLock) Then
                    m_MutexLock.WaitOne()
                    ReadSharedMemory()
                    m_SharedMemory.TestPlanNumber = value
                    SharedMemoryChanged()
                End If
            End If
        End Set
    End Property


    Public Property ParameterEditMode As Boolean
        Get
            Return m_SharedMemory.ParameterEditMode
        End Get
        Set(ByVal value As Boolean)
            If m_SharedMemory.ParameterEditMode <> value Then
                If Not IsNothing(m_MutexLock) Then
                    m_MutexLock.WaitOne()
                    ReadSharedMemory()
                    m_SharedMemory.ParameterEditMode = value
                    SharedMemoryChanged()
                End If
            End If
        End Set
    End Property
    Private Function CreateSharedMemory() As Boolean
        Dim created As Boolean = False
        Dim sid As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
        Dim mfSecurity As MemoryMappedFileSecurity = New MemoryMappedFileSecurity()
        ' Everyone gets full control, so processes running under other accounts can open the map.
        mfSecurity.AddAccessRule(New AccessRule(Of MemoryMappedFileRights)(sid, MemoryMappedFileRights.FullControl, AccessControlType.Allow))
        Try
            ' The master creates the map or attaches to an existing one; a slave only opens an
            ' existing one.
            If m_ProcessType = enProcessTyp.enProcessMaster Then
                If m_IsMono Then
                    ' The map is sized to the marshalled size of the structure; mfSecurity is not
                    ' applied on this path.
                    m_MappedFile = MemoryMappedFile.CreateFromFile(m_MonoMappedFile, FileMode.OpenOrCreate, Nothing, Marshal.SizeOf(m_SharedMemory))
                Else
                    m_MappedFile = MemoryMappedFile.CreateOrOpen(m_MappedFileName, Marshal.SizeOf(m_SharedMemory), MemoryMappedFileAccess.ReadWrite, MemoryMappedFileOptions.DelayAllocatePages, mfSecurity, HandleInheritability.Inheritable)
                End If
            ElseIf m_ProcessType = enProcessTyp.enProcessSlave Then
                ' Open existing MemoryMapped File
                If m_IsMono Then
                    m_MappedFile = MemoryMappedFile.CreateFromFile(m_MonoMappedFile, FileMode.Open, Nothing, Marshal.SizeOf(m_SharedMemory))
                Else
                    m_MappedFile = MemoryMappedFile.OpenExisting(m_MappedFileName)
                End If
            End If
        Catch ex As FileNotFoundException
            ' Rethrown so the constructor fails when a slave finds no map, instead of returning an
            ' object without shared memory.
            Throw
        End Try
        If IsNothing(m_MappedFile) = False Then
            created = True
            m_Accessor = m_MappedFile.CreateViewAccessor(0, Marshal.SizeOf(m_SharedMemory), System.IO.MemoryMappedFiles.MemoryMappedFileAccess.ReadWrite)
            Dim mutexSid As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
            Dim mutexSecurity As New MutexSecurity()
            Dim mutexRule As New System.Security.AccessControl.MutexAccessRule(mutexSid, MutexRights.FullControl, AccessControlType.Allow)
            mutexSecurity.AddAccessRule(mutexRule)
            m_MutexLock = New System.Threading.Mutex(False, m_LockedName, m_LockedByMe, mutexSecurity)
        End If

        Return created
    End Function
    Private Function WriteSharedMemory() As Boolean
        If IsNothing(m_MappedFile) = False Then
            If IsNothing(m_Accessor) = False Then
                If m_Accessor.CanWrite = True Then
                    ' Releases the mutex taken by the property setter, ending the
                    ' read-modify-write section.
                    m_Accessor.Write(0, m_SharedMemory)
                    m_MutexLock.ReleaseMutex()
                End If
            End If
        End If
        Return False
    End Function
    Private Function ReadSharedMemory() As Boolean
        If IsNothing(m_MappedFile) = False Then
            If IsNothing(m_Accessor) = False Then
                If m_Accessor.CanRead = True Then

                    ' Takes the mutex itself so the timer's polling read never sees a half-written
                    ' structure from another process.
                    m_MutexLock.WaitOne()
                    m_Accessor.Read(0, m_SharedMemory)
                    m_MutexLock.ReleaseMutex()

                End If
            End If
        End If
        Return False
    End Function
    Private Sub SharedMemoryChanged()
        ' Wraps before overflow: with Idx at 2147483645 the increment gives 2147483646, which
        ' equals Integer.MaxValue - 1, so Idx restarts at 1.
        m_SharedMemory.Idx += 1
        If m_SharedMemory.Idx >= Integer.MaxValue - 1 Then
            m_SharedMemory.Idx = 1
        End If
        WriteSharedMemory()
    End Sub
    Private Function CheckSharedMemoryChanged() As Boolean
        Dim changed As Boolean = False
        Dim old As Integer = m_SharedMemory.Idx

        ReadSharedMemory()
        ' After a local setter the copy already holds the new Idx, so this process's own writes
        ' are not reported back to it.
        If old <> m_SharedMemory.Idx Then changed = True
        Return changed
    End Function
    Private Sub StartTimer(ByVal Interval As Integer)
        ' One-shot timer; the tick handler re-arms it, giving a poll about every 500 ms.
        tmrSharedMemory.AutoReset = False
        tmrSharedMemory.Interval = Interval
        tmrSharedMemory.Enabled = True
    End Sub
    Private Sub tmrSharedMemory_Elapsed(sender As Object, e As EventArgs) Handles tmrSharedMemory.Elapsed
        If CheckSharedMemoryChanged() = True Then
            StartTimer(500)
            ' Handlers read the new values through this instance's properties.
            RaiseEvent OnSharedMemoryChanged(Me)
        End If
        StartTimer(500)
    End Sub

    Public ReadOnly Property getSharedMemoryCreated As Boolean
        Get
            ' True once CreateSharedMemory obtained a map; a slave that finds none throws from the
            ' constructor instead.
            Return Not IsNothing(m_MappedFile)
        End Get
    End Property

End Class
