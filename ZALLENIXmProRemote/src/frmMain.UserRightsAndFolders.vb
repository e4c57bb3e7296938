' Reads the current user's level and name over OPC and builds the OPC info panel from settings. It
' controls access to the settings dialog, parses controller software reports into a structure, and
' prepares local folders and caches. ReadOpcKeys keeps the m_OpcKeys and m_OpcInfo arrays in step,
' so the same index in each refers to the same key. GetUserRight turns the OPC level into a rights
' bit mask through DsBenutzerRecht. ShowSettings grants access either by OPC level or by password,
' then either offers a restart after a language change or reloads the settings and backdates
' m_LastRunEndTime.
Imports ZALLENIX.ZallenixLib
Imports ZALLENIX.AutoBackupClass
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Key passed to CptPassword.DecodeString when ShowSettings compares the entered text with the
    ''' stored user password.
    ''' </summary>
    Public Const PasswortCode As String = "<PASSWORD_CODE>"
    ''' <summary>
    ''' If the text typed in the login dialog equals this constant, the settings dialog opens
    ''' without checking the stored user password.
    ''' </summary>
    Public Const ServicePassword As String = "<SERVICE_PASSWORD>"
    ''' <summary>
    ''' Holds one control for each entry of m_OpcKeys at the same index: index 0 is the user level,
    ''' index 1 the user name, and later entries come from the numbered OpcKey settings.
    ''' </summary>
    Private m_OpcInfo() As ucOpcInfo
    ''' <summary>
    ''' Placed below the two fixed rows, then removed and recreated on each ReadOpcKeys call.
    ''' </summary>
    Private m_UserInfo As ucOpcUserInfo
    ''' <summary>
    ''' Asked by RefreshNodeParaBackupInfo for the last backup time and state of each host and
    ''' controller pair.
    ''' </summary>
    Private m_BackupResult As BackupResultClass

    ''' <summary>
    ''' Lock object that ShowSettings takes before it writes m_LastRunEndTime.
    ''' </summary>
    Private m_SyncLockLastRunEndTime As Object
    ''' <summary>
    ''' ShowSettings sets this SwInfoRefreshTime minutes into the past; with a value of 5 it becomes
    ''' Now minus five minutes.
    ''' </summary>
    Private m_LastRunEndTime As Date

    Friend WithEvents pnlOPCInfo As Panel

#Region "Functions"

    ''' <summary>
    ''' Rebuilds the panel from scratch. It removes the old controls, adds the level row, the
    ''' user-name row and the user info control, then adds one row for each setting OpcKey1, OpcKey2
    ''' and so on until it meets an empty value or a lookup exception.
    ''' </summary>
    Private Sub ReadOpcKeys()
        Dim i As Integer = 1
        Dim OpcKey As String
        ' m_OpcInfo must already be an allocated array, possibly empty, because its Length is read
        ' here; removal only runs when controls from an earlier call exist.
        If m_OpcInfo.Length <> 0 Then
            For Each itm As ucOpcInfo In m_OpcInfo
                pnlOPCInfo.Controls.Remove(itm)
            Next
            pnlOPCInfo.Controls.Remove(m_UserInfo)
            ReDim m_OpcInfo(-1)
            ReDim m_OpcKeys(-1)
        End If
        'Messwertanzeige und Level auslesen
        ReDim m_OpcInfo(1)
        ' ReDim to upper bound 1 gives exactly two slots, 0 and 1, for the fixed level and
        ' user-name keys.
        ReDim m_OpcKeys(1)
        m_OpcKeys(0) = My.Settings.OpcUserLevelKey
        m_OpcInfo(0) = New ucOpcInfo
        m_OpcInfo(0).TxtWert.Text = String.Empty
        m_OpcInfo(0).lblKey.Text = m_OpcKeys(0) 'Level(0 bis 35)
        m_OpcInfo(0).Location = New Point(20, 15)
        pnlOPCInfo.Controls.Add(m_OpcInfo(0))

        m_OpcKeys(1) = My.Settings.OpcUserNameKey
        m_OpcInfo(1) = New ucOpcInfo
        m_OpcInfo(1).TxtWert.Text = String.Empty
        m_OpcInfo(1).lblKey.Text = m_OpcKeys(1) 'UserName
        m_OpcInfo(1).Location = New Point(20, 40)
        pnlOPCInfo.Controls.Add(m_OpcInfo(1))

        m_UserInfo = New ucOpcUserInfo
        ' The rows sit 25 pixels apart, at y=15 and y=40, so the user info control goes at y=65.
        m_UserInfo.Location = New Point(20, 65)
        pnlOPCInfo.Controls.Add(m_UserInfo)

        Do
            Try
                ' The setting is looked up by its composed name; a name that does not exist
                ' throws, and the Catch below treats that as the end of the list.
                OpcKey = My.Settings("OpcKey" & i)
                If OpcKey = String.Empty Then Exit Do
                ' ReDim Preserve to the current Length grows the array by exactly one, so the new
                ' key lands at Length - 1; the same pattern keeps m_OpcInfo in step.
                ReDim Preserve m_OpcKeys(m_OpcKeys.Length)
                m_OpcKeys(m_OpcKeys.Length - 1) = OpcKey

                ReDim Preserve m_OpcInfo(m_OpcInfo.Length)
                m_OpcInfo(m_OpcInfo.Length - 1) = New ucOpcInfo
                m_OpcInfo(m_OpcInfo.Length - 1).TxtWert.Text = String.Empty
                m_OpcInfo(m_OpcInfo.Length - 1).lblKey.Text = OpcKey
                ' The y position is i*25+102, so i=1 gives 127 and i=2 gives 152, both below the
                ' user info control.
                m_OpcInfo(m_OpcInfo.Length - 1).Location = New Point(20, ((i * 25) + 102))
                pnlOPCInfo.Controls.Add(m_OpcInfo(m_OpcInfo.Length - 1))
                i += 1
                m_Log.Log(String.Format(m_ZallenixTranslate.TranslateText("OpcKeyAdded"), OpcKey), LogLevelEnum.Debug)
            Catch ex As Exception
                ' An exception here is the normal way out when no further numbered setting exists,
                ' so it is logged at Debug level and the loop ends.
                m_Log.Log("No more OPC keys.", LogLevelEnum.Debug)
                Exit Do
            End Try
        Loop
        ' The logged count includes the two fixed keys; three numbered keys log 5.
        Log(String.Format(m_ZallenixTranslate.TranslateText("OpcKeysAddedLength"), m_OpcKeys.Length), LogLevelEnum.Debug)
    End Sub

    ''' <summary>
    ''' Returns a bit mask of rights: P=1, S=2, Q=4, V=8, T=16. It returns -1 when the level cannot
    ''' be read or is not positive. The ByRef strings are appended to with +=, so callers should
    ''' pass empty strings. With P and V set the result is 9 and the short text is "-P- -V- ".
    ''' </summary>
    Private Function GetUserRight(Optional ByRef sShortBenutzerrecht As String = "", Optional ByRef ssLongBenutzerrecht As String = "") As SByte
        Dim LevelValue As String = String.Empty
        Dim UserLevel As SByte = 0
        Dim ErrMsg As String = String.Empty

        ' The code treats a False return from ReadValue as a successful read. LevelValue is text,
        ' and its comparisons with 0 and KeyNummer rely on Visual Basic's implicit conversion.
        If m_OpcServer.ReadValue(My.Settings.OpcUserLevelKey, LevelValue, ErrMsg) = False Then
            Log(String.Format(m_ZallenixTranslate.TranslateText("KeyLevel"), LevelValue), LogLevelEnum.Debug)
            If LevelValue > 0 Then
                ' The first row whose KeyNummer matches is used and Exit For stops the search; if
                ' no row matches, the mask stays 0.
                For i As Integer = 0 To DsBenutzerRecht.Benutzerecht.Count - 1
                    If DsBenutzerRecht.Benutzerecht(i).Item("KeyNummer") = LevelValue Then
                        If DsBenutzerRecht.Benutzerecht(i).Item("Prozessprogrammierung") = True Then
                            UserLevel += 1
                            sShortBenutzerrecht += "-P- "
                            ssLongBenutzerrecht += m_ZallenixTranslate.TranslateText("UserLEvelCptP") & vbNewLine
                        End If
                        If DsBenutzerRecht.Benutzerecht(i).Item("Systemprogrammierung") = True Then
                            UserLevel += 2
                            sShortBenutzerrecht += "-S- "
                            ssLongBenutzerrecht += m_ZallenixTranslate.TranslateText("UserLEvelCptS") & vbNewLine
                        End If
                        If DsBenutzerRecht.Benutzerecht(i).Item("Statistikprogrammierung") = True Then
                            UserLevel += 4
                            sShortBenutzerrecht += "-Q- "
                            ssLongBenutzerrecht += m_ZallenixTranslate.TranslateText("UserLEvelCptQ") & vbNewLine
                        End If
                        If DsBenutzerRecht.Benutzerecht(i).Item("Verwaltung") = True Then
                            UserLevel += 8
                            sShortBenutzerrecht += "-V- "
                            ssLongBenutzerrecht += m_ZallenixTranslate.TranslateText("UserLEvelCptV") & vbNewLine
                        End If
                        If DsBenutzerRecht.Benutzerecht(i).Item("Systemtest") = True Then
                            UserLevel += 16
                            sShortBenutzerrecht += "-T- "
                            ssLongBenutzerrecht += m_ZallenixTranslate.TranslateText("UserLEvelCptT") & vbNewLine
                        End If
                        Exit For
                    End If
                Next
                ' Hex logs the mask in base 16, so 9 logs as "9" and all five rights (31) log as
                ' "1F".
                Log(String.Format(m_ZallenixTranslate.TranslateText("KeyLevelMsg"), Hex(UserLevel), sShortBenutzerrecht), LogLevelEnum.Debug)
            Else
                ' -1 keeps an unread or non-positive level apart from 0, which means a level was
                ' read but no rights were found.
                UserLevel = -1
            End If
        Else
            Log(String.Format(m_ZallenixTranslate.TranslateText("KeyReadError"), ErrMsg), LogLevelEnum.Error)
            UserLevel = -1
        End If
        Return UserLevel
    End Function

    ''' <summary>
    ''' Returns the name read over OPC, or an empty string when the read throws. Like GetUserRight,
    ''' it treats a False return as success, and only then does it log the name.
    ''' </summary>
    Private Function GetUserName() As String
        Dim sUserName As String = String.Empty
        Dim ErrMsg As String = String.Empty
        Try
            If m_OpcServer.ReadValue(My.Settings.OpcUserNameKey, sUserName, ErrMsg) Then
            Else
                Log(String.Format(m_ZallenixTranslate.TranslateText("UserName"), sUserName), LogLevelEnum.Debug)
            End If
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error)
        End Try
        Return sUserName
    End Function

    ''' <summary>
    ''' Access is granted without a dialog when OPC is on and the raw OPC level is 9 or more.
    ''' Otherwise the login dialog repeats until the password is correct or the user cancels. If the
    ''' settings dialog is accepted, a changed language leads to a restart question; otherwise the
    ''' tree and user settings are reloaded.
    ''' </summary>
    Private Sub ShowSettings()
        Dim bAccessAllowed As Boolean = False
        Dim myLoginForm As New frmLogin(m_ZallenixTranslate)
        Dim sActualUserLevelDec As String = String.Empty
        Dim ErrMsg As String = String.Empty

        m_Log.Log(m_ZallenixTranslate.TranslateText("frmShowParaChange"), LogLevelEnum.Information)

        If My.Settings.OpcOn Then
            'ROC8 ist Quelle des UserLevels
            If m_OpcServer.ReadValue(My.Settings.OpcUserLevelKey, sActualUserLevelDec, ErrMsg) = False Then
                ' This compares the raw level read from OPC, not the mask from GetUserRight; a
                ' value of "12" grants access, while "8" goes on to the login dialog.
                Dim shActualUserLevel As Short = CShort(sActualUserLevelDec)

                If shActualUserLevel >= 9 Then
                    bAccessAllowed = True
                End If
            Else
                MsgBox(ErrMsg, MsgBoxStyle.Critical)
                Log(ErrMsg, LogLevelEnum.Error)
            End If
        End If

        If bAccessAllowed = False Then
            ' The same dialog instance is shown again on each pass; the info text stays hidden at
            ' first and appears with AccessDenied after a wrong entry.
            myLoginForm.txtInfo.Text = String.Empty
            myLoginForm.txtInfo.Visible = False

            Dim bLoginFormClosed As Boolean = False
            While bLoginFormClosed = False
                Dim result As DialogResult = myLoginForm.ShowDialog

                If result = DialogResult.OK Then
                    Dim objCPTPW As New ZALLENIX.mProRemote.CptPassword
                    If myLoginForm.PasswordTextBox.Text = ServicePassword Then
                        bAccessAllowed = True
                        bLoginFormClosed = True
                    ElseIf myLoginForm.PasswordTextBox.Text = objCPTPW.DecodeString(My.Settings.UserPasswort, PasswortCode) And My.Settings.UserPasswort <> String.Empty Then
                        bAccessAllowed = True
                        bLoginFormClosed = True
                    Else
                        myLoginForm.txtInfo.Text = m_ZallenixTranslate.TranslateText("AccessDenied")
                        myLoginForm.txtInfo.Visible = True
                        Log(m_ZallenixTranslate.TranslateText("AccessDenied"), LogLevelEnum.Information)
                    End If
                Else
                    'Cancel drücken. LoginForm werden schliessen
                    bLoginFormClosed = True
                    ' Any result other than OK ends the loop without granting access.
                    m_Log.Log(m_ZallenixTranslate.TranslateText("AccessReject"), LogLevelEnum.Information)
                End If
            End While
        End If
        ' The dialog is disposed once, after the loop, whatever the outcome.
        myLoginForm.Dispose()

        If bAccessAllowed = True Then
            Dim myEinstForm As New frmEinstellungen(m_Log, m_ZallenixTranslate, m_BackupServiceState)
            Dim MsgBoxAnswer As MsgBoxResult = MsgBoxResult.Cancel
            ' Any dialog result other than Cancel counts as accepted.
            If myEinstForm.ShowDialog <> DialogResult.Cancel Then
                ' The settings dialog may have changed the CultureInfo setting; comparing it with
                ' the translator's current tag detects that change.
                If m_ZallenixTranslate.GetCultureInfo.IetfLanguageTag <> My.Settings.CultureInfo Then
                    ' The translator and the thread cultures switch at once, while the message
                    ' tells the user that the full effect needs a restart.
                    m_ZallenixTranslate.ChangeLanguage(My.Settings.CultureInfo, My.Application.Info.Version.ToString)
                    System.Threading.Thread.CurrentThread.CurrentUICulture = m_ZallenixTranslate.GetCultureInfo
                    System.Threading.Thread.CurrentThread.CurrentCulture = m_ZallenixTranslate.GetCultureInfo
                    MsgBoxAnswer = MsgBox("Die Spracheinstellung wurde geändert, Änderungen werden erst nach Neustart wirksam." & vbNewLine _
                                          & "Soll das Programm beendet werden?" & vbNewLine _
                                          & vbNewLine _
                                          & "The language was changed, changes become effective after restart." & vbNewLine _
                                          & "Stop the Program?" & vbNewLine _
                                          & vbNewLine _
                                          & "La langue a été modifié, les changements seront effectifs après le redémarrage." & vbNewLine _
                                          & "Fermez le programme?",
                                          MsgBoxStyle.Question + MsgBoxStyle.OkCancel,
                                          "Restart / Neustart / Redémarrez")
                End If

                ' MsgBoxAnswer stays Cancel when the language did not change, so the normal path
                ' reloads the settings.
                If MsgBoxAnswer = MsgBoxResult.Ok Then
                    Me.Close()
                Else
                    ReadTreeAndUserSettings()
                    SyncLock m_SyncLockLastRunEndTime
                        ' Moving the last run time back by one full refresh interval makes it look
                        ' a whole interval old.
                        m_LastRunEndTime = Now.AddMinutes(-My.Settings.SwInfoRefreshTime)
                    End SyncLock
                End If
            End If
            myEinstForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Loads the saved toolbar layout into a throwaway manager and compares the resolved caption of
    ''' its "Bearbeiten" popup with the live one, returning True when they are equal. The function
    ''' returns False when the file is missing, when either manager has fewer than six tools, or
    ''' when an exception occurs.
    ''' </summary>
    Private Function ToolsbarDiffLanguage() As Boolean
        Dim dummyUT As New UltraToolbarsManager
        Dim sUT2Path As String = String.Empty

        m_Log.Log("ToolsbarDiffLanguage", LogLevelEnum.Error)
        ' The layout file lives under roaming AppData, in a company folder and then a product
        ' folder.
        sUT2Path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.ProductName & "\" & "mProRemoteToolbarProf.xml"
        Dim ut2File As New IO.FileInfo(sUT2Path)
        Try
            If ut2File.Exists Then
                dummyUT.LoadFromXml(sUT2Path)
                ' Both managers must hold at least six tools before the code looks up "Bearbeiten"
                ' by key.
                If dummyUT.Tools.Count >= 6 And ToolbarsManager.Tools.Count >= 6 Then
                    Dim FileMenu As PopupMenuTool = dummyUT.Tools.Item("Bearbeiten")
                    Dim FileMenu2 As PopupMenuTool = ToolbarsManager.Tools.Item("Bearbeiten")
                    If FileMenu2.CustomizerCaptionResolved = FileMenu.CustomizerCaptionResolved Then
                        ToolsbarDiffLanguage = True
                    Else
                        ToolsbarDiffLanguage = False
                    End If
                End If
            End If
            m_Log.Log("ToolsbarDiffLanguage", LogLevelEnum.Error)
        Catch ex As Exception
            ToolsbarDiffLanguage = False
            m_Log.Log(ex.ToString, LogLevelEnum.Error)
        End Try
    End Function

    ''' <summary>
    ''' Compares only the major version with the stored one. On a mismatch it stores the new major
    ''' number and returns False, so a later call in the same session returns True. For example,
    ''' version 3.2 against a stored "2" returns False and stores "3".
    ''' </summary>
    Private Function EqualRemoteVersion() As Boolean
        EqualRemoteVersion = True
        Dim mProRemoteVersion As String = String.Empty
        mProRemoteVersion = My.Application.Info.Version.Major.ToString
        If mProRemoteVersion <> My.Settings.mProRemoteVersion Then
            EqualRemoteVersion = False
            My.Settings.mProRemoteVersion = mProRemoteVersion
        End If
    End Function

    ''' <summary>
    ''' Deletes every subfolder (recursively) and every file under the XIBASE9 REMOTE folder in
    ''' roaming AppData, but keeps the folder itself; the first failure stops the remaining
    ''' deletions and is logged.
    ''' </summary>
    Private Sub DeleteXiBase9Cache()
        Dim XiBaseCachePfad As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\XIBASE9\USER\home\REMOTE")
        Try
            If XiBaseCachePfad.Exists Then
                For Each itm As System.IO.DirectoryInfo In XiBaseCachePfad.GetDirectories
                    m_Log.Log("XiBase Cache folder deleted: " & itm.FullName, LogLevelEnum.Debug)
                    itm.Delete(True)
                Next
                For Each itm As System.IO.FileInfo In XiBaseCachePfad.GetFiles
                    m_Log.Log("XiBase Cache file deleted: " & itm.FullName, LogLevelEnum.Debug)
                    itm.Delete()
                Next
            End If
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Walks aktNode and its following siblings and fills the ByRef structure. Date sets InfoDate,
    ''' BaseComponent sets the controller serial and SAP numbers, and each Component inside
    ''' AssembledComponents is sorted by its PartType. Software sets ControllerSoftwareInfo, TM
    ''' appends a TmInfo entry, and Component stores the Sysdisk or MPPCC version.
    ''' </summary>
    Private Sub ParseSwUpdateReport(aktNode As Xml.XmlNode, ByRef strConntrollerInfoData As stConntrollerInfo)
        Dim aktChildNode As Xml.XmlNode
        Dim aktListNode As Xml.XmlNode
        Dim aktComponentNode As Xml.XmlNode

        Dim strSwComponentSapNr As String = String.Empty
        Dim strSwComponentSerialNr As String = String.Empty
        Dim strSwComponentRootType As String = String.Empty

        Dim strSwComponentName As String = String.Empty
        Dim strSwComponentVersion As String = String.Empty

        Try
            'Zuerst Cpt Info verarbeiten
            While (aktNode IsNot Nothing)
                'Sucht nach <ApsInfo>...</ApsInfo>
                'Im Unteren Level sucht nach <BaseComponent>
                aktChildNode = aktNode.FirstChild
                ' Elements with no child node are skipped; for simple elements the first child is
                ' the text node whose Value is read.
                If IsNothing(aktChildNode) = False Then
                    Select Case aktNode.Name
                        Case "Date"
                            ' If parsing fails, TryParse sets InfoDate to Date.MinValue.
                            DateTime.TryParse(aktChildNode.Value, strConntrollerInfoData.InfoDate)
                        Case "BaseComponent"

                            'Suche in <BaseComponent> nach <Component>
                            While aktChildNode IsNot Nothing
                                'Untere Ebene

                                aktListNode = aktChildNode.FirstChild
                                If IsNothing(aktListNode) = False Then
                                    Select Case aktChildNode.Name
                                        Case "UniqueSerialNumber"
                                            strConntrollerInfoData.ControllerSerialNumber = aktListNode.Value
                                        Case "SapNumber"
                                            strConntrollerInfoData.ControllerSapNumber = aktListNode.Value
                                        ' PartType at this level is recognized but nothing is
                                        ' stored.
                                        Case "PartType"
                                    End Select
                                End If
                                aktChildNode = aktChildNode.NextSibling
                            End While
                        Case "AssembledComponents"
                            'Suche in <AssembledComponents> nach <Component>
                            While aktChildNode IsNot Nothing
                                'Untere Ebene
                                strSwComponentSapNr = String.Empty
                                strSwComponentSerialNr = String.Empty
                                strSwComponentRootType = String.Empty
                                strSwComponentName = String.Empty
                                strSwComponentVersion = String.Empty
                                ' The fields were reset just above, so values from the previous
                                ' Component sibling cannot carry over.
                                aktComponentNode = aktChildNode.FirstChild
                                While aktComponentNode IsNot Nothing
                                    'Unterste Ebene

                                    aktListNode = aktComponentNode.FirstChild
                                    If IsNothing(aktListNode) = False Then
                                        Select Case aktComponentNode.Name
                                            Case "SapNumber"
                                                strSwComponentSapNr = aktListNode.Value
                                            Case "PartType"
                                                strSwComponentRootType = aktListNode.Value
                                            Case "UniqueSerialNumber"
                                                strSwComponentSerialNr = aktListNode.Value
                                            Case "Name"
                                                strSwComponentName = aktListNode.Value
                                            Case "Version"
                                                strSwComponentVersion = aktListNode.Value
                                        End Select
                                    End If
                                    aktComponentNode = aktComponentNode.NextSibling
                                End While
                                ' The fields are sorted only after the whole Component has been
                                ' read, so the order of elements inside it does not matter.
                                If strSwComponentRootType = "Software" Then
                                    strConntrollerInfoData.ControllerSoftwareInfo = strSwComponentSapNr
                                ElseIf strSwComponentRootType = "TM" Then
                                    ' TmCount is both the count and the next index. With two
                                    ' entries the array grows to three slots, the count becomes 3,
                                    ' and slot 2 gets TmNumber 3, so TM numbers start at 1.
                                    ReDim Preserve strConntrollerInfoData.TmInfo(strConntrollerInfoData.TmCount)
                                    strConntrollerInfoData.TmCount += 1
                                    strConntrollerInfoData.TmInfo(strConntrollerInfoData.TmCount - 1).TmNumber = strConntrollerInfoData.TmCount
                                    strConntrollerInfoData.TmInfo(strConntrollerInfoData.TmCount - 1).TmSerialNumber = strSwComponentSerialNr
                                    strConntrollerInfoData.TmInfo(strConntrollerInfoData.TmCount - 1).TmSoftwareNumber = strSwComponentSapNr
                                ElseIf strSwComponentRootType = "Component" Then
                                    If strSwComponentName = "Sysdisk" Then
                                        strConntrollerInfoData.ControllerSysdiskVersion = strSwComponentVersion
                                    ElseIf strSwComponentName = "MPPCC" Then
                                        strConntrollerInfoData.ControllerMppccVersion = strSwComponentVersion
                                    End If
                                End If
                                aktChildNode = aktChildNode.NextSibling
                            End While
                    End Select

                End If
                aktNode = aktNode.NextSibling
            End While
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on node keys that start with "STATION;". It clears the child nodes, takes the host
    ''' from a segment such as "Host:abc" (the last such segment wins), and adds one version child
    ''' node only when a host was found.
    ''' </summary>
    Private Sub WriteSwVersionParaOnNode(ByRef AktNode As UltraTreeNode, SwVersion As String)
        Dim KeyParts() As String
        Dim NodeKey As String
        Dim sHostIP As String = String.Empty

        NodeKey = AktNode.Key

        If NodeKey.StartsWith("STATION;") Then
            AktNode.Nodes.Clear()
            KeyParts = NodeKey.Split(";"c)
            For Each bezeichnung As String In KeyParts
                If bezeichnung.StartsWith("Host:") = True Then
                    sHostIP = bezeichnung.Substring(bezeichnung.IndexOf(":") + 1)
                End If
            Next
            If sHostIP <> String.Empty Then
                With AktNode.Nodes.Add("Softwareversion of:" & AktNode.Text, "Softwareversion: " & SwVersion)
                    .Override.NodeAppearance.FontData.SizeInPoints = 8
                    ' ShowData is marshalled to the UI thread only when this runs on another
                    ' thread and the new node is collapsed.
                    If Me.InvokeRequired Then
                        If .Expanded = False Then
                            Me.Invoke(New AktualisiereDelegate(AddressOf ShowData))
                            Me.Invoke(New AktualisiereDelegate(AddressOf ShowData))
                        End If
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills in only the folder settings that are empty, using subfolders of My Documents; settings
    ''' that already hold a value are left untouched.
    ''' </summary>
    Private Sub SetDefaultFolders()
        If My.Settings.DefaultInstallPath = String.Empty Then My.Settings.DefaultInstallPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Contoso Tools\Software"
        If My.Settings.DefaultParameterBackupPath = String.Empty Then My.Settings.DefaultParameterBackupPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Contoso Tools\Parameter"
    End Sub

    ''' <summary>
    ''' If the per-user AppData folder does not exist yet, the older mProRemote.NET folder is copied
    ''' into it when present; otherwise an empty folder is created. An existing new folder is never
    ''' touched.
    ''' </summary>
    Private Sub CopyFromRemoteNetOrCreateAppDataPathForCurrentUser()
        Dim OldPath As New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.CompanyName & "\mProRemote.NET")
        Dim NewPath As New IO.DirectoryInfo(Allgemein.AppDataPathCurrentUser())
        If Not NewPath.Exists Then
            If OldPath.Exists Then
                My.Computer.FileSystem.CopyDirectory(OldPath.FullName, NewPath.FullName)
                m_Log.Log("Copy Path """ & OldPath.FullName & """ to """ & NewPath.FullName & """.", LogLevelEnum.Debug)
            Else
                NewPath.Create()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the folder exists, or when it is created after the user agrees. It returns
    ''' False for an empty path, a declined prompt or an exception, and the exception is also logged
    ''' and shown.
    ''' </summary>
    Private Function CheckAndCreateFolder(Folder As String) As Boolean
        Dim pathInfo As System.IO.DirectoryInfo
        CheckAndCreateFolder = False
        Try
            If Folder <> String.Empty Then
                pathInfo = New IO.DirectoryInfo(Folder)
                If pathInfo.Exists Then
                    CheckAndCreateFolder = True
                Else
                    Dim sMsg As String = String.Format(m_ZallenixTranslate.TranslateText("FolderNotExists_Create", "Function: CheckAndCreateFolder"), Folder)
                    If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        pathInfo.Create()
                        ' A fresh DirectoryInfo checks again whether the folder exists after
                        ' Create, and that result becomes the return value.
                        pathInfo = New IO.DirectoryInfo(Folder)
                        CheckAndCreateFolder = pathInfo.Exists
                    End If
                End If
            End If
        Catch ex As Exception
            Log(ex.ToString, LogLevelEnum.Warning)
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Params(0) must be the host string and Params(1) the UltraTreeNode; the same array goes first
    ''' to the backup update and then to the software version update.
    ''' </summary>
    Private Sub RefreshNodeInfo(ByVal Params() As Object)
        RefreshNodeParaBackupInfo(Params)
        RefreshNodeSoftwareVersion(Params)
    End Sub

    ''' <summary>
    ''' Uses the node text as the controller name. The cell dtControllerParaBackupInfo shows "---"
    ''' when no backup time is known; otherwise it shows the time, with an orange-red background
    ''' when the last state is not NoError.
    ''' </summary>
    Private Sub RefreshNodeParaBackupInfo(ByVal Params() As Object)
        Dim Host As String = String.Empty
        Dim aktNode As UltraTreeNode
        Dim sControllerName As String = String.Empty
        Try
            Host = CStr(Params(0))
            aktNode = CType(Params(1), UltraTreeNode)

            sControllerName = aktNode.Text

            Dim dLastBackupTime As Date = m_BackupResult.GetLastHostBackupTime(Host, sControllerName)

            Dim bBackupState As enParameterBackupState = m_BackupResult.GetLastControllerBackupState(Host, sControllerName)

            ' Comparing a Date with Nothing tests against its default value, so a missing backup
            ' is expected to come back as that default date.
            If dLastBackupTime = Nothing Then
                aktNode.Cells.Item("dtControllerParaBackupInfo").Value = "---"
                aktNode.Cells.Item("dtControllerParaBackupInfo").Appearance.BackColor = System.Drawing.Color.Transparent
            Else
                aktNode.Cells.Item("dtControllerParaBackupInfo").Value = dLastBackupTime.ToString
                If bBackupState = enParameterBackupState.NoError Then
                    aktNode.Cells.Item("dtControllerParaBackupInfo").Appearance.BackColor = System.Drawing.Color.Transparent
                Else
                    aktNode.Cells.Item("dtControllerParaBackupInfo").Appearance.BackColor = System.Drawing.Color.OrangeRed
                End If
            End If
        Catch ex As Exception
            ' Any failure, such as a bad cast of Params, is logged together with the controller
            ' name and host, and the cell is left as it was.
            m_Log.Log("Controller: " & sControllerName & " IP: " & Host & ex.ToString, LogLevelEnum.Error)
        End Try
    End Sub


End Class
