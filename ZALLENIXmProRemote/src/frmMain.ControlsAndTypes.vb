' Declares the main form's designer controls, a structure of controller and TM details with its
' nested record type, and an enum of tree commands. The WithEvents fields let handlers in other
' parts of this partial class bind through Handles clauses.
Imports System.Threading
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Documents.Excel
Imports System.ServiceProcess

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelStationsInfo As System.Windows.Forms.Panel
    Friend WithEvents tmrStOnline As System.Windows.Forms.Timer
    Friend WithEvents ucSoftwareHelp As ucSoftwareHelp
    Friend WithEvents DsBenutzerRechtClass1 As ZALLENIX.mProRemote.dsBenutzerRechtClass
    ''' <summary>
    ''' These dock areas are Private, so only code inside frmMain can reach them, unlike the Friend
    ''' fields.
    ''' </summary>
    Private WithEvents _frmMain_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Private WithEvents _frmMain_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Private WithEvents _frmMain_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Private WithEvents _frmMain_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Private WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents btnRemote As Infragistics.Win.Misc.UltraButton
    Private WithEvents btnPing As Infragistics.Win.Misc.UltraButton
    Private WithEvents gbOnline As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents Panel1 As Panel

#Region "Structure"

    ''' <summary>
    ''' TmInfo is declared without a size, so it is Nothing until an array is assigned.
    ''' </summary>
    Public Structure stConntrollerInfo
        Dim InfoDate As DateTime
        Dim ControllerSerialNumber As String
        Dim ControllerSapNumber As String
        Dim ControllerSoftwareInfo As String
        Dim ControllerSysdiskVersion As String
        Dim ControllerMppccVersion As String

        ''' <summary>
        ''' Nothing here ties TmCount to the length of TmInfo.
        ''' </summary>
        Dim TmCount As Integer
        Dim TmInfo() As stTmInfo
    End Structure

    Public Structure stTmInfo
        Dim TmNumber As Integer
        Dim TmSerialNumber As String
        Dim TmSoftwareNumber As String
    End Structure



#End Region

#Region "Enum"
    ''' <summary>
    ''' Explicit values fix each integer, so CType of 2 yields SwUpdate; an integer outside 0 to 3
    ''' converts without error but matches no member.
    ''' </summary>
    Enum TreeCommands
        Ping = 0
        Shortcut = 1
        SwUpdate = 2
        ReadSwVersion = 3
    End Enum

#End Region

End Class
