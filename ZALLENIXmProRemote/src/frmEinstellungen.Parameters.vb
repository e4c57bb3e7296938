Imports System.IO
Imports ZALLENIX.ZallenixLib

Partial Public Class frmEinstellungen
    Inherits System.Windows.Forms.Form

#Region "Subroutines / Functions"


#End Region

#Region "Event Procedures"

    Private Sub btnInfoImport_Click(sender As Object, e As EventArgs) Handles btnInfoImport.Click
        Try
            Dim sAppFilePath As String = String.Empty

            ' The chosen path depends on the stored culture. An unlisted culture throws, and the
            ' Catch below shows the message.
            If My.Settings.CultureInfo = "de-DE" Then
                sAppFilePath = Allgemein.AppPath & "\Documentation\TorqueNet\TorqueNetDataExport_en.pdf"
            ElseIf My.Settings.CultureInfo = "en-US" Then
                sAppFilePath = Allgemein.AppPath & "\Documentation\TorqueNet\TorqueNetDataExport_en.pdf"
            ElseIf My.Settings.CultureInfo = "fr-FR" Then
                sAppFilePath = Allgemein.AppPath & "\Documentation\TorqueNet\TorqueNetDataExport_en.pdf"
            Else
                Throw New NotImplementedException("Language " & My.Settings.CultureInfo & " not yet implemented!")
            End If


            If System.IO.File.Exists(sAppFilePath) Then
                ' The file opens in whatever application Windows associates with its type.
                System.Diagnostics.Process.Start(sAppFilePath)
            Else
                MsgBox(sAppFilePath & " does not exist!", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub btnInfoImport_MouseHover(sender As Object, e As EventArgs) Handles btnInfoImport.MouseHover
        ' The tooltip is rebuilt on every hover, so it always shows the text for the current
        ' language.
        UltraToolTipManager1.SetUltraToolTip(btnInfoImport, New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(m_ZallenixTranslate.TranslateText("InfoImportToolTip", ""), Infragistics.Win.ToolTipImage.Info, "Info", Infragistics.Win.DefaultableBoolean.[Default]))
        UltraToolTipManager1.ShowToolTip(btnInfoImport)
    End Sub

#End Region

#Region "Methods"

    Private Sub ShowControllerNode(ByRef AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Dim sNodeKey As String = AktNode.Key

        ' The recursion stops at a station node and does not descend into its children.
        If sNodeKey.StartsWith("STATION;") Then
            Call WriteParaOnNode(AktNode)
            Exit Sub
        End If

        For Each ChildNode As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
            ShowControllerNode(ChildNode)
        Next

    End Sub

    Private Sub WriteParaOnNode(ByRef AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Dim asKeyParts() As String
        Dim sNodeKey As String
        Dim sIpAdresse As String = String.Empty

        sNodeKey = AktNode.Key

        If sNodeKey.StartsWith("STATION;") Then

            ' Clearing first keeps repeated calls from stacking a second Host node under the same
            ' station.
            AktNode.Nodes.Clear()

            asKeyParts = sNodeKey.Split(";")

            ' sNodeKey is reused as the loop variable; the parameter node key takes the full
            ' station key, which is unique in the tree.
            For Each sNodeKey In asKeyParts
                If sNodeKey.StartsWith("Host:") Then
                    sIpAdresse = sNodeKey.Substring(5)
                End If
            Next sNodeKey

            If sIpAdresse <> String.Empty Then
                Dim ParaNodeIP As Infragistics.Win.UltraWinTree.UltraTreeNode = AktNode.Nodes.Add("PARAMETER:" & AktNode.Key, "Host: " & sIpAdresse)
                ParaNodeIP.Override.NodeAppearance.FontData.SizeInPoints = 8

                ParaNodeIP.ExpandAll()
                ParaNodeIP.Expanded = True
            End If
        End If
    End Sub

    Private Sub DeleteControllerNode(ByRef AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Dim sNodeKey As String

        sNodeKey = AktNode.Key

        If sNodeKey.StartsWith("STATION;") Then
            For Each OldNode As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
                OldNode.Remove()
            Next
            Exit Sub
        End If

        For Each ChildNode As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
            DeleteControllerNode(ChildNode)
        Next

    End Sub

    Private Sub CheckBackupControllerNotInNode(ByRef AktNode As Infragistics.Win.UltraWinTree.UltraTreeNode, iIndexPlan As Integer, iIndexStation As Integer, ByRef Found As Boolean)
        Dim sNodeKey As String

        sNodeKey = AktNode.Key

        If sNodeKey.StartsWith("STATION;") Then
            ' The address comes from the station key, so a station matches with or without its
            ' parameter node, e.g. one just added by the import.
            Dim sNodeIp = Mid(AktNode.Key, 14).Split(";"c)(0)
            If m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers(iIndexStation).IpAddress = sNodeIp Then
                Found = True
            End If
            Exit Sub
        End If

        For Each ChildNode As Infragistics.Win.UltraWinTree.UltraTreeNode In AktNode.Nodes
            CheckBackupControllerNotInNode(ChildNode, iIndexPlan, iIndexStation, Found)
        Next

    End Sub

    Private Sub UpdateBackupWithNode()
        ' Four backup plans, indices 0 to 3, are checked. A plan whose Controllers array is
        ' Nothing is skipped.
        For iIdx As Integer = 0 To 3
            If Not IsNothing(m_AutoBackupPara.AutoBackupSettings(iIdx).Controllers) Then
                For iCon As Integer = m_AutoBackupPara.AutoBackupSettings(iIdx).Controllers.Length - 1 To 0 Step -1
                    Dim bFound As Boolean = False
                    For Each StationNode As Infragistics.Win.UltraWinTree.UltraTreeNode In TreeConfig.Nodes
                        CheckBackupControllerNotInNode(StationNode, iIdx, iCon, bFound)
                    Next
                    If Not bFound Then
                        m_AutoBackupPara.DeleteController(iIdx, m_AutoBackupPara.AutoBackupSettings(iIdx).Controllers(iCon).Name, m_AutoBackupPara.AutoBackupSettings(iIdx).Controllers(iCon).IpAddress)
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click

        Try

            'Controllernodes aktualisieren
            UpdateBackupWithNode()

            For Each StationNode As Infragistics.Win.UltraWinTree.UltraTreeNode In TreeConfig.Nodes
                ' Only the children of station nodes are removed. Station nodes themselves and the
                ' folders above them stay in the tree.
                DeleteControllerNode(StationNode)

            Next

            'Parameter sichern + speichern
            SaveParameters()

            m_log.Log("Saved parameters", LogLevelEnum.Debug, "")

        Catch ex As Exception

            MsgBox(ex.ToString(), MsgBoxStyle.Critical)

        End Try


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub chkOpcUserKennung_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOpcUserKennung.CheckedChanged

        ' The rights tab and path box follow the checkbox. Unchecking only hides them and keeps
        ' the loaded table.
        TabControlEinstellungen.Tabs("Benutzerrecht").Visible = chkOpcUserKennung.Checked
        txtBenutzerRechtePfad.Enabled = chkOpcUserKennung.Checked
        If chkOpcUserKennung.Checked Then
            Call SetBenutzerrechtColumns()
            Call LoadOPCUserKennung()
        End If
    End Sub

    Private Sub SaveParameters()

        Try

            'Parameter sichern
            My.Settings.LbLogLevel = ceLogLevel.SelectedItem.DataValue


            My.Settings.LbHexDumps = chkHexDumps.Checked
            My.Settings.SyslogServer = txtSyslogServer.Text
            My.Settings.OpcOn = chkOpcUserKennung.Checked
            My.Settings.OpcServer = txtOpcServer.Text
            My.Settings.OpcUserLevelKey = txtOpcUserKey.Text
            My.Settings.OpcUserNameKey = txtOpcUserName.Text

            'Autobackup 
            My.Settings.CloseClientOnStop = cbAutoClose.Checked
            My.Settings.AutoLoadConfig = cbAutoLoad.Checked
            My.Settings.DeleteXiBaseCache = cbDeleteXiBaseCache.Checked
            My.Settings.SystrayLaunch = cbSystrayLaunch.Checked
            My.Settings.SwUpdate = cbAllowSWUpdate.Checked
            My.Settings.ExcelExport = cbAllowExcelExport.Checked
            My.Settings.AutoBackup = cbAllowParameterBackup.Checked

            ' Only values from 0 to 1440 inclusive are stored; otherwise the previous setting is
            ' kept. Non-numeric text throws here, and the outer Catch then skips every later step,
            ' including the path and backup saves. A fractional value is rounded by the Integer
            ' conversion.
            If CType(txtSoftwareRefreshTime.Text, Double) >= 0 And CType(txtSoftwareRefreshTime.Text, Double) <= 1440 Then
                My.Settings.SwInfoRefreshTime = CType(txtSoftwareRefreshTime.Text, Integer)
            End If

            'Language
            If IsNothing(ceLanguage.SelectedItem) Then
                ' With no language selected, de-DE is stored.
                My.Settings.CultureInfo = "de-DE"
            Else
                My.Settings.CultureInfo = ceLanguage.SelectedItem.DataValue
            End If


            ' A folder is turned into a file path, so "C:\Data" becomes "C:\Data\mProTree.xml".
            ' The box is updated as well, which stops a later save from appending the name again.
            ' ".xml" is matched in any case.
            If txtStationPfad.Text.Length > 0 Then
                If Not txtStationPfad.Text.ToLower.EndsWith(".xml") Then
                    If Not txtStationPfad.Text.ToLower.EndsWith("\") Then
                        txtStationPfad.Text &= "\"
                    End If
                    txtStationPfad.Text &= "mProTree.xml"
                End If
            End If
            If txtBenutzerRechtePfad.Text.Length > 0 Then
                If Not txtBenutzerRechtePfad.Text.ToLower.EndsWith(".xml") Then
                    If Not txtBenutzerRechtePfad.Text.ToLower.EndsWith("\") Then
                        txtBenutzerRechtePfad.Text &= "\"
                    End If
                    txtBenutzerRechtePfad.Text &= "Benutzerrechte.xml"
                End If
            End If
            My.Settings.UserPath = txtBenutzerRechtePfad.Text
            My.Settings.StationenPath = txtStationPfad.Text

            ' The per-user copy is always written, even when no station path is set or the tree is
            ' empty.
            TreeConfig.SaveAsXml(Allgemein.AppDataPathCurrentUser() & "\mProTree.xml")
            ' The network copy has its own Try, so a failed write only reports and the rest of the
            ' settings are still saved.
            Try
                If txtStationPfad.Text <> String.Empty Then
                    If TreeConfig.Nodes.Count > 0 Then
                        Dim ModellInfo As New FileInfo(txtStationPfad.Text)
                        Dim bSaveFile As Boolean = True
                        If ModellInfo.Exists Then
                            If MsgBox(String.Format(m_ZallenixTranslate.TranslateText("FileExistsOverwrite", ""), txtStationPfad.Text), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then bSaveFile = False
                        End If
                        If bSaveFile Then
                            TreeConfig.SaveAsXml(txtStationPfad.Text)
                        End If
                    End If
                End If

            Catch ex As Exception

                MsgBox(String.Format(m_ZallenixTranslate.TranslateText("StationParaNwSaveError", ""), vbCrLf, ex.ToString), MsgBoxStyle.Critical)
                Me.StatusBarMsg(ex.Message, LogLevelEnum.Err)

            End Try

            ' The per-user rights file is written even when OPC user identification is off. The
            ' network copy below is written only when it is on.
            DsBenutzerRecht.WriteXml(Allgemein.AppDataPathCurrentUser() & "\Benutzerrechte.xml")

            Try
                If txtBenutzerRechtePfad.Text <> String.Empty And chkOpcUserKennung.Checked Then
                    Dim ModellInfo As New FileInfo(txtBenutzerRechtePfad.Text)
                    Dim bSaveFile As Boolean = True
                    If ModellInfo.Exists Then
                        If MsgBox(String.Format(m_ZallenixTranslate.TranslateText("FileExistsOverwrite", ""), txtBenutzerRechtePfad.Text), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then bSaveFile = False
                    End If
                    If bSaveFile Then
                        DsBenutzerRecht.WriteXml(txtBenutzerRechtePfad.Text)
                    End If
                End If

            Catch ex As Exception

                MsgBox(String.Format(m_ZallenixTranslate.TranslateText("UserPrivNWSaveError", ""), vbCrLf, ex.Message), MsgBoxStyle.Exclamation)
                Me.StatusBarMsg(ex.Message, LogLevelEnum.Err)

            End Try

            My.Settings.DefaultInstallPath = txtSoftwareSource.Text

            My.Settings.DefaultParameterBackupPath = txtBackupDest.Text

            My.Settings.ParameterBackupFolderFormat = GetBackupFolderFormat()


            RefreshBackupPanel()
 
            m_AutoBackupPara.WriteParameterXmlFile()

            m_log.Log("Wrote AutoBackupParameters.xml", LogLevelEnum.Debug, "")

        Catch ex As Exception

            StatusBarMsg(ex.Message, LogLevelEnum.Err)
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
            log(ex.ToString, LogLevelEnum.Warn)

        End Try

    End Sub

    Private Sub LoadParameters()

        Try

            'Parameter laden
            ceLogLevel.Items.Add(LogLevelEnum.Err, m_ZallenixTranslate.TranslateText("Errors", ""))
            ceLogLevel.Items.Add(LogLevelEnum.Warn, m_ZallenixTranslate.TranslateText("Warnings", ""))
            ceLogLevel.Items.Add(LogLevelEnum.Info, m_ZallenixTranslate.TranslateText("Information", ""))
            ceLogLevel.Items.Add(LogLevelEnum.Debug, m_ZallenixTranslate.TranslateText("Debug", ""))

            Dim LogLevelItem As Infragistics.Win.ValueListItem = Nothing
            For Each LogLevelItem In ceLogLevel.Items
                If LogLevelItem.DataValue = My.Settings.LbLogLevel Then Exit For
            Next LogLevelItem
            If Not IsNothing(LogLevelItem) Then
                ceLogLevel.SelectedItem = LogLevelItem
            End If
            txtMaxFiles.Text = My.Settings.LbMaxDateien
            txtMaxSize.Text = My.Settings.LbMaxGröße
            chkHexDumps.Checked = My.Settings.LbHexDumps
            txtSyslogServer.Text = My.Settings.SyslogServer

            'OPC Benutzerebene
            chkOpcUserKennung.Checked = My.Settings.OpcOn
            txtOpcServer.Text = My.Settings.OpcServer
            txtOpcUserKey.Text = My.Settings.OpcUserLevelKey
            txtOpcUserName.Text = My.Settings.OpcUserNameKey

            'Autobackup
            cbAutoClose.Checked = My.Settings.CloseClientOnStop
            cbAutoLoad.Checked = My.Settings.AutoLoadConfig
            cbDeleteXiBaseCache.Checked = My.Settings.DeleteXiBaseCache
            cbSystrayLaunch.Checked = My.Settings.SystrayLaunch
            cbAllowSWUpdate.Checked = My.Settings.SwUpdate
            cbAllowParameterBackup.Checked = My.Settings.AutoBackup
            cbAllowExcelExport.Checked = My.Settings.ExcelExport
            txtSoftwareRefreshTime.Text = My.Settings.SwInfoRefreshTime

            'Language
            ceLanguage.Items.Clear()
            ' A language is offered only when the translator accepts it for the running
            ' application version.
            If m_ZallenixTranslate.CheckLanguage("de-DE", My.Application.Info.Version.ToString) Then
                ceLanguage.Items.Add("de-DE", "Deutsch")
            End If
            If m_ZallenixTranslate.CheckLanguage("en-US", My.Application.Info.Version.ToString) Then
                ceLanguage.Items.Add("en-US", "English")
            End If
            If m_ZallenixTranslate.CheckLanguage("fr-FR", My.Application.Info.Version.ToString) Then
                ceLanguage.Items.Add("fr-FR", "Français")
            End If

            ' The variable from the log level search is reused to find the stored culture among
            ' the offered languages.
            For Each LogLevelItem In ceLanguage.Items
                If LogLevelItem.DataValue = My.Settings.CultureInfo Then Exit For
            Next LogLevelItem
            If Not IsNothing(LogLevelItem) Then
                ceLanguage.SelectedItem = LogLevelItem
            End If

            'Stationen laden
            LoadStationTree()

            Dim ModellInfo As New FileInfo(Allgemein.AppDataPathAllUsers & "\Autobackup.xml")
            If chkOpcUserKennung.Checked Then

                Call LoadOPCUserKennung()

                Call SetBenutzerrechtColumns()
                TabControlEinstellungen.Tabs("Benutzerrecht").Visible = chkOpcUserKennung.Checked

            End If
            txtBenutzerRechtePfad.Enabled = chkOpcUserKennung.Checked
            ' A folder setting is expanded into the box; a setting that already contains
            ' ".xml" is shown as it is.
            If Not My.Settings.UserPath.Contains(".xml") Then
                txtBenutzerRechtePfad.Text = My.Settings.UserPath & "\Benutzerrechte.xml"
            Else
                txtBenutzerRechtePfad.Text = My.Settings.UserPath
            End If
            txtStationPfad.Text = My.Settings.StationenPath

            txtSoftwareSource.Text = My.Settings.DefaultInstallPath

            txtBackupDest.Text = My.Settings.DefaultParameterBackupPath
            SetBackupFolderSettings(My.Settings.ParameterBackupFolderFormat)

        Catch ex As Exception
            StatusBarMsg(ex.Message, LogLevelEnum.Err)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            log(ex.ToString, LogLevelEnum.Warn)
        End Try

    End Sub

    Private Sub SetBenutzerrechtColumns()
        Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn

        ' Only band 0 is handled. Columns without a listed key keep their existing captions.
        For Each col In gridBenutzerrechte.DisplayLayout.Bands(0).Columns
            If Object.Equals(col.Key, "KeyNummer") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptKey", "")
            End If
            If Object.Equals(col.Key, "Prozessprogrammierung") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptP", "")
            End If
            If Object.Equals(col.Key, "Systemprogrammierung") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptS", "")
            End If
            If Object.Equals(col.Key, "Statistikprogrammierung") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptQ", "")
            End If
            If Object.Equals(col.Key, "Verwaltung") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptV", "")
            End If
            If Object.Equals(col.Key, "Systemtest") Then
                col.Header.Caption = m_ZallenixTranslate.TranslateText("UserLEvelCptT", "")
            End If
        Next
    End Sub

    Private Sub LoadStationTree()

        Try
            Dim Modellinfo As New FileInfo(Allgemein.AppDataPathCurrentUser() & "\mProTree.xml")
            If Modellinfo.Exists Then
                ' Both trees are filled from the same per-user file. If the file is missing, only
                ' an Info status is shown and the trees are left as they are.
                Call TreeConfig.LoadFromXml(Allgemein.AppDataPathCurrentUser() & "\mProTree.xml")
                Call TreeBackup.LoadFromXml(Allgemein.AppDataPathCurrentUser() & "\mProTree.xml")
            Else
                StatusBarMsg(m_ZallenixTranslate.TranslateText("LoadStationConfigError", ""), LogLevelEnum.Info)
            End If

        Catch ex As Exception

            StatusBarMsg(ex.Message, LogLevelEnum.Err)

        End Try
    End Sub

    Private Sub LoadOPCUserKennung()

        Dim ModellInfo As FileInfo

        Try
            Dim bBenutzerRechteOK As Boolean = False
            'Benutzerrechte laden
            ModellInfo = New FileInfo(Allgemein.AppDataPathCurrentUser() & "\Benutzerrechte.xml")

            If ModellInfo.Exists Then
                DsBenutzerRecht.Clear()
                DsBenutzerRecht.ReadXml(Allgemein.AppDataPathCurrentUser() & "\Benutzerrechte.xml")
                ' Exactly nine rows are accepted. Any other count resets the table to nine rows
                ' keyed 1 to 9 with every right False and overwrites the per-user file. If ReadXml
                ' throws, the Catch runs and no reset happens.
                If DsBenutzerRecht.Benutzerecht.Count = 9 Then bBenutzerRechteOK = True
            End If
            If Not bBenutzerRechteOK Then
                DsBenutzerRecht.Clear()
                For iIdx As Integer = 1 To 9
                    DsBenutzerRecht.Benutzerecht.AddBenutzerechtRow(iIdx, False, False, False, False, False)
                Next
                DsBenutzerRecht.WriteXml(Allgemein.AppDataPathCurrentUser() & "\Benutzerrechte.xml")
            End If

        Catch ex As Exception

            StatusBarMsg(ex.Message, LogLevelEnum.Err)

        End Try

    End Sub


#End Region

End Class
