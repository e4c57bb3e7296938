Imports ZALLENIX.ZallenixLib

''' <summary>
''' The log book as frmMain sets it up: a named log in its own folder, then the settings applied.
''' </summary>
Public Class LogBuchTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "LogBuchTests_" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub WritesFiltersByLevelAndRotates()
        Dim log As New LogBuch("Test", m_Folder, "", LogLevelEnum.allg, 30, 30, False)
        log.MaxFiles = 2
        log.MaxSizeInMB = 1
        log.LogLevel = CByte(8)

        log.Log("shown", LogLevelEnum.Warnung)
        log.Log("hidden", LogLevelEnum.Debug, "")
        log.Log(New InvalidOperationException("broken"), LogLevelEnum.Exception, "")
        Dim text As String = File.ReadAllText(Path.Combine(m_Folder, String.Format("Test_{0:yyyyMMdd}.log", Now)))
        Assert.Contains("shown", text)
        Assert.Contains("broken", text)
        Assert.DoesNotContain("hidden", text)

        ' 600 KB a message: two messages fill a 1 MB file; six fill three files, of which two stay.
        Dim big As New String("x"c, 600 * 1024)
        For i As Integer = 1 To 6
            log.Log(i.ToString() & big)
        Next
        Dim files As String() = Directory.GetFiles(m_Folder, "Test_*.log")
        Assert.Equal(2, files.Length)
        Assert.True(files.All(Function(f) New FileInfo(f).Length < 2 * 1024 * 1024))
        Assert.Contains("6x", File.ReadAllText(files.OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last()))
    End Sub

End Class
