Imports System.Text
Imports CssLicensing
Imports Microsoft.Extensions.Logging

''' <summary>
''' The manager over a storage folder of its own, behind the licensing stand-in that refuses.
''' </summary>
Public Class MimevexLicenseManagerTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID-named storage folder per instance; the constructor only points the licensing setting
    ''' at it, and files are written into it after the manager is constructed.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "CssLicensingTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' My.Settings is Friend in CssLicensing; the setting is reached through its Default instance.
        Dim settings As Object = Type.GetType("CssLicensing.My.MySettings, CssLicensing").GetProperty("Default").GetValue(Nothing)
        ' Set through the settings' indexer by name; the value holds for the whole process, and
        ' AssemblyInfo turns off parallel runs so no other test class reads it meanwhile.
        settings("LicenseStorageLocation") = m_Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    ''' <summary>
    ''' Keeps each log entry as "Level: message" so the asserts can match on the level prefix and
    ''' the text.
    ''' </summary>
    Private Class ListLogger
        Implements ILogger
        Public ReadOnly Lines As New List(Of String)
        Public Sub Log(Of TState)(level As LogLevel, eventId As EventId, state As TState, ex As Exception, formatter As Func(Of TState, Exception, String)) Implements ILogger.Log
            ' The formatter renders the state and exception into the message text stored.
            Lines.Add(level.ToString() & ": " & formatter(state, ex))
        End Sub
        Public Function IsEnabled(level As LogLevel) As Boolean Implements ILogger.IsEnabled
            Return True
        End Function
        Public Function BeginScope(Of TState)(state As TState) As IDisposable Implements ILogger.BeginScope
            ' Scopes are not tracked, so Nothing is returned.
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The smallest license file the tests need: product name, activation key and the server date
    ''' in sortable "s" form, e.g. 2026-01-05T10:00:00.
    ''' </summary>
    Private Shared Function LicenseXml(key As String, serverDate As Date) As String
        Return $"<QuickLicenseManager><productName>mProRemote</productName><activationKey>{key}</activationKey><serverDate>{serverDate:s}</serverDate></QuickLicenseManager>"
    End Function

    <Fact>
    Public Sub LicenseFilesAreReadRefusedAndTheCountIsCached()
        Dim logger As New ListLogger
        Dim manager As New MimevexLicenseManager(logger)
        ' Written after the manager exists, so the manager reads the storage folder when asked,
        ' not only when constructed.
        File.WriteAllText(Path.Combine(m_Folder, "KEY1.cxl"), LicenseXml("KEY1", Date.UtcNow))

        ' The key file is read but refused: the overview is empty and the warning names the empty
        ' ComputerKey and the file.
        Assert.Empty(manager.GetLicenseOverview())
        Assert.Contains(logger.Lines, Function(l) l.StartsWith("Warning: CssLicenseInfo.ComputerKey is empty") AndAlso l.Contains("KEY1.cxl"))
        ' With no accepted license the count is zero; this first call fills the cache the second
        ' count relies on.
        Assert.Equal(0, manager.GetNumberOfAvailableLicenses("mProRemote-AutoBackup"))

        ' A file without a product name now breaks the overview, but the count comes from the cache.
        File.WriteAllText(Path.Combine(m_Folder, "BAD.cxl"), "<QuickLicenseManager/>")
        ' The overview now throws on BAD.cxl, while the count still comes back as zero from the
        ' cache, as the "cache hit" log line shows.
        Assert.Throws(Of CssLicensingException)(Function() manager.GetLicenseOverview())
        Assert.Equal(0, manager.GetNumberOfAvailableLicenses("mProRemote-AutoBackup"))
        Assert.Contains(logger.Lines, Function(l) l.Contains("cache hit"))
    End Sub

    <Fact>
    Public Sub CapabilityRequestUninstallsAnInstalledKey()
        ' Built without a logger.
        Dim manager As New MimevexLicenseManager()
        Dim installed = Path.Combine(m_Folder, "ABCD.cxl")
        File.WriteAllText(installed, LicenseXml("ABCD", Date.UtcNow))
        Dim request() As Byte = Nothing

        ' The key is given with a dash, yet the installed file ABCD.cxl is matched and removed, so
        ' the dash is dropped before the file is looked up.
        manager.CreateCapabilityRequest("AB-CD", 0, request)

        Assert.False(File.Exists(installed))
        Dim text = Encoding.UTF8.GetString(request)
        ' The request starts with a comment "0_", the key and a code; the captured code must
        ' reappear as is_deactcode, tying the header to the body.
        Dim head = RegularExpressions.Regex.Match(text, "^<!-- 0_ABCD_(\S+) -->")
        Assert.True(head.Success, text)
        Assert.Contains("is_avkey=ABCD", text)
        Assert.Contains("is_deactcode=" & head.Groups(1).Value & """", text)
        ' A key with no installed file is refused with an exception instead of giving a request.
        Assert.Throws(Of CssLicensingException)(Sub() manager.CreateCapabilityRequest("XY-Z", 0, request))
    End Sub

    <Fact>
    Public Sub CapabilityResponseIsStoredUnderItsKey()
        Dim manager As New MimevexLicenseManager()
        Dim xml = LicenseXml("KEY2", Date.UtcNow)
        ' A UTF-8 byte order mark is put in front; the stored file must equal the XML bytes
        ' without it.
        Dim response = Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes(xml)).ToArray()

        manager.LoadCapababilityResponse(response)

        Assert.Equal(Encoding.UTF8.GetBytes(xml), File.ReadAllBytes(Path.Combine(m_Folder, "KEY2.cxl")))
    End Sub

    <Fact>
    Public Sub CapabilityResponseIsRefused()
        Dim manager As New MimevexLicenseManager()
        Dim load = Sub(xml As String) manager.LoadCapababilityResponse(Encoding.UTF8.GetBytes(xml))

        ' Each response misses the key or the date, is 20 minutes old, or has a key with a path
        ' part, and each is refused with the message shown.
        Assert.Equal("Activation Key not found in File!", Assert.Throws(Of CssLicensingException)(Sub() load("<QuickLicenseManager><serverDate>2026-01-01</serverDate></QuickLicenseManager>")).Message)
        Assert.Equal("Server Date not found in File!", Assert.Throws(Of CssLicensingException)(Sub() load("<QuickLicenseManager><activationKey>K</activationKey></QuickLicenseManager>")).Message)
        Assert.Equal("Server Response is too old!", Assert.Throws(Of CssLicensingException)(Sub() load(LicenseXml("KEY3", Date.UtcNow.AddMinutes(-20)))).Message)
        Assert.StartsWith("Invalid activation Key", Assert.Throws(Of CssLicensingException)(Sub() load(LicenseXml("..\KEY4", Date.UtcNow))).Message)
        ' Refused responses write nothing, neither in the storage folder nor, for the "..\" key,
        ' in its parent.
        Assert.Empty(Directory.GetFiles(m_Folder))
        Assert.False(File.Exists(Path.Combine(m_Folder, "..", "KEY4.cxl")))
    End Sub

    <Fact>
    Public Sub ServerRequestEndsAtTheRefusal()
        Dim manager As New MimevexLicenseManager()
        Dim request() As Byte = Nothing
        Dim response() As Byte = Nothing
        manager.CreateCapabilityRequest("AB-CD", 1, request)

        ' The request is sent on to the server step, which fails with the key named without its
        ' dash; the response argument stays Nothing.
        Dim ex = Assert.Throws(Of CssLicensingException)(Sub() manager.GetCapabilityResponseFromServer(request, response))

        Assert.StartsWith("Can't get License information for Key 'ABCD'", ex.Message)
        Assert.Null(response)
    End Sub
End Class
