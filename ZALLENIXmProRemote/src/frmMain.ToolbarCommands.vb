' Handles the main form's ribbon and toolbar clicks, and refreshes the controller details shown in
' a station's tree node. RefreshNodeSoftwareVersion receives an IP and a tree node. For a checked
' node it opens a WelvaLia shell, gets a swUpdateGenerateReport XML (or an older report left in
' /h0/temp), parses it into clZallenixAssemblyData and writes the results into the node's cells.
' ToolClick dispatches on the tool key to ping, remote sessions, a software update gated by a
' license and the service password, a license-gated parameter backup, shortcuts, Excel export and
' config save or load. m_Rootfolder and m_LogStationXmlInfo persist between calls, and the two
' timers are restarted from here.
Imports ZALLENIX.ZallenixLib
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Security.Permissions
Imports System.Xml
Imports ZALLENIX.IxnoLor
Imports ZALLENIX.WelvaLia
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Documents.Excel

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Created on first use in RefreshNodeSoftwareVersion, and only when SaveControllerInfo is set;
	''' it is then reused for every later report.
	''' </summary>
	Private m_LogStationXmlInfo As LogBuch
	''' <summary>
	''' Last folder chosen for a parameter backup. It is overwritten from DefaultParameterBackupPath
	''' whenever that folder can be checked or created.
	''' </summary>
	Private m_Rootfolder As String
	''' <summary>
	''' Queried by feature name; a count of zero blocks the software update and backup branches.
	''' </summary>
	Private m_LicenseManager As CssLicensing.MimevexLicenseManager
	''' <summary>
	''' Login used both for the remote shell in RefreshNodeSoftwareVersion and for the parameter
	''' backup form.
	''' </summary>
	Public Const mPro400User As String = "sup"
	Public Const mPro400Password As String = "<MPRO400_PASSWORD>"

	Friend WithEvents tmrPingColorReset As System.Windows.Forms.Timer
	Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
	Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
	Friend WithEvents tmrCheckSwUpdate As System.Windows.Forms.Timer

	''' <summary>
	''' Params must hold the IP string at index 0 and the UltraTreeNode at index 1; the node text
	''' serves as the station name in logs. Every failure is caught and logged, and the Finally
	''' block disconnects any shell that was created.
	''' </summary>
	Private Sub RefreshNodeSoftwareVersion(ByVal Params() As Object)
		Dim strIp As String = String.Empty
		Dim NodeCurrent As UltraTreeNode
		Dim StationName As String = String.Empty
		Dim RemoteShell As WelvaLia.WelvaLia
		Dim Message As String = String.Empty
		Dim Data As String
		Dim Command As String
		Dim xmlData As New clZallenixAssemblyData
		Try
			strIp = CType(Params(0), String)
			NodeCurrent = CType(Params(1), UltraTreeNode)
			StationName = NodeCurrent.Text

			' Requests a Ping command on the node first. Only a node whose CheckedState is Checked
			' is contacted; the PingTree branch sets Checked after a successful ping.
			EditTree(New Object() {TreeAuswahl.TopNode, NodeCurrent, TreeCommands.Ping, "", False})

			If NodeCurrent.CheckedState = CheckState.Checked Then
				'Connect to 
				RemoteShell = New WelvaLia.WelvaLia(strIp, mPro400User, mPro400Password)
				Message = RemoteShell.Connect
				' Commands are sent only when the shell reports an SSH or Telnet connection;
				' otherwise the message returned by Connect is logged.
				If RemoteShell.GetState = ConnectionType.CONNECTION_TYPE_SSH Or RemoteShell.GetState = ConnectionType.CONNECTION_TYPE_TELNET Then
					'Check if SwUpdate folder is in the mdir, othewise load the folder
					Data = RemoteShell.SendCommand("mdir |grep SwUpdate", 0) 'get something back (err / swo / allg), if so swupdate directory already exists on the controller
					' Empty grep output means the SwUpdate module is not in the module directory,
					' so it is loaded before the report module is looked for.
					If RemoteShell.GetLastReturnValue.Length = 0 Then
						Command = "load -d /h0/MPRO/SwUpdate"
						Data = RemoteShell.SendCommand(Command, 5)
					End If
					'Check if swUpdateGenerateReport is in the mdir, othewise option is not available after logon
					Data = RemoteShell.SendCommand("mdir |grep swUpdateGenerateReport", 0)
					' Without the report generator in the module directory, no data is fetched and
					' only a warning is logged.
					If RemoteShell.GetLastReturnValue.Length > 0 Then
						Data = RemoteShell.SendCommand("swUpdateGenerateReport -c", 0)
						' Non-empty output from the -c call is taken as the report XML itself.
						If RemoteShell.GetLastReturnValue.Length > 0 Then
							Data = RemoteShell.GetLastReturnValue
						Else
							'genreate file failed (most propably permission denied) - so we nned to check if there is an old file present...
							'check if directory contains xml files
							RemoteShell.SendCommand("dir /h0/temp/*.xml", 0)
							Data = RemoteShell.GetLastReturnValue.Trim
							' Keeps the last space-separated token of the listing as the file
							' name. If the output ends in "a.xml b.xml", the token is "b.xml";
							' with no space, the whole trimmed output is used.
							If Data.LastIndexOf(" ") > 0 Then
								Data = Data.Substring(Data.LastIndexOf(" ")).Trim
							End If
							' The name is kept because Data is overwritten by the listing below,
							' and the delete still needs the file name.
							Dim strName = Data
							RemoteShell.SendCommand("list /h0/temp/" & Data, 0)
							Data = RemoteShell.GetLastReturnValue.Trim
							'remove file...
							RemoteShell.SendCommand("del /h0/temp/" & strName, 4)
						End If

						' This inner Try keeps a parse error local. It logs the raw data and
						' the node's cells are still refreshed below.
						Try
							If My.Settings.SaveControllerInfo Then
								If IsNothing(m_LogStationXmlInfo) Then
									' The log lives under
									' CommonDocuments\CompanyName\AppName\ControllerLog, and the
									' raw report is framed by Begin/End lines naming station and
									' IP.
									m_LogStationXmlInfo = New LogBuch("SwUpdateGenerateReport",
													  Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\" & My.Application.Info.CompanyName & "\" & AppName() & "\ControllerLog",
													  "", LogLevelEnum.allg, 30, 30, False)
								End If

								m_LogStationXmlInfo.Log("New swUpdateGenerateReport received for Controller: " & StationName & " IP: " & strIp)
								m_LogStationXmlInfo.Log("---Begin INFO -------- " & StationName & " IP: " & strIp & " ---------------------------------")
								m_LogStationXmlInfo.Log(vbNewLine & Data)
								m_LogStationXmlInfo.Log("---End INFO ---------- " & StationName & " IP: " & strIp & " ---------------------------------")
							End If
							' A parse error is caught by the inner Catch and logged with the raw
							' data, so the outer code still reaches the cell update.
							xmlData.ReadXmlDataString(Data)
						Catch ex As Exception
							m_Log.Log($"Controller: {StationName} IP: {strIp}: Error while parsing XML-File: {vbNewLine}{ex}{vbNewLine}Data: {Data}", LogLevelEnum.error)
						End Try
					Else
						m_Log.Log($"Controller: {StationName} IP: {strIp}: Module swUpdateGenerateReport not loaded on Client! Generating SwUpdateReport is not possible.", LogLevelEnum.Warning)
					End If
				Else
					m_Log.Log("Can't connect to " & StationName & ":" & vbNewLine & Message, LogLevelEnum.allg)
				End If
			End If

			' Nodes without cells end here. Exit Sub inside the Try still runs the Finally, so the
			' shell is disconnected.
			If IsNothing(NodeCurrent.Cells) Then Exit Sub
			If NodeCurrent.Cells.Count = 0 Then Exit Sub


			' Only a report dated within the last 365 days fills the six cells. One dated 400 days
			' ago fails the test, and all six are set to empty strings.
			If xmlData.getDate > Now.Subtract(TimeSpan.FromDays(365)) Then
				NodeCurrent.Cells("dInfoDate").Value = xmlData.getDate
				NodeCurrent.Cells("sControllerSeriellNumber").Value = xmlData.getControllerSerialNumber
				NodeCurrent.Cells("sControllerSapNumber").Value = xmlData.getControllerSapNumber
				NodeCurrent.Cells("sControllerSysdiskVersion").Value = xmlData.getControllerSysdiskVersion
				NodeCurrent.Cells("sControllerMppccVersion").Value = xmlData.getControllerMppccVersion
				NodeCurrent.Cells("sControllerSoftwareInfo").Value = xmlData.getControllerInstalledSoftware
			Else
				NodeCurrent.Cells("dInfoDate").Value = String.Empty
				NodeCurrent.Cells("sControllerSeriellNumber").Value = String.Empty
				NodeCurrent.Cells("sControllerSapNumber").Value = String.Empty
				NodeCurrent.Cells("sControllerSysdiskVersion").Value = String.Empty
				NodeCurrent.Cells("sControllerMppccVersion").Value = String.Empty
				NodeCurrent.Cells("sControllerSoftwareInfo").Value = String.Empty
			End If

		Catch ex As Exception
			m_Log.Log($"Controller: {StationName} IP: {strIp}: {vbNewLine}{ex.ToString}", LogLevelEnum.error)
		Finally
			' RemoteShell is Nothing when the node was not checked, so the test avoids calling
			' Disconnect on no object.
			If Not IsNothing(RemoteShell) Then RemoteShell.Disconnect()
		End Try
	End Sub

	'Combined ToolbarItems
	Private Sub ToolbarsManager_ToolClick(sender As Object, e As ToolClickEventArgs) Handles ToolbarsManager.ToolClick
		' Every branch runs inside this Try, so an exception from any tool is logged at error
		' level instead of leaving the click handler.
		Try
			Dim IpHost As String
			Dim Ergebnis As Boolean

			Select Case e.Tool.Key
				Case "Ping"
					'TextBoxTool
					IpHost = CType(ToolbarsManager.Tools(3), TextBoxTool).Text.Trim
					Ergebnis = Ping(IpHost, True)
					If Ergebnis = True Then
						CType(CType(ToolbarsManager.Ribbon.Tabs.All(1), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.Lime
						CType(CType(ToolbarsManager.Ribbon.Tabs.All(0), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.Lime
					Else
						CType(CType(ToolbarsManager.Ribbon.Tabs.All(1), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.OrangeRed
						CType(CType(ToolbarsManager.Ribbon.Tabs.All(0), RibbonTab).Groups.All(0), RibbonGroup).Settings.Appearance.BackColor = Color.OrangeRed
					End If
					' Stop before Start restarts the interval, so the colour-reset timer counts
					' from this latest ping.
					tmrPingColorReset.Stop()
					tmrPingColorReset.Enabled = True
					tmrPingColorReset.Start()

				Case "Remote_TCP_IP"
					'TextBoxTool
					IpHost = CType(ToolbarsManager.Tools(3), TextBoxTool).Text.Trim
					If Not IpHost = String.Empty Then
						StartRemoteTCP(m_ZallenixTranslate.TranslateText("Direktanwahl", ""), IpHost)
					End If

				Case "COM-Port"
				Case "Export_Exception_Log_Tree"
					' Only a selected node whose key contains "STATION;Host:" is accepted as a
					' station for the log export.
					If TreeAuswahl.SelectedNodes.Count > 0 AndAlso TreeAuswahl.SelectedNodes(0).Key.Contains("STATION;Host:") Then
						ExportExceptionLog()
					Else
						MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""))
						Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
					End If

				Case "SwUpdate_Tree"
					' With no software update license, a warning is logged and shown; the password
					' dialog never opens.
					If m_LicenseManager.GetNumberOfAvailableLicenses("mProRemote-SoftwareUpdate") = 0 Then
						m_Log.Log("No License found for mProRemote Software Update function", LogLevelEnum.Warning)
						MsgBox(m_ZallenixTranslate.TranslateText("NotLicensedForSoftwareUpdate", ""), MsgBoxStyle.Exclamation, "No license found")
					Else
						'Check if password was confired
						Dim Dlg As New frmLogin(m_ZallenixTranslate)

						Dim AccessGranted = False
						Dim strServicePassword As String = String.Empty
						Dim strSysuserPassword As String = String.Empty

						If Not AccessGranted Then
							Dlg.txtInfo.Text = String.Empty
							Dlg.txtInfo.Visible = False
							Dim boExit = False
							' A wrong password shows AccessDenied in the dialog and shows it
							' again. Cancel ends the loop with access refused, which is logged as
							' AccessReject.
							Do Until boExit
								If Dlg.ShowDialog() = DialogResult.OK Then
									If Dlg.PasswordTextBox.Text = ServicePassword Then
										AccessGranted = True
										boExit = True
									Else
										Dlg.txtInfo.Text = m_ZallenixTranslate.TranslateText("AccessDenied", "")
										Dlg.txtInfo.Visible = True
										m_Log.Log(m_ZallenixTranslate.TranslateText("AccessDenied", ""))
									End If
								Else
									boExit = True
									m_Log.Log(m_ZallenixTranslate.TranslateText("AccessReject", ""))
								End If
							Loop

						End If

						If AccessGranted Then

							Dim Dialog As New OpenFileDialog

							Dialog.Filter = "Controller Softwaredatei|*.cptsw"

							CheckAndCreateFolder(My.Settings.DefaultInstallPath)
							Dialog.InitialDirectory = My.Settings.DefaultInstallPath

							' A new update is offered only while m_boUpdatesFinished is True;
							' otherwise SwUpdateRunning is shown.
							If m_boUpdatesFinished = True Then '   ... and files are in the correct mode...
								If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
									If TreeAuswahl.SelectedNodes.Count > 0 Then

										' The chosen .cptsw file goes to EditTree with the
										' SwUpdate command for the first selected node, and
										' tmrCheckSwUpdate then starts.
										EditTree(New Object() {TreeAuswahl.SelectedNodes(0), TreeAuswahl.SelectedNodes(0), TreeCommands.SwUpdate, Dialog.FileName, False})
										tmrCheckSwUpdate.Start()

									Else
										MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""))
										Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
									End If
								End If
							Else
								MsgBox(m_ZallenixTranslate.TranslateText("SwUpdateRunning", ""))
							End If
						End If
					End If

				Case "Parameter_Backup_mn"
					If m_LicenseManager.GetNumberOfAvailableLicenses("mProRemote-AutoBackup") = 0 Then
						m_Log.Log("No License found for mProRemote Backup function", LogLevelEnum.Warning)
						MsgBox(m_ZallenixTranslate.TranslateText("NotLicensedForParaBackup", ""), MsgBoxStyle.Exclamation, "No license found")
					Else
						Dim Dialog As New FolderBrowserDialog
						' If the configured folder cannot be checked or created, the previous
						' m_Rootfolder is kept; if that is also empty, the desktop is used.
						If CheckAndCreateFolder(My.Settings.DefaultParameterBackupPath) Then
							m_Rootfolder = My.Settings.DefaultParameterBackupPath
						End If
						If m_Rootfolder = "" Then
							m_Rootfolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
						End If
						Dialog.SelectedPath = m_Rootfolder
						If TreeAuswahl.SelectedNodes.All.Length <> 0 Then
							If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
								m_Rootfolder = Dialog.SelectedPath
								' The backup form gets the first selected node, the chosen folder,
								' the shared login, the log and the translator.
								Dim BackupForm As New frmLoadParameterBackup(TreeAuswahl.SelectedNodes(0), Dialog.SelectedPath, mPro400User, mPro400Password, m_Log, m_ZallenixTranslate)
								BackupForm.ShowDialog()
							End If
						Else
							MessageBox.Show(m_ZallenixTranslate.TranslateText("SelectStation", ""))
						End If
					End If

				' CreateShortcut flags, as shown by the keys: the first is True for desktop
				' variants, the second True for serial, and the third True for tree-based
				' shortcuts.
				Case "Desktopverknüpfung_erstellen_TCP_IP"
					CreateShortcut(True, False, False)

				Case "Desktopverknüpfung_erstellen_seriell"
					CreateShortcut(True, True, False)

				Case "Desktopverknüpfung_erstellen_Tree"
					' A non-empty lblHostname is the test that a station is selected in the tree.
					If Not lblHostname.Text = String.Empty Then
						CreateShortcut(True, False, True)
					Else
						MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""), MsgBoxStyle.Information)
						Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
					End If

				Case "Verknüpfung_erstellen_Tree"
					If Not lblHostname.Text = String.Empty Then
						CreateShortcut(False, False, True)
					Else
						MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""), MsgBoxStyle.Information)
						Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
					End If

				Case "Verknüpfung_erstellen_TCP_IP"
					CreateShortcut(False, False, False)

				Case "Verknüpfung_erstellen_seriell"
					CreateShortcut(False, True, False)

				Case "Excel_Export"
					Dim SaveDlg As New SaveFileDialog()

					SaveDlg.Filter = "Mircosoft Excel File (*.xls)|*.xls|All files (*.*)|*.*"
					SaveDlg.FilterIndex = 1
					SaveDlg.RestoreDirectory = True

					' Count is used as a Boolean, so any nonzero selection count lets the export
					' run.
					If TreeAuswahl.SelectedNodes.Count Then
						If SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
							ExportSelectedNodeToExcel(TreeAuswahl.SelectedNodes, SaveDlg.FileName)
						End If
					Else
						MessageBox.Show(m_ZallenixTranslate.TranslateText("SelectAnElement", ""))
					End If
				Case "Remote_Serial"
					'ComboBoxTool
					Dim ComPort As String
					' Tools(20) is the port combo box. "3" passes IsNumeric and opens serial port
					' 3, while "COM3" fails and logs PortNio with the entered text.
					ComPort = CType(ToolbarsManager.Tools(20), ComboBoxTool).Text.Trim
					If IsNumeric(ComPort) Then
						Dim iComPort As Int16 = CInt(ComPort)
						StartRemoteSerial(iComPort)
					Else
						Log(String.Format(m_ZallenixTranslate.TranslateText("PortNio", ""), ComPort), LogLevelEnum.Warning)
						MsgBox(String.Format(m_ZallenixTranslate.TranslateText("PortNio", ""), ComPort), MsgBoxStyle.Information)
					End If

				Case "IP_Adress"

				Case "Beenden"
					Me.Close()

					'Combined menu events
				Case "Datei"
				Case "Bearbeiten"
				Case "Optionen"
				Case "Hilfe"

				Case "Einstellungen"
					ShowSettings()

				Case "Info"
					'.show the form about
					frmAbout.ShowDialog()


				Case "PingTree"
					If Not lblHostname.Text = String.Empty Then
						' On success the node gets image 9 and is checked, on failure image 10 and
						' is unchecked; the group box colour follows, and the reset timer
						' restarts.
						Dim Result As Boolean = Ping(lblHostname.Text.Trim, True)
						If Result Then
							ChangeTreeNodeImage(TreeAuswahl.SelectedNodes(0), ImageList.Images.Item(9))
							TreeAuswahl.SelectedNodes(0).CheckedState = CheckState.Checked
							gbStationsÜbersicht.Appearance.BackColor = Color.Lime
						Else
							ChangeTreeNodeImage(TreeAuswahl.SelectedNodes(0), ImageList.Images.Item(10))
							TreeAuswahl.SelectedNodes(0).CheckedState = CheckState.Unchecked
							gbStationsÜbersicht.Appearance.BackColor = Color.OrangeRed
						End If
						tmrPingColorReset.Stop()
						tmrPingColorReset.Enabled = True
						tmrPingColorReset.Start()
					Else
						If TreeAuswahl.SelectedNodes.Count > 0 Then
							' Without a hostname, a Ping command is sent through EditTree for the
							' first selected node, with True as the last argument.
							EditTree(New Object() {TreeAuswahl.SelectedNodes(0), TreeAuswahl.SelectedNodes(0), TreeCommands.Ping, Nothing, True})
						Else
							MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""), MsgBoxStyle.Information)
							Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
						End If
					End If

				Case "RemoteTree"
					If Not lblHostname.Text = String.Empty Then
						StartRemoteTCP(lblName.Text, lblHostname.Text.Trim)
					Else
						MsgBox(m_ZallenixTranslate.TranslateText("SelectStation", ""), MsgBoxStyle.Information)
						Log(m_ZallenixTranslate.TranslateText("SelectStation", ""), LogLevelEnum.tip)
					End If

				Case "Telnet"

				Case "SaveKonfig"
					'Show File dialog, to select where the File should be saved.
					If SaveFileDialog.ShowDialog = DialogResult.OK Then
						' Copies the per-user mProTree.xml to the chosen file, overwriting it. If
						' the source is missing, StationParaNwNotFound is logged and shown.
						Dim TreeFile As New FileInfo(Allgemein.AppDataPathCurrentUser() & "\mProTree.xml")
						If TreeFile.Exists Then
							TreeFile.CopyTo(SaveFileDialog.FileName, True)
							Log(String.Format(m_ZallenixTranslate.TranslateText("SaveConfig", ""), SaveFileDialog.FileName), LogLevelEnum.allg)
						Else
							Dim MeldungText As String = String.Format(m_ZallenixTranslate.TranslateText("StationParaNwNotFound", ""), TreeFile.Name)
							Log(MeldungText, LogLevelEnum.allg)
							MsgBox(MeldungText, MsgBoxStyle.Exclamation)
						End If

					End If

				Case "LoadConfig"
					LoadConfig(True)

				Case "saveUserAlloc"
					If SaveFileDialog.ShowDialog = DialogResult.OK Then
						' Writes the user-rights dataset as XML to the file chosen in the shared
						' SaveFileDialog.
						DsBenutzerRecht.WriteXml(SaveFileDialog.FileName)
						Log(String.Format(m_ZallenixTranslate.TranslateText("SaveUserConfig", ""), SaveFileDialog.FileName), LogLevelEnum.allg)
					End If
				Case "readUserAlloc"
					loadUserConfig()
			End Select
		Catch ex As Exception
			Log(ex.ToString, LogLevelEnum.error)
		End Try
	End Sub

#Region "old stuff - deleted"
	Private Sub CreateBackupNode(ByVal AktNode As UltraTreeNode, ByVal DestFolder As String)
	End Sub
#End Region
End Class
