' Connects to an OPC server through the OPC Automation COM wrapper, registers a list of item IDs
' in one group, and polls them on a Windows Forms timer. It raises UpdateValues when an item's
' text value changes and ErrorMsg on failures. A constructor stores the server name and keys.
' ConnectOpc builds the server, group and items and starts the timer, the tick handler reads every
' item and compares it with a per-key cache, and DisconnectOpc stops the timer and releases the
' group and server. ReadValue gives a one-off read of a single key, and the shared OpcConnected
' flag gates reads, connects and disconnects.
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports ZALLENIX.ZallenixLib
Imports OPCAutomation

Public Class CPTOPC
    'Konfig Parameter
    Private OpcServerName As String
    Private OpcUpdateRate As Double   'Default 1000
    'OPC Values  
    Private ItemKeys() As String   'Keys of OPC Variables

    ''' <summary>
    ''' Last seen text per key, indexed like ItemKeys from 0; the tick handler raises UpdateValues
    ''' only when a freshly read value differs from this entry.
    ''' </summary>
    Private TempItem() As String ' temporary Item als change Detection

    ''' <summary>
    ''' Set True only after Connect has added the items and started the timer, and cleared first in
    ''' Disconnect; ConnectOpc and DisconnectOpc check it to skip repeated calls.
    ''' </summary>
    Private OpcConnected As Boolean

    Private WithEvents OPCMyServer As OPCServer
    Private WithEvents OPCMyGroups As OPCGroups
    Private WithEvents OPCMyGroup As OPCGroup
    Private OPCMyItems As OPCItems
    ''' <summary>
    ''' Both handle arrays are used from index 1 to match the OPC Automation item arrays, so index 0
    ''' stays unused.
    ''' </summary>
    Private cH() As Integer 'Client item Handles
    Private sH() As Integer 'Server item Handles

    Private m_Log As LogBuch

    ''' <summary>
    ''' A Windows Forms timer, so ticks run on the UI thread; it stays disabled until Connect
    ''' reaches the end of its setup.
    ''' </summary>
    Private WithEvents tmrOpcRefresh As System.Windows.Forms.Timer = New System.Windows.Forms.Timer

    Private m_ResMgr As ResourceManager = New ResourceManager("ZALLENIX.mProRemote.Strings", System.Reflection.Assembly.GetExecutingAssembly())
    Private ci As CultureInfo = New CultureInfo(My.Settings.CultureInfo)

    Public Event ErrorMsg(Meldung As String)
    Public Event UpdateValues(Key As String, value As String)

    ''' <summary>
    ''' Leaves the server name empty and sets no item keys; ConnectOpc(String) can supply the name
    ''' later.
    ''' </summary>
    Public Sub New(ByRef logBuch As LogBuch)
        OpcServerName = String.Empty
        OpcUpdateRate = 1000

        tmrOpcRefresh.Enabled = False
        tmrOpcRefresh.Interval = 1000

        m_Log = logBuch

    End Sub

    Public Sub New(OpcConnectionString As String, OpcItemKeys() As String, ByRef logBuch As LogBuch)
        m_Log = logBuch
        OpcServerName = OpcConnectionString

        OpcUpdateRate = 1000
        ' Set Global Configuration Variables
        setItemKeys(OpcItemKeys)

        tmrOpcRefresh.Enabled = False
        tmrOpcRefresh.Interval = 1000
    End Sub

    ''' <summary>
    ''' Returns True only when this call opened the connection; when already connected it returns
    ''' False, and when an exception escapes Connect it logs it and returns the default False.
    ''' </summary>
    Public Function ConnectOpc() As Boolean
        Dim Success As Boolean
        Try

            Success = False
            If OpcConnected = False Then
                Success = Connect()
            End If
            ConnectOpc = Success
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")

        End Try
    End Function

    ''' <summary>
    ''' The new server name is stored even when already connected, so it only takes effect on the
    ''' next connect after a disconnect.
    ''' </summary>
    Public Function ConnectOpc(OpcConnectionString As String) As Boolean
        Dim Success As Boolean
        Try

            Success = False
            OpcServerName = OpcConnectionString

            If OpcConnected = False Then
                Success = Connect()
            End If
            ConnectOpc = Success

        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Function

    Public Sub DisconnectOpc()
        Try

            If OpcConnected = True Then Disconnect()
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the group items in order until one's ID equals Key, so every item before the match is
    ''' read too. Returns True when no item matched; ErrMsg is set when the key is missing or the
    ''' found value is empty.
    ''' </summary>
    Public Function ReadValue(Key As String, ByRef Value As String, ByRef ErrMsg As String) As Boolean
        Dim KeyNotFound As Boolean = True

        ErrMsg = String.Empty
        Value = String.Empty

        Try
            If OpcConnected Then
                Dim opcItem As OPCItem
                For iCount As Integer = 1 To OPCMyGroup.OPCItems.Count

                    opcItem = OPCMyGroup.OPCItems(iCount)
                    opcItem.Read(2)

                    If opcItem.ItemID = Key Then
                        Value = opcItem.Value.ToString
                        KeyNotFound = False
                        Exit For
                    End If
                Next

                If Value = String.Empty Then
                    ErrMsg = String.Format(m_ResMgr.GetString("KeyNotFound"), Key)
                End If
            Else
                ErrMsg = m_ResMgr.GetString("OpcConnectionClosed", ci)
            End If


        Catch ex As Exception
            RaiseEvent ErrorMsg(String.Format(m_ResMgr.GetString("OpcKeyReadError"), Key))
            RaiseEvent ErrorMsg(ex.Message)
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try


        Return KeyNotFound
    End Function


    ''' <summary>
    ''' Copies the keys and sizes the handle arrays with upper bound Keys.Length, so with 3 keys cH
    ''' and sH get indexes 0 to 3 and use 1 to 3, while TempItem gets 0 to 2.
    ''' </summary>
    Private Sub setItemKeys(Keys() As String)
        Try
            ItemKeys = CType(Keys.Clone(), String())
            ReDim cH(Keys.Length)
            ReDim sH(Keys.Length)

            ReDim TempItem(Keys.Length - 1)

            m_Log.Log(String.Format(m_ResMgr.GetString("OpcKeyInitCount", ci), ItemKeys.Length), LogLevelEnum.Debug, "")
        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Sub


    Private Function Connect() As Boolean
        Dim Success As Boolean = False
        'Lokale Variable
        Try
            ' The upper bound equals the key count so the IDs can be stored at 1 to n, matching
            ' the handle arrays passed to AddItems.
            Dim ItemIDs(ItemKeys.Length) As String
            Dim ServerHandles As Array = Nothing
            Dim Errors As Array = Nothing

            Try
                m_Log.Log(String.Format(m_ResMgr.GetString("OpcOnConnect", ci), OpcServerName, System.Diagnostics.Process.GetCurrentProcess().SessionId.ToString), LogLevelEnum.Debug, "")

                OPCMyServer = New OPCServer()
                ' The process session ID is appended to the name, so server "X" in session 2
                ' connects to "X.2".
                OPCMyServer.Connect(OpcServerName + "." + System.Diagnostics.Process.GetCurrentProcess().SessionId.ToString)
                OPCMyGroups = OPCMyServer.OPCGroups 'Get list of groups at server
                'Group1 = The groups handle when added to the server 
                OPCMyGroup = OPCMyGroups.Add("Group1")

                'Select users perferences for group data
                OPCMyGroup.UpdateRate = CInt(OpcUpdateRate)

                ' The group is inactive and unsubscribed, so the server sends no change events;
                ' values arrive only through the explicit Read calls in the timer and in
                ' ReadValue.
                OPCMyGroup.IsActive = False
                OPCMyGroup.IsSubscribed = OPCMyGroup.IsActive
                OPCMyItems = OPCMyGroup.OPCItems


                For iCount As Integer = 1 To ItemKeys.Length
                    ItemIDs(iCount) = ItemKeys(iCount - 1)
                    ' The client handle equals the key's 1-based position, so handle 1 belongs to
                    ' ItemKeys(0).
                    cH(iCount) = iCount
                    m_Log.Log(String.Format(m_ResMgr.GetString("OpcItemAdded", ci), cH(iCount), ItemIDs(iCount)), LogLevelEnum.Debug, "")
                Next

                OPCMyItems.AddItems(ItemKeys.Length, ItemIDs, cH, ServerHandles, Errors)


                'Auftragen der Fehlermeldungen 
                For iCount As Integer = 1 To ItemKeys.Length
                    ' An item that fails keeps server handle 0 and only raises ErrorMsg; the
                    ' connection still counts as made.
                    If Errors(iCount) = 0 Then
                        sH(iCount) = ServerHandles(iCount)
                    Else
                        RaiseEvent ErrorMsg(String.Format(m_ResMgr.GetString("OpcItemAddError", ci), ItemKeys(iCount - 1)))
                    End If
                Next


                OpcConnected = True

                tmrOpcRefresh.Enabled = True
                tmrOpcRefresh.Start()
            Catch ex As Exception
                RaiseEvent ErrorMsg(String.Format(m_ResMgr.GetString("ConnectError", ci), OpcServerName, System.Diagnostics.Process.GetCurrentProcess().SessionId.ToString))
                m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
            End Try
        Finally
            ' The result comes from the flag in Finally, so it is True only if the code reached
            ' the line that sets OpcConnected.
            Success = OpcConnected
        End Try

        Connect = Success

    End Function


    Private Sub tmrOpcRefresh_Tick(sender As System.Object, e As System.EventArgs) Handles tmrOpcRefresh.Tick
        Try

            ' The timer is stopped while reading so a slow server cannot cause overlapping ticks.
            ' It restarts in Finally, also after a failed read.
            tmrOpcRefresh.Stop()

            If OpcConnected Then
                Dim opcItem As OPCItem

                For iCount As Integer = 1 To OPCMyGroup.OPCItems.Count

                    opcItem = OPCMyGroup.OPCItems(iCount)
                    opcItem.Read(2)

                    ' Each item is matched to its cache slot by ID, so the order of items in the
                    ' group need not follow the order of the keys.
                    For i As Integer = 0 To ItemKeys.Length - 1
                        If opcItem.ItemID = ItemKeys(i) Then
                            ' VB string comparison treats the initial Nothing as an empty string,
                            ' so a first read of an empty value raises no event, while any other
                            ' first value does.
                            If opcItem.Value.ToString <> TempItem(i) Then
                                TempItem(i) = opcItem.Value.ToString
                                RaiseEvent UpdateValues(ItemKeys(i), opcItem.Value.ToString)
                            End If
                        End If
                    Next
                Next

            End If


        Catch ex As Exception
            RaiseEvent ErrorMsg(m_ResMgr.GetString("OpcItemsReadError", ci) & ex.Message)
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        Finally
            tmrOpcRefresh.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer and clears OpcConnected before releasing the COM objects, so a later
    ''' ReadValue skips reading. The group is removed by its server handle before the server
    ''' disconnects, and any failure is only logged, with the flag left False.
    ''' </summary>
    Private Sub Disconnect()
        Try
            tmrOpcRefresh.Stop()
            OpcConnected = False
            OPCMyGroup.IsActive = False
            OPCMyGroups.Remove(OPCMyGroup.ServerHandle)
            OPCMyItems = Nothing
            OPCMyGroups = Nothing
            OPCMyGroup = Nothing
            OPCMyServer.Disconnect()
            OPCMyServer = Nothing

        Catch ex As Exception
            m_Log.Log(ex.ToString, LogLevelEnum.Error, "")
        End Try
    End Sub

End Class
