Imports ZALLENIX.ZallenixLib
Imports System.Diagnostics
Imports System.ServiceProcess
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Globalization

''' <summary>
''' Beinhaltet die Funktionen zum
''' <list type="bullet">
''' <item>Konfiguration</item>
''' <item>Remote Zugriff</item>
''' </list>
''' </summary>
''' <remarks>
''' </remarks>
Public Class mPro
    Private m_HostName As String
    Private m_SerialPortNo As String
    Private m_ClientProzess As Process
    Private m_UserName As String
    Private m_UserRights As Short
    ''' <summary>
    ''' 0 means no user arguments. SetUserRights stores True, which this Short holds as -1, for a
    ''' user name and False (0) for an empty one.
    ''' </summary>
    Private m_UseUserRights As Short
    Private m_SerialPort As SerialPort

    Private m_ResMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("ZALLENIX.mProRemote.Strings", System.Reflection.Assembly.GetExecutingAssembly())
    Private m_Ci As New CultureInfo(My.Settings.CultureInfo)
    Private m_Log As ZallenixLib.LogBuch

    ''' <summary>
    ''' Übergibt Log- und Informationsmeldungen eines Ereignisses
    ''' </summary>
    ''' <param name="Meldung">Text der Log- und Informationsmeldungen</param>
    ''' <param name="ll">gibt das Loglevel der Meldung an</param>
    ''' <remarks>
    ''' </remarks>
    Public Event LogMeldung(ByVal Meldung As String, ByVal ll As LogLevelEnum)

    ''' <summary>
    ''' Erstellt eine neue Instanz von <see cref="mPro" />
    ''' </summary>
    ''' <param name="LogBuch">Übergabe des Logbuches vom aufrufenden Prozess als Referenz.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByRef LogBuch As ZallenixLib.LogBuch)
        m_Log = LogBuch
        'Initialisieren der Benutzer Rechte
        m_UserRights = -1
        m_UseUserRights = 0

        'Initialisieren der Prozessdaten
        m_ClientProzess = Nothing
        m_HostName = String.Empty

    End Sub

    ''' <summary>
    ''' Führt einen Ping auf den spez. Controller aus
    ''' </summary>
    ''' <param name="ShowLog">Um die Log- und Info-Meldungen anzuzeigen, muss dieser Parameter auf True gesetzt werden.</param>
    ''' <returns>gibt, im Erfolgsfall, True zurück.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function PingController(ByVal ShowLog As Boolean) As Boolean
        Dim pinger As New System.Net.NetworkInformation.Ping
        Dim reply As System.Net.NetworkInformation.PingReply = Nothing
        PingController = False
        ' The upper bound is inclusive, so the payload is 33 zero bytes.
        Dim PingPayload(32) As Byte
        Dim cRepeat As Integer = 1

        ' Prüfen ob Host vorhanden ist
        If HostnameResolveable(ShowLog) Then
            ' Pinge Controller mehrmals
            If m_HostName <> String.Empty Then
                ' This allows up to four attempts with a 120 ms timeout each, so an unreachable
                ' controller waits about 480 ms for replies before False is returned.
                reply = pinger.Send(m_HostName, 120, PingPayload)
                While reply.Status <> NetworkInformation.IPStatus.Success And cRepeat < 4
                    reply = pinger.Send(m_HostName, 120, PingPayload)
                    cRepeat += 1
                End While
            Else
                ' An empty host passes HostnameResolveable and lands here, and so does a host
                ' cleared by an earlier failed lookup.
                Throw New Exception(m_ResMgr.GetString("NoIpOrHostname", m_Ci))
            End If

            If reply.Status = NetworkInformation.IPStatus.Success Then
                PingController = True
                If ShowLog Then
                    RaiseEvent LogMeldung(String.Format(m_ResMgr.GetString("PingIp", m_Ci), reply.Address.ToString), LogLevelEnum.MasterOnly)
                    RaiseEvent LogMeldung(String.Format(m_ResMgr.GetString("PingTime", m_Ci), reply.RoundtripTime.ToString), LogLevelEnum.MasterOnly)
                    ' An IPv6 reply carries no options, so it has no TTL to show.
                    If Not IsNothing(reply.Options) Then RaiseEvent LogMeldung(String.Format(m_ResMgr.GetString("PingTTL", m_Ci), reply.Options.Ttl.ToString), LogLevelEnum.MasterOnly)
                End If
            Else
                If ShowLog Then RaiseEvent LogMeldung(String.Format(m_ResMgr.GetString("PingError", m_Ci), reply.Status.ToString), LogLevelEnum.MasterOnly)
            End If
        End If
    End Function

    ''' <summary>
    ''' Startet den TCP/IP Zugriff zu einer Steuerung.
    ''' </summary>
    ''' <returns>True, wenn der Zugriff über TCP/IP erfolgreich vorgenommen werden konnte.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function StartRemoteTCPIP() As Boolean
        StartRemoteTCPIP = False

        Dim XiLinkParameter As String
        XiLinkParameter = String.Empty
        Dim XiBaseParameter As String
        XiBaseParameter = String.Empty

        If HostnameResolveable(True) Then

            'XiLink Parameter
            If m_HostName <> String.Empty Then
                'Wenn es XiBase9 nicht gibt, dann diesen Prozess starten
                Dim proclist() As Process = Process.GetProcessesByName("XiBase9")
                ' XiBase9 is started only when no process of that name runs, so repeated starts
                ' reuse the running one.
                If proclist.Length = 0 Then
                    If My.Settings.StartXiSeverWithDebug Then
                        XiBaseParameter = "-debug -log"
                    Else
                        XiBaseParameter = "-log"
                    End If

                    m_Log.Log(String.Format("XiBase9 Parameter: {0}", XiBaseParameter))

                    Dim DbProzessStart = New ProcessStartInfo("XiBase9.exe", XiBaseParameter)

                    ' This handle is replaced by the XiLinkS process below, so StopRemote and
                    ' ClientProcessID never address XiBase9.
                    m_ClientProzess = System.Diagnostics.Process.Start(DbProzessStart)
                Else
                    m_Log.Log("Process XiBase9 is already up and running.")
                End If

                ' With 0, Not gives -1 (True) and the plain arguments are used. With -1, Not gives
                ' 0 and user rights and name are added.
                If Not m_UseUserRights Then
                    XiLinkParameter = String.Format("-host={0} -e ofmpro", m_HostName)
                Else
                    XiLinkParameter = String.Format("-host={0} -e ofmpro -u={1} -b={2}", m_HostName, m_UserRights, m_UserName.Trim)
                End If
                m_Log.Log(String.Format("XiLinkS Parameter: {0}", XiLinkParameter))
                Dim TcpIpProzessStart = New ProcessStartInfo("XiLinkS.exe", XiLinkParameter)

                m_ClientProzess = System.Diagnostics.Process.Start(TcpIpProzessStart)
                ' This only checks that this start gave a process handle. Whether the client keeps
                ' running is reported by ProcessExited.
                If Not IsNothing(m_ClientProzess) Then
                    StartRemoteTCPIP = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Startet den Seriellen Zugriff zu einer Steuerung.
    ''' </summary>
    ''' <returns>True, wenn der Zugriff über COM-Port erfolgreich vorgenommen werden konnte.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function StartRemoteSeriell() As Boolean
        Dim XiLinkParameter As String
        StartRemoteSeriell = False
        ' Prüfen ob Serielle Schnittstelle genutzt werden kann
        Try
            ' These settings must stay in step with "-baud=38400 -p=8n1" passed to XiLinkS below.
            m_SerialPort = New SerialPort(m_SerialPortNo, 38400, Parity.None, 8, StopBits.One)
            m_SerialPort.Handshake = Handshake.None
            m_SerialPort.ReadTimeout = 500
            m_SerialPort.WriteTimeout = 500
            ' Opening and closing only probes that the port exists and is free. It is closed again
            ' so XiLinkS can open it itself. A busy or missing port throws, and the Catch reports
            ' it and returns False.
            m_SerialPort.Open()
            m_SerialPort.Close()

            'XiLink Parameter
            If Not m_UseUserRights Then
                ' Spaces in the user name were replaced by SetUserRights, so "-b=" stays one
                ' argument.
                XiLinkParameter = "-s=" & m_SerialPortNo & " -baud=38400 -p=8n1 -e ofmpro"
            Else
                XiLinkParameter = "-s=" & m_SerialPortNo & " -baud=38400 -p=8n1 -e ofmpro -u=" & CStr(m_UserRights) & " -b=" & m_UserName.Trim
            End If
            m_Log.Log("Parameter: " & XiLinkParameter)

            Dim XiLinkProzessStart = New ProcessStartInfo("XiLinkS.exe", XiLinkParameter)

            m_ClientProzess = System.Diagnostics.Process.Start(XiLinkProzessStart)
            If Not IsNothing(m_ClientProzess) Then
                StartRemoteSeriell = True
            End If
        Catch Ex As Exception
            StartRemoteSeriell = False
            RaiseEvent LogMeldung(Ex.Message, LogLevelEnum.AlwaysShow)
            m_Log.Log(Ex.ToString, LogLevelEnum.AlwaysShow)
        End Try

    End Function

    ''' <summary>
    ''' Der TCP/IP "Kanal" zur Steuerung wird beendet.
    ''' </summary>
    ''' <returns>Gibt immer FALSE zurück.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function StopRemote() As Boolean
        ' A missing handle counts as exited, so calling this before a start or a second time does
        ' nothing. The function value is never assigned and stays False.
        If Not ProcessExited() Then
            m_ClientProzess.Kill()
            m_ClientProzess = Nothing
        End If
    End Function

    ''' <summary>
    ''' Rückmeldung über den Status TCP/IP "Kanal".
    ''' </summary>
    ''' <returns>True, wenn der "Kanal" zur Steuerung beendet oder nicht gestartet ist.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ProcessExited() As Boolean
        If Not IsNothing(m_ClientProzess) Then
            ' Refresh drops cached process data before HasExited is read.
            m_ClientProzess.Refresh()
            Return m_ClientProzess.HasExited
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Prüft, ob es sich um eine IP-Addresse oder und Computernamen handelt.
    ''' </summary>
    ''' <param name="IP">Zu prüfende IP-Adresse oder Computername</param>
    ''' <returns>True, wenn es sich bei IP um eine IP-Adresse handelt.</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function IsIpAddress(ByVal IP As String) As Boolean
        IsIpAddress = False
        Dim pat As String = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        ' Compile a regular expression with outer parentheses
        Dim r As Regex = New Regex(pat)
        ' Compare a string against the regular expression
        Dim m As Match = r.Match(IP)
        ' Get corresponding value
        IsIpAddress = m.Success
    End Function

    ''' <summary>
    ''' Überprüft den Computernamen bzw. geht vor, falls IP-Adresse vorliegt.
    ''' </summary>
    ''' <returns>True, Computername ist auflösbar bzw. IP-Adresse vorhanden</returns>
    ''' <param name="ShowLog">Um die Log- und Info-Meldungen anzuzeigen, muss dieser Parameter auf True gesetzt werden.</param>
    ''' <remarks>
    ''' </remarks>
    Private Function HostnameResolveable(ByVal ShowLog As Boolean) As Boolean
        ' Any exception leaves the function value False. Only socket error 11001 clears the host,
        ' so later calls see an empty host. All other errors are logged and the host is kept.
        Try
            ' Prüfen auf IP-Adresse
            If Not IsIpAddress(m_HostName) Then
                ' Auflösen des Computernamens
                ' Wird nur benötigt, um Fehler bei nicht auflösbarem Hostnamen abzufangen
                Dim MyHostIP As IPHostEntry
                If m_HostName <> String.Empty Then
                    MyHostIP = Dns.GetHostEntry(m_HostName)
                End If
            End If

            HostnameResolveable = True
        Catch ex As Exception
            Dim SocketEx As SocketException = TryCast(ex, SocketException)
            If SocketEx IsNot Nothing AndAlso SocketEx.ErrorCode = SocketError.HostNotFound Then
                If ShowLog Then
                    RaiseEvent LogMeldung(ex.Message, LogLevelEnum.MasterOnly)
                End If
                m_Log.Log(ex.Message)
                m_HostName = String.Empty
            Else
                m_Log.Log(ex.ToString, LogLevelEnum.AlwaysShow)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Hostname auslesen oder setzen
    ''' </summary>
    ''' <value>Hostname bzw. IP-Adresse</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HostName() As String
        Set(ByVal value As String)
            ' Nothing as value throws here.
            m_HostName = value.Trim
        End Set
        Get
            Return m_HostName
        End Get
    End Property

    ''' <summary>
    ''' COM Port auslesen oder setzen
    ''' </summary>
    ''' <value>Port-Name</value>
    ''' <remarks></remarks>
    Public Property ComPortNo() As Object
        Get
            Return m_SerialPortNo
        End Get
        Set(ByVal value As Object)
            ' Expects the number only, so 3 becomes "COM3". The getter returns the full name.
            m_SerialPortNo = "COM" & value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die Prozess-ID eines mPro Client aus.
    ''' </summary>
    ''' <value>Prozess-ID eines mPro Client</value>
    ''' <remarks></remarks>
    Public ReadOnly Property ClientProcessID() As Integer
        Get
            ' This is valid only while a client handle is held. Before a start or after StopRemote
            ' it throws a NullReferenceException.
            Return m_ClientProzess.Id
        End Get
    End Property

    ''' <summary>
    ''' Festlegen der Benutzer-Rechte und des Benutzernamens
    ''' </summary>
    ''' <param name="ValBenutzerName">Benutzername ohne Leerzeichen</param>
    ''' <param name="ValBenutzerRecht">Benutzerrechte aus Bux-Benutzerverwaltung</param>
    ''' <remarks></remarks>
    Public Sub SetUserRights(ByVal ValBenutzerName As String, ByVal ValBenutzerRecht As Short)
        'Den vorhanden Benutzernamen auslesen und abspeichern
        m_UserName = ValBenutzerName.Replace(" ", "_")
        'Übergebene Rechte haben zunächst Vorrang
        m_UserRights = ValBenutzerRecht

        ' An empty name clears the flag and logs, so the plain arguments are used; the rights
        ' value is stored either way.
        If m_UserName <> String.Empty Then
            m_UseUserRights = True
        Else
            m_UseUserRights = False
            RaiseEvent LogMeldung(m_ResMgr.GetString("UserMissing", m_Ci), LogLevelEnum.LogOnly)
        End If

    End Sub

End Class
