Imports System.Windows.Forms
Imports System.Reflection
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinStatusBar
Imports ZALLENIX.mProRemote

<Collection("MainWindow")>
Public Class ControllerInfoTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "ControllerInfoTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_StandIns As New List(Of Controller.StandIn)
    Private ReadOnly m_XdgConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(m_Folder, "config"))
        Dim settings As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
        settings("LicenseStorageLocation") = Path.Combine(m_Folder, "licence")
        Dim xsd As String = Path.Combine(Application.StartupPath, "ZallenixAssemblyData-1.0.xsd")
        If Not File.Exists(xsd) Then File.Copy(Path.Combine(ZALLENIX.ZallenixLib.Allgemein.AppPath(), "ZallenixAssemblyData-1.0.xsd"), xsd)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each standIn As Controller.StandIn In m_StandIns
            standIn.Dispose()
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_XdgConfig)
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub Explore()
        Dim tree As New UltraTree
        Dim hall As UltraTreeNode = tree.Nodes.Add("mn_Werk", "Werk").Nodes.Add("mn_Werk_n_Halle", "Halle")
        hall.Nodes.Add("STATION;Host:127.0.0.52", "Station 52")
        tree.SaveAsXml(Path.Combine(ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser(), "mProTree.xml"))
        m_StandIns.Add(New Controller.StandIn("127.0.0.52", Disk("127.0.0.52")))
        Console.WriteLine("StartupPath=" & Application.StartupPath & " appdata=" & ZALLENIX.ZallenixLib.Allgemein.AppDataPathCurrentUser())
        Dim form As New frmMain
        form.Show()
        Dim watch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < 15000
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Dim t As UltraTree = Member(Of UltraTree)(form, "TreeAuswahl")
        Dim st As UltraStatusBar = Member(Of UltraStatusBar)(form, "TreeStatusBar")
        For Each p As UltraStatusPanel In st.Panels
            Console.WriteLine("panel " & p.Key & " visible=" & p.Visible & " text=" & p.Text)
        Next
        Dim s As UltraTreeNode = t.GetNodeByKey("STATION;Host:127.0.0.52")
        For Each c As UltraTreeNodeCell In s.Cells
            Console.WriteLine("cell " & c.Column.Key & "=" & CStr(c.Value))
        Next
        form.Close()
        form.Dispose()
    End Sub

    Private Function Disk(address As String) As String
        Dim h0 As String = Path.Combine(m_Folder, address, "h0")
        Directory.CreateDirectory(Path.Combine(h0, "MPRO", "SwUpdate"))
        File.WriteAllText(Path.Combine(h0, "MPRO", "SwUpdate", "SwUpdate"), "module")
        File.WriteAllText(Path.Combine(h0, "MPRO", "SwUpdate", "swUpdateGenerateReport"), "module")
        Directory.CreateDirectory(Path.Combine(h0, "temp"))
        Directory.CreateDirectory(Path.Combine(h0, "SYS", "Assembly", "ControllerComplete,4500100,SN1001", "ControllerMainboard,4500200,MB2002", "Software,Sysdisk 2.4,", "Software,MPPCC 1.2,"))
        Return Path.Combine(m_Folder, address)
    End Function

    Private Shared Function Member(Of T)(target As Object, name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim field As FieldInfo = If(target.GetType().GetField("_" & name, flags), target.GetType().GetField(name, flags))
        Return CType(field.GetValue(target), T)
    End Function
End Class
