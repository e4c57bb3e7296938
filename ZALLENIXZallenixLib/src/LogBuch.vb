Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Log book: writes dated files &lt;name&gt;_yyyyMMdd[_n].log into its folder. A file that has
''' reached MaxSizeInMB is followed by the next number; beyond MaxFiles files the oldest are
''' deleted. Messages less important than LogLevel are left out. With SysLogServer set, each
''' message written also goes there as a syslog datagram (UDP port 514).
''' </summary>
Public Class LogBuch

    Private ReadOnly m_Lock As New Object
    Private m_Name As String
    Private m_Folder As String
    Private m_LastFile As String

    Private m_MaxFiles As Integer = 30

    ''' <summary>A new value is applied at the next message.</summary>
    Public Property MaxFiles As Integer
        Get
            Return m_MaxFiles
        End Get
        Set(ByVal value As Integer)
            m_MaxFiles = value
            m_LastFile = Nothing
        End Set
    End Property

    Public Property MaxSizeInMB As Integer = 30
    Public Property LogLevel As LogLevelEnum = LogLevelEnum.Info
    Public Property LogHexDumps As Boolean
    Public Property SysLogServer As String = ""

    Public Sub New()
        Me.New(If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly()).GetName().Name, Allgemein.AppDataPathCurrentUser(), "", LogLevelEnum.Info, 30, 30, False)
    End Sub

    Public Sub New(ByVal name As String, ByVal folder As String, ByVal sysLogServer As String, ByVal logLevel As LogLevelEnum,
                   ByVal maxFiles As Integer, ByVal maxSizeInMB As Integer, ByVal logHexDumps As Boolean)
        m_Name = name
        m_Folder = folder
        Me.SysLogServer = sysLogServer
        Me.LogLevel = logLevel
        Me.MaxFiles = maxFiles
        Me.MaxSizeInMB = maxSizeInMB
        Me.LogHexDumps = logHexDumps
    End Sub

    Public Sub Log(ByVal message As String, Optional ByVal level As LogLevelEnum = LogLevelEnum.Info, Optional ByVal source As String = "")
        If level > LogLevel Then Exit Sub
        Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-9} {2}{3}", Now, LevelName(level), If(String.IsNullOrEmpty(source), "", source & ": "), message)
        SyncLock m_Lock
            Directory.CreateDirectory(m_Folder)
            Dim fileName As String = CurrentFile()
            File.AppendAllText(fileName, line & Environment.NewLine, Encoding.UTF8)
            ' Only a newly begun file can raise the count above MaxFiles.
            If fileName <> m_LastFile Then DeleteOldFiles()
            m_LastFile = fileName
        End SyncLock
        SendSysLog(level, message)
    End Sub

    Public Sub Log(ByVal ex As Exception, Optional ByVal level As LogLevelEnum = LogLevelEnum.Exception, Optional ByVal source As String = "")
        Log(ex.ToString(), level, source)
    End Sub

    Private Shared Function LevelName(ByVal level As LogLevelEnum) As String
        Select Case level
            Case LogLevelEnum.AlwaysShow : Return "ALWAYS"
            Case LogLevelEnum.Exception : Return "EXCEPTION"
            Case LogLevelEnum.Error : Return "ERROR"
            Case LogLevelEnum.Warning : Return "WARNING"
            Case LogLevelEnum.Info : Return "INFO"
            Case LogLevelEnum.Debug : Return "DEBUG"
            Case Else : Return "TRACE"
        End Select
    End Function

    ''' <summary>Today's file, or the next numbered one once today's has reached MaxSizeInMB.</summary>
    Private Function CurrentFile() As String
        Dim baseName As String = String.Format("{0}_{1:yyyyMMdd}", m_Name, Now)
        Dim fileName As String = Path.Combine(m_Folder, baseName & ".log")
        Dim n As Integer = 0
        While MaxSizeInMB > 0 AndAlso File.Exists(fileName) AndAlso New FileInfo(fileName).Length >= MaxSizeInMB * 1024L * 1024L
            n += 1
            fileName = Path.Combine(m_Folder, String.Format("{0}_{1}.log", baseName, n))
        End While
        Return fileName
    End Function

    Private Sub DeleteOldFiles()
        If MaxFiles <= 0 Then Exit Sub
        Dim files As FileInfo() = New DirectoryInfo(m_Folder).GetFiles(m_Name & "_*.log")
        If files.Length <= MaxFiles Then Exit Sub
        Array.Sort(files, Function(a, b) a.LastWriteTimeUtc.CompareTo(b.LastWriteTimeUtc))
        For i As Integer = 0 To files.Length - MaxFiles - 1
            files(i).Delete()
        Next
    End Sub

    Private Sub SendSysLog(ByVal level As LogLevelEnum, ByVal message As String)
        If String.IsNullOrEmpty(SysLogServer) Then Exit Sub
        ' syslog severity: 3 error, 4 warning, 6 info, 7 debug; facility user (1)
        Dim severity As Integer = If(level <= LogLevelEnum.Error, 3, If(level <= LogLevelEnum.Warning, 4, If(level <= LogLevelEnum.Info, 6, 7)))
        Dim data As Byte() = Encoding.UTF8.GetBytes(String.Format("<{0}>{1}: {2}", 8 + severity, m_Name, message))
        Try
            Using udp As New UdpClient()
                udp.Send(data, data.Length, SysLogServer, 514)
            End Using
        Catch ex As SocketException
        End Try
    End Sub

End Class
