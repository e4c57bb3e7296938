Partial Class frmEinstellungen
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEinstellungen))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeColumnSet1 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Benutzerecht", -1)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("KeyNummer")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Prozessprogrammierung")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Systemprogrammierung")
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Statistikprogrammierung")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Verwaltung")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Systemtest")
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("BackupPlanLoeschen", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("cmEditTree")
        Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Config")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Root Element")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Knoten hinzufügen")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("mPro hinzufügen")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Löschen")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bearbeiten")
        Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Config")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Root Element")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Knoten hinzufügen")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("mPro hinzufügen")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Löschen")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bearbeiten")
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UcBackupPlan1 = New ZALLENIX.mProRemote.ucBackupPlan()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UcBackupPlan2 = New ZALLENIX.mProRemote.ucBackupPlan()
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UcBackupPlan3 = New ZALLENIX.mProRemote.ucBackupPlan()
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UcBackupPlan4 = New ZALLENIX.mProRemote.ucBackupPlan()
        Me.tcAllgemein = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraGroupBox4 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraLabel9 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtStationPfad = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel8 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtBenutzerRechtePfad = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraLabel7 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtOpcUserName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel6 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel()
        Me.chkOpcUserKennung = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.txtOpcUserKey = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtOpcServer = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ceLogLevel = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtSyslogServer = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.chkHexDumps = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.txtMaxSize = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtMaxFiles = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnInfoImport = New Infragistics.Win.Misc.UltraButton()
        Me.btnTorqueNetImport = New Infragistics.Win.Misc.UltraButton()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnEdit = New Infragistics.Win.Misc.UltraButton()
        Me.btnDown = New Infragistics.Win.Misc.UltraButton()
        Me.btnUp = New Infragistics.Win.Misc.UltraButton()
        Me.btnDelete = New Infragistics.Win.Misc.UltraButton()
        Me.btnAddMPro = New Infragistics.Win.Misc.UltraButton()
        Me.btnAddNode = New Infragistics.Win.Misc.UltraButton()
        Me.btnAddMain = New Infragistics.Win.Misc.UltraButton()
        Me.TreeConfig = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraGroupBox7 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraLabel11 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtSoftwareRefreshTime = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cbAllowExcelExport = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox6 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.cbAllowParameterBackup = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraLabel17 = New Infragistics.Win.Misc.UltraLabel()
        Me.lblPathExample = New Infragistics.Win.Misc.UltraLabel()
        Me.cbTime = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbDate = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbIpAddress = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbControllerName = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.btnSelectBackupPath = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel13 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtBackupDest = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraGroupBox5 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.btnSelectSwSource = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel14 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtSoftwareSource = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cbAllowSWUpdate = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox3 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.cbSystrayLaunch = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbDeleteXiBaseCache = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.ceLanguage = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.UltraLabel10 = New Infragistics.Win.Misc.UltraLabel()
        Me.cbAutoClose = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbAutoLoad = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.gridBenutzerrechte = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.DsBenutzerRecht = New ZALLENIX.mProRemote.dsBenutzerRechtClass()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.btnDeletePlan = New Infragistics.Win.Misc.UltraButton()
        Me.btnAddPlan = New Infragistics.Win.Misc.UltraButton()
        Me.TreeBackup = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.UltraPanel2 = New Infragistics.Win.Misc.UltraPanel()
        Me.StatusBarPlanBackupState = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.TabControlBackup = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.StatusBarEinstellungen = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.lblEinstellungen = New Infragistics.Win.Misc.UltraLabel()
        Me.TabControlEinstellungen = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnPwChange = New Infragistics.Win.Misc.UltraButton()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton()
        Me.tmrStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me._frmEinstellungen_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ContextMenueEdit = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._frmEinstellungen_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frmEinstellungen_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.NumberValidator = New Infragistics.Win.Misc.UltraValidator(Me.components)
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Plan1BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.tmrTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        Me.tcAllgemein.SuspendLayout()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox4.SuspendLayout()
        CType(Me.txtStationPfad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBenutzerRechtePfad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        CType(Me.txtOpcUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOpcUserKennung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOpcUserKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOpcServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.ceLogLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSyslogServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkHexDumps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.TreeConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.UltraGroupBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox7.SuspendLayout()
        CType(Me.txtSoftwareRefreshTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAllowExcelExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox6.SuspendLayout()
        CType(Me.cbAllowParameterBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbIpAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbControllerName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBackupDest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox5.SuspendLayout()
        CType(Me.txtSoftwareSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAllowSWUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        CType(Me.cbSystrayLaunch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDeleteXiBaseCache, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceLanguage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAutoClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAutoLoad, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.gridBenutzerrechte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsBenutzerRecht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.TreeBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraPanel2.ClientArea.SuspendLayout()
        Me.UltraPanel2.SuspendLayout()
        CType(Me.StatusBarPlanBackupState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControlBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlBackup.SuspendLayout()
        CType(Me.StatusBarEinstellungen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControlEinstellungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlEinstellungen.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ContextMenueEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberValidator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Plan1BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.UcBackupPlan1)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl5, CType(resources.GetObject("UltraTabPageControl5.ShowHelp"), Boolean))
        '
        'UcBackupPlan1
        '
        Me.UcBackupPlan1.ActiveIdx = -1
        Me.UcBackupPlan1.BackColor = System.Drawing.Color.Transparent
        Me.UcBackupPlan1.DestPath = Nothing
        resources.ApplyResources(Me.UcBackupPlan1, "UcBackupPlan1")
        Me.UcBackupPlan1.Name = "UcBackupPlan1"
        Me.UcBackupPlan1.PlanName = ""
        Me.HelpProvider1.SetShowHelp(Me.UcBackupPlan1, CType(resources.GetObject("UcBackupPlan1.ShowHelp"), Boolean))
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.UcBackupPlan2)
        resources.ApplyResources(Me.UltraTabPageControl6, "UltraTabPageControl6")
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl6, CType(resources.GetObject("UltraTabPageControl6.ShowHelp"), Boolean))
        '
        'UcBackupPlan2
        '
        Me.UcBackupPlan2.ActiveIdx = -1
        Me.UcBackupPlan2.BackColor = System.Drawing.Color.Transparent
        Me.UcBackupPlan2.DestPath = Nothing
        resources.ApplyResources(Me.UcBackupPlan2, "UcBackupPlan2")
        Me.UcBackupPlan2.Name = "UcBackupPlan2"
        Me.UcBackupPlan2.PlanName = ""
        Me.HelpProvider1.SetShowHelp(Me.UcBackupPlan2, CType(resources.GetObject("UcBackupPlan2.ShowHelp"), Boolean))
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.UcBackupPlan3)
        resources.ApplyResources(Me.UltraTabPageControl7, "UltraTabPageControl7")
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl7, CType(resources.GetObject("UltraTabPageControl7.ShowHelp"), Boolean))
        '
        'UcBackupPlan3
        '
        Me.UcBackupPlan3.ActiveIdx = -1
        Me.UcBackupPlan3.BackColor = System.Drawing.Color.Transparent
        Me.UcBackupPlan3.DestPath = Nothing
        resources.ApplyResources(Me.UcBackupPlan3, "UcBackupPlan3")
        Me.UcBackupPlan3.Name = "UcBackupPlan3"
        Me.UcBackupPlan3.PlanName = ""
        Me.HelpProvider1.SetShowHelp(Me.UcBackupPlan3, CType(resources.GetObject("UcBackupPlan3.ShowHelp"), Boolean))
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.UcBackupPlan4)
        resources.ApplyResources(Me.UltraTabPageControl8, "UltraTabPageControl8")
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl8, CType(resources.GetObject("UltraTabPageControl8.ShowHelp"), Boolean))
        '
        'UcBackupPlan4
        '
        Me.UcBackupPlan4.ActiveIdx = -1
        Me.UcBackupPlan4.BackColor = System.Drawing.Color.Transparent
        Me.UcBackupPlan4.DestPath = Nothing
        resources.ApplyResources(Me.UcBackupPlan4, "UcBackupPlan4")
        Me.UcBackupPlan4.Name = "UcBackupPlan4"
        Me.UcBackupPlan4.PlanName = ""
        Me.HelpProvider1.SetShowHelp(Me.UcBackupPlan4, CType(resources.GetObject("UcBackupPlan4.ShowHelp"), Boolean))
        '
        'tcAllgemein
        '
        Me.tcAllgemein.Controls.Add(Me.UltraGroupBox4)
        Me.tcAllgemein.Controls.Add(Me.UltraGroupBox2)
        Me.tcAllgemein.Controls.Add(Me.UltraGroupBox1)
        resources.ApplyResources(Me.tcAllgemein, "tcAllgemein")
        Me.tcAllgemein.Name = "tcAllgemein"
        Me.HelpProvider1.SetShowHelp(Me.tcAllgemein, CType(resources.GetObject("tcAllgemein.ShowHelp"), Boolean))
        '
        'UltraGroupBox4
        '
        resources.ApplyResources(Me.UltraGroupBox4, "UltraGroupBox4")
        Me.UltraGroupBox4.Controls.Add(Me.UltraLabel9)
        Me.UltraGroupBox4.Controls.Add(Me.txtStationPfad)
        Me.UltraGroupBox4.Controls.Add(Me.UltraLabel8)
        Me.UltraGroupBox4.Controls.Add(Me.txtBenutzerRechtePfad)
        Me.UltraGroupBox4.Name = "UltraGroupBox4"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox4, CType(resources.GetObject("UltraGroupBox4.ShowHelp"), Boolean))
        Me.UltraGroupBox4.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraLabel9
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel9.Appearance = Appearance1
        resources.ApplyResources(Me.UltraLabel9, "UltraLabel9")
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel9, CType(resources.GetObject("UltraLabel9.ShowHelp"), Boolean))
        '
        'txtStationPfad
        '
        resources.ApplyResources(Me.txtStationPfad, "txtStationPfad")
        Me.txtStationPfad.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtStationPfad.Name = "txtStationPfad"
        Me.HelpProvider1.SetShowHelp(Me.txtStationPfad, CType(resources.GetObject("txtStationPfad.ShowHelp"), Boolean))
        '
        'UltraLabel8
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel8.Appearance = Appearance2
        resources.ApplyResources(Me.UltraLabel8, "UltraLabel8")
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel8, CType(resources.GetObject("UltraLabel8.ShowHelp"), Boolean))
        '
        'txtBenutzerRechtePfad
        '
        resources.ApplyResources(Me.txtBenutzerRechtePfad, "txtBenutzerRechtePfad")
        Me.txtBenutzerRechtePfad.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtBenutzerRechtePfad.Name = "txtBenutzerRechtePfad"
        Me.HelpProvider1.SetShowHelp(Me.txtBenutzerRechtePfad, CType(resources.GetObject("txtBenutzerRechtePfad.ShowHelp"), Boolean))
        '
        'UltraGroupBox2
        '
        resources.ApplyResources(Me.UltraGroupBox2, "UltraGroupBox2")
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel7)
        Me.UltraGroupBox2.Controls.Add(Me.txtOpcUserName)
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel6)
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel5)
        Me.UltraGroupBox2.Controls.Add(Me.chkOpcUserKennung)
        Me.UltraGroupBox2.Controls.Add(Me.txtOpcUserKey)
        Me.UltraGroupBox2.Controls.Add(Me.txtOpcServer)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox2, CType(resources.GetObject("UltraGroupBox2.ShowHelp"), Boolean))
        Me.UltraGroupBox2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraLabel7
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel7.Appearance = Appearance3
        resources.ApplyResources(Me.UltraLabel7, "UltraLabel7")
        Me.UltraLabel7.Name = "UltraLabel7"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel7, CType(resources.GetObject("UltraLabel7.ShowHelp"), Boolean))
        '
        'txtOpcUserName
        '
        resources.ApplyResources(Me.txtOpcUserName, "txtOpcUserName")
        Me.txtOpcUserName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtOpcUserName.Name = "txtOpcUserName"
        Me.HelpProvider1.SetShowHelp(Me.txtOpcUserName, CType(resources.GetObject("txtOpcUserName.ShowHelp"), Boolean))
        '
        'UltraLabel6
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel6.Appearance = Appearance4
        resources.ApplyResources(Me.UltraLabel6, "UltraLabel6")
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel6, CType(resources.GetObject("UltraLabel6.ShowHelp"), Boolean))
        '
        'UltraLabel5
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel5.Appearance = Appearance5
        resources.ApplyResources(Me.UltraLabel5, "UltraLabel5")
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel5, CType(resources.GetObject("UltraLabel5.ShowHelp"), Boolean))
        '
        'chkOpcUserKennung
        '
        Me.chkOpcUserKennung.BackColor = System.Drawing.Color.Transparent
        Me.chkOpcUserKennung.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkOpcUserKennung.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        resources.ApplyResources(Me.chkOpcUserKennung, "chkOpcUserKennung")
        Me.chkOpcUserKennung.Name = "chkOpcUserKennung"
        Me.HelpProvider1.SetShowHelp(Me.chkOpcUserKennung, CType(resources.GetObject("chkOpcUserKennung.ShowHelp"), Boolean))
        '
        'txtOpcUserKey
        '
        resources.ApplyResources(Me.txtOpcUserKey, "txtOpcUserKey")
        Me.txtOpcUserKey.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtOpcUserKey.Name = "txtOpcUserKey"
        Me.HelpProvider1.SetShowHelp(Me.txtOpcUserKey, CType(resources.GetObject("txtOpcUserKey.ShowHelp"), Boolean))
        '
        'txtOpcServer
        '
        Me.txtOpcServer.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        resources.ApplyResources(Me.txtOpcServer, "txtOpcServer")
        Me.txtOpcServer.Name = "txtOpcServer"
        Me.HelpProvider1.SetShowHelp(Me.txtOpcServer, CType(resources.GetObject("txtOpcServer.ShowHelp"), Boolean))
        '
        'UltraGroupBox1
        '
        resources.ApplyResources(Me.UltraGroupBox1, "UltraGroupBox1")
        Me.UltraGroupBox1.Controls.Add(Me.ceLogLevel)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel4)
        Me.UltraGroupBox1.Controls.Add(Me.txtSyslogServer)
        Me.UltraGroupBox1.Controls.Add(Me.chkHexDumps)
        Me.UltraGroupBox1.Controls.Add(Me.txtMaxSize)
        Me.UltraGroupBox1.Controls.Add(Me.txtMaxFiles)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel3)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel2)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel1)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox1, CType(resources.GetObject("UltraGroupBox1.ShowHelp"), Boolean))
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ceLogLevel
        '
        Me.ceLogLevel.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.ceLogLevel.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        resources.ApplyResources(Me.ceLogLevel, "ceLogLevel")
        Me.ceLogLevel.Name = "ceLogLevel"
        Me.HelpProvider1.SetShowHelp(Me.ceLogLevel, CType(resources.GetObject("ceLogLevel.ShowHelp"), Boolean))
        '
        'UltraLabel4
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel4.Appearance = Appearance6
        resources.ApplyResources(Me.UltraLabel4, "UltraLabel4")
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel4, CType(resources.GetObject("UltraLabel4.ShowHelp"), Boolean))
        '
        'txtSyslogServer
        '
        resources.ApplyResources(Me.txtSyslogServer, "txtSyslogServer")
        Me.txtSyslogServer.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtSyslogServer.Name = "txtSyslogServer"
        Me.HelpProvider1.SetShowHelp(Me.txtSyslogServer, CType(resources.GetObject("txtSyslogServer.ShowHelp"), Boolean))
        '
        'chkHexDumps
        '
        Me.chkHexDumps.BackColor = System.Drawing.Color.Transparent
        Me.chkHexDumps.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkHexDumps.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.chkHexDumps.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        resources.ApplyResources(Me.chkHexDumps, "chkHexDumps")
        Me.chkHexDumps.Name = "chkHexDumps"
        Me.HelpProvider1.SetShowHelp(Me.chkHexDumps, CType(resources.GetObject("chkHexDumps.ShowHelp"), Boolean))
        '
        'txtMaxSize
        '
        resources.ApplyResources(Me.txtMaxSize, "txtMaxSize")
        Me.txtMaxSize.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtMaxSize.Name = "txtMaxSize"
        Me.HelpProvider1.SetShowHelp(Me.txtMaxSize, CType(resources.GetObject("txtMaxSize.ShowHelp"), Boolean))
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).Condition = New Infragistics.Win.RangeCondition(1, CType(200UI, UInt32), GetType(Integer))
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).DataType = GetType(Integer)
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).EmptyValueCriteria = Infragistics.Win.Misc.EmptyValueCriteria.Nothing
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).NotificationSettings.Caption = "Invalide Date"
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).NotificationSettings.Text = "Value must be between 1 and 200"
        Me.NumberValidator.GetValidationSettings(Me.txtMaxSize).RetainFocusOnError = True
        '
        'txtMaxFiles
        '
        resources.ApplyResources(Me.txtMaxFiles, "txtMaxFiles")
        Me.txtMaxFiles.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtMaxFiles.Name = "txtMaxFiles"
        Me.HelpProvider1.SetShowHelp(Me.txtMaxFiles, CType(resources.GetObject("txtMaxFiles.ShowHelp"), Boolean))
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).Condition = New Infragistics.Win.RangeCondition(1, 200, GetType(Integer))
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).DataType = GetType(Integer)
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).EmptyValueCriteria = Infragistics.Win.Misc.EmptyValueCriteria.Nothing
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).NotificationSettings.Caption = "Invalide Date"
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).NotificationSettings.Text = "Value must be between 1 and 200"
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).RetainFocusOnError = True
        Me.NumberValidator.GetValidationSettings(Me.txtMaxFiles).ValidationTrigger = Infragistics.Win.Misc.ValidationTrigger.LostFocus
        '
        'UltraLabel3
        '
        Appearance7.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel3.Appearance = Appearance7
        resources.ApplyResources(Me.UltraLabel3, "UltraLabel3")
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel3, CType(resources.GetObject("UltraLabel3.ShowHelp"), Boolean))
        '
        'UltraLabel2
        '
        Appearance8.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel2.Appearance = Appearance8
        resources.ApplyResources(Me.UltraLabel2, "UltraLabel2")
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel2, CType(resources.GetObject("UltraLabel2.ShowHelp"), Boolean))
        '
        'UltraLabel1
        '
        Appearance9.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel1.Appearance = Appearance9
        resources.ApplyResources(Me.UltraLabel1, "UltraLabel1")
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel1, CType(resources.GetObject("UltraLabel1.ShowHelp"), Boolean))
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl1, CType(resources.GetObject("UltraTabPageControl1.ShowHelp"), Boolean))
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnInfoImport)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnTorqueNetImport)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnEdit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnUp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDelete)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAddMPro)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAddNode)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAddMain)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TreeConfig)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'btnInfoImport
        '
        Me.btnInfoImport.AcceptsFocus = False
        Appearance10.ImageBackground = CType(resources.GetObject("Appearance10.ImageBackground"), System.Drawing.Image)
        Me.btnInfoImport.Appearance = Appearance10
        resources.ApplyResources(Me.btnInfoImport, "btnInfoImport")
        Me.btnInfoImport.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2013SquareButton
        Me.btnInfoImport.Name = "btnInfoImport"
        Me.btnInfoImport.ShapeImage = CType(resources.GetObject("btnInfoImport.ShapeImage"), System.Drawing.Image)
        Me.HelpProvider1.SetShowHelp(Me.btnInfoImport, CType(resources.GetObject("btnInfoImport.ShowHelp"), Boolean))
        Me.btnInfoImport.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnTorqueNetImport
        '
        Appearance11.Image = resources.GetObject("Appearance11.Image")
        Me.btnTorqueNetImport.Appearance = Appearance11
        Me.btnTorqueNetImport.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnTorqueNetImport, "btnTorqueNetImport")
        Me.btnTorqueNetImport.Name = "btnTorqueNetImport"
        Me.HelpProvider1.SetShowHelp(Me.btnTorqueNetImport, CType(resources.GetObject("btnTorqueNetImport.ShowHelp"), Boolean))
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
        Me.ImageList.Images.SetKeyName(8, "Pfeil_Up.png")
        Me.ImageList.Images.SetKeyName(9, "Pfeil_down.png")
        '
        'btnEdit
        '
        Appearance12.Image = "Stationen.png"
        Me.btnEdit.Appearance = Appearance12
        Me.btnEdit.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnEdit.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Name = "btnEdit"
        Me.HelpProvider1.SetShowHelp(Me.btnEdit, CType(resources.GetObject("btnEdit.ShowHelp"), Boolean))
        '
        'btnDown
        '
        Appearance13.Image = "Pfeil_Up.png"
        Appearance13.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance13.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btnDown.Appearance = Appearance13
        Me.btnDown.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnDown.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnDown, "btnDown")
        Me.btnDown.Name = "btnDown"
        Me.HelpProvider1.SetShowHelp(Me.btnDown, CType(resources.GetObject("btnDown.ShowHelp"), Boolean))
        '
        'btnUp
        '
        Appearance14.Image = "Pfeil_down.png"
        Appearance14.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance14.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btnUp.Appearance = Appearance14
        Me.btnUp.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnUp.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnUp, "btnUp")
        Me.btnUp.Name = "btnUp"
        Me.HelpProvider1.SetShowHelp(Me.btnUp, CType(resources.GetObject("btnUp.ShowHelp"), Boolean))
        '
        'btnDelete
        '
        Appearance15.Image = "DelStationen.png"
        Me.btnDelete.Appearance = Appearance15
        Me.btnDelete.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnDelete.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.HelpProvider1.SetShowHelp(Me.btnDelete, CType(resources.GetObject("btnDelete.ShowHelp"), Boolean))
        '
        'btnAddMPro
        '
        Appearance16.Image = "AddStation.png"
        Me.btnAddMPro.Appearance = Appearance16
        Me.btnAddMPro.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnAddMPro.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnAddMPro, "btnAddMPro")
        Me.btnAddMPro.Name = "btnAddMPro"
        Me.HelpProvider1.SetShowHelp(Me.btnAddMPro, CType(resources.GetObject("btnAddMPro.ShowHelp"), Boolean))
        '
        'btnAddNode
        '
        Appearance17.Image = "Ordner.png"
        Me.btnAddNode.Appearance = Appearance17
        Me.btnAddNode.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnAddNode.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnAddNode, "btnAddNode")
        Me.btnAddNode.Name = "btnAddNode"
        Me.HelpProvider1.SetShowHelp(Me.btnAddNode, CType(resources.GetObject("btnAddNode.ShowHelp"), Boolean))
        '
        'btnAddMain
        '
        Appearance18.Image = "Home.png"
        Me.btnAddMain.Appearance = Appearance18
        Me.btnAddMain.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnAddMain.ImageList = Me.ImageList
        resources.ApplyResources(Me.btnAddMain, "btnAddMain")
        Me.btnAddMain.Name = "btnAddMain"
        Me.HelpProvider1.SetShowHelp(Me.btnAddMain, CType(resources.GetObject("btnAddMain.ShowHelp"), Boolean))
        '
        'TreeConfig
        '
        Appearance19.FontData.BoldAsString = resources.GetString("resource.BoldAsString")
        Appearance19.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints"), Single)
        Me.TreeConfig.Appearance = Appearance19
        Me.TreeConfig.ColumnSettings.ColumnHeaderImageSize = New System.Drawing.Size(20, 20)
        UltraTreeColumnSet1.ColumnHeaderImageSize = New System.Drawing.Size(20, 20)
        Me.TreeConfig.ColumnSettings.RootColumnSet = UltraTreeColumnSet1
        Me.ContextMenueEdit.SetContextMenuUltra(Me.TreeConfig, "Config")
        Me.TreeConfig.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.Windows7
        resources.ApplyResources(Me.TreeConfig, "TreeConfig")
        Me.TreeConfig.FullRowSelect = True
        Me.TreeConfig.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeConfig.LeftImagesSize = New System.Drawing.Size(20, 20)
        Me.TreeConfig.Name = "TreeConfig"
        Me.TreeConfig.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Override1.ImageSize = New System.Drawing.Size(20, 20)
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.[Single]
        Override1.ShowEditorButtons = Infragistics.Win.UltraWinTree.ShowEditorButtons.ShowAlways
        Me.TreeConfig.Override = Override1
        Me.TreeConfig.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Automatic
        Me.HelpProvider1.SetShowHelp(Me.TreeConfig, CType(resources.GetObject("TreeConfig.ShowHelp"), Boolean))
        Me.TreeConfig.UpdateMode = Infragistics.Win.UltraWinTree.UpdateMode.OnCallNeededAndScroll
        Me.TreeConfig.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Office2007
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.UltraGroupBox7)
        Me.UltraTabPageControl3.Controls.Add(Me.UltraGroupBox6)
        Me.UltraTabPageControl3.Controls.Add(Me.UltraGroupBox5)
        Me.UltraTabPageControl3.Controls.Add(Me.UltraGroupBox3)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl3, CType(resources.GetObject("UltraTabPageControl3.ShowHelp"), Boolean))
        '
        'UltraGroupBox7
        '
        resources.ApplyResources(Me.UltraGroupBox7, "UltraGroupBox7")
        Me.UltraGroupBox7.Controls.Add(Me.UltraLabel11)
        Me.UltraGroupBox7.Controls.Add(Me.txtSoftwareRefreshTime)
        Me.UltraGroupBox7.Controls.Add(Me.cbAllowExcelExport)
        Me.UltraGroupBox7.Name = "UltraGroupBox7"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox7, CType(resources.GetObject("UltraGroupBox7.ShowHelp"), Boolean))
        Me.UltraGroupBox7.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraLabel11
        '
        resources.ApplyResources(Me.UltraLabel11, "UltraLabel11")
        Appearance20.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel11.Appearance = Appearance20
        Me.UltraLabel11.Name = "UltraLabel11"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel11, CType(resources.GetObject("UltraLabel11.ShowHelp"), Boolean))
        '
        'txtSoftwareRefreshTime
        '
        resources.ApplyResources(Me.txtSoftwareRefreshTime, "txtSoftwareRefreshTime")
        Me.txtSoftwareRefreshTime.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.txtSoftwareRefreshTime.MaxLength = 8
        Me.txtSoftwareRefreshTime.Name = "txtSoftwareRefreshTime"
        Me.txtSoftwareRefreshTime.Nullable = False
        Me.HelpProvider1.SetShowHelp(Me.txtSoftwareRefreshTime, CType(resources.GetObject("txtSoftwareRefreshTime.ShowHelp"), Boolean))
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).Condition = New Infragistics.Win.RangeCondition(0, 1440, GetType(Integer))
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).DataType = GetType(Integer)
        Appearance21.BackColor = System.Drawing.Color.Red
        Appearance21.ForeColor = System.Drawing.Color.White
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).ErrorAppearance = Appearance21
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).IsRequired = True
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).NotificationSettings.Caption = "Error"
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).NotificationSettings.Text = "Wrong data range"
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).RetainFocusOnError = True
        Me.NumberValidator.GetValidationSettings(Me.txtSoftwareRefreshTime).ValidationTrigger = Infragistics.Win.Misc.ValidationTrigger.Immediate
        '
        'cbAllowExcelExport
        '
        resources.ApplyResources(Me.cbAllowExcelExport, "cbAllowExcelExport")
        Me.cbAllowExcelExport.BackColor = System.Drawing.Color.Transparent
        Me.cbAllowExcelExport.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbAllowExcelExport.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbAllowExcelExport.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbAllowExcelExport.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbAllowExcelExport.Name = "cbAllowExcelExport"
        Me.HelpProvider1.SetShowHelp(Me.cbAllowExcelExport, CType(resources.GetObject("cbAllowExcelExport.ShowHelp"), Boolean))
        '
        'UltraGroupBox6
        '
        resources.ApplyResources(Me.UltraGroupBox6, "UltraGroupBox6")
        Me.UltraGroupBox6.Controls.Add(Me.cbAllowParameterBackup)
        Me.UltraGroupBox6.Controls.Add(Me.UltraLabel17)
        Me.UltraGroupBox6.Controls.Add(Me.lblPathExample)
        Me.UltraGroupBox6.Controls.Add(Me.cbTime)
        Me.UltraGroupBox6.Controls.Add(Me.cbDate)
        Me.UltraGroupBox6.Controls.Add(Me.cbIpAddress)
        Me.UltraGroupBox6.Controls.Add(Me.cbControllerName)
        Me.UltraGroupBox6.Controls.Add(Me.btnSelectBackupPath)
        Me.UltraGroupBox6.Controls.Add(Me.UltraLabel13)
        Me.UltraGroupBox6.Controls.Add(Me.txtBackupDest)
        Me.UltraGroupBox6.Name = "UltraGroupBox6"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox6, CType(resources.GetObject("UltraGroupBox6.ShowHelp"), Boolean))
        Me.UltraGroupBox6.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'cbAllowParameterBackup
        '
        Me.cbAllowParameterBackup.BackColor = System.Drawing.Color.Transparent
        Me.cbAllowParameterBackup.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbAllowParameterBackup.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbAllowParameterBackup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbAllowParameterBackup.Checked = True
        Me.cbAllowParameterBackup.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.cbAllowParameterBackup, "cbAllowParameterBackup")
        Me.cbAllowParameterBackup.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbAllowParameterBackup.Name = "cbAllowParameterBackup"
        Me.HelpProvider1.SetShowHelp(Me.cbAllowParameterBackup, CType(resources.GetObject("cbAllowParameterBackup.ShowHelp"), Boolean))
        '
        'UltraLabel17
        '
        Appearance22.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel17.Appearance = Appearance22
        resources.ApplyResources(Me.UltraLabel17, "UltraLabel17")
        Me.UltraLabel17.Name = "UltraLabel17"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel17, CType(resources.GetObject("UltraLabel17.ShowHelp"), Boolean))
        '
        'lblPathExample
        '
        Appearance23.BackColor = System.Drawing.Color.Transparent
        Me.lblPathExample.Appearance = Appearance23
        resources.ApplyResources(Me.lblPathExample, "lblPathExample")
        Me.lblPathExample.Name = "lblPathExample"
        Me.HelpProvider1.SetShowHelp(Me.lblPathExample, CType(resources.GetObject("lblPathExample.ShowHelp"), Boolean))
        '
        'cbTime
        '
        Me.cbTime.BackColor = System.Drawing.Color.Transparent
        Me.cbTime.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbTime.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbTime.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbTime, "cbTime")
        Me.cbTime.Name = "cbTime"
        Me.HelpProvider1.SetShowHelp(Me.cbTime, CType(resources.GetObject("cbTime.ShowHelp"), Boolean))
        '
        'cbDate
        '
        Me.cbDate.BackColor = System.Drawing.Color.Transparent
        Me.cbDate.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbDate.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbDate.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbDate, "cbDate")
        Me.cbDate.Name = "cbDate"
        Me.HelpProvider1.SetShowHelp(Me.cbDate, CType(resources.GetObject("cbDate.ShowHelp"), Boolean))
        '
        'cbIpAddress
        '
        Me.cbIpAddress.BackColor = System.Drawing.Color.Transparent
        Me.cbIpAddress.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbIpAddress.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbIpAddress.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbIpAddress, "cbIpAddress")
        Me.cbIpAddress.Name = "cbIpAddress"
        Me.HelpProvider1.SetShowHelp(Me.cbIpAddress, CType(resources.GetObject("cbIpAddress.ShowHelp"), Boolean))
        '
        'cbControllerName
        '
        Me.cbControllerName.BackColor = System.Drawing.Color.Transparent
        Me.cbControllerName.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbControllerName.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbControllerName.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbControllerName, "cbControllerName")
        Me.cbControllerName.Name = "cbControllerName"
        Me.HelpProvider1.SetShowHelp(Me.cbControllerName, CType(resources.GetObject("cbControllerName.ShowHelp"), Boolean))
        '
        'btnSelectBackupPath
        '
        Appearance24.Image = resources.GetObject("Appearance34.Image")
        Me.btnSelectBackupPath.Appearance = Appearance24
        resources.ApplyResources(Me.btnSelectBackupPath, "btnSelectBackupPath")
        Me.btnSelectBackupPath.Name = "btnSelectBackupPath"
        Me.HelpProvider1.SetShowHelp(Me.btnSelectBackupPath, CType(resources.GetObject("btnSelectBackupPath.ShowHelp"), Boolean))
        '
        'UltraLabel13
        '
        Appearance25.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel13.Appearance = Appearance25
        resources.ApplyResources(Me.UltraLabel13, "UltraLabel13")
        Me.UltraLabel13.Name = "UltraLabel13"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel13, CType(resources.GetObject("UltraLabel13.ShowHelp"), Boolean))
        '
        'txtBackupDest
        '
        Me.txtBackupDest.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        resources.ApplyResources(Me.txtBackupDest, "txtBackupDest")
        Me.txtBackupDest.Name = "txtBackupDest"
        Me.HelpProvider1.SetShowHelp(Me.txtBackupDest, CType(resources.GetObject("txtBackupDest.ShowHelp"), Boolean))
        '
        'UltraGroupBox5
        '
        Me.UltraGroupBox5.Controls.Add(Me.btnSelectSwSource)
        Me.UltraGroupBox5.Controls.Add(Me.UltraLabel14)
        Me.UltraGroupBox5.Controls.Add(Me.txtSoftwareSource)
        Me.UltraGroupBox5.Controls.Add(Me.cbAllowSWUpdate)
        resources.ApplyResources(Me.UltraGroupBox5, "UltraGroupBox5")
        Me.UltraGroupBox5.Name = "UltraGroupBox5"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox5, CType(resources.GetObject("UltraGroupBox5.ShowHelp"), Boolean))
        Me.UltraGroupBox5.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'btnSelectSwSource
        '
        resources.ApplyResources(Me.btnSelectSwSource, "btnSelectSwSource")
        Appearance26.Image = resources.GetObject("Appearance36.Image")
        Me.btnSelectSwSource.Appearance = Appearance26
        Me.btnSelectSwSource.Name = "btnSelectSwSource"
        Me.HelpProvider1.SetShowHelp(Me.btnSelectSwSource, CType(resources.GetObject("btnSelectSwSource.ShowHelp"), Boolean))
        '
        'UltraLabel14
        '
        Appearance27.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel14.Appearance = Appearance27
        resources.ApplyResources(Me.UltraLabel14, "UltraLabel14")
        Me.UltraLabel14.Name = "UltraLabel14"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel14, CType(resources.GetObject("UltraLabel14.ShowHelp"), Boolean))
        '
        'txtSoftwareSource
        '
        Me.txtSoftwareSource.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        resources.ApplyResources(Me.txtSoftwareSource, "txtSoftwareSource")
        Me.txtSoftwareSource.Name = "txtSoftwareSource"
        Me.HelpProvider1.SetShowHelp(Me.txtSoftwareSource, CType(resources.GetObject("txtSoftwareSource.ShowHelp"), Boolean))
        '
        'cbAllowSWUpdate
        '
        Me.cbAllowSWUpdate.BackColor = System.Drawing.Color.Transparent
        Me.cbAllowSWUpdate.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbAllowSWUpdate.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbAllowSWUpdate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbAllowSWUpdate.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbAllowSWUpdate, "cbAllowSWUpdate")
        Me.cbAllowSWUpdate.Name = "cbAllowSWUpdate"
        Me.HelpProvider1.SetShowHelp(Me.cbAllowSWUpdate, CType(resources.GetObject("cbAllowSWUpdate.ShowHelp"), Boolean))
        '
        'UltraGroupBox3
        '
        resources.ApplyResources(Me.UltraGroupBox3, "UltraGroupBox3")
        Me.UltraGroupBox3.Controls.Add(Me.cbSystrayLaunch)
        Me.UltraGroupBox3.Controls.Add(Me.cbDeleteXiBaseCache)
        Me.UltraGroupBox3.Controls.Add(Me.ceLanguage)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel10)
        Me.UltraGroupBox3.Controls.Add(Me.cbAutoClose)
        Me.UltraGroupBox3.Controls.Add(Me.cbAutoLoad)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.UltraGroupBox3, CType(resources.GetObject("UltraGroupBox3.ShowHelp"), Boolean))
        Me.UltraGroupBox3.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'cbSystrayLaunch
        '
        Me.cbSystrayLaunch.BackColor = System.Drawing.Color.Transparent
        Me.cbSystrayLaunch.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbSystrayLaunch.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbSystrayLaunch.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbSystrayLaunch.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbSystrayLaunch, "cbSystrayLaunch")
        Me.cbSystrayLaunch.Name = "cbSystrayLaunch"
        Me.HelpProvider1.SetShowHelp(Me.cbSystrayLaunch, CType(resources.GetObject("cbSystrayLaunch.ShowHelp"), Boolean))
        '
        'cbDeleteXiBaseCache
        '
        resources.ApplyResources(Me.cbDeleteXiBaseCache, "cbDeleteXiBaseCache")
        Me.cbDeleteXiBaseCache.BackColor = System.Drawing.Color.Transparent
        Me.cbDeleteXiBaseCache.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbDeleteXiBaseCache.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbDeleteXiBaseCache.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbDeleteXiBaseCache.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbDeleteXiBaseCache.Name = "cbDeleteXiBaseCache"
        Me.HelpProvider1.SetShowHelp(Me.cbDeleteXiBaseCache, CType(resources.GetObject("cbDeleteXiBaseCache.ShowHelp"), Boolean))
        '
        'ceLanguage
        '
        Me.ceLanguage.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeCompact2010
        Me.ceLanguage.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        resources.ApplyResources(Me.ceLanguage, "ceLanguage")
        Me.ceLanguage.Name = "ceLanguage"
        Me.HelpProvider1.SetShowHelp(Me.ceLanguage, CType(resources.GetObject("ceLanguage.ShowHelp"), Boolean))
        Me.ceLanguage.ShowOverflowIndicator = True
        '
        'UltraLabel10
        '
        Appearance28.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel10.Appearance = Appearance28
        resources.ApplyResources(Me.UltraLabel10, "UltraLabel10")
        Me.UltraLabel10.Name = "UltraLabel10"
        Me.HelpProvider1.SetShowHelp(Me.UltraLabel10, CType(resources.GetObject("UltraLabel10.ShowHelp"), Boolean))
        '
        'cbAutoClose
        '
        resources.ApplyResources(Me.cbAutoClose, "cbAutoClose")
        Me.cbAutoClose.BackColor = System.Drawing.Color.Transparent
        Me.cbAutoClose.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbAutoClose.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbAutoClose.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbAutoClose.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbAutoClose.Name = "cbAutoClose"
        Me.HelpProvider1.SetShowHelp(Me.cbAutoClose, CType(resources.GetObject("cbAutoClose.ShowHelp"), Boolean))
        '
        'cbAutoLoad
        '
        Me.cbAutoLoad.BackColor = System.Drawing.Color.Transparent
        Me.cbAutoLoad.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbAutoLoad.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.cbAutoLoad.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbAutoLoad.ImageTransparentColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.cbAutoLoad, "cbAutoLoad")
        Me.cbAutoLoad.Name = "cbAutoLoad"
        Me.HelpProvider1.SetShowHelp(Me.cbAutoLoad, CType(resources.GetObject("cbAutoLoad.ShowHelp"), Boolean))
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.gridBenutzerrechte)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl2, CType(resources.GetObject("UltraTabPageControl2.ShowHelp"), Boolean))
        '
        'gridBenutzerrechte
        '
        Me.gridBenutzerrechte.DataMember = "Benutzerecht"
        Me.gridBenutzerrechte.DataSource = Me.DsBenutzerRecht
        Appearance29.BackColor = System.Drawing.SystemColors.Window
        Appearance29.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridBenutzerrechte.DisplayLayout.Appearance = Appearance29
        Me.gridBenutzerrechte.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.Width = 130
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn2.Width = 216
        UltraGridColumn3.Header.VisiblePosition = 2
        UltraGridColumn3.Width = 211
        UltraGridColumn4.Header.VisiblePosition = 3
        UltraGridColumn4.Width = 214
        UltraGridColumn5.Header.VisiblePosition = 4
        UltraGridColumn5.Width = 117
        UltraGridColumn6.Header.VisiblePosition = 5
        UltraGridColumn6.Width = 116
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3, UltraGridColumn4, UltraGridColumn5, UltraGridColumn6})
        Me.gridBenutzerrechte.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.gridBenutzerrechte.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridBenutzerrechte.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance30.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance30.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance30.BorderColor = System.Drawing.SystemColors.Window
        Me.gridBenutzerrechte.DisplayLayout.GroupByBox.Appearance = Appearance30
        Appearance31.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridBenutzerrechte.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance31
        Me.gridBenutzerrechte.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance32.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance32.BackColor2 = System.Drawing.SystemColors.Control
        Appearance32.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance32.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridBenutzerrechte.DisplayLayout.GroupByBox.PromptAppearance = Appearance32
        Me.gridBenutzerrechte.DisplayLayout.MaxColScrollRegions = 1
        Me.gridBenutzerrechte.DisplayLayout.MaxRowScrollRegions = 1
        Appearance33.BackColor = System.Drawing.SystemColors.Window
        Appearance33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridBenutzerrechte.DisplayLayout.Override.ActiveCellAppearance = Appearance33
        Appearance34.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridBenutzerrechte.DisplayLayout.Override.ActiveRowAppearance = Appearance34
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.WithinBand
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridBenutzerrechte.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridBenutzerrechte.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.[Dotted]
        Me.gridBenutzerrechte.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.[Dotted]
        Appearance35.BackColor = System.Drawing.SystemColors.Window
        Me.gridBenutzerrechte.DisplayLayout.Override.CardAreaAppearance = Appearance35
        Appearance36.BorderColor = System.Drawing.Color.Silver
        Appearance36.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridBenutzerrechte.DisplayLayout.Override.CellAppearance = Appearance36
        Me.gridBenutzerrechte.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        Me.gridBenutzerrechte.DisplayLayout.Override.CellPadding = 0
        Me.gridBenutzerrechte.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.Button
        Appearance37.BackColor = System.Drawing.SystemColors.Control
        Appearance37.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance37.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance37.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance37.BorderColor = System.Drawing.SystemColors.Window
        Appearance37.Image = resources.GetObject("Appearance28.Image")
        resources.ApplyResources(Appearance37, "Appearance28")
        Me.gridBenutzerrechte.DisplayLayout.Override.GroupByRowAppearance = Appearance37
        Me.gridBenutzerrechte.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Me.gridBenutzerrechte.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridBenutzerrechte.DisplayLayout.Override.SummaryDisplayArea = Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.None
        Appearance38.BackColor = System.Drawing.SystemColors.ControlLight
        Appearance38.Image = resources.GetObject("Appearance29.Image")
        resources.ApplyResources(Appearance38, "Appearance29")
        Me.gridBenutzerrechte.DisplayLayout.Override.TemplateAddRowAppearance = Appearance38
        Me.gridBenutzerrechte.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridBenutzerrechte.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        resources.ApplyResources(Me.gridBenutzerrechte, "gridBenutzerrechte")
        Me.gridBenutzerrechte.Name = "gridBenutzerrechte"
        Me.HelpProvider1.SetShowHelp(Me.gridBenutzerrechte, CType(resources.GetObject("gridBenutzerrechte.ShowHelp"), Boolean))
        '
        'DsBenutzerRecht
        '
        Me.DsBenutzerRecht.DataSetName = "dsBenutzerRechtClass"
        Me.DsBenutzerRecht.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.SplitContainer2)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl4, CType(resources.GetObject("UltraTabPageControl4.ShowHelp"), Boolean))
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.UltraPanel1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TreeBackup)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel1, CType(resources.GetObject("SplitContainer2.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.UltraPanel2)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel2, CType(resources.GetObject("SplitContainer2.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2, CType(resources.GetObject("SplitContainer2.ShowHelp"), Boolean))
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.btnDeletePlan)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.btnAddPlan)
        Me.HelpProvider1.SetShowHelp(Me.UltraPanel1.ClientArea, CType(resources.GetObject("UltraPanel1.ClientArea.ShowHelp"), Boolean))
        resources.ApplyResources(Me.UltraPanel1, "UltraPanel1")
        Me.UltraPanel1.Name = "UltraPanel1"
        Me.HelpProvider1.SetShowHelp(Me.UltraPanel1, CType(resources.GetObject("UltraPanel1.ShowHelp"), Boolean))
        '
        'btnDeletePlan
        '
        Appearance39.Image = resources.GetObject("Appearance39.Image")
        Appearance39.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Appearance39.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance39.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btnDeletePlan.Appearance = Appearance39
        Me.btnDeletePlan.ImageSize = New System.Drawing.Size(30, 30)
        resources.ApplyResources(Me.btnDeletePlan, "btnDeletePlan")
        Me.btnDeletePlan.Name = "btnDeletePlan"
        Me.HelpProvider1.SetShowHelp(Me.btnDeletePlan, CType(resources.GetObject("btnDeletePlan.ShowHelp"), Boolean))
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager1.SetUltraToolTip(Me.btnDeletePlan, UltraToolTipInfo1)
        '
        'btnAddPlan
        '
        Appearance40.Image = resources.GetObject("Appearance40.Image")
        Appearance40.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Appearance40.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance40.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btnAddPlan.Appearance = Appearance40
        Me.btnAddPlan.ImageSize = New System.Drawing.Size(30, 30)
        resources.ApplyResources(Me.btnAddPlan, "btnAddPlan")
        Me.btnAddPlan.Name = "btnAddPlan"
        Me.HelpProvider1.SetShowHelp(Me.btnAddPlan, CType(resources.GetObject("btnAddPlan.ShowHelp"), Boolean))
        '
        'TreeBackup
        '
        resources.ApplyResources(Me.TreeBackup, "TreeBackup")
        Appearance41.FontData.BoldAsString = resources.GetString("resource.BoldAsString1")
        Appearance41.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints1"), Single)
        Me.TreeBackup.Appearance = Appearance41
        Me.TreeBackup.ColumnSettings.ColumnHeaderImageSize = New System.Drawing.Size(20, 20)
        Me.TreeBackup.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.Windows7
        Me.TreeBackup.FullRowSelect = True
        Me.TreeBackup.Name = "TreeBackup"
        Me.TreeBackup.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.HelpProvider1.SetShowHelp(Me.TreeBackup, CType(resources.GetObject("TreeBackup.ShowHelp"), Boolean))
        Me.TreeBackup.UpdateMode = Infragistics.Win.UltraWinTree.UpdateMode.OnCallNeededAndScroll
        Me.TreeBackup.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Office2007
        '
        'UltraPanel2
        '
        resources.ApplyResources(Me.UltraPanel2, "UltraPanel2")
        '
        'UltraPanel2.ClientArea
        '
        Me.UltraPanel2.ClientArea.Controls.Add(Me.StatusBarPlanBackupState)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.TabControlBackup)
        Me.HelpProvider1.SetShowHelp(Me.UltraPanel2.ClientArea, CType(resources.GetObject("UltraPanel2.ClientArea.ShowHelp"), Boolean))
        Me.UltraPanel2.Name = "UltraPanel2"
        Me.HelpProvider1.SetShowHelp(Me.UltraPanel2, CType(resources.GetObject("UltraPanel2.ShowHelp"), Boolean))
        '
        'StatusBarPlanBackupState
        '
        Appearance42.BackColor = System.Drawing.Color.Gainsboro
        Appearance42.BackColor2 = System.Drawing.Color.LightGray
        Me.StatusBarPlanBackupState.Appearance = Appearance42
        resources.ApplyResources(Me.StatusBarPlanBackupState, "StatusBarPlanBackupState")
        Me.StatusBarPlanBackupState.Name = "StatusBarPlanBackupState"
        Me.HelpProvider1.SetShowHelp(Me.StatusBarPlanBackupState, CType(resources.GetObject("StatusBarPlanBackupState.ShowHelp"), Boolean))
        Me.StatusBarPlanBackupState.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
        '
        'TabControlBackup
        '
        Me.TabControlBackup.AllowTabClosing = False
        Me.TabControlBackup.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.TabControlBackup.Controls.Add(Me.UltraTabPageControl5)
        Me.TabControlBackup.Controls.Add(Me.UltraTabPageControl6)
        Me.TabControlBackup.Controls.Add(Me.UltraTabPageControl7)
        Me.TabControlBackup.Controls.Add(Me.UltraTabPageControl8)
        resources.ApplyResources(Me.TabControlBackup, "TabControlBackup")
        Me.TabControlBackup.Name = "TabControlBackup"
        Me.TabControlBackup.SharedControlsPage = Me.UltraTabSharedControlsPage2
        Me.HelpProvider1.SetShowHelp(Me.TabControlBackup, CType(resources.GetObject("TabControlBackup.ShowHelp"), Boolean))
        Me.TabControlBackup.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.SingleRowFixed
        UltraTab1.AllowClosing = Infragistics.Win.DefaultableBoolean.[False]
        UltraTab1.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance43.BackColor = System.Drawing.Color.OldLace
        UltraTab1.Appearance = Appearance43
        UltraTab1.Key = "UpdatePlan1"
        UltraTab1.TabPage = Me.UltraTabPageControl5
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.AllowClosing = Infragistics.Win.DefaultableBoolean.[False]
        UltraTab2.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance44.BackColor = System.Drawing.Color.Khaki
        UltraTab2.Appearance = Appearance44
        UltraTab2.Key = "UpdatePlan2"
        UltraTab2.TabPage = Me.UltraTabPageControl6
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.AllowClosing = Infragistics.Win.DefaultableBoolean.[False]
        UltraTab3.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance45.BackColor = System.Drawing.Color.Thistle
        UltraTab3.Appearance = Appearance45
        UltraTab3.Key = "UpdatePlan3"
        UltraTab3.TabPage = Me.UltraTabPageControl7
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        UltraTab4.AllowClosing = Infragistics.Win.DefaultableBoolean.[False]
        UltraTab4.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance46.BackColor = System.Drawing.Color.LightBlue
        UltraTab4.Appearance = Appearance46
        UltraTab4.Key = "UpdatePlan4"
        UltraTab4.TabPage = Me.UltraTabPageControl8
        resources.ApplyResources(UltraTab4, "UltraTab4")
        UltraTab4.ForceApplyResources = ""
        Me.TabControlBackup.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4})
        Me.TabControlBackup.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage2
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage2, "UltraTabSharedControlsPage2")
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabSharedControlsPage2, CType(resources.GetObject("UltraTabSharedControlsPage2.ShowHelp"), Boolean))
        '
        'StatusBarEinstellungen
        '
        resources.ApplyResources(Me.StatusBarEinstellungen, "StatusBarEinstellungen")
        Me.StatusBarEinstellungen.Name = "StatusBarEinstellungen"
        Me.HelpProvider1.SetShowHelp(Me.StatusBarEinstellungen, CType(resources.GetObject("StatusBarEinstellungen.ShowHelp"), Boolean))
        Me.StatusBarEinstellungen.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
        '
        'lblEinstellungen
        '
        Appearance47.BackColor = System.Drawing.Color.CornflowerBlue
        Appearance47.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance47.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance47.FontData.BoldAsString = resources.GetString("resource.BoldAsString2")
        Appearance47.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints2"), Single)
        resources.ApplyResources(Appearance47, "Appearance47")
        Me.lblEinstellungen.Appearance = Appearance47
        resources.ApplyResources(Me.lblEinstellungen, "lblEinstellungen")
        Me.lblEinstellungen.Name = "lblEinstellungen"
        Me.HelpProvider1.SetShowHelp(Me.lblEinstellungen, CType(resources.GetObject("lblEinstellungen.ShowHelp"), Boolean))
        '
        'TabControlEinstellungen
        '
        Me.TabControlEinstellungen.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControlEinstellungen.Controls.Add(Me.tcAllgemein)
        Me.TabControlEinstellungen.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControlEinstellungen.Controls.Add(Me.UltraTabPageControl2)
        Me.TabControlEinstellungen.Controls.Add(Me.UltraTabPageControl3)
        Me.TabControlEinstellungen.Controls.Add(Me.UltraTabPageControl4)
        resources.ApplyResources(Me.TabControlEinstellungen, "TabControlEinstellungen")
        Me.TabControlEinstellungen.Name = "TabControlEinstellungen"
        Me.TabControlEinstellungen.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.HelpProvider1.SetShowHelp(Me.TabControlEinstellungen, CType(resources.GetObject("TabControlEinstellungen.ShowHelp"), Boolean))
        UltraTab5.Key = "Allgemein"
        UltraTab5.TabPage = Me.tcAllgemein
        resources.ApplyResources(UltraTab5, "UltraTab5")
        UltraTab5.ForceApplyResources = ""
        UltraTab6.Key = "Stationen"
        UltraTab6.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab6, "UltraTab6")
        UltraTab6.ForceApplyResources = ""
        UltraTab7.Key = "Setup_Remote_Control"
        UltraTab7.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab7, "UltraTab7")
        UltraTab7.ForceApplyResources = ""
        UltraTab8.Key = "Benutzerrecht"
        UltraTab8.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab8, "UltraTab8")
        UltraTab8.Visible = False
        UltraTab8.ForceApplyResources = ""
        UltraTab9.Key = "Backup_Dienst_Verwaltung"
        UltraTab9.TabPage = Me.UltraTabPageControl4
        resources.ApplyResources(UltraTab9, "UltraTab9")
        UltraTab9.ForceApplyResources = ""
        Me.TabControlEinstellungen.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9})
        Me.TabControlEinstellungen.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabSharedControlsPage1, CType(resources.GetObject("UltraTabSharedControlsPage1.ShowHelp"), Boolean))
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnPwChange)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, CType(resources.GetObject("Panel1.ShowHelp"), Boolean))
        '
        'btnPwChange
        '
        Me.btnPwChange.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        resources.ApplyResources(Me.btnPwChange, "btnPwChange")
        Me.btnPwChange.Name = "btnPwChange"
        Me.HelpProvider1.SetShowHelp(Me.btnPwChange, CType(resources.GetObject("btnPwChange.ShowHelp"), Boolean))
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.HelpProvider1.SetShowHelp(Me.btnCancel, CType(resources.GetObject("btnCancel.ShowHelp"), Boolean))
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003SideHighlight
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        Me.HelpProvider1.SetShowHelp(Me.btnOK, CType(resources.GetObject("btnOK.ShowHelp"), Boolean))
        '
        'tmrStatusBar
        '
        Me.tmrStatusBar.Interval = 10000
        '
        '_frmEinstellungen_Toolbars_Dock_Area_Left
        '
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmEinstellungen_Toolbars_Dock_Area_Left, "_frmEinstellungen_Toolbars_Dock_Area_Left")
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.Name = "_frmEinstellungen_Toolbars_Dock_Area_Left"
        Me.HelpProvider1.SetShowHelp(Me._frmEinstellungen_Toolbars_Dock_Area_Left, CType(resources.GetObject("_frmEinstellungen_Toolbars_Dock_Area_Left.ShowHelp"), Boolean))
        Me._frmEinstellungen_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ContextMenueEdit
        '
        'ContextMenueEdit
        '
        Me.ContextMenueEdit.DesignerFlags = 0
        Me.ContextMenueEdit.DockWithinContainer = Me
        Me.ContextMenueEdit.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ContextMenueEdit.SettingsKey = "frmEinstellungen.ContextMenueEdit"
        Me.ContextMenueEdit.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OutlookRibbonApp
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.FloatingLocation = New System.Drawing.Point(861, 346)
        UltraToolbar1.FloatingSize = New System.Drawing.Size(41, 18)
        UltraToolbar1.IsMainMenuBar = True
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool1})
        UltraToolbar1.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        resources.ApplyResources(UltraToolbar1, "UltraToolbar1")
        Me.ContextMenueEdit.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        ButtonTool1.SharedPropsInternal.Caption = resources.GetString("resource.Caption")
        ButtonTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool2.SharedPropsInternal.Caption = resources.GetString("resource.Caption1")
        ButtonTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool3.SharedPropsInternal.Caption = resources.GetString("resource.Caption2")
        ButtonTool4.SharedPropsInternal.Caption = resources.GetString("resource.Caption3")
        ButtonTool5.SharedPropsInternal.Caption = resources.GetString("resource.Caption4")
        PopupMenuTool2.SharedPropsInternal.Caption = resources.GetString("resource.Caption5")
        ButtonTool9.InstanceProps.IsFirstInGroup = True
        PopupMenuTool2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool6, ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10})
        Me.ContextMenueEdit.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, PopupMenuTool2})
        Me.ContextMenueEdit.Visible = False
        '
        '_frmEinstellungen_Toolbars_Dock_Area_Right
        '
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmEinstellungen_Toolbars_Dock_Area_Right, "_frmEinstellungen_Toolbars_Dock_Area_Right")
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.Name = "_frmEinstellungen_Toolbars_Dock_Area_Right"
        Me.HelpProvider1.SetShowHelp(Me._frmEinstellungen_Toolbars_Dock_Area_Right, CType(resources.GetObject("_frmEinstellungen_Toolbars_Dock_Area_Right.ShowHelp"), Boolean))
        Me._frmEinstellungen_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ContextMenueEdit
        '
        '_frmEinstellungen_Toolbars_Dock_Area_Top
        '
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmEinstellungen_Toolbars_Dock_Area_Top, "_frmEinstellungen_Toolbars_Dock_Area_Top")
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.Name = "_frmEinstellungen_Toolbars_Dock_Area_Top"
        Me.HelpProvider1.SetShowHelp(Me._frmEinstellungen_Toolbars_Dock_Area_Top, CType(resources.GetObject("_frmEinstellungen_Toolbars_Dock_Area_Top.ShowHelp"), Boolean))
        Me._frmEinstellungen_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ContextMenueEdit
        '
        '_frmEinstellungen_Toolbars_Dock_Area_Bottom
        '
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmEinstellungen_Toolbars_Dock_Area_Bottom, "_frmEinstellungen_Toolbars_Dock_Area_Bottom")
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.Name = "_frmEinstellungen_Toolbars_Dock_Area_Bottom"
        Me.HelpProvider1.SetShowHelp(Me._frmEinstellungen_Toolbars_Dock_Area_Bottom, CType(resources.GetObject("_frmEinstellungen_Toolbars_Dock_Area_Bottom.ShowHelp"), Boolean))
        Me._frmEinstellungen_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ContextMenueEdit
        '
        'NumberValidator
        '
        Me.NumberValidator.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.None
        Me.NumberValidator.ValidationTrigger = Infragistics.Win.Misc.ValidationTrigger.LostFocus
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.ContainingControl = Me
        Me.UltraToolTipManager1.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Office2007
        '
        'tmrTimeout
        '
        Me.tmrTimeout.Interval = 11000
        '
        'frmEinstellungen
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.TabControlEinstellungen)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblEinstellungen)
        Me.Controls.Add(Me._frmEinstellungen_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frmEinstellungen_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._frmEinstellungen_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.StatusBarEinstellungen)
        Me.Controls.Add(Me._frmEinstellungen_Toolbars_Dock_Area_Top)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEinstellungen"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowInTaskbar = False
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.tcAllgemein.ResumeLayout(False)
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox4.ResumeLayout(False)
        Me.UltraGroupBox4.PerformLayout()
        CType(Me.txtStationPfad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBenutzerRechtePfad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        Me.UltraGroupBox2.PerformLayout()
        CType(Me.txtOpcUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOpcUserKennung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOpcUserKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOpcServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.ceLogLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSyslogServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkHexDumps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.TreeConfig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.UltraGroupBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox7.ResumeLayout(False)
        Me.UltraGroupBox7.PerformLayout()
        CType(Me.txtSoftwareRefreshTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAllowExcelExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox6.ResumeLayout(False)
        Me.UltraGroupBox6.PerformLayout()
        CType(Me.cbAllowParameterBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbIpAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbControllerName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBackupDest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox5.ResumeLayout(False)
        Me.UltraGroupBox5.PerformLayout()
        CType(Me.txtSoftwareSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAllowSWUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        Me.UltraGroupBox3.PerformLayout()
        CType(Me.cbSystrayLaunch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDeleteXiBaseCache, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceLanguage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAutoClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAutoLoad, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.gridBenutzerrechte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsBenutzerRecht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ResumeLayout(False)
        CType(Me.TreeBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraPanel2.ClientArea.ResumeLayout(False)
        Me.UltraPanel2.ResumeLayout(False)
        CType(Me.StatusBarPlanBackupState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControlBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlBackup.ResumeLayout(False)
        CType(Me.StatusBarEinstellungen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControlEinstellungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlEinstellungen.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.ContextMenueEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberValidator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Plan1BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
