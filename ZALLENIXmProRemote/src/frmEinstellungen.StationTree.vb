' Builds and maintains the configuration tree TreeConfig of main nodes, branch nodes and
' controller stations. Toolbar buttons, context-menu tools and mouse events all route into a few
' private routines that add, rename, delete and reorder nodes. The kind of a node is read from its
' key prefix: "mn_" for top-level nodes, the parent key plus "_n_" for branches, "STATION;" for
' stations, and "PARAMETER:" for nodes that never keep the selection or take children. Before
' anything is added, a whole-tree scan rejects a duplicate key or display text. Deleting a node
' also removes its controllers from the auto-backup plans, and the XML import rebuilds the
' selected node's children from Row entries.
Imports System.Xml
Imports Infragistics.Win.UltraWinTree
Imports ZALLENIX.ZallenixLib

Partial Public Class frmEinstellungen
    Inherits System.Windows.Forms.Form

#Region "Engine Control TreeView"
    Private Sub ContextMenueEdit_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ContextMenueEdit.ToolClick

        ' The keys are the tool keys of the context menu's tools and must match them character for
        ' character; an unmatched key does nothing.
        Select Case e.Tool.Key
            Case "Root Element"
                AddMainNode()
            Case "Knoten hinzufügen"
                AddNode()
            Case "mPro hinzufügen"
                AddMPro()
            Case "Löschen"
                Delete()
            Case "Bearbeiten"
                Edit()

        End Select

    End Sub
    Private Sub btnAddMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMain.Click

        AddMainNode()

    End Sub
    Private Sub btnAddNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNode.Click

        AddNode()

    End Sub
    Private Sub btnAddMPro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMPro.Click

        AddMPro()

    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Delete()
    End Sub
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Edit()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        UpNode()
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        DownNode()
    End Sub

    ''' <summary>
    ''' Only a right click changes the selection, so that the context-menu commands, which all work
    ''' on SelectedNodes(0), act on the node under the pointer; clicking empty space leaves the old
    ''' selection in place.
    ''' </summary>
    Private Sub TreeConfig_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeConfig.MouseClick
        ' Test the click
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' What node are we over
            Dim node As UltraTreeNode = TreeConfig.GetNodeFromPoint(New Point(e.X, e.Y))
            If node IsNot Nothing Then
                Debug.WriteLine(node.Key)
                node.Selected = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds a top-level node named through the frmAddLinie dialog, with key "mn_" plus the name;
    ''' for the name "Halle1" the key is "mn_Halle1".
    ''' </summary>
    Private Sub AddMainNode()

        Dim mainNode As UltraTreeNode

        Try
            Dim linie1 As New frmAddLinie(m_ZallenixTranslate)
            linie1.Text = m_ZallenixTranslate.Translatetext("AddMainNode")

            If linie1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If linie1.txtName.Text <> String.Empty Then
                    ' The scan covers the whole tree, so the new name is refused if any node at
                    ' any depth already has that text, not only another top-level node.
                    Dim ret As Integer = CheckInMainNodesNodeExisting("mn_" & linie1.txtName.Text, linie1.txtName.Text, TreeConfig)
                    If ret = 1 Then 'do nothing else
                        mainNode = TreeConfig.Nodes.Add("mn_" & linie1.txtName.Text, linie1.txtName.Text)
                        mainNode.Selected = True
                        ' Image 0 marks top-level nodes; AddNode uses image 2 for branches and
                        ' AddMPro uses image 4 for stations.
                        mainNode.Override.NodeAppearance.Image = ImageList.Images.Item(0)
                        mainNode.Override.ItemHeight = 20
                        mainNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                        StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("NewRoot"), linie1.txtName.Text), LogLevelEnum.Release)

                    ElseIf ret = -1 Then 'NodeKey already exists
                        StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("MainNodeKeyAlreadyExists"), linie1.txtName.Text), LogLevelEnum.Warning)
                    ElseIf ret = -2 Then 'NodeText already exists
                        StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("MainNodeNameAlreadyExists"), linie1.txtName.Text), LogLevelEnum.Warning)

                    Else
                        ' CheckInMainNodesNodeExisting only returns 1, -1 or -2, so this line is
                        ' reached only if that function changes; the Catch below shows the
                        ' message.
                        Throw New Exception("Program Exception. A not expected return value from CheckInMainNodesNodeExisting(): " & ret)

                    End If
                Else
                    StatusBarMsg(m_ZallenixTranslate.Translatetext("NoDescription"), LogLevelEnum.Warning)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Adds a branch under the selected node. The key chains the parent key, so each key spells out
    ''' the path: under "mn_Halle1" the name "L2" gives "mn_Halle1_n_L2".
    ''' </summary>
    Private Sub AddNode()

        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)

            Else
                Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)

                ' Stations and parameter nodes cannot take branches; both cases show the same
                ' "NoItemOnStation" message.
                If Not AktNode.Key.StartsWith("PARAMETER:") Then
                    If Not AktNode.Key.StartsWith("STATION;") Then

                        Dim BranchNode As UltraTreeNode

                        Dim linie1 As New frmAddLinie(m_ZallenixTranslate)
                        linie1.Text = m_ZallenixTranslate.Translatetext("AddNode")

                        If linie1.ShowDialog = Windows.Forms.DialogResult.OK Then
                            If linie1.txtName.Text <> String.Empty Then
                                ' The text is checked against the whole tree, so two branches with
                                ' the same name under different parents are also refused, although
                                ' their keys would differ.
                                Dim ret As Integer = CheckInMainNodesNodeExisting(AktNode.Key & "_n_" & linie1.txtName.Text, linie1.txtName.Text, TreeConfig)
                                If ret = 1 Then 'no return value
                                    BranchNode = AktNode.Nodes.Add(AktNode.Key & "_n_" & linie1.txtName.Text, linie1.txtName.Text)
                                    ' ExpandAll opens the parent's whole subtree so that the new
                                    ' child is visible when it is selected.
                                    AktNode.ExpandAll()
                                    BranchNode.Selected = True
                                    BranchNode.Override.NodeAppearance.Image = ImageList.Images.Item(2)
                                    BranchNode.Override.ItemHeight = 20
                                    BranchNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                                    StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("NewItemAddedOn"), linie1.txtName.Text, AktNode.Text), LogLevelEnum.Trace)

                                ElseIf ret = -1 Then    'NodeKey already exists
                                    StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("NodeKeyAlreadyExists"), linie1.txtName.Text), LogLevelEnum.Warning)
                                ElseIf ret = -2 Then    'NodeText already exists
                                    StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("NodeNameAlreadyExists"), linie1.txtName.Text), LogLevelEnum.Warning)

                                Else
                                    Throw New Exception("Program Exception. A not expected return value from CheckInMainNodesNodeExisting(): " & ret)

                                End If
                            Else
                                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoDescription"), LogLevelEnum.Warning)
                            End If
                        End If
                    Else
                        StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemOnStation"), LogLevelEnum.Debug)
                    End If
                Else
                    StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemOnStation"), LogLevelEnum.Debug)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Adds a station under any node that is neither a station nor a parameter node, including a
    ''' top-level node. The key comes from the dialog's ControllerKey, not from the name.
    ''' </summary>
    Private Sub AddMPro()
        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)

            Else
                Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)

                If (Not AktNode.Key.StartsWith("STATION;") And Not AktNode.Key.StartsWith("PARAMETER:")) Then

                    Dim StationNode As UltraTreeNode
                    Dim host1 As New frmAddStation(m_ZallenixTranslate)
                    host1.Text = m_ZallenixTranslate.Translatetext("AddStation")

                    If host1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Both the name and the controller key must be filled in; if either is
                        ' empty, nothing is added and the "NoDescription" warning is shown.
                        If (host1.txtName.Text <> String.Empty And host1.ControllerKey <> String.Empty) Then
                            Dim ret As Integer = CheckInMainNodesNodeExisting(host1.ControllerKey, host1.txtName.Text, TreeConfig)
                            If ret = 1 Then 'no return value
                                StationNode = AktNode.Nodes.Add(host1.ControllerKey, host1.txtName.Text)
                                AktNode.ExpandAll()
                                StationNode.Selected = True
                                StationNode.Override.NodeAppearance.Image = ImageList.Images.Item(4)
                                ' Stations are drawn at 25 pixels, larger than the 20 used for
                                ' top-level and branch nodes.
                                StationNode.Override.ItemHeight = 25                        'height of configuration node
                                StationNode.Override.ImageSize = New System.Drawing.Size(25, 25)
                                ' The selection goes back to the parent after the station has been
                                ' selected, so the parent ends up selected and further stations
                                ' can be added in a row.
                                AktNode.Selected = True
                                StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("NewStationAddedOn"), host1.txtName.Text, AktNode.Text), LogLevelEnum.Trace)
                                ' WriteParaOnNode runs only after the station is in the tree, with
                                ' its final key and text.
                                WriteParaOnNode(StationNode)

                            ElseIf ret = -1 Then    'NodeKey already exists
                                ' A key clash is reported with the host text from the dialog,
                                ' because the station key is built from the controller data rather
                                ' than from the name.
                                StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("HostAddressAlreadyExists"), host1.txtHost.Text), LogLevelEnum.Warning)
                            ElseIf ret = -2 Then    'NodeText already exists
                                StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("HostNameAlreadyExists"), host1.txtName.Text), LogLevelEnum.Warning)

                            Else
                                Throw New Exception("Program Exception. A not expected return value from CheckInMainNodesNodeExisting(): " & ret)

                            End If
                        Else
                            StatusBarMsg(m_ZallenixTranslate.Translatetext("NoDescription"), LogLevelEnum.Warning)
                        End If
                    End If

                Else
                    StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemOnStation"), LogLevelEnum.Debug)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Returns 1 if no node in the tree has the given key or text, -1 for a key match and -2 for a
    ''' text match. The top-level nodes are checked here, and the subtree of each is searched
    ''' through CheckNodeAlreadyExists.
    ''' </summary>
    Private Function CheckInMainNodesNodeExisting(ByVal StationsKey As String, ByVal StationText As String, ByVal MainNode As UltraTree) As Integer
        Dim iResult As Integer = 1

        Dim nodeEnumerator As NodeEnumerator = MainNode.Nodes.GetEnumerator()
        While nodeEnumerator.MoveNext()

            Dim CurrentNode As UltraTreeNode = nodeEnumerator.Current
            ' This test comes before the checks on the current node, so after a hit the loop ends
            ' at the next step and the hit is not overwritten.
            If iResult <> 1 Then Exit While

            If CurrentNode.Key = StationsKey Then iResult = -1
            ' The text check runs after the key check, so a node that matches both makes the
            ' result -2: the caller reports a duplicate name rather than a duplicate key.
            If CurrentNode.Text = StationText Then iResult = -2

            ' Children are searched only while nothing has matched yet; the result of the subtree
            ' search becomes the result for this level.
            If iResult = 1 AndAlso CurrentNode.Nodes.Count <> 0 Then iResult = CheckNodeAlreadyExists(StationsKey, StationText, CurrentNode)

        End While

        Return iResult

    End Function
    ''' <summary>
    ''' Searches the children of MainNode depth-first with the same codes as
    ''' CheckInMainNodesNodeExisting. It returns 1 only if no node below MainNode matched.
    ''' </summary>
    Private Function CheckNodeAlreadyExists(ByVal StationsKey As String, ByVal StationText As String, ByVal MainNode As UltraTreeNode) As Integer

        Dim iResult As Integer = 1

        Dim nodeEnumerator As NodeEnumerator = MainNode.Nodes.GetEnumerator()
        While nodeEnumerator.MoveNext()

            Dim CurrentNode As UltraTreeNode = nodeEnumerator.Current

            If CurrentNode.Key = StationsKey Then iResult = -1
            If CurrentNode.Text = StationText Then iResult = -2
            ' Unlike the caller, this level checks for a hit right after the key and text tests,
            ' so a match on a node stops the loop before that node's children are searched.
            If iResult <> 1 Then Exit While

            If CurrentNode.Nodes.Count <> 0 Then iResult = CheckNodeAlreadyExists(StationsKey, StationText, CurrentNode)

        End While
        Return iResult


    End Function
    ''' <summary>
    ''' Removes from backup plan iIndexPlan every controller whose IP address matches a station key.
    ''' For any other node it recurses into the children, so deleting a branch reaches every station
    ''' below it.
    ''' </summary>
    Private Sub DeleteControllerInBackupPlanAfterDelete(ByRef AktNode As UltraTreeNode, ByVal iIndexPlan As Integer)

        Dim ipAddress As Object
        Dim SubNode As UltraTreeNode
        Dim Index As Integer = 0

        'Check by Key in mProTreeView
        Dim SelNodeKey As String = AktNode.Key

        If SelNodeKey.StartsWith("STATION;") Then    'ist der aktuell gelöschte Node eine Station , dann die Key einzeln 

            ' A plan with no controller array is skipped.
            If Not IsNothing(m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers) Then
                ' The index runs from the last controller down to the first, so that if
                ' DeleteController shortens the array, the indexes still to be visited do not
                ' move. Every controller with a matching address is removed, not only the first
                ' one.
                For Index = m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers.Length - 1 To 0 Step -1
                    ipAddress = Mid(AktNode.Key, 14).Split(";"c)(0)
                    If m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers(Index).IpAddress = ipAddress Then
                        m_AutoBackupPara.DeleteController(iIndexPlan, m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers(Index).Name, m_AutoBackupPara.AutoBackupSettings(iIndexPlan).Controllers(Index).IpAddress)
                    End If
                Next
            End If
        Else    'wenn der zu löschende Node eine Linie ist dann inkl. der vorhanden Substationen delete

            For Each SubNode In AktNode.Nodes
                DeleteControllerInBackupPlanAfterDelete(SubNode, iIndexPlan)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Removes the selected node together with its subtree, after taking its stations out of the
    ''' backup plans.
    ''' </summary>
    Private Sub Delete()

        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)

            Else
                Dim akttreenode As UltraTreeNode = TreeConfig.SelectedNodes(0)
                StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("DelItem"), akttreenode.Text), LogLevelEnum.Release)

                ' Plan indexes 0 to 3 are visited, so four backup plans are cleaned. This must
                ' happen before Remove, while the node's subtree can still be walked.
                For iPlanIndex As Integer = 0 To 3      'die vorhanden Controller im AutoBackup löschen
                    DeleteControllerInBackupPlanAfterDelete(akttreenode, iPlanIndex)
                Next
                akttreenode.Remove()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub
    ''' <summary>
    ''' Renames the selected node. A station gets a new name and a new controller key from
    ''' frmAddStation, and any other node gets a new name and a key rebuilt from its parent's key.
    ''' </summary>
    Private Sub Edit()
        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)
            Else
                Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)

                If AktNode.Key.StartsWith("STATION;") Then
                    ' Station umbenennen
                    Dim host1 As New frmAddStation(m_ZallenixTranslate)
                    host1.Text = m_ZallenixTranslate.Translatetext("RenameStation")
                    host1.txtName.Text = AktNode.Text
                    ' The dialog is filled from the current key so that the controller data can be
                    ' edited; its ControllerKey is then read back as the new key.
                    host1.ControllerValues = AktNode.Key

                    host1.NoticeMessage.Visible = True
                    host1.NoticeMessage.Text = m_ZallenixTranslate.Translatetext("Notice for IP changed")

                    If host1.ShowDialog = Windows.Forms.DialogResult.OK Then

                        ' An empty name keeps the node unchanged, even if the controller data was
                        ' edited in the dialog.
                        If host1.txtName.Text <> String.Empty Then
                            AktNode.Text = host1.txtName.Text
                            AktNode.Key = host1.ControllerKey
                            ' The parameters are written again because the key, and so the
                            ' controller data, may have changed.
                            WriteParaOnNode(AktNode)
                            StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("ChangeStation"), AktNode.Text), LogLevelEnum.Release)
                        End If
                    End If
                Else
                    ' Linie umbenennen
                    Dim linie1 As New frmAddLinie(m_ZallenixTranslate)
                    linie1.Text = m_ZallenixTranslate.Translatetext("RenameNode")
                    linie1.txtName.Text = AktNode.Text

                    If linie1.ShowDialog = Windows.Forms.DialogResult.OK Then

                        If linie1.txtName.Text <> String.Empty Then
                            AktNode.Text = linie1.txtName.Text
                            ' The key is rebuilt the same way AddMainNode and AddNode build it: a
                            ' node without a parent gets "mn_" plus the name, and a child gets the
                            ' parent key plus "_n_" plus the name. No duplicate check is run here.
                            AktNode.Key = If(AktNode.Parent Is Nothing, "mn_", AktNode.Parent.Key & "_n_") & linie1.txtName.Text
                            StatusBarMsg(String.Format(m_ZallenixTranslate.Translatetext("ChangeItem"), AktNode.Text), LogLevelEnum.Release)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Moves the selected node one place up among its siblings; the first sibling (index 0) stays
    ''' where it is.
    ''' </summary>
    Private Sub UpNode()
        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)
            Else
                Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)
                If AktNode.Index > 0 Then
                    AktNode.Reposition(AktNode.ParentNodesCollection, AktNode.Index - 1)
                    ' The node is selected again after Reposition so that repeated clicks keep
                    ' moving the same node.
                    AktNode.Selected = True
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub
    Private Sub DownNode()

        Try
            If TreeConfig.SelectedNodes.Count = 0 Then
                StatusBarMsg(m_ZallenixTranslate.Translatetext("NoItemSelect"), LogLevelEnum.Debug)
            Else
                Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)
                ' The last sibling is not moved down; for three siblings only indexes 0 and 1 can
                ' move down.
                If AktNode.Index < (AktNode.ParentNodesCollection.Count - 1) Then
                    AktNode.Reposition(AktNode.ParentNodesCollection, AktNode.Index + 1)          ' to reposition to down in the tree
                    AktNode.Selected = True
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub
#End Region
#Region "TreeView Import"
    ''' <summary>
    ''' Replaces the children of the selected node with a tree read from an XML file. Each Row with
    ''' exactly one Name and one Ip_Address becomes a path of branch nodes ending in a station.
    ''' </summary>
    Private Sub btnTorqueNetImport_Click(sender As System.Object, e As System.EventArgs) Handles btnTorqueNetImport.Click
        Dim OpenConfigF As New OpenFileDialog
        Dim xmlIn As New XmlDocument
        Dim NewNode As UltraTreeNode = Nothing

        Dim NewNodeName As String = String.Empty
        Dim NewSubNodeName As Object = New List(Of String)
        Dim NewLineNames As Object = New List(Of String)
        Dim IpAdressList As XmlNodeList = Nothing
        Dim NetNameList As XmlNodeList = Nothing


        Dim iMisserfolgsZaehler As Integer = 0

        Try
            ' Import needs a selected node that is not a station; keys containing "STATION;Host:"
            ' are the stations this import creates.
            If TreeConfig.SelectedNodes.Count = 0 OrElse TreeConfig.SelectedNodes(0).Key.Contains("STATION;Host:") Then
                MsgBox(m_ZallenixTranslate.Translatetext("ImportSelectRoot"), MsgBoxStyle.Information)
            Else
                ' The user must confirm, because the import below clears every existing child of
                ' the selected node.
                If MsgBox(m_ZallenixTranslate.Translatetext("WarningImportTreeView"), MsgBoxStyle.Exclamation + vbOKCancel, "mProRemote.NET Professional") = MsgBoxResult.Ok Then

                    OpenConfigF.Filter = "Extensible Markup Language|*.xml"
                    If OpenConfigF.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' With no resolver, loading the file does not fetch external resources
                        ' such as DTDs or entities referenced in it.
                        xmlIn.XmlResolver = Nothing
                        xmlIn.Load(OpenConfigF.FileName)

                        If OpenConfigF.FileName <> String.Empty Then
                            TreeConfig.SelectedNodes(0).Nodes.Clear()
                            Dim MyLineList As XmlNodeList = xmlIn.SelectNodes("//Row")
                            For i As Integer = 0 To MyLineList.Count - 1

                                ' Rows with a missing or repeated Name or Ip_Address are skipped
                                ' without being counted as failures.
                                If MyLineList.Item(i).SelectNodes("Name").Count = MyLineList.Item(i).SelectNodes("Ip_Address").Count And MyLineList.Item(i).SelectNodes("Name").Count = 1 Then

                                    IpAdressList = MyLineList(i).SelectNodes("Ip_Address")
                                    NetNameList = MyLineList(i).SelectNodes("Name")

                                    For j As Integer = 0 To NetNameList(0).InnerText.Split("/"c).Length - 1
                                        ' A row with an empty address adds no nodes, because every
                                        ' segment is skipped by this test.
                                        If IpAdressList(0).InnerText <> String.Empty Then
                                            NewNodeName = NetNameList(0).InnerText.Split("/"c)(j)
                                            ' An error on one segment is logged and counted, and
                                            ' the import carries on with the next segment.
                                            Try
                                                ' A single-segment Name puts the station directly
                                                ' under the selected node. A station whose key
                                                ' already exists there is not added again.
                                                If j = NetNameList(0).InnerText.Split("/"c).Length - 1 And j = 0 Then
                                                    If Not TreeConfig.SelectedNodes(0).Nodes.Exists("STATION;Host:" & IpAdressList(0).InnerText) Then
                                                        NewNode = TreeConfig.SelectedNodes(0).Nodes.Add("STATION;Host:" & IpAdressList(0).InnerText, NewNodeName)
                                                        NewNode.Override.NodeAppearance.Image = ImageList.Images.Item(4)
                                                        NewNode.Override.ItemHeight = 20                        'height of configuration node
                                                        NewNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                                                    End If
                                                ElseIf j <> NetNameList(0).InnerText.Split("/"c).Length - 1 And j = 0 Then
                                                    If Not TreeConfig.SelectedNodes(0).Nodes.Exists(TreeConfig.SelectedNodes(0).Key & "_" & NewNodeName) Then
                                                        NewNode = TreeConfig.SelectedNodes(0).Nodes.Add(TreeConfig.SelectedNodes(0).Key & "_" & NewNodeName, NewNodeName)
                                                        NewNode.Override.NodeAppearance.Image = ImageList.Images.Item(2)
                                                        NewNode.Override.ItemHeight = 20
                                                        NewNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                                                    Else
                                                        NewNode = TreeConfig.GetNodeByKey(TreeConfig.SelectedNodes(0).Key & "_" & NewNodeName)
                                                    End If
                                                ElseIf j = NetNameList(0).InnerText.Split("/"c).Length - 1 And j <> 0 Then
                                                    If Not NewNode.Nodes.Exists("STATION;Host:" & IpAdressList(0).InnerText) Then
                                                        NewNode = NewNode.Nodes.Add("STATION;Host:" & IpAdressList(0).InnerText, NewNodeName)
                                                        NewNode.Override.NodeAppearance.Image = ImageList.Images.Item(4)
                                                        NewNode.Override.ItemHeight = 20                        'height of configuration node
                                                        NewNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                                                    End If
                                                Else
                                                    If Not NewNode.Nodes.Exists(NewNode.Key & "_" & NewNodeName) Then
                                                        NewNode = NewNode.Nodes.Add(NewNode.Key & "_" & NewNodeName, NewNodeName)
                                                        NewNode.Override.NodeAppearance.Image = ImageList.Images.Item(2)
                                                        NewNode.Override.ItemHeight = 20
                                                        NewNode.Override.ImageSize = New System.Drawing.Size(20, 20)
                                                    Else
                                                        NewNode = NewNode.Nodes.Item(NewNode.Nodes.IndexOf(NewNode.Key & "_" & NewNodeName))
                                                    End If
                                                End If

                                            Catch ex As Exception
                                                log(ex.Message, LogLevelEnum.Release)
                                                iMisserfolgsZaehler += 1
                                            End Try
                                        End If
                                    Next
                                End If

                            Next
                            ' The selected node is expanded once, after all rows are processed, so
                            ' the imported nodes can be seen.
                            TreeConfig.SelectedNodes(0).Expanded = True

                        Else
                            MsgBox(m_ZallenixTranslate.Translatetext("KeineDateiAusgewaehlt", "MsgBox:  " & "Sub" & " btnImport_" & "Click "), MsgBoxStyle.Exclamation)
                        End If
                    End If
                End If
            End If

            ' Failed segments are reported together as one count at the end, not one message per
            ' error.
            If iMisserfolgsZaehler > 0 Then
                MsgBox(String.Format(m_ZallenixTranslate.Translatetext("CouldNotAddControllers"), iMisserfolgsZaehler), MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region
#Region "EditZweig und NewZweig"
    ''' <summary>
    ''' Parameter nodes never keep the selection: it moves to their parent, so commands that use
    ''' SelectedNodes(0) never see a parameter node.
    ''' </summary>
    Private Sub TreeConfig_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeConfig.AfterSelect

        If TreeConfig.SelectedNodes.Count > 0 Then
            Dim AktNode As UltraTreeNode = TreeConfig.SelectedNodes(0)
            Dim SelNodeKey As String = AktNode.Key
            If SelNodeKey.StartsWith("PARAMETER:") Then
                AktNode.Selected = False
                AktNode.Parent.Selected = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' A double click opens Edit for the current selection. The node under the pointer only matters
    ''' when it is a parameter node, in which case its parent is selected first, so Edit always
    ''' works on the parent.
    ''' </summary>
    Private Sub TreeConfig_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeConfig.MouseDoubleClick

        Dim AktNode As UltraTreeNode = Nothing
        AktNode = TreeConfig.GetNodeFromPoint(New Point(e.X, e.Y))
        Dim SelNodeKey As String = ""

        If AktNode IsNot Nothing Then
            If TreeConfig.SelectedNodes.Count > 0 Then
                SelNodeKey = AktNode.Key
                If SelNodeKey.StartsWith("PARAMETER:") Then
                    AktNode.Selected = False
                    AktNode.Parent.Selected = True
                End If
                Edit()
            End If
        End If

    End Sub

#End Region

End Class
