' Code-behind for the backup-plan part of the settings form. It assigns controllers from a station
' tree to one of four backup plans, each shown on a tab with its own ucBackupPlan control, and
' colors the tree nodes by plan. Values move between the visible plan control and m_AutoBackupPara
' whenever the tab changes or shared memory signals a change. A test run of a plan goes through
' m_SharedMemory: the form writes the plan number, locks its buttons and blocks closing, then
' polls with tmrTimeout until both plan numbers drop back to zero.
Imports System.IO
Imports System.IO.Ports

Imports ZALLENIX.ZallenixLib
Imports ZALLENIX.WelvaLia

Imports ZALLENIX.DravaRo
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.AutoBackupClass
Imports ZALLENIX.AutoBackupClass.Strukturen

Imports System.ServiceProcess
Imports ZALLENIX.IxnoLor
Imports Infragistics.Win.SpinEditors

Partial Public Class frmEinstellungen
    Inherits System.Windows.Forms.Form

#Region " Allgemeine Fuktionen "

    ''' <summary>
    ''' Closing is refused while a test backup runs, and the current backup status is shown instead.
    ''' Otherwise the shared-memory edit flag is cleared if shared memory exists.
    ''' </summary>
    Private Sub frmEinstellungen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (Not m_TestBackupActivated) Then
            If (Not IsNothing(m_SharedMemory)) Then
                m_SharedMemory.ParameterEditMode = False
            End If
        Else
            e.Cancel = True
            MsgBox(StatusBarPlanBackupState.Text, MsgBoxStyle.Information)
        End If
    End Sub
    ''' <summary>
    ''' Order matters: texts are translated first, then the parameters are loaded, then the tree is
    ''' filled. Coloring comes last because it reads plan assignments from the loaded parameters.
    ''' Any exception is only logged, so the form still opens.
    ''' </summary>
    Private Sub frmEinstellungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim curNode As UltraTreeNode

        Try
            m_ZallenixTranslate.TranslateForm(Me)

            '----- Kontextmenüeintrege übersetzen
            '------------------------------------
            'Contextmenü OHNE Element
            ContextMenueEdit.Tools.Item("Root Element").SharedProps.Caption = m_ZallenixTranslate.TranslateText("Root_Element", "")
            ContextMenueEdit.Tools.Item("Knoten hinzufügen").SharedProps.Caption = m_ZallenixTranslate.TranslateText("Knoten_hinzufügen", "")
            ContextMenueEdit.Tools.Item("mPro hinzufügen").SharedProps.Caption = m_ZallenixTranslate.TranslateText("m_Pro_hinzufügen", "")
            'Contextmenü MIT Element
            ContextMenueEdit.Tools.Item("Löschen").SharedProps.Caption = m_ZallenixTranslate.TranslateText("Löschen", "")
            ContextMenueEdit.Tools.Item("Bearbeiten").SharedProps.Caption = m_ZallenixTranslate.TranslateText("Bearbeiten", "")

            LoadParameters()

            For Each curNode In TreeConfig.Nodes
                ShowControllerNode(curNode)
            Next

            RefreshBackupPlanColors()

        Catch ex As Exception
            log(ex.ToString, LogLevelEnum.LOGLEVEL_ERROR)
        End Try
    End Sub


    ''' <summary>
    ''' Does nothing when no logger is set, so callers need not check m_log.
    ''' </summary>
    Private Sub log(message As String, Loglevel As LogLevelEnum)
        If (Not IsNothing(m_log)) Then
            m_log.Log(message, Loglevel, "")
        End If
    End Sub
    ''' <summary>
    ''' The status text stays until the first tick of tmrStatusBar, whose handler clears both the
    ''' text and the color. Errors turn the bar orange-red, warnings yellow, and every other level
    ''' uses the default color.
    ''' </summary>
    Private Sub StatusBarMsg(ByVal msg As String, ByVal ErrLevel As ZallenixLib.LogLevelEnum)
        StatusBarEinstellungen.Text = msg
        tmrStatusBar.Enabled = True
        tmrStatusBar.Start()

        If ErrLevel = LogLevelEnum.LOGLEVEL_ERROR Then
            StatusBarEinstellungen.Appearance.BackColor = System.Drawing.Color.OrangeRed
        ElseIf ErrLevel = LogLevelEnum.LOGLEVEL_WARN Then
            StatusBarEinstellungen.Appearance.BackColor = System.Drawing.Color.Yellow
        Else
            StatusBarEinstellungen.Appearance.BackColor = System.Drawing.Color.Empty
        End If

    End Sub
    Private Sub tmrStatusBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatusBar.Tick
        tmrStatusBar.Enabled = False
        tmrStatusBar.Stop()
        StatusBarEinstellungen.Text = String.Empty
        StatusBarEinstellungen.Appearance.BackColor = System.Drawing.Color.Empty
    End Sub
    ''' <summary>
    ''' The new password is taken from the confirmation field, encoded with frmMain.PasswortCode,
    ''' and stored in My.Settings only in encoded form. If the field is empty, the stored password
    ''' stays unchanged and the user is told so.
    ''' </summary>
    Private Sub btnPwChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPwChange.Click
        Dim pass As New CptPassword
        Dim strNewPwCrypto As String
        Dim strNewPw As String
        Dim frmChangePassword As frmChangePassword

        frmChangePassword = New frmChangePassword(m_ZallenixTranslate)
        If frmChangePassword.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strNewPw = frmChangePassword.txtNewPwRe.Text

            If strNewPw <> String.Empty Then
                strNewPwCrypto = pass.EncodeString(strNewPw, frmMain.PasswortCode)
                My.Settings.UserPasswort = strNewPwCrypto

            Else
                MsgBox(m_ZallenixTranslate.TranslateText("PasswordMissingNoChange", ""))
            End If
        End If
    End Sub




    Private Sub btnSelectSwSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSwSource.Click
        Dim frmDlg As New FolderBrowserDialog

        frmDlg.SelectedPath = txtSoftwareSource.Text
        If frmDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSoftwareSource.Text = frmDlg.SelectedPath
        End If
    End Sub
    Private Sub btnSelectBackupPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectBackupPath.Click
        Dim frmDlg As New FolderBrowserDialog

        frmDlg.SelectedPath = txtBackupDest.Text
        If frmDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtBackupDest.Text = frmDlg.SelectedPath
        End If
    End Sub
    ''' <summary>
    ''' Shared handler for all four folder-name checkboxes. It builds a preview of the backup folder
    ''' name in a fixed order (name, host, date, time), joined by underscores. For example, host and
    ''' time checked gives "[ Host ]_[ HH-mm-ss ]" with the host label translated. If nothing is
    ''' checked, the controller name is forced back on, so at least one part always stays in the
    ''' name.
    ''' </summary>
    Private Sub cbControllerName_CheckedChanged(sender As Object, e As EventArgs) Handles cbTime.CheckedChanged, cbDate.CheckedChanged, cbIpAddress.CheckedChanged, cbControllerName.CheckedChanged
        Dim strExample As String = String.Empty

        If cbControllerName.Checked Then
            strExample = strExample & String.Format("[ {0} ]", m_ZallenixTranslate.TranslateText("Controllername", "cbAutoBackup_CheckedChanged"))
        End If
        If cbIpAddress.Checked Then
            If strExample.Length > 0 Then strExample = strExample & "_"
            strExample = strExample & String.Format("[ {0} ]", m_ZallenixTranslate.TranslateText("Host_Addresse", "cbAutoBackup_CheckedChanged"))
        End If
        If cbDate.Checked Then
            If strExample.Length > 0 Then strExample = strExample & "_"
            strExample = strExample & "[ YYYY-MM-DD ]"
        End If
        If cbTime.Checked Then
            If strExample.Length > 0 Then strExample = strExample & "_"
            strExample = strExample & "[ HH-mm-ss ]"
        End If
        If strExample = String.Empty Then
            ' Setting Checked here raises this handler again. The second pass sees one box checked
            ' and rebuilds the same text.
            cbControllerName.Checked = True
            strExample = strExample & String.Format("[ {0} ]", m_ZallenixTranslate.TranslateText("Controllername", "cbAutoBackup_CheckedChanged"))
        End If
        lblPathExample.Text = strExample
    End Sub

#End Region
#Region "Backup"
    ''' <summary>
    ''' Encodes the checkboxes as bit flags: name 1, host 2, date 4, time 8. For example, name plus
    ''' date gives 5. SetBackupFolderSettings decodes the same bits.
    ''' </summary>
    Private Function GetBackupFolderFormat() As Integer
        Dim iBackupFormat As Integer = 0

        If cbControllerName.Checked Then
            iBackupFormat = iBackupFormat + 1
        End If
        If cbIpAddress.Checked Then
            iBackupFormat = iBackupFormat + 2
        End If
        If cbDate.Checked Then
            iBackupFormat = iBackupFormat + 4
        End If
        If cbTime.Checked Then
            iBackupFormat = iBackupFormat + 8
        End If

        Return iBackupFormat
    End Function
    ''' <summary>
    ''' Each assignment raises CheckedChanged. That handler checks the controller name again
    ''' whenever all four boxes are clear at that moment, so the controller name is set last.
    ''' </summary>
    Private Sub SetBackupFolderSettings(iBackupFormat As Integer)
        ' And on an Integer gives a nonzero value, which counts as True, when the bit is set.
        If iBackupFormat And 2 Then
            cbIpAddress.Checked = True
        Else
            cbIpAddress.Checked = False
        End If
        If iBackupFormat And 4 Then
            cbDate.Checked = True
        Else
            cbDate.Checked = False
        End If
        If iBackupFormat And 8 Then
            cbTime.Checked = True
        Else
            cbTime.Checked = False
        End If
        If iBackupFormat And 1 Then
            cbControllerName.Checked = True
        Else
            cbControllerName.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Assigns every selected tree node, including the stations under folder nodes, to the plan of
    ''' the active tab.
    ''' </summary>
    Private Sub btnAddPlan_Click(sender As Object, e As EventArgs) Handles btnAddPlan.Click
        For Each Node As UltraTreeNode In TreeBackup.SelectedNodes
            ' GetActivePlanIdx returns -1 when no tab is active.
            AddController(Node, GetActivePlanIdx)
        Next
    End Sub
    ''' <summary>
    ''' Removes every selected station, and every station under a selected folder, from whatever
    ''' plan it is in.
    ''' </summary>
    Private Sub btnDeletePlan_Click(sender As Object, e As EventArgs) Handles btnDeletePlan.Click
        For Each Node As UltraTreeNode In TreeBackup.SelectedNodes
            DeleteController(Node)
        Next
    End Sub

    ''' <summary>
    ''' Runs before the tab switch. RefreshBackupPanel first saves the leaving plan's controls into
    ''' m_AutoBackupPara. Its ActiveIdx is then set to -1, so later RefreshBackupPanel or
    ''' GetActiveTestPlan calls no longer treat it as the plan shown.
    ''' </summary>
    Private Sub TabControlBackup_SelectedTabChanging(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles TabControlBackup.SelectedTabChanging
        Dim PlanIdx As Integer = GetSelectedPlanIdx()
        Dim ActivePlan As ucBackupPlan = GetBackupPlanControl(PlanIdx)

        Call RefreshBackupPanel()
        If Not (IsNothing(ActivePlan)) Then
            ActivePlan.ActiveIdx = -1
        End If
    End Sub
    ''' <summary>
    ''' Runs after the switch. Setting ActiveIdx to the tab index first is what lets
    ''' RefreshBackupPanel write this control's values back later. The fields are then filled from
    ''' the stored plan settings.
    ''' </summary>
    Private Sub TabControlBackup_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabControlBackup.SelectedTabChanged
        Dim PlanIdx As Integer = GetSelectedPlanIdx()
        Dim ActivePlan As ucBackupPlan = GetBackupPlanControl(PlanIdx)

        If Not (IsNothing(ActivePlan)) Then
            ActivePlan.ActiveIdx = PlanIdx
            Dim BackupParameter As stAutoBackupData() = m_AutoBackupPara.AutoBackupSettings

            If Not (IsNothing(BackupParameter)) Then
                ActivePlan.PlanName = BackupParameter(PlanIdx).PlanName
                ActivePlan.nudPeriode.Value = BackupParameter(PlanIdx).PlanInterval
                ActivePlan.txtBackupZielpfad.Text = BackupParameter(PlanIdx).DestinationPath
                ActivePlan.SetBackupFolderSettingsForService(BackupParameter(PlanIdx).Format)
                ' The stored start time is a time of day. Adding it to today's date gives a
                ' DateTime for the picker; for example, 06:30 becomes today 06:30.
                ' RefreshBackupPanel reverses this by subtracting the date again.
                ActivePlan.dtBackupStartValue.DateTime = Now.Date.Add(BackupParameter(PlanIdx).StartTime)

                RefreshTabCaption(BackupParameter)
            End If

            ' The test button stays disabled on every plan while a test backup runs.
            If (m_TestBackupActivated) Then
                ActivePlan.btnTest.Enabled = False
            Else
                ActivePlan.btnTest.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' A single frmAcceptCopy is built per call and shared by the whole recursive walk. This way a
    ''' "use for all" choice or a Cancel carries over to the later stations of the same node. The
    ''' "use for all" box is offered only when the node has more than one child.
    ''' </summary>
    Private Sub AddController(ByVal Node As UltraTreeNode, ByVal iPlanIdx As Integer)
        Try
            m_frmAcceptCopy = New frmAcceptCopy(m_log, m_ZallenixTranslate)
            m_frmAcceptCopy.cbUseForAllAssignment.Checked = False
            If Node.Nodes.Count > 1 Then
                m_frmAcceptCopy.cbUseForAllAssignment.Visible = True
            Else
                m_frmAcceptCopy.cbUseForAllAssignment.Visible = False
            End If

            AddControllerForPlan(Node, iPlanIdx)

            m_frmAcceptCopy = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            m_log.Log(ex.ToString, LogLevelEnum.LOGLEVEL_ERROR, "")
        End Try
    End Sub

    ''' <summary>
    ''' Station nodes have keys that start with "STATION;" and include a "Host:" part. Any other
    ''' node is a folder, and the method recurses into its children. A station with no plan is
    ''' assigned directly. A station already in a plan is moved only after the user answers Yes.
    ''' While the shared dialog reports Cancel, no further station in the walk is changed.
    ''' </summary>
    Private Sub AddControllerForPlan(ByVal Node As UltraTreeNode, ByVal iPlanIdx As Integer)
        Dim curNode As UltraTreeNode
        Dim strElem As String()
        Dim Host As String = String.Empty
        Dim BackupPlan As Integer
        Dim doDelete As Boolean = False

        If Node.Key.StartsWith("STATION;") Then
            strElem = Node.Key.Split(";")
            For Each KeyPart As String In strElem
                If KeyPart.StartsWith("Host:") Then
                    ' Strips the five-character "Host:" prefix. For example, "Host:PLC1" gives
                    ' "PLC1".
                    Host = KeyPart.Substring(5)
                End If
            Next
            BackupPlan = GetBackupPlanForController(Node.Text, Host)
            If BackupPlan = -1 And m_frmAcceptCopy.getDialogResult <> DialogResult.Cancel Then
                doDelete = True
            Else
                ' When "use for all" was checked in an earlier answer, the dialog is not shown
                ' again, and that earlier result decides.
                If Not m_frmAcceptCopy.cbUseForAllAssignment.Checked And m_frmAcceptCopy.getDialogResult <> DialogResult.Cancel Then
                    m_frmAcceptCopy.lblInfoText.Text = String.Format(m_ZallenixTranslate.TranslateText("ControllerZuweisungBereitsVorhanden", "frmAcceptCopy_m.lblInfoText"), Node.Text, GetPlanName(GetBackupPlanForController(Node.Text, Host)), GetPlanName(iPlanIdx))
                    m_frmAcceptCopy.ShowDialog()
                End If

                If m_frmAcceptCopy.getDialogResult = DialogResult.Yes Then
                    doDelete = True
                End If
            End If

            If doDelete Then
                ' The station is first removed from its current plan, then added to the target
                ' plan.
                DeleteController(Node)
                m_AutoBackupPara.AddController(iPlanIdx, Node.Text, Host)
            End If

            RefreshBackupPlanColorsForNode(Node)
        Else
            For Each curNode In Node.Nodes
                AddControllerForPlan(curNode, iPlanIdx)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Walks the tree like AddControllerForPlan. Each station is removed from the plan that
    ''' GetBackupPlanForController reports for it, and its node color is refreshed.
    ''' </summary>
    Private Sub DeleteController(ByVal Node As UltraTreeNode)
        Dim curNode As UltraTreeNode
        Dim strElem As String()
        Dim Host As String = String.Empty
        Dim iBackupPlan As Integer

        If Node.Key.StartsWith("STATION;") Then
            strElem = Node.Key.Split(";")
            For Each KeyPart As String In strElem
                If KeyPart.StartsWith("Host:") Then
                    Host = KeyPart.Substring(5)
                End If
            Next
            iBackupPlan = GetBackupPlanForController(Node.Text, Host)
            m_AutoBackupPara.DeleteController(iBackupPlan, Node.Text, Host)
            RefreshBackupPlanColorsForNode(Node)
        Else
            For Each curNode In Node.Nodes
                DeleteController(curNode)
            Next
        End If
    End Sub


    Private Function GetActivePlanIdx()
        Dim iPlanIdx As Integer = -1

        If Not (IsNothing(TabControlBackup.ActiveTab)) Then
            iPlanIdx = TabControlBackup.ActiveTab.Index
        End If
        Return iPlanIdx
    End Function
    ''' <summary>
    ''' Uses SelectedTab, which during tab-change events is the tab being left or entered.
    ''' GetActivePlanIdx uses ActiveTab instead.
    ''' </summary>
    Private Function GetSelectedPlanIdx() As Integer
        Dim iPlanIdx As Integer = -1

        If Not (IsNothing(TabControlBackup.SelectedTab)) Then
            iPlanIdx = TabControlBackup.SelectedTab.Index
        End If
        Return iPlanIdx
    End Function
    ''' <summary>
    ''' Uses the tab caption as the plan name, so an index outside the tab collection throws.
    ''' </summary>
    Private Function GetPlanName(ByRef iPlanIdx As Integer) As String
        Return TabControlBackup.Tabs(iPlanIdx).Text
    End Function
    ''' <summary>
    ''' Copies each non-empty plan name onto the tab with the same index. Tabs without a stored name
    ''' keep their caption, and names beyond the number of tabs are skipped.
    ''' </summary>
    Private Sub RefreshTabCaption(ByVal strAutoBackupData() As AutoBackupClass.Strukturen.stAutoBackupData)
        If Not (IsNothing(strAutoBackupData)) Then
            For idx As Integer = 0 To strAutoBackupData.Count - 1
                If (idx >= 0 And idx < TabControlBackup.Tabs.Count) Then
                    If Not (IsNothing(strAutoBackupData(idx).PlanName)) Then
                        If (strAutoBackupData(idx).PlanName.Length > 0) Then
                            TabControlBackup.Tabs(idx).Text = strAutoBackupData(idx).PlanName
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Renames only the selected tab. The name reaches m_AutoBackupPara through the plan control on
    ''' the next RefreshBackupPanel.
    ''' </summary>
    Private Sub UcBackupPlan_NewPlanNameInserted(ByVal NewPlanName As String) Handles UcBackupPlan1.NewPlanNameInserted, UcBackupPlan2.NewPlanNameInserted, UcBackupPlan3.NewPlanNameInserted, UcBackupPlan4.NewPlanNameInserted
        TabControlBackup.SelectedTab.Text = NewPlanName
    End Sub
    ''' <summary>
    ''' A test needs exactly one available AutoBackup license and a running backup service. Plans
    ''' are numbered from 1 in shared memory, so index 0 is written as 1. UpdateActiveBackupInfo
    ''' decides whether the test really starts by setting m_TestBackupActivated. Only then are the
    ''' buttons locked and the timeout timer started.
    ''' </summary>
    Private Sub UcBackupPlanAll_TestBackupPlan(sender As ucBackupPlan, TestPlanIdx As Integer) Handles UcBackupPlan1.TestBackupPlan, UcBackupPlan2.TestBackupPlan, UcBackupPlan3.TestBackupPlan, UcBackupPlan4.TestBackupPlan
        If (m_LicenseManager.GetNumberOfAvailableLicenses("mProRemote-AutoBackup") = 1) Then
            If (m_BackupServiceState = ServiceControllerStatus.Running) Then
                m_SharedMemory.BackupPlanNoActive = TestPlanIdx + 1
                UpdateActiveBackupInfo()

                If Not IsNothing(m_SharedMemory) And m_TestBackupActivated Then
                    m_TestBackupPlan.btnTest.Enabled = False
                    btnOK.Enabled = False
                    btnCancel.Enabled = False
                    tmrTimeout.Enabled = True
                    ' A negative TestPlanNo is left as it is; only a non-negative value is
                    ' replaced by the plan number.
                    If Not (m_SharedMemory.TestPlanNo < 0) Then
                        m_SharedMemory.TestPlanNo = TestPlanIdx + 1
                    End If
                End If
            Else
                StatusBarPlanBackupState.Text = String.Format(m_ZallenixTranslate.TranslateText("ParameterBackupServiceNotRunning", ""))
            End If
        Else
            ' Without a license, the sender's test button is enabled again.
            sender.btnTest.Enabled = True
            StatusBarPlanBackupState.Text = String.Format(m_ZallenixTranslate.TranslateText("ParameterBackupLicenseNotInstalled", ""))
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the plan holding a controller that matches either the host or the name,
    ''' or -1 if none does. Every plan is scanned, so with several matches the highest index wins.
    ''' </summary>
    Private Function GetBackupPlanForController(ByVal name As String, ByVal ip As String) As Integer
        Dim listBackupSettings As stAutoBackupData()
        Dim BackupSettingsIdx As Integer = -1
        Dim iBackupSetting As Integer
        Dim iController As Integer

        listBackupSettings = m_AutoBackupPara.AutoBackupSettings
        If Not (IsNothing(listBackupSettings)) Then
            For iBackupSetting = 0 To listBackupSettings.Count - 1
                If Not (IsNothing(listBackupSettings(iBackupSetting).Controllers)) Then
                    For iController = 0 To listBackupSettings(iBackupSetting).Controllers.Count - 1
                        If listBackupSettings(iBackupSetting).Controllers(iController).IpAddress = ip Or
                            listBackupSettings(iBackupSetting).Controllers(iController).Name = name Then
                            BackupSettingsIdx = iBackupSetting
                        End If
                    Next
                End If
            Next
        End If
        Return BackupSettingsIdx
    End Function

    ''' <summary>
    ''' Colors every station in the tree by its plan. It is called once at load; after that, single
    ''' nodes are refreshed as they are assigned or removed.
    ''' </summary>
    Private Sub RefreshBackupPlanColors()
        For Each Node As UltraTreeNode In TreeBackup.Nodes
            RefreshBackupPlanColorsForNode(Node)
        Next
    End Sub
    ''' <summary>
    ''' An assigned station gets the back color of its plan's tab, and an unassigned one gets
    ''' Transparent. The active appearance reuses that color with a sea-green mirrored gradient. The
    ''' selected appearance is fixed and derived from LightBlue. Folder nodes only pass the call
    ''' down to their children.
    ''' </summary>
    Private Sub RefreshBackupPlanColorsForNode(ByVal Node As UltraTreeNode)
        Dim curNode As UltraTreeNode
        Dim strElem As String()
        Dim Host As String = String.Empty
        Dim iBackupPlan As Integer
        Dim appNormal As Appearance
        Dim appSelect As Appearance
        Dim appActive As Appearance

        If Node.Key.StartsWith("STATION;") Then
            strElem = Node.Key.Split(";")
            For Each KeyPart As String In strElem
                If KeyPart.StartsWith("Host:") Then
                    Host = KeyPart.Substring(5)
                End If
            Next
            iBackupPlan = GetBackupPlanForController(Node.Text, Host)
            If iBackupPlan >= 0 Then
                'Forcolor durchreichen
                appNormal = Node.Override.NodeAppearance
                appNormal.BackColor = TabControlBackup.Tabs(iBackupPlan).Appearance.BackColor
            Else
                appNormal = Node.Override.NodeAppearance
                appNormal.BackColor = Color.Transparent
            End If

            'Active Color - Aktion wenn mouseover
            appActive = Node.Override.ActiveNodeAppearance
            appActive.BackColor = appNormal.BackColor
            appActive.BackColor2 = Color.LightSeaGreen
            appActive.BackGradientStyle = GradientStyle.HorizontalWithMirror
            ' change_Color rebuilds the color with full opacity, so a Transparent base becomes
            ' opaque.
            appActive.BackColorDisabled = change_Color(appActive.BackColor, -10)

            'Select Color
            appSelect = Node.Override.SelectedNodeAppearance
            appSelect.BackColor = change_Color(Color.LightBlue, -10)
            appSelect.BackColorDisabled = change_Color(Color.LightBlue, -15)
            appSelect.BackColorDisabled2 = change_Color(Color.LightBlue, -25)

        Else
            For Each curNode In Node.Nodes
                RefreshBackupPlanColorsForNode(curNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The tooltip is built and shown on each hover, so it always uses the current translation.
    ''' </summary>
    Private Sub btnDeletePlan_MouseHover(sender As Object, e As EventArgs) Handles btnDeletePlan.MouseHover
        Dim ToolTipInfo As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo

        ToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(m_ZallenixTranslate.TranslateText("ToolTipTextBackupPlanLoeschen", ""),
                                                                        Infragistics.Win.ToolTipImage.Info,
                                                                        "Info",
                                                                        Infragistics.Win.DefaultableBoolean.Default)
        UltraToolTipManager1.SetUltraToolTip(btnDeletePlan, ToolTipInfo)
        UltraToolTipManager1.ShowToolTip(btnDeletePlan)

    End Sub
    Private Sub btnAddPlan_MouseHover(sender As Object, e As EventArgs) Handles btnAddPlan.MouseHover
        Dim ToolTipInfo As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo

        ToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(m_ZallenixTranslate.TranslateText("ToolTipTextBackupPlanZuweisen", ""),
                                                                        Infragistics.Win.ToolTipImage.Info,
                                                                        "Info",
                                                                        Infragistics.Win.DefaultableBoolean.Default)
        UltraToolTipManager1.SetUltraToolTip(btnAddPlan, ToolTipInfo)
        UltraToolTipManager1.ShowToolTip(btnAddPlan)
    End Sub

    ''' <summary>
    ''' Scales each RGB channel by (100 - percent) percent and clamps it to 0..255. A negative
    ''' percent therefore brightens the color. For example, LightBlue (173, 216, 230) with -10 is
    ''' scaled by 1.1 and gives (190, 238, 253). The Double results are rounded to Integer when
    ''' passed to CheckMinMaxValue. Alpha is not kept.
    ''' </summary>
    Private Function change_Color(Col As Color, percent As Integer) As Color

        Dim percent_Dif As Integer
        percent_Dif = 100 - percent

        Dim Red As Integer = Col.R
        Dim Green As Integer = Col.G
        Dim Blue As Integer = Col.B

        Red = CheckMinMaxValue((Red / 100 * percent_Dif), 0, 255)
        Green = CheckMinMaxValue((Green / 100 * percent_Dif), 0, 255)
        Blue = CheckMinMaxValue((Blue / 100 * percent_Dif), 0, 255)

        Return Color.FromArgb(Red, Green, Blue)
    End Function
    ''' <summary>
    ''' Clamps Value into MinValue..MaxValue; the bounds are expected with MinValue not above
    ''' MaxValue.
    ''' </summary>
    Private Function CheckMinMaxValue(ByVal Value As Integer, ByVal MinValue As Integer, MaxValue As Integer) As Integer
        If Value > MaxValue Then
            Value = MaxValue
        End If
        If Value < MinValue Then
            Value = MinValue
        End If

        Return Value
    End Function

    ''' <summary>
    ''' Writes the shown plan control's values into m_AutoBackupPara. This happens only when the
    ''' control's ActiveIdx equals the selected tab, which the tab-changed handler sets up. A
    ''' control left with ActiveIdx -1 is never written back.
    ''' </summary>
    Private Sub RefreshBackupPanel()
        Dim iPlanIdx As Integer = GetSelectedPlanIdx()
        Dim AktivePlan As ucBackupPlan = GetBackupPlanControl(iPlanIdx)

        If Not (IsNothing(AktivePlan)) Then
            AktivePlan.dtBackupStartValue.CausesValidation = True

            If AktivePlan.ActiveIdx = iPlanIdx Then
                m_AutoBackupPara.SetPlanIdx(iPlanIdx) = iPlanIdx
                m_AutoBackupPara.SetPlanName(iPlanIdx) = AktivePlan.PlanName
                m_AutoBackupPara.SetPlanPeriode(iPlanIdx) = AktivePlan.nudPeriode.Value
                m_AutoBackupPara.SetPlanDestPath(iPlanIdx) = AktivePlan.txtBackupZielpfad.Text
                m_AutoBackupPara.SetPlanDestPathInfo(iPlanIdx) = AktivePlan.GetBackupFolderFormatForService
                ' Only the time of day is stored: the picker's date part is subtracted, leaving a
                ' TimeSpan.
                m_AutoBackupPara.SetStartTime(iPlanIdx, AktivePlan.dtBackupStartValue.DateTime.Subtract(AktivePlan.dtBackupStartValue.DateTime.Date))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the translated status text for a backup state, not a key. Deaktiviert falls into an
    ''' empty case and returns an empty string. Unknown values get the same text as Unbekannt.
    ''' </summary>
    Private Function GetErrorMessageKey(ByVal enErrorCode As enParameterBackupState) As String
        Dim ErrorKey As String = String.Empty

        Select Case enErrorCode
            Case enParameterBackupState.Deaktiviert
            Case enParameterBackupState.Unbekannt
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupUnknown", "Wurde noch nicht ausgeführt")
            Case enParameterBackupState.Ok
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupOk", "")
            Case enParameterBackupState.Nok
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNok", "")
            Case enParameterBackupState.NokFolderFormatError
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNokFolderFormatError", "")
            Case enParameterBackupState.NokTcpError
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNokTcpError", "")
            Case enParameterBackupState.NokHdError
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNokHdError", "")
            Case enParameterBackupState.NokUserAbort
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNokUserAbort", "")
            Case enParameterBackupState.NokException
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupNokException", "")
            Case Else
                ErrorKey = m_ZallenixTranslate.TranslateText("ResultParameterBackupUnknown", "")
        End Select

        Return ErrorKey
    End Function

    ''' <summary>
    ''' The event may arrive on a non-UI thread. In that case the call is marshaled with Invoke so
    ''' that the controls are updated on the form's thread.
    ''' </summary>
    Private Sub OnSharedMemoryChanged(ByRef SharedMemory As SharedMemoryClass) Handles m_SharedMemory.OnSharedMemoryChanged
        If Me.InvokeRequired Then
            Dim d As New dlgSharedMemoryClassOnSharedMemoryChanged(AddressOf OnSharedMemoryChanged)
            Me.Invoke(d, New Object() {SharedMemory})
        Else
            Call UpdateActiveBackupInfo()
            Call RefreshBackupPanel()
        End If
    End Sub
    ''' <summary>
    ''' BackupPlanNoActive is numbered from 1, so 0 means no plan and is skipped. A plan counts as
    ''' active only if it has a controller list. The test starts only when the plan is shown, its
    ''' control's DestPath exists and the service runs. Its destination path is then copied into the
    ''' settings and saved before m_TestBackupActivated is set.
    ''' </summary>
    Private Sub UpdateActiveBackupInfo()
        Dim listAutoBackupParameter As stAutoBackupData()
        Dim iActiveBackupPlan As Integer = m_SharedMemory.BackupPlanNoActive - 1

        Try
            listAutoBackupParameter = m_AutoBackupPara.AutoBackupSettings
            If Not (iActiveBackupPlan < 0) Then
                If (iActiveBackupPlan < listAutoBackupParameter.Length AndAlso
                    Not (IsNothing(listAutoBackupParameter(iActiveBackupPlan).Controllers))) Then
                    'Plan ist aktiv, wenn es Controller für den Service gibt
                    m_TestBackupPlan = GetActiveTestPlan(iActiveBackupPlan)
                    If (m_TestBackupPlan IsNot Nothing) Then
                        If (Directory.Exists(m_TestBackupPlan.DestPath)) Then
                            If (m_BackupServiceState = ServiceProcess.ServiceControllerStatus.Running) Then
                                StatusBarPlanBackupState.Text = String.Format(m_ZallenixTranslate.TranslateText("ParameterBackupForPlanActive", Convert.ToString(iActiveBackupPlan)), listAutoBackupParameter(iActiveBackupPlan).PlanName)
                                listAutoBackupParameter(iActiveBackupPlan).DestinationPath = m_TestBackupPlan.DestPath
                                Call SaveParameters()
                                m_TestBackupActivated = True
                            End If
                        Else
                            StatusBarPlanBackupState.Text = m_ZallenixTranslate.TranslateText("BadPathForTestBackup", "")
                        End If
                    End If
                Else
                    ' A status that already starts with "Parameter Backup" is not overwritten by
                    ' the no-controller message.
                    If Not (StatusBarPlanBackupState.Text.StartsWith("Parameter Backup")) Then
                        StatusBarPlanBackupState.Text = m_ZallenixTranslate.TranslateText("NoControllerForTestBackup", "")
                    End If
                End If

            End If
        Catch ex As Exception
            m_log.Log(ex, LogLevelEnum.LOGLEVEL_WARN, "")
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Polls until shared memory reports both the test plan number and the active plan number as 0.
    ''' Only then is the timer stopped, the result shown and the test plan reference released.
    ''' </summary>
    Private Sub tmrTimeout_Tick(sender As Object, e As EventArgs) Handles tmrTimeout.Tick
        If (m_SharedMemory.TestPlanNo = 0 And m_SharedMemory.BackupPlanNoActive = 0) Then
            tmrTimeout.Enabled = False
            tmrTimeout.Stop()
            Call UpdateTestBackupStatus()
            m_TestBackupPlan = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Finds the plan control whose ActiveIdx equals idx. After a tab switch only the shown control
    ''' holds its own index and the one left holds -1, so a plan that is not shown usually gives
    ''' Nothing.
    ''' </summary>
    Private Function GetActiveTestPlan(ByVal idx As Object) As ucBackupPlan
        Dim ActivePlan As ucBackupPlan = Nothing

        If UcBackupPlan1.ActiveIdx = idx Then
            ActivePlan = UcBackupPlan1
        ElseIf UcBackupPlan2.ActiveIdx = idx Then
            ActivePlan = UcBackupPlan2
        ElseIf UcBackupPlan3.ActiveIdx = idx Then
            ActivePlan = UcBackupPlan3
        ElseIf UcBackupPlan4.ActiveIdx = idx Then
            ActivePlan = UcBackupPlan4
        End If

        Return ActivePlan
    End Function
    ''' <summary>
    ''' Maps tab index 0..3 to the four plan controls. Any other index, including -1 when no tab is
    ''' selected, gives Nothing.
    ''' </summary>
    Private Function GetBackupPlanControl(ByVal PlanIdx As Integer) As ucBackupPlan
        Dim ctlBackupPlan As ucBackupPlan

        Select Case PlanIdx
            Case 0
                ctlBackupPlan = UcBackupPlan1
            Case 1
                ctlBackupPlan = UcBackupPlan2
            Case 2
                ctlBackupPlan = UcBackupPlan3
            Case 3
                ctlBackupPlan = UcBackupPlan4
            Case Else
                ctlBackupPlan = Nothing
        End Select

        Return ctlBackupPlan
    End Function
#End Region


End Class
