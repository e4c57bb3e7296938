Imports Microsoft.Extensions.Logging
Imports System.Runtime.Caching
Imports QlmLicenseLib
Imports System.IO
Imports System.Runtime.Serialization

Public Class MimevexLicenseManager
    ''' <summary>
    ''' Folder that holds one license file per activation key, named "&lt;key&gt;.cxl". It is set
    ''' once in the constructor and read by every method that touches license files.
    ''' </summary>
    Private ReadOnly m_StorageLocation As String = String.Empty
    ''' <summary>
    ''' Each instance owns its own cache. It maps a feature name to the available count computed by
    ''' GetNumberOfAvailableLicenses.
    ''' </summary>
    Private ReadOnly m_Cache As New MemoryCache("LicenseCache", Nothing)
    Private m_Logger As ILogger
    ''' <summary>
    ''' Single license engine shared by all methods. SetKeys changes its public keys before each
    ''' license file is read, so calls that read files and calls that use those keys depend on the
    ''' order they run in.
    ''' </summary>
    Private m_LicenseManager As New QlmLicense
    Public Sub New()
        Me.New(Nothing)
    End Sub
    ''' <summary>
    ''' Logging starts enabled, but with a Nothing logger every Log call does nothing. The storage
    ''' folder comes from the LicenseStorageLocation setting when it is non-empty. Otherwise it is a
    ''' fixed subfolder of CommonDocuments, and construction throws if that folder cannot be
    ''' resolved.
    ''' </summary>
    Public Sub New(logger As ILogger)
        LogEnabled = True
        m_Logger = logger
        m_LicenseManager.DefaultWebServiceUrl = "http://licensing-uat.example/QlmLicenseServer/qlmservice.asmx"
        m_LicenseManager.LicenseEngineLibrary = CType(1, ELicenseEngineLibrary)
        m_LicenseManager.CommunicationEncryptionKey = "{COMMUNICATION-ENCRYPTION-KEY}"
        m_LicenseManager.StoreKeysLocation = CType(1, EStoreKeysTo)
        m_LicenseManager.StoreKeysOptions = CType(3, EStoreKeysOptions)
        m_LicenseManager.ValidateOnServer = False
        m_LicenseManager.PublishAnalytics = False
        m_LicenseManager.EvaluationPerUser = True
        m_LicenseManager.EnableMultibyte = True
        m_LicenseManager.ExpiryDateRoundHoursUp = True
        m_LicenseManager.EnableSoapExtension = True
        m_LicenseManager.EnableClientLanguageDetection = True
        If My.Settings.LicenseStorageLocation = String.Empty Then
            If Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).Trim() = String.Empty Then
                Throw New DirectoryNotFoundException(String.Format("CommonDocuments folder is not set in environment for {0}", Environment.UserName))
            End If
            m_StorageLocation = String.Format("{0}\BrateVan\CLS", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments))
        Else
            m_StorageLocation = My.Settings.LicenseStorageLocation
        End If
        ' The folder is created up front so that later GetFiles, OpenWrite and Delete calls find
        ' an existing directory.
        Dim storageLocation = New DirectoryInfo(m_StorageLocation)
        If Not storageLocation.Exists Then storageLocation.Create()
        Log("CSS Licensing successfully initialized.", LogLevel.Debug)
    End Sub
    Public ReadOnly Property TrustedStorageLocation As String
        Get
            Return m_StorageLocation
        End Get
    End Property
    ''' <summary>
    ''' Combines the local host name (from resolving the empty host string) with the engine's
    ''' computer ID for the same binding used for activation. An example result is "HOST (ID)".
    ''' </summary>
    Public ReadOnly Property DeviceName As String
        Get
            Return String.Format("{0} ({1})", System.Net.Dns.GetHostEntry("").HostName, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)))
        End Get
    End Property
    Public Property LogEnabled As Boolean
    ''' <summary>
    ''' On a cache miss, sums InstallCount over every overview entry whose name matches. A Nothing
    ''' count sets the running total to 1, and later counts add to it. For example, counts 2,
    ''' Nothing, 3 give 2, then 1, then 4. The result is cached for 8 hours, including 0 when no
    ''' entry matches.
    ''' </summary>
    Public Function GetNumberOfAvailableLicenses(featureName As String) As Integer
        Dim result As Integer
        Dim start = Now
        ' The lookup happens once, and the same cacheItem value later decides whether the timing
        ' log says "cache hit" or "cache miss".
        Dim cacheItem = m_Cache.Get(featureName)
        If IsNothing(cacheItem) Then
            Dim overview = GetLicenseOverview()
            For Each entry In overview
                If entry.FeatureName = featureName Then
                    If IsNothing(entry.InstallCount) Then
                        result = 1
                    Else
                        result += entry.InstallCount
                    End If
                End If
            Next
            ' The expiry is absolute, so a cached count is reused for 8 hours after it is
            ' computed. Files added or removed in that time do not change it.
            Dim expiryTime = Now.AddHours(8) ' 8 Hours
            Log(String.Format("Adding Item {0} (Value = {1}, ExpiryTime = {2}) to Cache.", featureName, result, expiryTime), LogLevel.Debug)
            m_Cache.Add(featureName, result, expiryTime)
        Else
            ' A cached value is always the Integer stored on a miss.
            result = CInt(cacheItem)
        End If
        Log(String.Format("GetNumberOfAvailableLicenses for {0} took {1} ms [", featureName, Now.Subtract(start).TotalMilliseconds) & IIf(IsNothing(cacheItem), "cache miss", "cache hit") & String.Format("] (Result = {0})", result), LogLevel.Debug)
        Return result
    End Function
    ''' <summary>
    ''' Scans every *.cxl file in the storage folder and returns one FeatureInfo per usable,
    ''' unexpired product property. Unreadable files, mismatched file names, duplicate keys and
    ''' licenses for another machine are logged and skipped rather than thrown. An unknown property
    ''' type throws and ends the whole scan.
    ''' </summary>
    Public Function GetLicenseOverview() As List(Of FeatureInfo)
        Log("GetLicenseOverview called.", LogLevel.Debug)
        Dim result As New List(Of FeatureInfo)
        Dim storageLocation = New DirectoryInfo(m_StorageLocation)
        ' Activation keys already handled in this scan. A key is recorded even when its computer
        ' ID does not match, so a second file with that key is reported as a duplicate.
        Dim activationIds As New List(Of String)
        For Each fi In storageLocation.GetFiles("*.cxl")
            Using sr = fi.OpenText()
                Dim licenseXml = sr.ReadToEnd()
                Dim licInfo As LicenseInfo
                Dim info = ""
                Dim results = ""
                ' Must run before ReadLicenseXml, because it loads the public keys for this file's
                ' product into the shared engine.
                SetKeys(licenseXml)
                licInfo = m_LicenseManager.ReadLicenseXml(licenseXml, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), info)
                ' A non-zero server error or an empty computer key rejects the file. The empty-key
                ' case logs the raw info; otherwise the engine's parsed explanation is logged.
                If licInfo.ServerErrorCode <> 0 Or licInfo.ComputerKey = "" Then
                    If licInfo.ComputerKey = "" Then
                        Log(String.Format("CssLicenseInfo.ComputerKey is empty for file: {0}, CssLicenseInfo.ServerErrorCode = {1}, CssLicenseInfo.ErrorMessage = {2}", fi.FullName, licInfo.ServerErrorCode, licInfo.ErrorMessage), LogLevel.Warning)
                        If info.Length > 0 Then Log(info, LogLevel.Warning)
                    Else
                        m_LicenseManager.ParseResults(info, licInfo, results)
                        Log(results, LogLevel.Warning)
                    End If
                Else
                    ' The file name must be exactly the activation key plus ".cxl", the same name
                    ' that GetLicenseFilePath produces when a response is saved.
                    If fi.Name = licInfo.ActivationKey + ".cxl" Then
                        If Not activationIds.Contains(licInfo.ActivationKey) Then
                            Dim expired = False
                            Dim results1 = ""
                            ' Only licenses registered to this machine's computer ID, using the
                            ' same binding as activation, contribute features.
                            If licInfo.RegisteredComputerID = m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)) Then
                                Dim properties = m_LicenseManager.ParseProductProperties(licenseXml, info)
                                ' A non-empty info after ParseProductProperties is treated as a
                                ' parse failure, and the file contributes nothing.
                                If info = "" Then
                                    For Each prop In properties.GetProperties
                                        ' Nothing here means an unlimited count. Zero or a
                                        ' negative count drops the property below.
                                        Dim count As Nullable(Of Integer)

                                        If prop.Type = "string" Then
                                            count = Nothing
                                        ElseIf prop.Type = "bool" Then
                                            ' A bool property that is "True" becomes unlimited.
                                            ' Any other value becomes 0, so the feature is
                                            ' filtered out.
                                            count = IIf(prop.PropValue = "True", Nothing, 0)
                                        ElseIf prop.Type = "int" Then
                                            ' The int property value is converted implicitly from
                                            ' PropValue to Integer.
                                            count = prop.PropValue
                                        Else
                                            Throw New NotImplementedException(String.Format("Type {0} not implemented!", prop.Type))
                                        End If
                                        ' The effective expiry is the later of the property's
                                        ' expiry and the license's expiry. For example, if the
                                        ' property has Date.MinValue and the license has a real
                                        ' date, the license date wins.
                                        Dim expiryDate = New Date?(prop.ExpiryDate)
                                        If licInfo.ExpiryDate > expiryDate Then
                                            expiryDate = licInfo.ExpiryDate
                                        End If
                                        Dim expired2 As Boolean
                                        ' Date.MinValue on both sides means no expiry: the feature
                                        ' is never expired and is stored with a Nothing
                                        ' expiration.
                                        If expiryDate = Date.MinValue Then
                                            expiryDate = Nothing
                                            expired2 = False
                                        Else
                                            expired2 = Now > expiryDate
                                        End If
                                        ' A feature is kept when it is unlimited or has a positive
                                        ' count, and is not expired. Only expired features are
                                        ' logged when dropped; zero-count ones are dropped
                                        ' silently.
                                        If (IsNothing(count) OrElse count > 0) AndAlso Not expired2 Then
                                            ' The version is "Major.Minor" of the license, and the
                                            ' install date is the file's creation time.
                                            result.Add(New FeatureInfo(prop.Name, $"{licInfo.MajorVersion}.{licInfo.MinorVersion}", count, prop.LastValueUpdate, fi.CreationTime, expiryDate))
                                        Else
                                            If expired2 Then
                                                Log(String.Format("Expired Feature ignored: {0} ExpiryDate: {1}, count: {2}", prop.Name, expiryDate, count), LogLevel.Debug)
                                            End If
                                        End If
                                    Next
                                Else
                                    Log(info, LogLevel.Warning)
                                End If
                            Else
                                Log(String.Format("RegisteredComputerID {0} does not match ID {1}! File: {2}", licInfo.RegisteredComputerID, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), fi.FullName), LogLevel.Warning)
                            End If
                            activationIds.Add(licInfo.ActivationKey)
                        Else
                            Log(String.Format("Duplicated activation Key in CLS Folder: {0}", licInfo.ActivationKey), LogLevel.Warning)
                        End If
                    Else
                        Log(String.Format("Filename {0} != activation Key {1}!", fi.Name, licInfo.ActivationKey), LogLevel.Warning)
                    End If
                End If
            End Using
        Next
        Return result
    End Function
    ''' <summary>
    ''' Reads productName from the license XML, then finds that product in CssProducts.xml beside
    ''' the executing assembly and copies its two public keys into the engine. A missing product
    ''' name throws. A missing key is only logged, and the engine keeps whatever key an earlier call
    ''' set.
    ''' </summary>
    Private Sub SetKeys(LicenseStringXml As String)
        Dim licenseDocument As New Xml.XmlDocument()
        licenseDocument.LoadXml(LicenseStringXml)
        Dim productNode = licenseDocument.SelectSingleNode("/QuickLicenseManager/productName")
        If IsNothing(productNode) Then Throw New CssLicensingException("productName not found in License XML file!")
        Dim productName = productNode.InnerText
        ' CodeBase is converted through Uri to get a local file-system path of the assembly, from
        ' which the configuration file's folder is taken.
        Dim codeBasePath = New Uri(Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath
        Dim di As New FileInfo(Path.GetDirectoryName(codeBasePath) + "\CssProducts.xml")
        Dim xmlProducts = ""
        Using sr = di.OpenText()
            xmlProducts = sr.ReadToEnd()
        End Using
        Dim xmlProductConfig As New Xml.XmlDocument()
        xmlProductConfig.LoadXml(xmlProducts)
        ' The product name is inserted directly into the XPath predicate, so the Name element must
        ' match it exactly.
        productNode = xmlProductConfig.SelectSingleNode($"/CssProducts/Product[Name='{productName}']/PublicKey")
        If IsNothing(productNode) Then
            Log($"PublicKey for {productName} not found in CssProducts.xml!", LogLevel.Warning)
        Else
            m_LicenseManager.PublicKey = productNode.InnerText
        End If
        productNode = xmlProductConfig.SelectSingleNode($"/CssProducts/Product[Name='{productName}']/RsaPublicKey")
        If IsNothing(productNode) Then
            Log($"RsaPublicKey for {productName} not found in CssProducts.xml!", LogLevel.Warning)
        Else
            m_LicenseManager.RsaPublicKey = productNode.InnerText
        End If
    End Sub
    ''' <summary>
    ''' Builds the offline request file for activating (numberOfCopies non-zero) or releasing (zero)
    ''' a key on this machine. Any local license file for the key is deleted first. Releasing a key
    ''' that has no local file throws. The request bytes are UTF-8 text that
    ''' GetCapabilityResponseFromServer parses back.
    ''' </summary>
    Public Sub CreateCapabilityRequest(activationId As String, numberOfCopies As Integer, ByRef requestBuffer() As Byte, Optional useUatSystem As Boolean = False)
        ' Dashes are stripped so the key matches the file name and the form used in the request.
        ' For example, "AB-CD" becomes "ABCD".
        activationId = activationId.Replace("-", "")
        Dim di = New FileInfo(GetLicenseFilePath(activationId))
        If di.Exists Then
            di.Delete()
        Else
            If numberOfCopies = 0 Then Throw New CssLicensingException(String.Format("Can't uninstall License {0} - Key not found!", activationId))
        End If
        ' The deactivation code is created for this machine's computer ID and embedded in both the
        ' request header and the Deactivate link.
        Dim deactivationCode = m_LicenseManager.CreateDeactivationCode(activationId, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), CType(9, ELicenseBinding))
        Dim requestString = CreateRequestString(useUatSystem, numberOfCopies, activationId, deactivationCode, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)))
        requestBuffer = System.Text.Encoding.UTF8.GetBytes(requestString)
        Log(String.Format("Request for activation Id {0} with {1} copies created.", activationId, numberOfCopies), LogLevel.Information)
    End Sub
    ''' <summary>
    ''' Accepts a server response, stores it as "&lt;activationKey&gt;.cxl" in the storage folder,
    ''' and replaces any existing file. The response must contain activationKey and serverDate. It
    ''' is rejected if the server date is more than 15 minutes older than the current UTC time.
    ''' </summary>
    Public Sub LoadCapababilityResponse(responseBuffer() As Byte)
        ' The byte-order mark is removed before decoding and before writing, so the saved file
        ' starts with the XML text.
        RemoveUtf8Bom(responseBuffer)
        Dim responseString = System.Text.Encoding.UTF8.GetString(responseBuffer)
        Dim responseDocument As New Xml.XmlDocument()
        responseDocument.LoadXml(responseString)
        Dim activationKeyNode = responseDocument.SelectSingleNode("/QuickLicenseManager/activationKey")
        If IsNothing(activationKeyNode) Then Throw New CssLicensingException("Activation Key not found in File!")
        Dim activationKey = activationKeyNode.InnerText
        Dim serverDateNode = responseDocument.SelectSingleNode("/QuickLicenseManager/serverDate")
        If IsNothing(serverDateNode) Then Throw New CssLicensingException("Server Date not found in File!")
        Dim serverDate = Date.Parse(serverDateNode.InnerText)
        ' For example, a serverDate 20 minutes behind current UTC is refused, while one 10 minutes
        ' behind is accepted.
        If serverDate < Now.ToUniversalTime.Subtract(TimeSpan.FromMinutes(15)) Then Throw New CssLicensingException("Server Response is too old!")
        ' GetLicenseFilePath throws if the key would place the file outside the storage folder.
        Dim filePath = GetLicenseFilePath(activationKey)
        Dim fi = New FileInfo(filePath)
        ' The old file is deleted first because OpenWrite does not truncate. Without the delete, a
        ' shorter response would leave trailing bytes from the previous file.
        If fi.Exists Then
            fi.Delete()
        End If
        Using fs = fi.OpenWrite()
            fs.Write(responseBuffer, 0, responseBuffer.Length)
        End Using
        Log("Response processed.", LogLevel.Debug)
    End Sub
    ''' <summary>
    ''' Sends an offline request to the license server and returns the license file. The request
    ''' header "&lt;!-- N_KEY_CODE --&gt;" supplies the copy count and key. N of 0 releases the key
    ''' on the server; any other N activates it for this machine. binResponse is only assigned when
    ''' GetLicenseFile succeeds.
    ''' </summary>
    Public Sub GetCapabilityResponseFromServer(binRequest() As Byte, ByRef binResponse() As Byte, Optional useUatSystem As Boolean = False)
        Dim serviceUrl As String
        Dim info As String = ""
        Dim Response = System.Text.Encoding.UTF8.GetString(binRequest)
        Dim activationKey = Response.Substring(Response.IndexOf("_") + 1)
        ' Start index 4 is the space after "<!--", which Integer conversion ignores. For example,
        ' for "<!-- 3_ABC_XYZ -->" the first "_" is at 6, so Substring(4, 2) is " 3", giving 3.
        Dim addLicense = CType(Response.Substring(4, Response.IndexOf("_") - 4), Integer)
        Dim transcript = ""

        ' Continuing the example, the text after the first "_" is "ABC_XYZ -->...", and cutting at
        ' the next "_" leaves the key "ABC".
        activationKey = activationKey.Substring(0, activationKey.IndexOf("_"))
        ' useUatSystem chooses which of two fixed server addresses receives all calls in this
        ' method.
        If useUatSystem Then
            serviceUrl = "http://licensing-uat.example/QlmLicenseServer/qlmservice.asmx"
        Else
            serviceUrl = "https://software.example/QlmLicenseServer/qlmservice.asmx"
        End If
        Log($"Sending Request to {serviceUrl}", LogLevel.Debug)

        Dim webTranscript = ""
        Dim licInfo As LicenseInfo = m_LicenseManager.GetLicenseInfo(serviceUrl, activationKey, False, webTranscript, info)
        If IsNothing(licInfo) Then
            m_LicenseManager.ParseResults(info, licInfo, transcript)
            If transcript <> "" Then
                transcript = $"Can't get License information for Key '{activationKey}' - Response from Server:{Environment.NewLine}{Environment.NewLine}{transcript}{Environment.NewLine}{Environment.NewLine}Please check if the Key was typed in correctly!"
                Throw New CssLicensingException(transcript)
            End If
        End If
        ' The product is defined from the server's license info before activating or releasing, so
        ' the engine works with that product ID and version.
        m_LicenseManager.DefineProduct(licInfo.ProductID, "", licInfo.MajorVersion, licInfo.MinorVersion, "", "")
        If addLicense = 0 Then
            m_LicenseManager.ReleaseLicense(serviceUrl, activationKey, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), info)
        Else
            m_LicenseManager.ActivateLicense(serviceUrl, activationKey, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), Net.Dns.GetHostEntry("").HostName, "", "", info)
        End If
        ' ParseResults fills licInfo.ServerErrorCode from the last call's info, and the next line
        ' turns a non-zero code into an exception carrying the parsed transcript.
        m_LicenseManager.ParseResults(info, licInfo, transcript)
        ' Deal with server errors here
        If licInfo.ServerErrorCode <> 0 Then Throw New CssLicensingException(transcript)
        If m_LicenseManager.GetLicenseFile(serviceUrl, activationKey, licInfo.ComputerKey, m_LicenseManager.GetComputerID(CType(9, ELicenseBinding)), info) Then
            binResponse = System.Text.Encoding.UTF8.GetBytes(info)
        End If
        m_LicenseManager.ParseResults(info, licInfo, transcript)
        ' After fetching the license file, error code 219 is tolerated as well as 0. Any other
        ' code throws.
        If licInfo.ServerErrorCode <> 0 And licInfo.ServerErrorCode <> 219 Then Throw New CssLicensingException(transcript)
    End Sub
    ''' <summary>
    ''' Builds a map from executable or DLL path to file version, taken from the BrateVan folders
    ''' under both Program Files locations, scanned recursively.
    ''' </summary>
    Private Function GetInstalledAlroLinVersions() As Collections.Specialized.NameValueCollection
        Dim result As New System.Collections.Specialized.NameValueCollection
        Dim provDirectoryInfo As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\BrateVan")
        If provDirectoryInfo.Exists Then
            For Each dirInfo In provDirectoryInfo.GetDirectories
                GetExecutableVersions(dirInfo, result)
            Next
        End If
        provDirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) + "\BrateVan")
        If provDirectoryInfo.Exists Then
            For Each dirInfo In provDirectoryInfo.GetDirectories
                GetExecutableVersions(dirInfo, result)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Recurses depth-first through all subfolders. The key is the path after "Group\"; if that
    ''' text is absent, IndexOf gives -1 and the key starts at the path's sixth character. Paths
    ''' containing "x86" after their first character get " (x86)" appended. A repeated key adds
    ''' another value under that key.
    ''' </summary>
    Private Sub GetExecutableVersions(di As DirectoryInfo, ByRef list As Collections.Specialized.NameValueCollection)
        For Each fi In di.GetFiles
            If fi.Extension = ".dll" Or fi.Extension = ".exe" Then
                Dim versionInfo = FileVersionInfo.GetVersionInfo(fi.FullName)
                If fi.FullName.IndexOf("x86") > 0 Then
                    list.Add(fi.FullName.Substring(fi.FullName.IndexOf("Group\") + 6) + " (x86)", versionInfo.FileVersion)
                Else
                    list.Add(fi.FullName.Substring(fi.FullName.IndexOf("Group\") + 6), versionInfo.FileVersion)
                End If
            End If
        Next
        For Each subDi In di.GetDirectories
            GetExecutableVersions(subDi, list)
        Next
    End Sub
    ''' <summary>
    ''' Resolves "&lt;storage&gt;\&lt;key&gt;.cxl" to a full path and accepts it only if it lies
    ''' under the storage folder. A trailing separator is forced onto the base so that a sibling
    ''' folder sharing the prefix does not pass. For example, a key of "..\x" resolves beside the
    ''' folder and throws.
    ''' </summary>
    Private Function GetLicenseFilePath(activationKey As String) As String
        Dim basePath = Path.GetFullPath(m_StorageLocation).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
        Dim filePath = Path.GetFullPath(String.Format("{0}\{1}.cxl", m_StorageLocation, activationKey))
        If Not filePath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New CssLicensingException(String.Format("Invalid activation Key {0}!", activationKey))
        End If
        Return filePath
    End Function
    ''' <summary>
    ''' Compares the first bytes with the UTF-8 preamble (three bytes). If they match, the content
    ''' is shifted left and the array is shortened, so a 10-byte buffer with a preamble becomes 7
    ''' bytes. ByRef is required because ReDim Preserve replaces the array object.
    ''' </summary>
    Private Sub RemoveUtf8Bom(ByRef buffer() As Byte)
        Dim preamble = Text.Encoding.UTF8.GetPreamble()
        Dim hasBom = True
        For index = 0 To preamble.Length - 1
            If buffer(index) <> preamble(index) Then
                hasBom = False
                Exit For
            End If
        Next
        If hasBom Then
            Array.Copy(buffer, preamble.Length, buffer, 0, buffer.Length - preamble.Length)
            ReDim Preserve buffer(buffer.Length - preamble.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' The first line is an HTML comment, "&lt;!-- copies_key_code --&gt;". Its position and "_"
    ''' separators are what GetCapabilityResponseFromServer parses. The rest is a page with Activate
    ''' and Deactivate links to the customer portal, carrying the key, machine ID and deactivation
    ''' code as query parameters.
    ''' </summary>
    Private Function CreateRequestString(useUatSystem As Boolean, numberOfCopies As Integer, activationId As String, deactivationCode As String, machineId As String) As String
        Dim result = String.Format("<!-- {0}_{1}_{2} -->{3}", numberOfCopies, activationId, deactivationCode, Environment.NewLine)
        Dim customerPortalUrl = ""
        If useUatSystem Then
            customerPortalUrl = "http://licensing-uat.example/QlmCustomerSite"
        Else
            customerPortalUrl = "https://software.example/QlmCustomerSite"
        End If

        result += String.Format("<!DOCTYPE html>{0}", Environment.NewLine)
        result += String.Format("{0}", Environment.NewLine)
        result += String.Format("<html lang=""en"" xmlns=""http://www.w3.org/1999/xhtml"">{0}", Environment.NewLine)
        result += String.Format("<head>{0}", Environment.NewLine)
        result += String.Format("  <meta charset=""utf-8"" />{0}", Environment.NewLine)
        result += String.Format("  <title>CSS Offline License Management</title>{0}", Environment.NewLine)
        result += String.Format("</head>{0}", Environment.NewLine)
        result += String.Format("<body>{0}", Environment.NewLine)
        result += String.Format("  <h1>Offline License Management</h1><br/><b>for License {0}<br/>on {1} ({2})</b><br/><br/>{3}", activationId, Net.Dns.GetHostEntry("").HostName, machineId, Environment.NewLine)
        result += String.Format("  To Activate your License code, please follow this link:<br />{0}", Environment.NewLine)
        result += String.Format("  <a href=""{0}/QlmWebActivation.aspx?is_avkey={1}&is_pcid={2}&is_file=1"">Activate</a>{3}", customerPortalUrl, activationId, machineId, Environment.NewLine)
        result += String.Format("  <br /><br /><br />{0}", Environment.NewLine)
        result += String.Format("  To Deactivate your License code, please follow this link:<br />{0}", Environment.NewLine)
        result += String.Format("  <a href=""{0}/QlmReleaseLicense.aspx?is_avkey={1}&is_pcid={2}&is_deactcode={3}"">Deactivate</a>{4}", customerPortalUrl, activationId, machineId, deactivationCode, Environment.NewLine)
        result += String.Format("</body>{0}", Environment.NewLine)
        result += String.Format("</html>{0}", Environment.NewLine)
        Return result
    End Function
    ''' <summary>
    ''' Messages are written only when a logger was supplied and LogEnabled is True.
    ''' </summary>
    Private Sub Log(logMessage As String, level As LogLevel)
        If Not m_Logger Is Nothing Then
            If LogEnabled Then
                m_Logger.Log(level, logMessage)
            End If
        End If
    End Sub
End Class

''' <summary>
''' Immutable result row from GetLicenseOverview. A Nothing InstallCount means unlimited, and a
''' Nothing ExpirationDate means no expiry.
''' </summary>
Public Class FeatureInfo
    Friend Sub New(name As String, version As String, installed As Integer?, createDate As Date, installationDate As Date, expireDate As Date?)
        _FeatureName = name
        _FeatureVersion = version
        _InstallCount = installed
        _CreationDate = createDate
        _InstallDate = installationDate
        _ExpirationDate = expireDate
    End Sub
    Public ReadOnly Property FeatureName As String
    Public ReadOnly Property FeatureVersion As String
    Public ReadOnly Property InstallCount As Integer?
    Public ReadOnly Property CreationDate As Date
    Public ReadOnly Property InstallDate As Date
    Public ReadOnly Property ExpirationDate As Date?
    ''' <summary>
    ''' Produces a fixed-width table row with columns 30, 6, 11, 11, 11 and 11 wide, each followed
    ''' by "| ". Unlimited counts show "*" and a missing expiry shows blanks. PadRight never
    ''' truncates, so longer values widen their column.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim builder As New Text.StringBuilder
        builder.Append(FeatureName.PadRight(30))
        builder.Append("| ")
        builder.Append(FeatureVersion.PadRight(6))
        builder.Append("| ")
        If IsNothing(InstallCount) Then
            builder.Append("*          ")
        Else
            builder.Append(InstallCount.ToString.PadRight(11))
        End If
        builder.Append("| ")
        builder.Append(CreationDate.ToShortDateString.PadRight(11))
        builder.Append("| ")
        builder.Append(InstallDate.ToShortDateString.PadRight(11))
        builder.Append("| ")
        If IsNothing(ExpirationDate) Then
            builder.Append(String.Empty.PadRight(11))
        Else
            builder.Append(ExpirationDate.Value.ToShortDateString.PadRight(11))
        End If
        builder.Append("|")
        Return builder.ToString
    End Function
End Class

<Serializable>
Public Class CssLicensingException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Serialization constructor, so the exception can be restored from serialized data alongside
    ''' the Serializable attribute.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
