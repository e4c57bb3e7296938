''' <summary>
''' Holds one assembly record as a tree of AssembledComponent. Every load validates against
''' ZallenixAssemblyData-1.0.xsd in the startup folder, and the getters search the tree depth-first.
''' </summary>
Public Class clZallenixAssemblyData
    ''' <summary>
    ''' Unknown is 0, so a fresh AssembledComponent starts as Unknown, which AddNewComponent treats
    ''' as an empty slot.
    ''' </summary>
    Private Enum ZallenixAssemblyDataPartTyp
        Unknown = 0
        ControllerComplete
        ControllerMainboard
        TM
        Software
    End Enum
    ''' <summary>
    ''' One node of the tree. Children holds its child nodes and stays Nothing until the first child is added.
    ''' </summary>
    Private Structure AssembledComponent
        Dim UniqueSerialNumber As String
        Dim SapNumber As String
        Dim PartType As ZallenixAssemblyDataPartTyp
        Dim Children() As AssembledComponent
    End Structure

    ''' <summary>
    ''' Date.MinValue marks that no Date element has been taken yet.
    ''' </summary>
    Private m_XmlDateStamp As Date = Date.MinValue
    Private m_XmlFullFileName As String = String.Empty

    ''' <summary>
    ''' Set by verifyErrors during ValidateXml; while True, ParseXmlDataToStruct builds no tree, and
    ''' the message holds the last one reported.
    ''' </summary>
    Private m_ValidateError As Boolean = False
    Private m_ValidateErrorMsg As String = String.Empty

    ''' <summary>
    ''' Root of the tree: the first record parsed replaces it and later records are merged into it.
    ''' </summary>
    Private m_BaseComponent As AssembledComponent = Nothing

    ''' <summary>
    ''' Leaves the root at its default, so the getters return empty strings and getDate returns
    ''' Date.MinValue until ReadXmlDataString is called.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Load raises its exception to the caller for a missing or malformed file; validation and
    ''' parsing then follow as in ReadXmlDataString.
    ''' </summary>
    Public Sub New(XmlFullFileName As String)
        Dim Xml As New Xml.XmlDocument
        m_XmlFullFileName = XmlFullFileName
        Xml.Load(XmlFullFileName)
        ParseXmlDataToStruct(Xml)
    End Sub

    Public Sub ReadXmlDataString(xmlDataString As String)
        Dim Xml As New Xml.XmlDocument
        ' Drops anything before the first '<': for "ab<Root/>" startIdx is 2 and the text becomes
        ' "<Root/>". An index of 0 or -1 leaves the string unchanged.
        Dim startIdx As Integer = xmlDataString.IndexOf("<")
        If startIdx > 0 Then xmlDataString = xmlDataString.Substring(startIdx)
        Xml.LoadXml(xmlDataString)
        ParseXmlDataToStruct(Xml)
    End Sub

    ''' <summary>
    ''' Stays Date.MinValue when no Date element was parsed successfully.
    ''' </summary>
    Public ReadOnly Property getDate As Date
        Get
            Return m_XmlDateStamp
        End Get
    End Property

    Public ReadOnly Property getControllerSerialNumber As String
        Get
            Return SearchControllerSerialNumber(m_BaseComponent)
        End Get
    End Property

    Public ReadOnly Property getControllerSapNumber As String
        Get
            Return SearchControllerSapNumber(m_BaseComponent)
        End Get
    End Property

    Public ReadOnly Property getControllerSysdiskVersion As String
        Get
            ' The root has no parent, so an empty component is passed; its Unknown type keeps the
            ' root itself from matching.
            Dim empty As AssembledComponent = Nothing
            Return SearchControllerSysdiskVersion(m_BaseComponent, empty)
        End Get
    End Property

    Public ReadOnly Property getControllerMppccVersion As String
        Get
            Dim empty As AssembledComponent = Nothing
            Return SearchMppccVersion(m_BaseComponent, empty)
        End Get
    End Property

    Public ReadOnly Property getControllerInstalledSoftware As String
        Get
            Dim empty As AssembledComponent = Nothing
            Return SearchControllerSoftware(m_BaseComponent, empty)
        End Get
    End Property

#Region "Xml data Einlesen"
    Private Sub ParseXmlDataToStruct(XmlDoc As Xml.XmlDocument)
        ' Validation runs before ResetData, so an invalid document leaves the tree empty rather
        ' than holding the previous load.
        ValidateXml(XmlDoc)
        ResetData()
        If Not m_ValidateError And Not IsNothing(XmlDoc) Then
            Dim root As Xml.XmlNode = XmlDoc.DocumentElement
            Dim node As Xml.XmlNode = root.FirstChild
            ' Each element under the root is one record: it is built into a standalone component
            ' and then merged by AddNewComponent. A record that matches no node and finds no empty
            ' slot is dropped, since the Boolean result is ignored.
            Do Until node Is Nothing
                If node.NodeType = Xml.XmlNodeType.Element Then
                    Dim n As Xml.XmlNode = node.FirstChild
                    Dim Component As New AssembledComponent
                    Do Until n Is Nothing
                        If node.NodeType = Xml.XmlNodeType.Element Then
                            If Not IsNothing(n) Then
                                If n.Name = "Date" Then
                                    ' Only the first Date that parses is kept; a failed TryParse
                                    ' leaves dtr at MinValue, so a later Date element can still
                                    ' fill it.
                                    If Date.Compare(m_XmlDateStamp, Date.MinValue) = 0 Then
                                        Dim dtr As Date
                                        Date.TryParse(n.InnerText, dtr)
                                        m_XmlDateStamp = dtr
                                    End If
                                ElseIf n.Name = "BaseComponent" Then
                                    ParseBaseComonent(n, Component)
                                ElseIf n.Name = "AssembledComponents" Then
                                    ParseAssembledComponents(n, Component)
                                End If
                            End If
                        End If
                        n = n.NextSibling
                    Loop
                    ' Example: the first record fills the empty root; a later record with the same
                    ' type, SAP number and serial replaces that node's children with its own.
                    AddNewComponent(m_BaseComponent, Component)
                End If
                node = node.NextSibling
            Loop
        End If
    End Sub

    Private Sub ParseBaseComonent(xml_BaseComponent As Xml.XmlNode, ByRef BaseComonent As AssembledComponent)
        ' Each field is taken from the first child, the text node, of its element; an element with
        ' no content leaves the field Nothing, and unknown element names are ignored.
        Dim node As Xml.XmlNode = xml_BaseComponent.FirstChild
        Dim childNode As Xml.XmlNode = Nothing
        Do Until node Is Nothing
            If node.NodeType = Xml.XmlNodeType.Element Then
                childNode = node.FirstChild
                If Not IsNothing(childNode) Then
                    Select Case node.Name.ToString()
                        Case "UniqueSerialNumber"
                            BaseComonent.UniqueSerialNumber = childNode.Value.Trim()
                        Case "SapNumber"
                            BaseComonent.SapNumber = childNode.Value.Trim()
                        Case "PartType"
                            BaseComonent.PartType = ConvertPartyTyp(childNode.Value.Trim())
                    End Select
                End If
            End If
            node = node.NextSibling
        Loop
    End Sub

    ''' <summary>
    ''' Each element child adds one entry to Children. ReDim Preserve copies the array, so it grows by one
    ''' per element.
    ''' </summary>
    Private Sub ParseAssembledComponents(xml_AssembledComponents As Xml.XmlNode, ByRef BaseComonent As AssembledComponent)
        Dim node As Xml.XmlNode = xml_AssembledComponents.FirstChild
        Do Until node Is Nothing
            If node.NodeType = Xml.XmlNodeType.Element Then
                If IsNothing(BaseComonent.Children) Then
                    ' Passing the array element ByRef lets ParseBaseComonent fill the new last
                    ' slot in place.
                    ReDim Preserve BaseComonent.Children(0)
                Else
                    ReDim Preserve BaseComonent.Children(BaseComonent.Children.Count)
                End If
                ParseBaseComonent(node, BaseComonent.Children(BaseComonent.Children.Count - 1))
            End If
            node = node.NextSibling
        Loop
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match; any other text, including "controllercomplete", gives Unknown.
    ''' </summary>
    Private Function ConvertPartyTyp(PartType As String) As ZallenixAssemblyDataPartTyp
        Select Case PartType
            Case "ControllerComplete"
                Return ZallenixAssemblyDataPartTyp.ControllerComplete
            Case "ControllerMainboard"
                Return ZallenixAssemblyDataPartTyp.ControllerMainboard
            Case "Software"
                Return ZallenixAssemblyDataPartTyp.Software
            Case "TM"
                Return ZallenixAssemblyDataPartTyp.TM
            Case Else
                Return ZallenixAssemblyDataPartTyp.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Returns True once the component has been placed. The string comparisons follow VB rules,
    ''' where Nothing equals String.Empty, so the root cleared by ResetData counts as an empty slot.
    ''' </summary>
    Private Function AddNewComponent(ByRef BaseComponent As AssembledComponent, NewComponents As AssembledComponent) As Boolean
        Dim Ok As Boolean = False

        If BaseComponent.PartType = NewComponents.PartType And
            BaseComponent.SapNumber = NewComponents.SapNumber And
            BaseComponent.UniqueSerialNumber = NewComponents.UniqueSerialNumber Then   'Treffer dann die Unterstrukturen anfügen
            ' ReDim without Preserve discards the matched node's children and leaves every slot
            ' empty, so each recursive call takes the new child through the empty-node branch. A
            ' component without assembled components keeps the children it has.
            If Not IsNothing(NewComponents.Children) Then
                ReDim BaseComponent.Children(NewComponents.Children.Length - 1)
                For i As Integer = 0 To NewComponents.Children.Length - 1
                    AddNewComponent(BaseComponent.Children(i), NewComponents.Children(i))
                Next
            End If
            Ok = True
        ElseIf BaseComponent.PartType = ZallenixAssemblyDataPartTyp.Unknown And
            BaseComponent.SapNumber = String.Empty And
            BaseComponent.UniqueSerialNumber = String.Empty Then
            ' Structure assignment copies the fields, while the Children array itself is shared
            ' with the parsed record.
            BaseComponent = NewComponents
            Ok = True
        Else
            ' No match here: each child is tried depth-first, stopping at the first one that takes
            ' the component.
            If Not IsNothing(BaseComponent.Children) Then
                For i As Integer = 0 To BaseComponent.Children.Length - 1
                    Ok = AddNewComponent(BaseComponent.Children(i), NewComponents)
                    ' Setting the counter to Length ends the loop once Next increments it.
                    If Ok Then i = BaseComponent.Children.Length
                Next
            End If
        End If

        Return Ok
    End Function

    Private Sub ResetData()
        m_XmlDateStamp = Date.MinValue
        ' Children becomes a zero-length array rather than Nothing, so the search loops run zero
        ' times on an empty tree.
        m_BaseComponent.PartType = ZallenixAssemblyDataPartTyp.Unknown
        m_BaseComponent.SapNumber = Nothing
        m_BaseComponent.UniqueSerialNumber = Nothing
        m_BaseComponent.Children = New AssembledComponent() {}
    End Sub
#End Region

#Region "Informationen finden"
    ''' <summary>
    ''' Returns the serial of the first Mainboard or Complete node in pre-order. If that serial is
    ''' empty or Nothing, the caller's loop moves on to the next sibling, since Nothing compares
    ''' equal to String.Empty.
    ''' </summary>
    Private Function SearchControllerSerialNumber(ByRef component As AssembledComponent)
        Dim res As String = String.Empty
        If Not IsNothing(component) AndAlso
            (component.PartType = ZallenixAssemblyDataPartTyp.ControllerMainboard Or
             component.PartType = ZallenixAssemblyDataPartTyp.ControllerComplete) Then
            res = component.UniqueSerialNumber
        Else
            If Not IsNothing(component.Children) Then
                For i As Integer = 0 To component.Children.Length - 1
                    If res = String.Empty Then
                        res = SearchControllerSerialNumber(component.Children(i))
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Only ControllerMainboard matches here, unlike the serial search, which also accepts
    ''' ControllerComplete.
    ''' </summary>
    Private Function SearchControllerSapNumber(ByRef Component As AssembledComponent)
        Dim res As String = String.Empty
        If Component.PartType = ZallenixAssemblyDataPartTyp.ControllerMainboard Then
            res = Component.SapNumber
        Else
            If Not IsNothing(Component.Children) Then
                For i As Integer = 0 To Component.Children.Length - 1
                    If res = String.Empty Then
                        res = SearchControllerSapNumber(Component.Children(i))
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Returns the SapNumber of the first Software node whose direct parent is a Mainboard or
    ''' Complete controller; each recursion passes the current node as that parent.
    ''' </summary>
    Private Function SearchControllerSoftware(ByRef Component As AssembledComponent, ByRef BaseComponent As AssembledComponent)
        Dim res As String = String.Empty
        If Component.PartType = ZallenixAssemblyDataPartTyp.Software AndAlso
            Not IsNothing(BaseComponent) AndAlso
            Not IsNothing(Component.SapNumber) AndAlso
            (BaseComponent.PartType = ZallenixAssemblyDataPartTyp.ControllerMainboard Or
             BaseComponent.PartType = ZallenixAssemblyDataPartTyp.ControllerComplete) Then
            res = Component.SapNumber
        Else
            If Not IsNothing(Component.Children) Then
                For i As Integer = 0 To Component.Children.Length - 1
                    If res = String.Empty Then
                        res = SearchControllerSoftware(Component.Children(i), Component)
                    End If
                Next
            End If
        End If
        Return res
    End Function

    Private Function SearchControllerSysdiskVersion(ByRef Component As AssembledComponent, ByRef BaseComponent As AssembledComponent) As String
        Dim res As String = String.Empty
        If Component.PartType = ZallenixAssemblyDataPartTyp.Software AndAlso
            Not IsNothing(BaseComponent) AndAlso
            (BaseComponent.PartType = ZallenixAssemblyDataPartTyp.ControllerMainboard Or
             BaseComponent.PartType = ZallenixAssemblyDataPartTyp.ControllerComplete) Then
            ' The <> "" test is False for Nothing as well, so StartsWith is never called on
            ' Nothing. A SapNumber of "Sysdisk  A1 " yields "A1"; an entry without the prefix
            ' yields empty, and the search moves on to the next sibling.
            If Component.SapNumber <> "" Then
                If Component.SapNumber.StartsWith("Sysdisk") Then
                    res = Component.SapNumber.Substring("Sysdisk".Length).Trim()
                End If
            End If
        Else
            If Not IsNothing(Component.Children) Then
                For i As Integer = 0 To Component.Children.Length - 1
                    If res = String.Empty Then
                        res = SearchControllerSysdiskVersion(Component.Children(i), Component)
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Looks for Software nested directly under another Software node rather than under a
    ''' controller; the MPPCC prefix is stripped and the rest trimmed.
    ''' </summary>
    Private Function SearchMppccVersion(ByRef component As AssembledComponent, ByRef baseComponent As AssembledComponent)
        Dim res As String = String.Empty
        If component.PartType = ZallenixAssemblyDataPartTyp.Software AndAlso
            Not IsNothing(baseComponent) AndAlso
            (baseComponent.PartType = ZallenixAssemblyDataPartTyp.Software) Then
            If component.SapNumber <> "" AndAlso component.SapNumber.StartsWith("MPPCC") Then
                res = component.SapNumber.Substring("MPPCC".Length).Trim()
            End If
        Else
            If Not IsNothing(component.Children) Then
                For i As Integer = 0 To component.Children.Length - 1
                    If res = String.Empty Then
                        res = SearchMppccVersion(component.Children(i), component)
                    End If
                Next
            End If
        End If
        Return res
    End Function
#End Region

#Region "xsd"
    Private Sub ValidateXml(XmlDoc As Xml.XmlDocument)
        Dim eventHandler As Xml.Schema.ValidationEventHandler
        m_ValidateError = False
        XmlDoc.Schemas.Add(Nothing, Application.StartupPath & "\ZallenixAssemblyData-1.0.xsd")
        eventHandler = AddressOf Me.verifyErrors
        ' With a handler passed, Validate reports problems through verifyErrors instead of
        ' throwing, so the flag reset above is what the parser reads.
        XmlDoc.Validate(eventHandler)
    End Sub

    Private Sub verifyErrors(sender As Object, args As Xml.Schema.ValidationEventArgs)
        ' Warnings also count as failures, so any schema warning stops the tree from being built.
        If args.Severity = Xml.Schema.XmlSeverityType.Error Or
            args.Severity = Xml.Schema.XmlSeverityType.Warning Then
            m_ValidateErrorMsg = args.Message
            m_ValidateError = True
        End If
    End Sub
#End Region

End Class
