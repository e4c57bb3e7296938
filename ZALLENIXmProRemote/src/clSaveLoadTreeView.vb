' Persists the column layout of an UltraTree's active node, and a set of named integer sizes, in
' one per-user XML file backed by the typed dataset dsFormView. The constructor reads that file
' into dsData and then keeps references to its StationTreeView and Sizes tables, which every other
' method works on. Saving the tree rebuilds StationTreeView from the active node's cells and
' writes that table at once. Loading looks up each cell's column by index and key. Size entries
' change only in memory until SaveXmlFile writes the whole dataset.
Imports System.IO

Public Class clSaveLoadTreeView
    Private Const FileName As String = "mProRemoteTreeView.xml"

    Private dsData As New dsFormView
    Private dsTreeView As dsFormView.StationTreeViewDataTable
    Private dsFormSizes As dsFormView.SizesDataTable

    Public Sub New()
        ' Without the file the tables stay empty, so every lookup below returns -1.
        LoadXmlFile()
        dsTreeView = dsData.StationTreeView
        dsFormSizes = dsData.Sizes
    End Sub

    Public Sub SaveMProTreeView(TreeAuswahl As Infragistics.Win.UltraWinTree.UltraTree)
        If Not IsNothing(TreeAuswahl.ActiveNode) Then
            ' Cleared first so the table holds exactly one row per cell of the current active
            ' node; with no active node nothing is changed or written.
            dsTreeView.Clear()
            For i As Integer = 0 To TreeAuswahl.ActiveNode.Cells.Count - 1
                Dim Cell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell = TreeAuswahl.ActiveNode.Cells(i)
                Dim pos As Integer = Cell.Column.Index
                Dim Key As String = Cell.Column.Key
                Dim originX As Integer = Cell.Column.LayoutInfo.OriginX
                Dim width As Integer = Cell.Column.LayoutInfo.PreferredCellSize.Width
                dsTreeView.AddStationTreeViewRow(pos, Key, originX, width)
            Next i
            dsTreeView.WriteXml(GetHoleFilename)
        End If
    End Sub

    Public Sub LoadMProTreeView(ByRef TreeAuswahl As Infragistics.Win.UltraWinTree.UltraTree)

        If Not IsNothing(TreeAuswahl.ActiveNode) Then
            For i As Integer = 0 To TreeAuswahl.ActiveNode.Cells.Count - 1
                Dim Cell As Infragistics.Win.UltraWinTree.UltraTreeNodeCell = TreeAuswahl.ActiveNode.Cells(i)
                Dim pos As Integer = Cell.Column.Index
                Dim Key As String = Cell.Column.Key

                Dim width As Integer = GetColumnWidth(pos, Key)
                Dim originX As Integer = GetColumnPosition(pos, Key)
                ' -1 means no single matching row, so the column keeps its size; OriginX below is
                ' set regardless and then takes -1.
                If Not width < 0 Then
                    Cell.Column.LayoutInfo.PreferredCellSize = New Size(width, 20)
                    Cell.Column.LayoutInfo.PreferredLabelSize = New Size(width, 20)
                End If
                Cell.Column.LayoutInfo.OriginX = originX
            Next
        End If
    End Sub


    Public Sub ClearSizeInfosTable()
        dsFormSizes.Clear()
    End Sub

    Public Sub SaveSizeInfo(Key As String, Size As Integer)
        ' Apostrophes are doubled for the filter syntax: key Col'A becomes Name = 'Col''A'.
        Dim rows() As System.Data.DataRow = dsFormSizes.Select("Name = '" & Replace(Key, "'", "''") & "'")
        ' Only a single match is updated; with no match or with duplicates a new row is added
        ' whose first field is the current row count, so the first row gets 0 and the second 1.
        If rows.Count = 1 Then
            Dim Row As dsFormView.SizesRow = rows(0)
            Row.Size = Size
        Else
            dsFormSizes.AddSizesRow(dsFormSizes.Count, Key, Size)
        End If
    End Sub

    Public Function LoadSizeInfo(Key As String) As Integer
        Dim result As Integer = -1
        Dim rows() As System.Data.DataRow = dsFormSizes.Select("Name = '" & Replace(Key, "'", "''") & "'")
        If rows.Count = 1 Then
            Dim Row As dsFormView.SizesRow = rows(0)
            result = Row.Size
        End If
        Return result
    End Function

    Private Function GetColumnWidth(Idx As Integer, Key As String)
        Dim res As Integer = -1
        ' Index and key must both match exactly one row, so a column now at another index counts
        ' as not found.
        Dim rows() As System.Data.DataRow = dsTreeView.Select("ID = " & Idx & " and  ColumnName = '" & Replace(Key, "'", "''") & "'")
        If rows.Count = 1 Then
            Dim Row As dsFormView.StationTreeViewRow = rows(0)
            res = Row.ColumnWidth
        End If
        Return res
    End Function

    Private Function GetColumnPosition(Idx As Integer, Key As String)
        Dim res As Integer = -1
        Dim rows() As System.Data.DataRow = dsTreeView.Select("ID = " & Idx & " and  ColumnName = '" & Replace(Key, "'", "''") & "'")
        If rows.Count = 1 Then
            Dim Row As dsFormView.StationTreeViewRow = rows(0)
            res = Row.ColumnIdx
        End If
        Return res
    End Function

    Public Sub SaveXmlFile()
        dsData.WriteXml(GetHoleFileName())
    End Sub

    Private Sub LoadXmlFile()
        Dim fiFileInfo As New FileInfo(GetHoleFileName())
        If fiFileInfo.Exists Then
            dsData.ReadXml(fiFileInfo.FullName)
        End If
    End Sub

    Private Function GetHoleFileName() As String
        Return ZallenixLib.Allgemein.AppDataPathCurrentUser() & "\" & FileName
    End Function
End Class
