Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim UltraTreeColumnSet1 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim TreeAuswahlNode1 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode()
        Dim TreeAuswahl_Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim TreeAuswahl_Override2 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim TreeStatusPanel_ProgressBarInfo As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim TreeStatusPanel_NextRunProgressBar As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim TreeStatusPanel_btnStartNextRun As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim TreeStatusPanel_LastRunTime As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraGrid1_DisplayLayout_Appearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_GroupByBox_Appearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_GroupByBox_Appearance_2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_ActiveCellAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_ActiveRowAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_CardAreaAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_CellAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_RowAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGrid1_DisplayLayout_Override_TemplateAddRowAppearance_1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim StatusPanel_Info As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim StatusPanel_AutoStatusText As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim StatusPanel_UserKey As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim StatusPanel_Date As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim StatusPanel_Time As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim ToolbarsManager_UltraToolbar1_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Beenden")
        Dim ToolbarsManager_UltraToolbar1_Tool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Optionen")
        Dim ToolbarsManager_UltraToolbar1_Tool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Hilfe")
        Dim ToolbarsManager_UltraToolbar2_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Beenden")
        Dim ToolbarsManager_UltraToolbar2_Tool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Bearbeiten")
        Dim ToolbarsManager_UltraToolbar2_Tool3 As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool = New Infragistics.Win.UltraWinToolbars.PopupControlContainerTool("TestInfo")
        Dim ToolbarsManager_UltraToolbar2_Tool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Einstellungen")
        Dim ToolbarsManager_UltraToolbar2_Tool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Beenden")
        Dim ToolbarsManager_Ribbon_Statusbar_Tab1 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Station")
        Dim ToolbarsManager_Ribbon_Statusbar_Group1 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("GroupStation")
        Dim ToolbarsManager_Toolbar3_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("RemoteTree")
        Dim ToolbarsManager_Toolbar3_Tool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PingTree")
        Dim ToolbarsManager_Toolbar3_Tool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutDirectFromTree")
        Dim ToolbarsManager_Toolbar3_Tool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Parameter_Backup_mn")
        Dim ToolbarsManager_Toolbar3_Tool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SwUpdate_Tree")
        Dim ToolbarsManager_Toolbar3_Tool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Excel_Export")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tab1 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Remote_Control")
        Dim ToolbarsManager_Ribbon_RibbonArea_Group1 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("TCP_IP")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool1 As Infragistics.Win.UltraWinToolbars.TextBoxTool = New Infragistics.Win.UltraWinToolbars.TextBoxTool("IP_Adress")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote_TCP_IP")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Ping")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool4 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutTCPIPTree")
        Dim ToolbarsManager_Ribbon_RibbonArea_Group2 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Serial")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool5 As Infragistics.Win.UltraWinToolbars.ComboBoxTool = New Infragistics.Win.UltraWinToolbars.ComboBoxTool("COM_Port")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote_Serial")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tool7 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutSeriellTree")
        Dim ToolbarsManager_Ribbon_RibbonArea_Tab2 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Konfiguration")
        Dim ToolbarsManager_Ribbon_RibbonArea_Group3 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Benutzerzuweisung")
        Dim ToolbarsManager_Toolbar1_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("readUserAlloc")
        Dim ToolbarsManager_Toolbar1_Tool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("saveUserAlloc")
        Dim ToolbarsManager_Ribbon_RibbonArea_Group4 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Stationskonfiguration")
        Dim ToolbarsManager_Toolbar2_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveKonfig")
        Dim ToolbarsManager_Toolbar2_Tool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadConfig")
        Dim Ping1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Ping")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim RemoteTCPIP As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote_TCP_IP")
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim RemoteSerial As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote_Serial")
        Dim IPAdress As Infragistics.Win.UltraWinToolbars.TextBoxTool = New Infragistics.Win.UltraWinToolbars.TextBoxTool("IP_Adress")
        Dim ToolbarsManager_Toolbar4_Tool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Beenden")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DateiMenu As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Datei")
        Dim SaveKonfig As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveKonfig")
        Dim LoadConfig As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadConfig")
        Dim SaveUserAlloc As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("saveUserAlloc")
        Dim ReadUserAlloc As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("readUserAlloc")
        Dim Bearbeiten As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Bearbeiten")
        Dim StationMenu As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Station")
        Dim Optionen As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Optionen")
        Dim Einstellungen As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Einstellungen")
        Dim Hilfe As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Hilfe")
        Dim Info As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Info")
        Dim LicensingInformation As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Licensing_Information")
        Dim StationenEinstellungen As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Einstellungen")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Info2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Info")
        Dim ConnectionStateButtonTool As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("StationStatus", "Bitte eine IP-Adresse angegeben.")
        Dim ToolbarsManager_UltraToolbar1_Tool3_Tool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Station")
        Dim PingTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PingTree")
        Dim RemoteTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("RemoteTree")
        Dim ShortcutDirectFromTree As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutDirectFromTree")
        Dim SwUpdate_Tree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SwUpdate_Tree")
        Dim Parameter_Backup_mn As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Parameter_Backup_mn")
        Dim Export_Exception_Log_Tree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Export_Exception_Log_Tree")
        Dim PingTree1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PingTree")
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim RemoteTree1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("RemoteTree")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ToolbarsManager_Toolbar4_Tool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Telnet")
        Dim SaveKonfig1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveKonfig")
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim LoadKonfig As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadConfig")
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SaveUserAlloc1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("saveUserAlloc")
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ReadUserAlloc1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("readUserAlloc")
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim COMPORT As Infragistics.Win.UltraWinToolbars.ComboBoxTool = New Infragistics.Win.UltraWinToolbars.ComboBoxTool("COM_Port")
        Dim ValueList1 As Infragistics.Win.ValueList = New Infragistics.Win.ValueList(0)
        Dim LicensingInformation1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Licensing_Information")
        Dim TestInfo As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool = New Infragistics.Win.UltraWinToolbars.PopupControlContainerTool("TestInfo")
        Dim TestInfoContainerAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Verknüpfung_erstellen_seriell As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_seriell")
        Dim Verknüpfung_erstellen_TCP_IP As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_TCP_IP")
        Dim Desktopverknüpfung_erstellen_TCP_IP As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_TCP_IP")
        Dim Desktopverknüpfung_erstellen_seriell As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_seriell")
        Dim ShortcutTCPIPTree As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutTCPIPTree")
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DesktopverknüpfungErstellenTCP_IP As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_TCP_IP")
        Dim VerknüpfungErstellenTCP_IP As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_TCP_IP")
        Dim ShortcutSeriellTree As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutSeriellTree")
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Desktopverknüpfung_erstellen_seriell1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_seriell")
        Dim Verknüpfung_erstellen_seriell1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_seriell")
        Dim DesktopverknüpfungTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_Tree")
        Dim VerknüpfungTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_Tree")
        Dim ShortcutDirectTree As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShortcutDirectFromTree")
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DesktopverknüpfungErstellenTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Desktopverknüpfung_erstellen_Tree")
        Dim VerknüpfungErstellenTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verknüpfung_erstellen_Tree")
        Dim SwUpdateFromTree As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SwUpdate_Tree")
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ExportException As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Export_Exception_Log_Tree")
        Dim Excel_Export1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Excel_Export")
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Parameter_BackupV2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Parameter_Backup_mn")
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TreeAuswahl = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.TreeStatusBar = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.scOpc_Online = New System.Windows.Forms.SplitContainer()
        Me.gbOPCInfo = New Infragistics.Win.Misc.UltraGroupBox()
        Me.pnlOPCInfo = New System.Windows.Forms.Panel()
        Me.gbOnline = New Infragistics.Win.Misc.UltraGroupBox()
        Me.pnlOnlineÜbersicht = New System.Windows.Forms.Panel()
        Me.PanelStationsInfo = New System.Windows.Forms.Panel()
        Me.gbStationsÜbersicht = New Infragistics.Win.Misc.UltraGroupBox()
        Me.btnRemote = New Infragistics.Win.Misc.UltraButton()
        Me.btnPing = New Infragistics.Win.Misc.UltraButton()
        Me.lblSoftwareversion = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.lblName = New Infragistics.Win.Misc.UltraLabel()
        Me.lblHostname = New Infragistics.Win.Misc.UltraLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.ucSoftwareHelp = New ZALLENIX.mProRemote.ucSoftwareHelp()
        Me.EventList = New ZALLENIX.EventList.ucEventList()
        Me.StatusBar = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me._frmMain_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarsManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._frmMain_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frmMain_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frmMain_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.tmrStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPingColorReset = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.tmrStOnline = New System.Windows.Forms.Timer(Me.components)
        Me.tmrCheckSwUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.tmrYellowBlink = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdateTreeView = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DsBenutzerRecht = New ZALLENIX.mProRemote.dsBenutzerRechtClass()
        Me.DsBenutzerRechtClass1 = New ZALLENIX.mProRemote.dsBenutzerRechtClass()
        Me.UltraGridExcelExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TreeAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scOpc_Online, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scOpc_Online.Panel1.SuspendLayout()
        Me.scOpc_Online.Panel2.SuspendLayout()
        Me.scOpc_Online.SuspendLayout()
        CType(Me.gbOPCInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOPCInfo.SuspendLayout()
        CType(Me.gbOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOnline.SuspendLayout()
        Me.PanelStationsInfo.SuspendLayout()
        CType(Me.gbStationsÜbersicht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbStationsÜbersicht.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolbarsManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsBenutzerRecht, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsBenutzerRechtClass1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        resources.ApplyResources(Me.SplitContainer2.Panel1, "SplitContainer2.Panel1")
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TreeStatusBar)
        '
        'SplitContainer2.Panel2
        '
        resources.ApplyResources(Me.SplitContainer2.Panel2, "SplitContainer2.Panel2")
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel2.Controls.Add(Me.scOpc_Online)
        Me.SplitContainer2.Panel2.Controls.Add(Me.PanelStationsInfo)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TreeAuswahl)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TreeAuswahl
        '
        Me.TreeAuswahl.AllowDrop = True
        Me.TreeAuswahl.ColumnSettings.ColumnHeaderImageSize = New System.Drawing.Size(20, 20)
        UltraTreeColumnSet1.ColumnHeaderImageSize = New System.Drawing.Size(20, 20)
        Me.TreeAuswahl.ColumnSettings.RootColumnSet = UltraTreeColumnSet1
        Me.ToolbarsManager.SetContextMenuUltra(Me.TreeAuswahl, "Station")
        Me.TreeAuswahl.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.WindowsVista
        resources.ApplyResources(Me.TreeAuswahl, "TreeAuswahl")
        Me.TreeAuswahl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeAuswahl.Name = "TreeAuswahl"
        Me.TreeAuswahl.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        TreeAuswahl_Override1.ImageSize = New System.Drawing.Size(40, 40)
        TreeAuswahl_Override1.ItemHeight = 40
        TreeAuswahlNode1.Override = TreeAuswahl_Override1
        TreeAuswahlNode1.Tag = "mnmPro"
        resources.ApplyResources(TreeAuswahlNode1, "UltraTreeNode1")
        TreeAuswahlNode1.ForceApplyResources = ""
        Me.TreeAuswahl.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {TreeAuswahlNode1})
        TreeAuswahl_Override2.ImageSize = New System.Drawing.Size(20, 20)
        Me.TreeAuswahl.Override = TreeAuswahl_Override2
        Me.TreeAuswahl.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Both
        Me.StatusBar.SetStatusBarText(Me.TreeAuswahl, "Auswahl der Station")
        Me.TreeAuswahl.UpdateMode = Infragistics.Win.UltraWinTree.UpdateMode.OnActiveNodeChange
        Me.TreeAuswahl.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm
        '
        'TreeStatusBar
        '
        resources.ApplyResources(Me.TreeStatusBar, "TreeStatusBar")
        Me.TreeStatusBar.Name = "TreeStatusBar"
        TreeStatusPanel_ProgressBarInfo.Key = "ProgressBarInfo"
        TreeStatusPanel_ProgressBarInfo.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        TreeStatusPanel_NextRunProgressBar.Key = "NextRunProgressBar"
        TreeStatusPanel_NextRunProgressBar.ProgressBarInfo.Label = resources.GetString("resource.Label")
        TreeStatusPanel_NextRunProgressBar.ProgressBarInfo.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.SegmentedPartial
        TreeStatusPanel_NextRunProgressBar.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        TreeStatusPanel_NextRunProgressBar.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ProgressBar
        TreeStatusPanel_NextRunProgressBar.Visible = False
        Appearance45.Image = My.Resources.Resources.xpsp2res_276_16_8_
        resources.ApplyResources(Appearance45, "Appearance45")
        TreeStatusPanel_btnStartNextRun.Appearance = Appearance45
        TreeStatusPanel_btnStartNextRun.Key = "btnStartNextRun"
        TreeStatusPanel_btnStartNextRun.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
        resources.ApplyResources(TreeStatusPanel_btnStartNextRun, "UltraStatusPanel8")
        TreeStatusPanel_LastRunTime.Key = "LastRunTime"
        TreeStatusPanel_LastRunTime.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
        TreeStatusPanel_LastRunTime.Visible = False
        Me.TreeStatusBar.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {TreeStatusPanel_ProgressBarInfo, TreeStatusPanel_NextRunProgressBar, TreeStatusPanel_btnStartNextRun, TreeStatusPanel_LastRunTime})
        '
        'scOpc_Online
        '
        Me.scOpc_Online.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.scOpc_Online, "scOpc_Online")
        Me.scOpc_Online.Name = "scOpc_Online"
        '
        'scOpc_Online.Panel1
        '
        Me.scOpc_Online.Panel1.BackColor = System.Drawing.Color.White
        Me.scOpc_Online.Panel1.Controls.Add(Me.gbOPCInfo)
        '
        'scOpc_Online.Panel2
        '
        Me.scOpc_Online.Panel2.Controls.Add(Me.gbOnline)
        '
        'gbOPCInfo
        '
        Me.gbOPCInfo.Controls.Add(Me.pnlOPCInfo)
        resources.ApplyResources(Me.gbOPCInfo, "gbOPCInfo")
        Me.gbOPCInfo.Name = "gbOPCInfo"
        '
        'pnlOPCInfo
        '
        resources.ApplyResources(Me.pnlOPCInfo, "pnlOPCInfo")
        Me.pnlOPCInfo.Name = "pnlOPCInfo"
        '
        'gbOnline
        '
        Me.gbOnline.Controls.Add(Me.pnlOnlineÜbersicht)
        resources.ApplyResources(Me.gbOnline, "gbOnline")
        Me.gbOnline.Name = "gbOnline"
        '
        'pnlOnlineÜbersicht
        '
        resources.ApplyResources(Me.pnlOnlineÜbersicht, "pnlOnlineÜbersicht")
        Me.pnlOnlineÜbersicht.Name = "pnlOnlineÜbersicht"
        '
        'PanelStationsInfo
        '
        Me.PanelStationsInfo.BackColor = System.Drawing.Color.White
        Me.PanelStationsInfo.Controls.Add(Me.gbStationsÜbersicht)
        resources.ApplyResources(Me.PanelStationsInfo, "PanelStationsInfo")
        Me.PanelStationsInfo.Name = "PanelStationsInfo"
        '
        'gbStationsÜbersicht
        '
        Me.gbStationsÜbersicht.Controls.Add(Me.btnRemote)
        Me.gbStationsÜbersicht.Controls.Add(Me.btnPing)
        Me.gbStationsÜbersicht.Controls.Add(Me.lblSoftwareversion)
        Me.gbStationsÜbersicht.Controls.Add(Me.UltraLabel3)
        Me.gbStationsÜbersicht.Controls.Add(Me.UltraLabel1)
        Me.gbStationsÜbersicht.Controls.Add(Me.UltraLabel2)
        Me.gbStationsÜbersicht.Controls.Add(Me.lblName)
        Me.gbStationsÜbersicht.Controls.Add(Me.lblHostname)
        resources.ApplyResources(Me.gbStationsÜbersicht, "gbStationsÜbersicht")
        Me.gbStationsÜbersicht.Name = "gbStationsÜbersicht"
        Me.StatusBar.SetStatusBarText(Me.gbStationsÜbersicht, "Stations Info")
        '
        'btnRemote
        '
        resources.ApplyResources(Me.btnRemote, "btnRemote")
        Me.btnRemote.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.btnRemote.Name = "btnRemote"
        Me.StatusBar.SetStatusBarText(Me.btnRemote, "Remote")
        '
        'btnPing
        '
        resources.ApplyResources(Me.btnPing, "btnPing")
        Me.btnPing.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.btnPing.Name = "btnPing"
        Me.StatusBar.SetStatusBarText(Me.btnPing, "Ping")
        '
        'lblSoftwareversion
        '
        resources.ApplyResources(Me.lblSoftwareversion, "lblSoftwareversion")
        Me.lblSoftwareversion.Name = "lblSoftwareversion"
        Me.lblSoftwareversion.WrapText = False
        '
        'UltraLabel3
        '
        resources.ApplyResources(Me.UltraLabel3, "UltraLabel3")
        Me.UltraLabel3.Name = "UltraLabel3"
        '
        'UltraLabel1
        '
        resources.ApplyResources(Me.UltraLabel1, "UltraLabel1")
        Me.UltraLabel1.Name = "UltraLabel1"
        '
        'UltraLabel2
        '
        resources.ApplyResources(Me.UltraLabel2, "UltraLabel2")
        Me.UltraLabel2.Name = "UltraLabel2"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        Me.lblName.WrapText = False
        '
        'lblHostname
        '
        resources.ApplyResources(Me.lblHostname, "lblHostname")
        Me.lblHostname.Name = "lblHostname"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.Controls.Add(Me.UltraGrid1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ucSoftwareHelp)
        Me.SplitContainer1.Panel2.Controls.Add(Me.EventList)
        '
        'UltraGrid1
        '
        UltraGrid1_DisplayLayout_Appearance_1.BackColor = System.Drawing.SystemColors.Window
        UltraGrid1_DisplayLayout_Appearance_1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.UltraGrid1.DisplayLayout.Appearance = UltraGrid1_DisplayLayout_Appearance_1
        Me.UltraGrid1.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraGrid1.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        UltraGrid1_DisplayLayout_GroupByBox_Appearance_1.BackColor = System.Drawing.SystemColors.ActiveBorder
        UltraGrid1_DisplayLayout_GroupByBox_Appearance_1.BackColor2 = System.Drawing.SystemColors.ControlDark
        UltraGrid1_DisplayLayout_GroupByBox_Appearance_1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraGrid1_DisplayLayout_GroupByBox_Appearance_1.BorderColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.GroupByBox.Appearance = UltraGrid1_DisplayLayout_GroupByBox_Appearance_1
        UltraGrid1_DisplayLayout_GroupByBox_Appearance_2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.UltraGrid1.DisplayLayout.GroupByBox.BandLabelAppearance = UltraGrid1_DisplayLayout_GroupByBox_Appearance_2
        Me.UltraGrid1.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1.BackColor = System.Drawing.SystemColors.ControlLightLight
        UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1.BackColor2 = System.Drawing.SystemColors.Control
        UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.UltraGrid1.DisplayLayout.GroupByBox.PromptAppearance = UltraGrid1_DisplayLayout_GroupByBox_PromptAppearance_1
        Me.UltraGrid1.DisplayLayout.MaxColScrollRegions = 1
        Me.UltraGrid1.DisplayLayout.MaxRowScrollRegions = 1
        UltraGrid1_DisplayLayout_Override_ActiveCellAppearance_1.BackColor = System.Drawing.SystemColors.Window
        UltraGrid1_DisplayLayout_Override_ActiveCellAppearance_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UltraGrid1.DisplayLayout.Override.ActiveCellAppearance = UltraGrid1_DisplayLayout_Override_ActiveCellAppearance_1
        UltraGrid1_DisplayLayout_Override_ActiveRowAppearance_1.BackColor = System.Drawing.SystemColors.Highlight
        UltraGrid1_DisplayLayout_Override_ActiveRowAppearance_1.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.UltraGrid1.DisplayLayout.Override.ActiveRowAppearance = UltraGrid1_DisplayLayout_Override_ActiveRowAppearance_1
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        UltraGrid1_DisplayLayout_Override_CardAreaAppearance_1.BackColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.Override.CardAreaAppearance = UltraGrid1_DisplayLayout_Override_CardAreaAppearance_1
        UltraGrid1_DisplayLayout_Override_CellAppearance_1.BorderColor = System.Drawing.Color.Silver
        UltraGrid1_DisplayLayout_Override_CellAppearance_1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.UltraGrid1.DisplayLayout.Override.CellAppearance = UltraGrid1_DisplayLayout_Override_CellAppearance_1
        Me.UltraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.UltraGrid1.DisplayLayout.Override.CellPadding = 0
        UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1.BackColor = System.Drawing.SystemColors.Control
        UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1.BackColor2 = System.Drawing.SystemColors.ControlDark
        UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1.BorderColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.Override.GroupByRowAppearance = UltraGrid1_DisplayLayout_Override_GroupByRowAppearance_1
        resources.ApplyResources(Appearance10, "Appearance10")
        Me.UltraGrid1.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.UltraGrid1.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        UltraGrid1_DisplayLayout_Override_RowAppearance_1.BackColor = System.Drawing.SystemColors.Window
        UltraGrid1_DisplayLayout_Override_RowAppearance_1.BorderColor = System.Drawing.Color.Silver
        Me.UltraGrid1.DisplayLayout.Override.RowAppearance = UltraGrid1_DisplayLayout_Override_RowAppearance_1
        Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        UltraGrid1_DisplayLayout_Override_TemplateAddRowAppearance_1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.UltraGrid1.DisplayLayout.Override.TemplateAddRowAppearance = UltraGrid1_DisplayLayout_Override_TemplateAddRowAppearance_1
        Me.UltraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.UltraGrid1.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        resources.ApplyResources(Me.UltraGrid1, "UltraGrid1")
        Me.UltraGrid1.Name = "UltraGrid1"
        '
        'ucSoftwareHelp
        '
        Me.ucSoftwareHelp.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ucSoftwareHelp, "ucSoftwareHelp")
        Me.ucSoftwareHelp.Name = "ucSoftwareHelp"
        '
        'EventList
        '
        resources.ApplyResources(Me.EventList, "EventList")
        Me.EventList.MaxEvents = 100
        Me.EventList.Name = "EventList"
        Me.StatusBar.SetStatusBarText(Me.EventList, "Event List")
        '
        'StatusBar
        '
        resources.ApplyResources(Me.StatusBar, "StatusBar")
        Me.StatusBar.Name = "StatusBar"
        StatusPanel_Info.Key = "Info"
        StatusPanel_Info.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        StatusPanel_AutoStatusText.Key = "AutoStatusText"
        StatusPanel_AutoStatusText.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.AutoStatusText
        StatusPanel_AutoStatusText.Visible = False
        StatusPanel_AutoStatusText.Width = 150
        StatusPanel_UserKey.Key = "UserKey"
        StatusPanel_UserKey.Width = 120
        StatusPanel_Date.Key = "Date"
        StatusPanel_Date.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.[Date]
        StatusPanel_Date.Width = 70
        StatusPanel_Time.Key = "Time"
        StatusPanel_Time.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Time
        StatusPanel_Time.Width = 70
        Me.StatusBar.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {StatusPanel_Info, StatusPanel_AutoStatusText, StatusPanel_UserKey, StatusPanel_Date, StatusPanel_Time})
        Me.StatusBar.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.WindowsVista
        '
        '_frmMain_Toolbars_Dock_Area_Left
        '
        Me._frmMain_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmMain_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frmMain_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMain_Toolbars_Dock_Area_Left.InitialResizeAreaExtent = 8
        resources.ApplyResources(Me._frmMain_Toolbars_Dock_Area_Left, "_frmMain_Toolbars_Dock_Area_Left")
        Me._frmMain_Toolbars_Dock_Area_Left.Name = "_frmMain_Toolbars_Dock_Area_Left"
        Me._frmMain_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarsManager
        '
        'ToolbarsManager
        '
        Me.ToolbarsManager.DesignerFlags = 0
        Me.ToolbarsManager.DockWithinContainer = Me
        Me.ToolbarsManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ToolbarsManager.Office2007UICompatibility = False
        Me.ToolbarsManager.Ribbon.ApplicationMenu.FooterToolbar.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_UltraToolbar1_Tool1})
        Me.ToolbarsManager.Ribbon.ApplicationMenu.ToolAreaLeft.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_UltraToolbar1_Tool2, ToolbarsManager_UltraToolbar1_Tool3, ToolbarsManager_UltraToolbar2_Tool1})
        Me.ToolbarsManager.Ribbon.ApplicationMenu.ToolAreaRight.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_UltraToolbar2_Tool2})
        Me.ToolbarsManager.Ribbon.ApplicationMenu2010.NavigationMenu.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_UltraToolbar2_Tool3, ToolbarsManager_UltraToolbar2_Tool4, ToolbarsManager_UltraToolbar2_Tool5})
        Me.ToolbarsManager.Ribbon.ApplicationMenu2010.NavigationMenu.Settings.ShowIconArea = Infragistics.Win.DefaultableBoolean.[True]
        Me.ToolbarsManager.Ribbon.ApplicationMenu2010.ShowDefaultContextMenu = True
        Me.ToolbarsManager.Ribbon.Caption = ""
        Me.ToolbarsManager.Ribbon.CaptionInactive = ""
        Me.ToolbarsManager.Ribbon.FileMenuButtonCaption = "Datei"
        Me.ToolbarsManager.Ribbon.FileMenuStyle = Infragistics.Win.UltraWinToolbars.FileMenuStyle.ApplicationMenu2010
        resources.ApplyResources(ToolbarsManager_Ribbon_Statusbar_Tab1, "RibbonTab1")
        resources.ApplyResources(ToolbarsManager_Ribbon_Statusbar_Group1, "RibbonGroup1")
        ToolbarsManager_Toolbar3_Tool1.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool2.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool3.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool3.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool4.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool4.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool5.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar3_Tool6.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Ribbon_Statusbar_Group1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_Toolbar3_Tool1, ToolbarsManager_Toolbar3_Tool2, ToolbarsManager_Toolbar3_Tool3, ToolbarsManager_Toolbar3_Tool4, ToolbarsManager_Toolbar3_Tool5, ToolbarsManager_Toolbar3_Tool6})
        ToolbarsManager_Ribbon_Statusbar_Tab1.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {ToolbarsManager_Ribbon_Statusbar_Group1})
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Tab1, "RibbonTab2")
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Group1, "RibbonGroup2")
        ToolbarsManager_Ribbon_RibbonArea_Tool2.InstanceProps.IsFirstInGroup = True
        ToolbarsManager_Ribbon_RibbonArea_Group1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_Ribbon_RibbonArea_Tool1, ToolbarsManager_Ribbon_RibbonArea_Tool2, ToolbarsManager_Ribbon_RibbonArea_Tool3, ToolbarsManager_Ribbon_RibbonArea_Tool4})
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Group2, "RibbonGroup3")
        ToolbarsManager_Ribbon_RibbonArea_Tool6.InstanceProps.IsFirstInGroup = True
        ToolbarsManager_Ribbon_RibbonArea_Group2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_Ribbon_RibbonArea_Tool5, ToolbarsManager_Ribbon_RibbonArea_Tool6, ToolbarsManager_Ribbon_RibbonArea_Tool7})
        ToolbarsManager_Ribbon_RibbonArea_Tab1.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {ToolbarsManager_Ribbon_RibbonArea_Group1, ToolbarsManager_Ribbon_RibbonArea_Group2})
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Tab2, "RibbonTab3")
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Group3, "RibbonGroup4")
        ToolbarsManager_Toolbar1_Tool1.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar1_Tool2.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Ribbon_RibbonArea_Group3.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_Toolbar1_Tool1, ToolbarsManager_Toolbar1_Tool2})
        resources.ApplyResources(ToolbarsManager_Ribbon_RibbonArea_Group4, "RibbonGroup5")
        ToolbarsManager_Toolbar2_Tool1.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Toolbar2_Tool2.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ToolbarsManager_Ribbon_RibbonArea_Group4.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ToolbarsManager_Toolbar2_Tool1, ToolbarsManager_Toolbar2_Tool2})
        ToolbarsManager_Ribbon_RibbonArea_Tab2.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {ToolbarsManager_Ribbon_RibbonArea_Group3, ToolbarsManager_Ribbon_RibbonArea_Group4})
        Me.ToolbarsManager.Ribbon.NonInheritedRibbonTabs.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonTab() {ToolbarsManager_Ribbon_Statusbar_Tab1, ToolbarsManager_Ribbon_RibbonArea_Tab1, ToolbarsManager_Ribbon_RibbonArea_Tab2})
        Me.ToolbarsManager.Ribbon.Visible = True
        Me.ToolbarsManager.SettingsKey = "frmMain.ToolbarsManager"
        Me.ToolbarsManager.ShowFullMenusDelay = 500
        Me.ToolbarsManager.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2010
        Appearance13.Image = CType(resources.GetObject("Appearance13.Image"), Object)
        Ping1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance13
        Appearance14.Image = CType(resources.GetObject("Appearance14.Image"), Object)
        Ping1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance14
        Ping1.SharedPropsInternal.Caption = resources.GetString("resource.Caption")
        Ping1.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption")
        Appearance15.Image = CType(resources.GetObject("Appearance15.Image"), Object)
        RemoteTCPIP.SharedPropsInternal.AppearancesLarge.Appearance = Appearance15
        Appearance16.Image = CType(resources.GetObject("Appearance16.Image"), Object)
        RemoteTCPIP.SharedPropsInternal.AppearancesSmall.Appearance = Appearance16
        RemoteTCPIP.SharedPropsInternal.Caption = resources.GetString("resource.Caption1")
        RemoteTCPIP.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption1")
        RemoteSerial.SharedPropsInternal.Caption = resources.GetString("resource.Caption2")
        RemoteSerial.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption2")
        IPAdress.SharedPropsInternal.Caption = resources.GetString("resource.Caption3")
        IPAdress.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption3")
        Appearance17.Image = CType(resources.GetObject("Appearance17.Image"), Object)
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance17
        Appearance18.Image = CType(resources.GetObject("Appearance18.Image"), Object)
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance18
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.Caption = resources.GetString("resource.Caption4")
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption4")
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.AltF4
        ToolbarsManager_Toolbar4_Tool1.SharedPropsInternal.ToolTipTitle = resources.GetString("resource.ToolTipTitle")
        DateiMenu.SharedPropsInternal.Caption = resources.GetString("resource.Caption5")
        DateiMenu.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption5")
        DateiMenu.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {SaveKonfig, LoadConfig, SaveUserAlloc, ReadUserAlloc})
        Bearbeiten.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        Bearbeiten.SharedPropsInternal.Caption = resources.GetString("resource.Caption6")
        Bearbeiten.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption6")
        Bearbeiten.SharedPropsInternal.Visible = False
        Bearbeiten.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {StationMenu})
        Optionen.SharedPropsInternal.Caption = resources.GetString("resource.Caption7")
        Optionen.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption7")
        Optionen.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {Einstellungen})
        Hilfe.SharedPropsInternal.Caption = resources.GetString("resource.Caption8")
        Hilfe.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption8")
        LicensingInformation.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        Hilfe.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {Info, LicensingInformation})
        Appearance19.Image = CType(resources.GetObject("Appearance19.Image"), Object)
        StationenEinstellungen.SharedPropsInternal.AppearancesLarge.Appearance = Appearance19
        Appearance20.Image = CType(resources.GetObject("Appearance20.Image"), Object)
        StationenEinstellungen.SharedPropsInternal.AppearancesSmall.Appearance = Appearance20
        StationenEinstellungen.SharedPropsInternal.Caption = resources.GetString("resource.Caption9")
        StationenEinstellungen.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption9")
        StationenEinstellungen.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Info2.SharedPropsInternal.Caption = resources.GetString("resource.Caption10")
        Info2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ConnectionStateButtonTool.OptionSetKey = "Bitte eine IP-Adresse angegeben."
        ToolbarsManager_UltraToolbar1_Tool3_Tool1.SharedPropsInternal.Caption = resources.GetString("resource.Caption11")
        ToolbarsManager_UltraToolbar1_Tool3_Tool1.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption10")
        ToolbarsManager_UltraToolbar1_Tool3_Tool1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PingTree, RemoteTree, ShortcutDirectFromTree, SwUpdate_Tree, Parameter_Backup_mn, Export_Exception_Log_Tree})
        Appearance21.Image = CType(resources.GetObject("Appearance21.Image"), Object)
        PingTree1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance21
        Appearance22.Image = CType(resources.GetObject("Appearance22.Image"), Object)
        PingTree1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance22
        PingTree1.SharedPropsInternal.Caption = resources.GetString("resource.Caption12")
        PingTree1.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption11")
        PingTree1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Appearance23.Image = CType(resources.GetObject("Appearance23.Image"), Object)
        RemoteTree1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance23
        Appearance24.Image = CType(resources.GetObject("Appearance24.Image"), Object)
        RemoteTree1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance24
        RemoteTree1.SharedPropsInternal.Caption = resources.GetString("resource.Caption13")
        RemoteTree1.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption12")
        RemoteTree1.SharedPropsInternal.Spring = True
        Appearance25.Image = CType(resources.GetObject("Appearance25.Image"), Object)
        SaveKonfig1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance25
        Appearance26.Image = CType(resources.GetObject("Appearance26.Image"), Object)
        SaveKonfig1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance26
        SaveKonfig1.SharedPropsInternal.Caption = resources.GetString("resource.Caption14")
        Appearance27.Image = CType(resources.GetObject("Appearance27.Image"), Object)
        LoadKonfig.SharedPropsInternal.AppearancesLarge.Appearance = Appearance27
        Appearance28.Image = CType(resources.GetObject("Appearance28.Image"), Object)
        LoadKonfig.SharedPropsInternal.AppearancesSmall.Appearance = Appearance28
        LoadKonfig.SharedPropsInternal.Caption = resources.GetString("resource.Caption15")
        Appearance29.Image = CType(resources.GetObject("Appearance29.Image"), Object)
        SaveUserAlloc1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance29
        Appearance30.Image = CType(resources.GetObject("Appearance30.Image"), Object)
        SaveUserAlloc1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance30
        SaveUserAlloc1.SharedPropsInternal.Caption = resources.GetString("resource.Caption16")
        Appearance31.Image = CType(resources.GetObject("Appearance31.Image"), Object)
        ReadUserAlloc1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance31
        Appearance32.Image = CType(resources.GetObject("Appearance32.Image"), Object)
        ReadUserAlloc1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance32
        ReadUserAlloc1.SharedPropsInternal.Caption = resources.GetString("resource.Caption17")
        COMPORT.AutoComplete = True
        COMPORT.DropDownStyle = Infragistics.Win.DropDownStyle.[Default]
        COMPORT.SharedPropsInternal.Caption = resources.GetString("resource.Caption18")
        COMPORT.SharedPropsInternal.CustomizerCaption = resources.GetString("resource.CustomizerCaption13")
        ValueList1.SortStyle = Infragistics.Win.ValueListSortStyle.AscendingByValue
        COMPORT.ValueList = ValueList1
        LicensingInformation1.SharedPropsInternal.Caption = resources.GetString("resource.Caption19")
        LicensingInformation1.SharedPropsInternal.Visible = False
        TestInfo.AllowTearaway = True
        TestInfo.ControlName = "ucSoftwareHelp"
        TestInfo.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard
        TestInfoContainerAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        TestInfo.PopupAppearance = TestInfoContainerAppearance
        TestInfo.SharedPropsInternal.Caption = resources.GetString("resource.Caption20")
        TestInfo.SharedPropsInternal.Spring = True
        Verknüpfung_erstellen_seriell.SharedPropsInternal.Caption = resources.GetString("resource.Caption21")
        Verknüpfung_erstellen_TCP_IP.SharedPropsInternal.Caption = resources.GetString("resource.Caption22")
        Desktopverknüpfung_erstellen_TCP_IP.SharedPropsInternal.Caption = resources.GetString("resource.Caption23")
        Desktopverknüpfung_erstellen_seriell.SharedPropsInternal.Caption = resources.GetString("resource.Caption24")
        Appearance34.Image = CType(resources.GetObject("Appearance34.Image"), Object)
        ShortcutTCPIPTree.SharedPropsInternal.AppearancesLarge.Appearance = Appearance34
        Appearance35.Image = CType(resources.GetObject("Appearance35.Image"), Object)
        ShortcutTCPIPTree.SharedPropsInternal.AppearancesSmall.Appearance = Appearance35
        ShortcutTCPIPTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption25")
        ShortcutTCPIPTree.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {DesktopverknüpfungErstellenTCP_IP, VerknüpfungErstellenTCP_IP})
        Appearance36.Image = CType(resources.GetObject("Appearance36.Image"), Object)
        ShortcutSeriellTree.SharedPropsInternal.AppearancesLarge.Appearance = Appearance36
        Appearance37.Image = CType(resources.GetObject("Appearance37.Image"), Object)
        ShortcutSeriellTree.SharedPropsInternal.AppearancesSmall.Appearance = Appearance37
        ShortcutSeriellTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption26")
        ShortcutSeriellTree.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {Desktopverknüpfung_erstellen_seriell1, Verknüpfung_erstellen_seriell1})
        DesktopverknüpfungTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption27")
        VerknüpfungTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption28")
        Appearance38.Image = CType(resources.GetObject("Appearance38.Image"), Object)
        ShortcutDirectTree.SharedPropsInternal.AppearancesLarge.Appearance = Appearance38
        Appearance39.Image = CType(resources.GetObject("Appearance39.Image"), Object)
        ShortcutDirectTree.SharedPropsInternal.AppearancesSmall.Appearance = Appearance39
        ShortcutDirectTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption29")
        ShortcutDirectTree.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {DesktopverknüpfungErstellenTree, VerknüpfungErstellenTree})
        Appearance40.Image = My.Resources.Resources.SwUpdate
        SwUpdateFromTree.SharedPropsInternal.AppearancesLarge.Appearance = Appearance40
        Appearance41.Image = My.Resources.Resources.SwUpdate
        SwUpdateFromTree.SharedPropsInternal.AppearancesSmall.Appearance = Appearance41
        SwUpdateFromTree.SharedPropsInternal.Caption = resources.GetString("resource.Caption30")
        ExportException.SharedPropsInternal.Caption = resources.GetString("resource.Caption31")
        Appearance42.Image = CType(resources.GetObject("Appearance42.Image"), Object)
        Excel_Export1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance42
        Excel_Export1.SharedPropsInternal.Caption = resources.GetString("resource.Caption32")
        Appearance43.Image = CType(resources.GetObject("Appearance43.Image"), Object)
        Parameter_BackupV2.SharedPropsInternal.AppearancesLarge.Appearance = Appearance43
        Appearance44.Image = CType(resources.GetObject("Appearance44.Image"), Object)
        Parameter_BackupV2.SharedPropsInternal.AppearancesSmall.Appearance = Appearance44
        Parameter_BackupV2.SharedPropsInternal.Caption = resources.GetString("resource.Caption33")
        Me.ToolbarsManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {Ping1, RemoteTCPIP, RemoteSerial, IPAdress, ToolbarsManager_Toolbar4_Tool1, DateiMenu, Bearbeiten, Optionen, Hilfe, StationenEinstellungen, Info2, ConnectionStateButtonTool, ToolbarsManager_UltraToolbar1_Tool3_Tool1, PingTree1, RemoteTree1, ToolbarsManager_Toolbar4_Tool2, SaveKonfig1, LoadKonfig, SaveUserAlloc1, ReadUserAlloc1, COMPORT, LicensingInformation1, TestInfo, Verknüpfung_erstellen_seriell, Verknüpfung_erstellen_TCP_IP, Desktopverknüpfung_erstellen_TCP_IP, Desktopverknüpfung_erstellen_seriell, ShortcutTCPIPTree, ShortcutSeriellTree, DesktopverknüpfungTree, VerknüpfungTree, ShortcutDirectTree, SwUpdateFromTree, ExportException, Excel_Export1, Parameter_BackupV2})
        '
        '_frmMain_Toolbars_Dock_Area_Right
        '
        Me._frmMain_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmMain_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frmMain_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMain_Toolbars_Dock_Area_Right.InitialResizeAreaExtent = 8
        resources.ApplyResources(Me._frmMain_Toolbars_Dock_Area_Right, "_frmMain_Toolbars_Dock_Area_Right")
        Me._frmMain_Toolbars_Dock_Area_Right.Name = "_frmMain_Toolbars_Dock_Area_Right"
        Me._frmMain_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarsManager
        '
        '_frmMain_Toolbars_Dock_Area_Top
        '
        Me._frmMain_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmMain_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frmMain_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain_Toolbars_Dock_Area_Top, "_frmMain_Toolbars_Dock_Area_Top")
        Me._frmMain_Toolbars_Dock_Area_Top.Name = "_frmMain_Toolbars_Dock_Area_Top"
        Me._frmMain_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarsManager
        '
        '_frmMain_Toolbars_Dock_Area_Bottom
        '
        Me._frmMain_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmMain_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frmMain_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain_Toolbars_Dock_Area_Bottom, "_frmMain_Toolbars_Dock_Area_Bottom")
        Me._frmMain_Toolbars_Dock_Area_Bottom.Name = "_frmMain_Toolbars_Dock_Area_Bottom"
        Me._frmMain_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarsManager
        '
        'tmrStatusBar
        '
        Me.tmrStatusBar.Interval = 60000
        '
        'tmrPingColorReset
        '
        Me.tmrPingColorReset.Interval = 5000
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "xml"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.DefaultExt = "xml"
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'tmrStOnline
        '
        Me.tmrStOnline.Interval = 5000
        '
        'tmrCheckSwUpdate
        '
        Me.tmrCheckSwUpdate.Interval = 2000
        '
        'tmrYellowBlink
        '
        Me.tmrYellowBlink.Interval = 1000
        '
        'tmrUpdateTreeView
        '
        Me.tmrUpdateTreeView.Interval = 1000
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "Home2.png")
        Me.ImageList.Images.SetKeyName(1, "Home.png")
        Me.ImageList.Images.SetKeyName(2, "Ordner.png")
        Me.ImageList.Images.SetKeyName(3, "OnlineStationen.png")
        Me.ImageList.Images.SetKeyName(4, "OfflineStationen.png")
        Me.ImageList.Images.SetKeyName(5, "Stationen.png")
        Me.ImageList.Images.SetKeyName(6, "AddStation.png")
        Me.ImageList.Images.SetKeyName(7, "DelStationen.png")
        Me.ImageList.Images.SetKeyName(8, "StationenRed.png")
        Me.ImageList.Images.SetKeyName(9, "StationenGreen.png")
        Me.ImageList.Images.SetKeyName(10, "StationenYellow.png")
        '
        'DsBenutzerRecht
        '
        Me.DsBenutzerRecht.DataSetName = "dsBenutzerRechtClass"
        Me.DsBenutzerRecht.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'DsBenutzerRechtClass1
        '
        Me.DsBenutzerRechtClass1.DataSetName = "dsBenutzerRechtClass"
        Me.DsBenutzerRechtClass1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'frmMain
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Top)
        Me.Name = "frmMain"
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.TreeAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scOpc_Online.Panel1.ResumeLayout(False)
        Me.scOpc_Online.Panel2.ResumeLayout(False)
        CType(Me.scOpc_Online, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scOpc_Online.ResumeLayout(False)
        CType(Me.gbOPCInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOPCInfo.ResumeLayout(False)
        CType(Me.gbOnline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOnline.ResumeLayout(False)
        Me.PanelStationsInfo.ResumeLayout(False)
        CType(Me.gbStationsÜbersicht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbStationsÜbersicht.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolbarsManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsBenutzerRecht, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsBenutzerRechtClass1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
