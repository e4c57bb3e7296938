' Sets up the main form's station tree and settings at startup, and keeps the tree's images and
' info panel in step with the selection. ReadTreeAndUserSettings restores the saved tree and
' toolbar layout, fills the COM port list, and turns the OPC user-assignment UI and its CPTOPC
' client on or off. It also loads or regenerates the user-rights dataset, applies log settings and
' starts the background update thread. CopyTreeAndUserSettingsFromNetwork copies network files
' into the same per-user folder and file names that ReadTreeAndUserSettings reads.
' LoadConnectionValues starts a TCP or serial session from a connection file. The XiBase methods
' check PATH and then prepend the application's own folder, and CopyNodesViewStyle recursively
' fills column-view nodes from a matching source tree.
#Region "Imports"

Imports ZALLENIX.ZallenixLib
Imports Infragistics.Win.UltraWinTree
Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Collections.Generic

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Member Variablen"

    ''' <summary>
    ''' OPC client shared by the settings logic; it is created or replaced when OpcOn is set, and
    ''' disconnected and set to Nothing when OpcOn is cleared.
    ''' </summary>
    Private WithEvents m_OpcServer As CPTOPC

    ''' <summary>
    ''' Key list handed to the CPTOPC constructor; ReadOpcKeys refills it before each new client is
    ''' built.
    ''' </summary>
    Private m_OpcKeys() As String

    ''' <summary>
    ''' Nodes whose image SetTreeStatus changes when OnlyAktNode is False; Nothing entries are
    ''' skipped, but the array itself must be assigned before that call.
    ''' </summary>
    Private m_ActiveUpdatedStationsNodes() As UltraTreeNode

#End Region

#Region "Controls"

    Friend WithEvents DsBenutzerRecht As dsBenutzerRechtClass
    ''' <summary>
    ''' Started by ReadTreeAndUserSettings with a one-second interval.
    ''' </summary>
    Friend WithEvents tmrUpdateTreeView As System.Windows.Forms.Timer
    Private WithEvents gbOPCInfo As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents gbStationsÜbersicht As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents lblName As Infragistics.Win.Misc.UltraLabel
    Private WithEvents lblHostname As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ImageList As System.Windows.Forms.ImageList

#End Region

#Region "Private Sub"

    ''' <summary>
    ''' Applies the saved configuration in a fixed order: tree, toolbar layout, COM ports, OPC and
    ''' user rights, log options, panel state, then the update thread. Inner handlers keep toolbar,
    ''' COM port and rights-file errors local. Any other exception ends the remaining steps and is
    ''' only logged.
    ''' </summary>
    Private Sub ReadTreeAndUserSettings()
        Try
            Dim FILE_NAME As String
            'Lese letzte Treestruktur, wenn aktiviert soll. Falls ein Fehler aufgetreten ist
            'erhält der Aufrufer eine Fehlermeldung-Hinweis
            Dim FormatOK As Boolean

            FILE_NAME = String.Empty

            ' The tree is read from mProTree.xml in the per-user app data folder only when
            ' AutoLoadConfig is on; otherwise the tree keeps its designer content.
            If My.Settings.AutoLoadConfig = True Then

                LoadTreeConfig(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\mProTree.xml", FormatOK)
            End If


            tmrUpdateTreeView.Start()
            tmrUpdateTreeView.Interval = 1000

            FILE_NAME = ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\mProRemoteToolbarProf.xml"

            Dim MyFileInfo As FileInfo
            MyFileInfo = New FileInfo(FILE_NAME)
            ' Uses And rather than AndAlso, so EqualRemoteVersion() runs even when the file is
            ' missing; a failed load is logged and the current toolbar layout stays.
            If (MyFileInfo.Exists = True And EqualRemoteVersion()) Then
                Try
                    Me.ToolbarsManager.LoadFromXml(FILE_NAME)

                Catch ex As Exception
                    m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
                End Try
            End If

            Call LoadComPorts()

            If (My.Settings.OpcOn = True) Then
                Me.ToolbarsManager.Ribbon.Tabs("Konfiguration").Groups("Benutzerzuweisung").Visible = True
                Me.ToolbarsManager.Tools.Item("saveUserAlloc").SharedProps.Visible = True
                Me.ToolbarsManager.Tools.Item("readUserAlloc").SharedProps.Visible = True
                Me.gbOPCInfo.Visible = True
                Me.scOpc_Online.Panel2Collapsed = False
                ' Must run before CPTOPC is constructed, because m_OpcKeys is passed to it.
                ReadOpcKeys()

                ' An existing client is disconnected before it is replaced, so reloading settings
                ' does not leave the previous OPC connection open beside the new one.
                If IsNothing(m_OpcServer) Then
                    m_OpcServer = New CPTOPC(My.Settings.OpcServer, m_OpcKeys, m_Log)
                    m_OpcServer.ConnectOpc()
                Else
                    m_OpcServer.DisconnectOpc()
                    m_OpcServer = New CPTOPC(My.Settings.OpcServer, m_OpcKeys, m_Log)
                    m_OpcServer.ConnectOpc()
                End If

                Dim ValidUserSettings As Boolean = False

                MyFileInfo = New System.IO.FileInfo(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\Benutzerrechte.xml")
                If MyFileInfo.Exists Then
                    Try
                        '2220 Benutzerrechte XML
                        Me.DsBenutzerRecht.Clear()
                        DsBenutzerRecht.ReadXml(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\Benutzerrechte.xml")
                        ' The file counts as valid only with exactly nine rights rows; any other
                        ' count, or a read error, falls through to the defaults below.
                        If DsBenutzerRecht.Benutzerecht.Count = 9 Then
                            ValidUserSettings = True
                        End If
                    Catch ex As Exception
                        m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
                    End Try
                End If

                ' Rebuilds nine rows, with index 1 to 9 and all five flags False, and writes them
                ' back so the next start finds a file that passes the count check.
                If ValidUserSettings = False Then
                    Log(m_ZallenixTranslate.TranslateText("DefaultUserPrivs", ""), LogLevelEnum.Warning)
                    Me.DsBenutzerRecht.Clear()
                    For index = 1 To 9
                        Me.DsBenutzerRecht.Benutzerecht.AddBenutzerechtRow(index, False, False, False, False, False)
                    Next

                    DsBenutzerRecht.WriteXml(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\Benutzerrechte.xml")
                End If
            Else
                ' With OPC off, the user-assignment tools and OPC panel are hidden and any running
                ' client is disconnected and dropped.
                Me.ToolbarsManager.Ribbon.Tabs("Konfiguration").Groups("Benutzerzuweisung").Visible = False
                Me.ToolbarsManager.Tools.Item("saveUserAlloc").SharedProps.Visible = False
                Me.ToolbarsManager.Tools.Item("readUserAlloc").SharedProps.Visible = False
                Me.gbOPCInfo.Visible = False
                Me.scOpc_Online.Panel2Collapsed = True
                If Not IsNothing(m_OpcServer) Then
                    m_OpcServer.DisconnectOpc()
                    m_OpcServer = Nothing
                End If
            End If

            ' Log options are applied only here, so messages logged earlier in this method still
            ' use the previous log configuration.
            m_Log.MaxFiles = My.Settings.LbMaxDateien
            m_Log.MaxSizeInMB = My.Settings.LbMaxGröße
            m_Log.LogLevel = My.Settings.LbLogLevel
            m_Log.LogHexDumps = My.Settings.LbHexDumps
            m_Log.SysLogServer = My.Settings.SyslogServer


            ' Overrides the Panel2Collapsed value set in the OPC branch, so the final state of
            ' that panel follows CloseClientOnStop, not OpcOn.
            If My.Settings.CloseClientOnStop = True Then
                Me.scOpc_Online.Panel2Collapsed = False
            Else
                Me.scOpc_Online.Panel2Collapsed = True
            End If


            CheckFunctionActivated()

            'Starte Thread um die Sw-Infos zu updaten.
            If My.Settings.SwInfoRefreshTime > 0 Then
                ' The thread is created only once per form; a refresh time of zero or less starts
                ' no thread at all. The thread takes the translation culture so formatting inside
                ' it matches the UI.
                If IsNothing(m_SwInfoUpdateThread) Then
                    m_SwInfoUpdateThread = New Threading.Thread(AddressOf TreeUpdateThread)

                    m_SwInfoUpdateThread.CurrentCulture = m_ZallenixTranslate.GetCultureInfo
                    m_SwInfoUpdateThread.Name = "SwUpdateThread"

                    If m_SwInfoUpdateThread.IsAlive = False Then
                        m_SwInfoUpdateThread.Start()

                    End If
                End If
            End If

        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Exception)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a connection file and opens a session at once: the path comes from the argument or, if
    ''' that is empty, from the process command line. Errors, including parse and conversion
    ''' failures, are logged at Error level.
    ''' </summary>
    Public Sub LoadConnectionValues(ByVal argument As String)
        Try
            Dim fileNameWithPath As String = Nothing

            Dim stationTCPIP As String = Nothing
            Dim stationName As String = Nothing
            Dim com As String = Nothing

            ' In VB a String compared with Nothing treats Nothing as "", so an empty argument also
            ' falls back to Command().
            If argument <> Nothing Then
                fileNameWithPath = argument
            Else
                fileNameWithPath = Command()
            End If

            ' The extension test is case-sensitive: only names ending exactly in ".atgr" are
            ' parsed; anything else leaves all three values Nothing and no connection starts.
            If Path.GetFileName(fileNameWithPath).EndsWith(".atgr") Then

                Dim doc As New XmlDocument()
                ' Disabling the resolver stops the loader from fetching external DTDs or entities
                ' named in the file.
                doc.XmlResolver = Nothing

                doc.Load(fileNameWithPath)

                Dim nodeRoot As XmlNode = doc.DocumentElement
                ' Only the first child of the root is read as the station. Its IP, Name and Com
                ' children are taken, and a repeated tag overwrites the earlier value; other tags
                ' are ignored.
                Dim nodeStation As XmlNode = nodeRoot.FirstChild
                Dim nodeChild As XmlNode = nodeStation.FirstChild

                While nodeChild IsNot Nothing


                    Select Case (nodeChild.Name)

                        Case "IP"
                            stationTCPIP = nodeChild.InnerText

                        Case "Name"
                            stationName = nodeChild.InnerText

                        Case "Com"
                            com = nodeChild.InnerText

                    End Select

                    nodeChild = nodeChild.NextSibling

                End While
            End If

            ' 2302 RemoteStart soll Verbindung wenn möglich gleich herstellen.

            If stationTCPIP <> Nothing Then

                ' An IP takes precedence over a COM port when both are present; stationName may
                ' still be Nothing if the file has no Name element.
                StartRemoteTCP(stationName, stationTCPIP)
            ElseIf com <> Nothing Then

                ' The Com text must be a plain number, e.g. "3" gives port 3; non-numeric text
                ' throws and is only logged.
                StartRemoteSerial(Convert.ToInt16(com))

            End If


        Catch ex As Exception

            Log(ex.ToString, LogLevelEnum.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the COM_Port combo from the system's port names, optionally keeping only ports that
    ''' can actually be opened, and shows the serial ribbon group only when at least one port
    ''' remains.
    ''' </summary>
    Private Sub LoadComPorts()
        Try
            Dim portNames() As String

            'A2716
            Dim WorkPort As SerialPort = Nothing

            Dim comPortSetting As String = ""
            Dim ComPort As UltraWinToolbars.ComboBoxTool
            ComPort = Me.ToolbarsManager.Tools.Item("COM_Port")

            ComPort.ValueList.ValueListItems.Clear()
            portNames = SerialPort.GetPortNames()

            For Each item In portNames

                'A2716
                comPortSetting = My.Settings.CheckComPort

                ' With CheckComPort equal to "true" (any case), each port is test-opened with a 50
                ' ms read timeout and closed again; any other value lists every port without
                ' touching it.
                If comPortSetting.ToLower = "true" Then

                    Try
                        Try

                            'Create a new SerialPort object with default settings.
                            WorkPort = New SerialPort(item)

                            ' nachdem der Remote-Client Offline gegangen ist fängt er
                            ' das Spiel immer wieder von vorne an - ein sleeper macht in diesem Fall nichts
                            WorkPort.ReadTimeout = 50

                            WorkPort.Open()
                        Catch ex As Exception

                        End Try
                    Finally

                        ' WorkPort is not reset per port. If the constructor throws, it still
                        ' refers to the previous, already closed port, whose IsOpen is False, so
                        ' nothing is added for the failed name.
                        If IsNothing(WorkPort) = False Then
                            If (WorkPort.IsOpen = True) Then
                                ' The value and text are the name minus its first three
                                ' characters, e.g. "COM12" gives value 12 and text "12"; a name
                                ' not in that form makes CInt throw, and the outer handler ends
                                ' the loop with a partial list.
                                ComPort.ValueList.ValueListItems.Add(CInt(item.Remove(0, 3)), item.Remove(0, 3))
                            End If

                            WorkPort.Close()
                        End If

                    End Try

                Else

                    ComPort.ValueList.ValueListItems.Add(CInt(item.Remove(0, 3)), item.Remove(0, 3))


                End If

            Next

            ' Tabs and groups are addressed by position here (second tab, second group), so
            ' reordering the ribbon changes which group this toggles.
            If ComPort.ValueList.ValueListItems.Count > 0 Then
                Me.ToolbarsManager.Ribbon.Tabs.All(1).Groups.All(1).Visible = True
            Else
                Me.ToolbarsManager.Ribbon.Tabs.All(1).Groups.All(1).Visible = False
            End If

        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
        End Try


    End Sub

    ''' <summary>
    ''' Overwrites the per-user Benutzerrechte.xml and mProTree.xml with copies from the configured
    ''' network paths. Rights are copied only when OpcOn is set, while the tree is copied whenever
    ''' StationenPath is set. An empty path skips that copy silently; a missing source is logged as
    ''' an error.
    ''' </summary>
    Private Sub CopyTreeAndUserSettingsFromNetwork()
        Dim MyFileInfo As System.IO.FileInfo

        Try

            Dim source As String = String.Empty

            'Kopiert eine Datei
            If My.Settings.OpcOn = True Then
                source = My.Settings.UserPath
                If (source <> String.Empty) Then
                    MyFileInfo = New System.IO.FileInfo(source)
                    If MyFileInfo.Exists = True Then
                        ' CopyTo returns a FileInfo for the destination, so the following Exists
                        ' check tests the copied file, not the source.
                        MyFileInfo = MyFileInfo.CopyTo(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\Benutzerrechte.xml", True)
                        If MyFileInfo.Exists = True Then
                            Log(String.Format(m_ZallenixTranslate.TranslateText("UserPrivsNwRead", ""), source), LogLevelEnum.Info_8)
                        Else
                            Log(String.Format(m_ZallenixTranslate.TranslateText("UserPrivsReadError", ""), source), LogLevelEnum.Error)
                        End If
                    Else
                        Log(String.Format(m_ZallenixTranslate.TranslateText("UserPrivsReadNotFound", ""), source), LogLevelEnum.Error)
                    End If

                End If
            End If

            'Kopiert eine Datei
            source = My.Settings.StationenPath
            If (source <> String.Empty) Then
                MyFileInfo = New System.IO.FileInfo(source)
                If MyFileInfo.Exists = True Then
                    MyFileInfo = MyFileInfo.CopyTo(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\mProTree.xml", True)
                    If MyFileInfo.Exists = True Then
                        Log(String.Format(m_ZallenixTranslate.TranslateText("StationParaNwRead", ""), source), LogLevelEnum.Info_8)
                    Else
                        Log(String.Format(m_ZallenixTranslate.TranslateText("LoadStationConfigError", ""), source), LogLevelEnum.Error)
                    End If
                Else
                    Log(String.Format(m_ZallenixTranslate.TranslateText("StationParaNwNotFound", ""), source), LogLevelEnum.Error)
                End If
            End If

        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Exception, "")
        End Try

    End Sub


    ''' <summary>
    ''' Sets the enabled state of three tree tools from a single selected node. An unchecked station
    ''' disables all three, while any other node or a checked station enables them. With zero or
    ''' several nodes selected, the tools keep their previous state.
    ''' </summary>
    Private Sub UpdateStationContextMenueEnabled()
        Try
            If TreeAuswahl.SelectedNodes.Count = 1 Then
                Dim CurNode As UltraTreeNode = TreeAuswahl.SelectedNodes(0)

                Dim SwUpdateEnabled As Boolean = True
                Dim ParaBackupEnabled As Boolean = True
                Dim ExportExceptionLogEnabled As Boolean = True

                If CurNode.Key.StartsWith("STATION;") Then

                    'A2695 - Begründung, siehe Zallenix_Link: 2224 / 2358
                    If CurNode.CheckedState = CheckState.Unchecked Then
                        SwUpdateEnabled = False
                        ParaBackupEnabled = False
                        ExportExceptionLogEnabled = False
                    End If

                End If

                ToolbarsManager.Tools("SwUpdate_Tree").SharedProps.Enabled = SwUpdateEnabled
                ToolbarsManager.Tools("Parameter_Backup_mn").SharedProps.Enabled = ParaBackupEnabled
                ToolbarsManager.Tools("Export_Exception_Log_Tree").SharedProps.Enabled = ExportExceptionLogEnabled

            End If
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Exception)
        End Try

    End Sub


    ''' <summary>
    ''' Fills the station overview from the first selected node. Station keys are split on ';', and
    ''' the part starting with "Host:" supplies the host label: for "STATION;plc01;Host:plc01.local"
    ''' the label reads "plc01.local". Non-station nodes hide the panel and clear both labels.
    ''' </summary>
    Private Sub UpdateStationInfo()
        Try

            If Me.TreeAuswahl.SelectedNodes.Count > 0 Then
                Dim CurNode As UltraTreeNode = Me.TreeAuswahl.SelectedNodes(0)
                Dim NodeKey As String = CurNode.Key

                If NodeKey.StartsWith("STATION;") Then
                    lblName.Text = CurNode.Text

                    Dim InfoParts() As String = NodeKey.Split(";"c)
                    For Each InfoPart As String In InfoParts
                        If InfoPart.StartsWith("Host:") Then
                            lblHostname.Text = InfoPart.Substring(5)
                        End If
                    Next

                    ' Update the Software-Version-Label
                    lblSoftwareversion.Visible = False
                    ' The version label was hidden first, so plain nodes without cells, or nodes
                    ' without the sControllerSoftwareInfo cell, show no stale version.
                    If CurNode.Cells.Count <> 0 Then
                        Dim SwVersionCell As UltraTreeNodeCell = CurNode.Cells("sControllerSoftwareInfo")

                        If Not IsNothing(SwVersionCell) Then
                            lblSoftwareversion.Text = SwVersionCell.Value
                            lblSoftwareversion.Visible = True
                        End If
                    End If

                    gbStationsÜbersicht.Visible = True
                Else
                    gbStationsÜbersicht.Visible = False
                    lblName.Text = String.Empty
                    lblHostname.Text = String.Empty
                End If
            Else

                ' Die Log-Meldung kommt wenn man ins Tree reinklickt, aber nicht auf einen Node.
                Log("UpdateStationInfo(): Me.TreeAuswahl.SelectedNodes.Count = 0", LogLevelEnum.Info_8)

            End If

            ' Reset on every call, whichever branch ran.
            gbStationsÜbersicht.Appearance.BackColor = Color.White
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Exception)
        End Try

    End Sub

    ''' <summary>
    ''' Column-view nodes (those with cells) carry their icon on the sIconBennung cell; plain nodes
    ''' carry it on the node override at 25×25. A Nothing node is ignored.
    ''' </summary>
    Private Sub ChangeTreeNodeImage(ByVal Node As UltraTreeNode, ByVal Image As Image)
        If Not IsNothing(Node) Then

            If (Node.Cells.Count <> 0) Then
                Node.Cells("sIconBennung").Appearance.Image = Image
            Else
                Node.Override.NodeAppearance.Image = Image
                Node.Override.ImageSize = New Size(25, 25)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps a status to an ImageList index: Online 9, Offline 8, UpdateRunning 10, UpdateAvailable
    ''' 4; any other value leaves images unchanged. OnlyAktNode targets the first selected node;
    ''' otherwise every entry of m_ActiveUpdatedStationsNodes is changed.
    ''' </summary>
    Private Sub SetTreeStatus(ByVal Status As Integer, ByVal OnlyAktNode As Boolean)
        Dim Node As UltraTreeNode = Nothing

        If OnlyAktNode = True Then
            Node = Me.TreeAuswahl.SelectedNodes(0)
            If Not IsNothing(Node) Then
                Select Case Status
                    Case TreeStatus.Online
                        ChangeTreeNodeImage(Node, Me.ImageList.Images(9))
                    Case TreeStatus.Offline
                        ChangeTreeNodeImage(Node, Me.ImageList.Images(8))
                    Case TreeStatus.UpdateRunning
                        ChangeTreeNodeImage(Node, Me.ImageList.Images(10))
                    Case TreeStatus.UpdateAvailable
                        ChangeTreeNodeImage(Node, Me.ImageList.Images(4))
                End Select
            End If
        Else
            For i As Integer = 0 To m_ActiveUpdatedStationsNodes.Length - 1
                Node = m_ActiveUpdatedStationsNodes(i)
                If Not IsNothing(Node) Then
                    Select Case Status
                        Case TreeStatus.Online
                            ChangeTreeNodeImage(Node, Me.ImageList.Images(9))
                        Case TreeStatus.Offline
                            ChangeTreeNodeImage(Node, Me.ImageList.Images(8))
                        Case TreeStatus.UpdateRunning
                            ChangeTreeNodeImage(Node, Me.ImageList.Images(10))
                        Case TreeStatus.UpdateAvailable
                            ChangeTreeNodeImage(Node, Me.ImageList.Images(4))
                    End Select
                End If
            Next
        End If

    End Sub

    ' A2519
    ' aus dem Path eine XiBase-Version über tatsächlichen Dateipfad einholen und mit Version von 
    ' local_appdata\mProRemote.net\XIBASE9\BIN32 vergleichen
    ' falls nicht identisch --> Meldung triggern 
    ' for-schleife über alle in env_variable "PATH" --> Filtern auf xibase
    Private Sub CheckAndShowXiBaseVersionError(ByVal path As String)

        ' Walks the PATH entries one at a time. For each entry containing "XIBASE" in any case, it
        ' compares the FileVersion string of its XiLinkC.exe with the copy under the per-user
        ' XIBASE9\BIN32 folder. Every differing entry is collected under a one-time header, then
        ' logged and shown in a critical message box.
        Dim xiBase_from_path As FileVersionInfo = Nothing

        Dim remaining_path As String = String.Empty
        Dim locationOf_semiColon As Integer = 0

        Dim xiBase_local_appData As FileVersionInfo = Nothing
        Dim path_that_was_checked As String = String.Empty

        Dim xiBaseErrors As String = String.Empty

        Try

            ' we are attempting to build the above mentioned version-check
            If path.ToUpper.Contains("XIBASE") Then

                ' we do not need to store the path
                ' but we remove an element as it is being processed -> we exit when nothing is left
                remaining_path = path

                ' Example: "C:\Tools;D:\XiBase\Bin" first checks "C:\Tools" (skipped), then
                ' "D:\XiBase\Bin", which has no ';' left, becomes "D:\XiBase\Bin\" and ends the
                ' loop. Empty entries from ";;" or a trailing ';' never contain XIBASE and are
                ' skipped.
                While remaining_path <> String.Empty

                    ' we only project xibase-related versions
                    ' note: the example in initial description contains subfolder \XIBASE-XS   \BIN -> but assume default path as base-path-check
                    locationOf_semiColon = remaining_path.IndexOf(";")
                    If locationOf_semiColon < 0 Then
                        path_that_was_checked = remaining_path
                    Else
                        path_that_was_checked = remaining_path.Substring(0, locationOf_semiColon)
                    End If

                    If path_that_was_checked.ToUpper.Contains("XIBASE") Then

                        ' fix that we expect path to end with a folder-separator
                        If Not path_that_was_checked.EndsWith("\") Then

                            path_that_was_checked = path_that_was_checked & "\"

                        End If

                        ' A trailing separator is ensured above so the file name can be appended
                        ' directly.
                        Dim myFileInfo As FileInfo = New FileInfo(path_that_was_checked & "XiLinkC.exe")

                        ' we can only make a version-check if there is a XiBase-file to check on our machine
                        If myFileInfo.Exists Then

                            ' get the version of the xibase-component we are dealing with
                            xiBase_from_path = FileVersionInfo.GetVersionInfo(path_that_was_checked & "XiLinkC.exe")

                            ' we discard the possibility that xibase is configured but has not yet been copied over to a dev-machine
                            myFileInfo = New FileInfo(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser & "\XIBASE9\BIN32\XiLinkC.exe")

                            ' No message is raised unless both XiLinkC.exe files exist, so a
                            ' machine without the per-user copy reports nothing.
                            If myFileInfo.Exists Then

                                ' not vital to have two different notices about version-differences for 
                                ' different files trying to access the same xibase-version on the same machine
                                xiBase_local_appData = FileVersionInfo.GetVersionInfo(myFileInfo.FullName)

                                ' The versions are compared as strings, so two versions written in
                                ' different formats count as different.
                                If xiBase_from_path.FileVersion <> xiBase_local_appData.FileVersion Then

                                    If xiBaseErrors = String.Empty Then

                                        xiBaseErrors = xiBaseErrors & "XiBase is already installed. -->" & vbCrLf & "XiBase-PATH-Environment-Variable with different version already available:" & vbCrLf

                                    End If

                                    xiBaseErrors = xiBaseErrors & path_that_was_checked & vbCrLf

                                End If

                            End If

                        End If

                    End If

                    If remaining_path.Contains(";") Then

                        remaining_path = remaining_path.Substring(remaining_path.IndexOf(";") + 1)

                    Else

                        remaining_path = String.Empty

                    End If

                End While

            End If

            If xiBaseErrors <> String.Empty Then

                Log(xiBaseErrors, LogLevelEnum.Error)
                MsgBox(xiBaseErrors, MsgBoxStyle.Critical)
            End If

        Catch ex As Exception

            m_Log.Log(ex, LogLevelEnum.Error, "")

        End Try

    End Sub

    ''' <summary>
    ''' Prepares the process environment for the bundled XiBase: it checks the existing PATH, then
    ''' prepends the application's XIBASE9\BIN32 folder so it is searched first, and sets XIBASE9
    ''' and TASKS. The two-argument SetEnvironmentVariable changes only this process and the child
    ''' processes it starts afterwards.
    ''' </summary>
    Private Sub SetEnvironmentVariables()
        Try

            Dim envs_path As String = Environ("Path")

            ' Runs on the original PATH, before the application's own folder is prepended, so that
            ' folder is not part of the check.
            CheckAndShowXiBaseVersionError(envs_path)

            System.Environment.SetEnvironmentVariable("Path", ZALLENIX.ZallenixLib.Allgemein.AppPath() & "\XIBASE9\BIN32;" & envs_path)

            'A2686
            m_Log.Log(m_ZallenixTranslate.TranslateText("PathChanged", ""), LogLevelEnum.Info_8, "")

            System.Environment.SetEnvironmentVariable("XIBASE9", ZALLENIX.ZallenixLib.Allgemein.AppPath() & "\XIBASE9")

            'A2686
            m_Log.Log(m_ZallenixTranslate.TranslateText("XiBaseChanged", ""), LogLevelEnum.Info_8, "")

            System.Environment.SetEnvironmentVariable("TASKS", "100")

        Catch ex As Exception
            m_Log.Log(ex, LogLevelEnum.Error, "")
        End Try
    End Sub

#End Region

#Region "Copy SW-Infos"
    ''' <summary>
    ''' Copies a source tree node's text and image onto a column-view node and sets the shared
    ''' column layout. Station nodes also get their name and host; other nodes get grey cells. Then
    ''' it recurses into children paired by index, extending the sort id, e.g. "1" gives "1.0" and
    ''' "1.1".
    ''' </summary>
    Private Sub CopyNodesViewStyle(ByVal DestNode As UltraTreeNode, ByRef SourceNode As UltraTreeNode, ByVal sSortIdentifier As String, ByVal ColumnSet As UltraTreeColumnSet)
        DestNode.Cells.Item("sIconBennung").Value = SourceNode.Text
        DestNode.Cells.Item("sIconBennung").Column.AllowMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.AllowAll
        DestNode.Cells.Item("sIconBennung").Column.LayoutInfo.PreferredCellSize = New Size(350, 20)
        DestNode.Cells.Item("sIconBennung").Column.LayoutInfo.PreferredLabelSize = New Size(350, 0)

        ' The sort identifier is stored in a hidden column, so ordering can follow the source
        ' tree's structure without being shown.
        DestNode.Cells.Item("iIdx").Value = sSortIdentifier
        DestNode.Cells.Item("iIdx").Column.Visible = False
        DestNode.Cells.Item("sControllerName").Column.Visible = False

        DestNode.Cells.Item("sIpAddress").Column.LayoutInfo.PreferredCellSize = New Size(130, 20)
        DestNode.Cells.Item("sIpAddress").Column.LayoutInfo.PreferredLabelSize = New Size(130, 20)

        DestNode.Cells.Item("sControllerSoftwareInfo").Column.LayoutInfo.PreferredCellSize = New Size(200, 20)
        DestNode.Cells.Item("sControllerSoftwareInfo").Column.LayoutInfo.PreferredLabelSize = New Size(200, 20)

        DestNode.Cells.Item("sControllerSysdiskVersion").Column.LayoutInfo.PreferredCellSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerSysdiskVersion").Column.LayoutInfo.PreferredLabelSize = New Size(140, 20)

        DestNode.Cells.Item("sControllerSeriellNumber").Column.LayoutInfo.PreferredCellSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerSeriellNumber").Column.LayoutInfo.PreferredLabelSize = New Size(140, 20)


        DestNode.Cells.Item("sControllerSapNumber").Column.LayoutInfo.PreferredCellSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerSapNumber").Column.LayoutInfo.PreferredLabelSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerSapNumber").Column.Visible = False

        DestNode.Cells.Item("sControllerMppccVersion").Column.LayoutInfo.PreferredCellSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerMppccVersion").Column.LayoutInfo.PreferredLabelSize = New Size(140, 20)
        DestNode.Cells.Item("sControllerMppccVersion").Column.Visible = False

        DestNode.Cells.Item("dInfoDate").Column.LayoutInfo.PreferredCellSize = New Size(150, 20)
        DestNode.Cells.Item("dInfoDate").Column.LayoutInfo.PreferredLabelSize = New Size(150, 20)

        DestNode.Cells.Item("dtControllerParaBackupInfo").Column.LayoutInfo.PreferredCellSize = New Size(140, 20)
        DestNode.Cells.Item("dtControllerParaBackupInfo").Column.LayoutInfo.PreferredLabelSize = New Size(140, 20)
        DestNode.Cells.Item("dtControllerParaBackupInfo").Column.Visible = True

        If DestNode.Key.StartsWith("STATION") = True Then
            DestNode.Cells.Item("sControllerName").Value = SourceNode.Text

            'Ip correct einlesen
            DestNode.Cells.Item("sIpAddress").Value = DestNode.Key.Substring(DestNode.Key.IndexOf("Host:") + 5)
            ChangeTreeNodeImage(DestNode, ImageList.Images(4))
        Else
            ' Non-station nodes reuse the source node's own image and get WhiteSmoke cells with
            ' black text to set them apart from stations.
            ChangeTreeNodeImage(DestNode, SourceNode.Override.NodeAppearance.Image)

            For Each cell As UltraTreeNodeCell In DestNode.Cells
                cell.Appearance.BackColor = Color.WhiteSmoke
                cell.Appearance.ForeColor = Color.Black
            Next

        End If

        For i As Integer = 0 To DestNode.Nodes.Count - 1
            ' Children are paired by position only when both nodes have the same child count;
            ' otherwise the whole TreeAuswahl is cleared instead of copying mismatched branches.
            If DestNode.Nodes.Count = SourceNode.Nodes.Count Then
                CopyNodesViewStyle(DestNode.Nodes(i), SourceNode.Nodes(i), sSortIdentifier & "." & i.ToString, ColumnSet)
            Else
                TreeAuswahl.Nodes.Clear()
            End If
        Next
    End Sub
#End Region

End Class
