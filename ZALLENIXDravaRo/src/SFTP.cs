/*
 * Performs the same folder and file operations over SFTP, using an SSH.NET SftpClient that Connect
 * creates and that stays open until Disconnect. Every operation first checks that the client
 * exists and is connected; if not, it does nothing and returns 0 or an empty list instead of
 * throwing. Remote folder listings double as existence tests, because a missing path raises
 * SftpPathNotFoundException, and uploads use this to create missing folders level by level.
 * Results follow the FTP side's convention: a byte count, or a negative code such as -2, -3 or -6.
 */
using System;
using System.Collections.Generic;
using Renci.SshNet;
using System.IO;

namespace ZALLENIX.DravaRo
{
    class SFTP
    {
        /// <summary>
        /// The single open session; it is null before Connect and after Disconnect.
        /// </summary>
        SftpClient SFtpClient_m = null;
        private string strHostAddress_m = String.Empty;
        private string strUser_m = String.Empty;
        private string strPassword_m = String.Empty;
        private const int TimeoutInSeconds = 6;
        /// <summary>
        /// Fixed port 22; the address cannot carry its own port.
        /// </summary>
        private const int Portnumber = 22;

        /// <summary>
        /// Function to connect to SFTP Server
        /// </summary>
        /// <param name="strAddress"></param>
        /// <param name="strUser"></param>
        /// <param name="strPassword"></param>
        /// <returns></returns>
        public bool Connect(string strAddress, string strUser, string strPassword)
        {
            strHostAddress_m = strAddress;
            strUser_m = strUser;
            strPassword_m = strPassword;
            // Authentication uses the password only.
            SFtpClient_m = new SftpClient(strAddress, Portnumber, strUser, strPassword);

            var timeout = new TimeSpan(0, 0, TimeoutInSeconds);
            SFtpClient_m.OperationTimeout = timeout;

            // Connect throws when the host is unreachable or the login fails, so this method
            // returns true or throws; DravaRo then falls back to FTP.
            SFtpClient_m.Connect();
            return SFtpClient_m.IsConnected;
        }

        /// <summary>
        /// Function to disconnect SFTP Connection
        /// </summary>
        public void Disconnect()
        {
            if (SFtpClient_m != null)
                if (SFtpClient_m.IsConnected)
                    SFtpClient_m.Disconnect();
            // Clearing the field makes every later operation return 0 or an empty list until
            // Connect runs again.
            SFtpClient_m = null;
        }

        /// <summary>
        /// Abfrage von Ordner für Ordner, Dateinamen, Größe und letzte Änderung
        /// </summary>
        /// <param name="SFtpRemoteFolder">Pfad des Ordners. z.B. /h0/Phx456/mgr/conf/</param>
        /// <returns>Listliste von Ordner, Dateinamen, Größe und letzte Änderung</returns>
        public List<FileListInfo> GetFolderInfoList(string SFtpRemoteFolder)
        {
            List<FileListInfo> file_list = new List<FileListInfo>();

            if (SFtpClient_m != null)
            {
                if (SFtpClient_m.IsConnected)
                {
                    FileListInfo file_info;

                    // Throws SftpPathNotFoundException for a missing folder; UploadFileSFTP relies
                    // on that as its existence test.
                    var files = SFtpClient_m.ListDirectory(SFtpRemoteFolder);
                    foreach (var file in files)
                    {
                        // Skips . and .., which are directories whose names end with a dot;
                        // regular files always pass.
                        if(file.IsDirectory == false || (file.IsDirectory == true && file.Name.EndsWith(".") == false))
                        {
                            file_info = new FileListInfo();
                            file_info.FileSize = file.Length;
                            file_info.FileName = file.Name;
                            // FolderName is FullName up to and including the last slash, e.g.
                            // /h0/conf/a.bin gives /h0/conf/, so FullFileName rebuilds the full
                            // path.
                            if (file.FullName.LastIndexOf("/") + 1 > 0)
                                file_info.FolderName = file.FullName.Substring(0, file.FullName.LastIndexOf("/") + 1);
                            else
                                file_info.FolderName = String.Empty;
                            file_info.lastModifikation = file.LastWriteTime;
                            file_info.SetAttributeDirectory(file.IsDirectory);
                            file_info.SetAttributeGroupExecute(file.GroupCanExecute);
                            file_info.SetAttributeGroupRead(file.GroupCanRead);
                            file_info.SetAttributeGroupWrite(file.GroupCanWrite);
                            file_info.SetAttributeOwnerExecute(file.OwnerCanExecute);
                            file_info.SetAttributeOwnerRead(file.OwnerCanRead);
                            file_info.SetAttributeOwnerWrite(file.OwnerCanWrite);
                            // The others permissions fill the plain Read, Write and Execute flags.
                            file_info.SetAttributeExecute(file.OthersCanExecute);
                            file_info.SetAttributeRead(file.OthersCanRead);
                            file_info.SetAttributeWrite(file.OthersCanWrite);
                            file_list.Add(file_info);
                        }
                    }
                }
            }
            return file_list;
        }

        /// <summary>
        /// Abfrage von Ordner für Ordner, Dateinamen mit Pfad ohne Größe und letzte Änderung
        /// </summary>
        /// <param name="SFtpRemoteFolder">Pfad des Ordners. z.B. /h0/Phx456/mgr/conf/</param>
        /// <returns>Listliste von Ordner, Dateinamen mit Pfad ohne Größe und letzte Änderung</returns>
        public List<string> GetFileList(string SFtpRemoteFolder)
        {
            List<string> file_list = new List<string>();

            if (SFtpClient_m != null)
            {
                if (SFtpClient_m.IsConnected)
                {
                    var files = SFtpClient_m.ListDirectory(SFtpRemoteFolder);
                    foreach (var file in files)
                    {
                        // Only non-folders are kept, as full remote paths; . and .. are folders,
                        // so they drop out here as well.
                        if (file.Attributes.IsDirectory == false)
                        {
                            file_list.Add(file.FullName);
                        }
                    }
                }
            }
            return file_list;
        }

        public long UploadFileSFTP(string LocalSourceFile, string SFtpRemoteDestinationFile)
        {
            long fileSize = 0;
            string strSFtpRemoteDestinationDir = string.Empty;
            FileInfo localFile = new FileInfo(LocalSourceFile);
            if (localFile.Exists)
            {
                // When the client is null or disconnected, the method returns 0 although nothing
                // was uploaded.
                if(SFtpClient_m != null)
                {
                    if(SFtpClient_m.IsConnected)
                    {
                        // Example: /h0/conf/a.bin gives /h0/conf, and a bare a.bin gives an empty
                        // folder.
                        strSFtpRemoteDestinationDir = GetFullFolderFromFullFileName(SFtpRemoteDestinationFile);
                        try
                        {
                            GetFolderInfoList(strSFtpRemoteDestinationDir);
                        }
                        catch (Renci.SshNet.Common.SftpPathNotFoundException)
                        {
                            // CreateDirectory makes only the last folder, so each missing level is created in turn:
                            string strSFtpRemoteFolder = string.Empty;
                            // Example: /h0/conf splits into an empty part, h0 and conf; the loop
                            // checks /h0, then /h0/conf, and creates each one that is missing. A
                            // path without a leading slash builds h0, then h0/conf, and so stays
                            // relative.
                            foreach (string strFolderPart in strSFtpRemoteDestinationDir.Split('/'))
                            {
                                strSFtpRemoteFolder += strFolderPart;
                                if (strFolderPart.Length > 0 && !SFtpClient_m.Exists(strSFtpRemoteFolder))
                                    SFtpClient_m.CreateDirectory(strSFtpRemoteFolder);
                                strSFtpRemoteFolder += "/";
                            }
                        }
                        // Test of the Directory
                        try
                        {
                            // Lists the folder again after any creation; if it is still missing,
                            // the result is -6 and no file is sent.
                            GetFolderInfoList(strSFtpRemoteDestinationDir);
                            using (FileStream fileStreamSource = localFile.OpenRead())
                            {
                                SFtpClient_m.UploadFile(fileStreamSource, SFtpRemoteDestinationFile);
                                // The reported size is the local file's length, not a value read
                                // back from the server.
                                fileSize = fileStreamSource.Length;
                                fileStreamSource.Close();
                            }
                        }
                        catch (Renci.SshNet.Common.SftpPathNotFoundException)
                        {
                            fileSize = -6;
                        }
                    }
                }
            }
            else
            {
                // -3: the local source file does not exist.
                fileSize = -3;
            }
            return fileSize;
        }

        public long UploadFolderSFtp(string LocalSourceFolder, string SFtpDestinationFolder)
        {
            long nState = 0;
            long nState_Folder = 0;

            // Adds the trailing slash so that file names can be appended directly.
            SFtpDestinationFolder = FormatFtpFolderFormat(SFtpDestinationFolder);

            DirectoryInfo localFolder = new DirectoryInfo(LocalSourceFolder);
            if (localFolder.Exists)
            {
                FileSystemInfo[] fil = localFolder.GetFiles();
                foreach (FileSystemInfo fi in fil)
                {
                    // Each file's byte count is added to the total; the first negative code
                    // replaces the sum and stops the file loop.
                    nState_Folder = UploadFileSFTP(LocalSourceFolder + "\\" + fi.Name, SFtpDestinationFolder + (fi.Name));
                    if (nState_Folder >= 0)
                        nState += nState_Folder;
                    else
                    {
                        nState = nState_Folder;
                        break;
                    }
                }
                // Subfolders are visited only while no file upload has failed, so a negative code
                // is returned at once.
                if (nState >= 0)
                {
                    DirectoryInfo[] di = localFolder.GetDirectories();
                    for (int i = 0; di.Length > i; i++)
                    {
                        // The joined path lacks a trailing slash, which the recursive call adds
                        // through FormatFtpFolderFormat.
                        nState_Folder = UploadFolderSFtp(LocalSourceFolder + "\\" + di[i].Name, SFtpDestinationFolder + di[i].Name); //recursion

                        if (nState_Folder >= 0)
                            nState += nState_Folder;
                        else
                        {
                            nState = nState_Folder;
                            break;
                        }
                    }
                }
            }
            else
            {
                // -2: the local source folder does not exist.
                nState = -2;
            }

            return nState;
        }

        public long FileDownloadSFTP(string SFtpRemoteSourceFile, string LocalDestinationFile)
        {
            long fileSize = 0;
            // A bare file name lies in the working directory
            string strLocalDestinationFolder = ".";

            if (SFtpClient_m != null)
            {
                if (SFtpClient_m.IsConnected)
                {
                    // Find out PATH without FileName
                    if (LocalDestinationFile.LastIndexOf("\\") > 0)
                        strLocalDestinationFolder = LocalDestinationFile.Substring(0, LocalDestinationFile.LastIndexOf("\\"));
                    // Example: C:\a\b.bin gives C:\a, while a name without a backslash uses the
                    // working directory. A missing folder is created, and Refresh re-reads its
                    // state.
                    DirectoryInfo dirInfo = new DirectoryInfo(strLocalDestinationFolder);
                    if (!dirInfo.Exists)
                        dirInfo.Create();
                    dirInfo.Refresh();

                    if (dirInfo.Exists)
                    {
                        // Adds a leading slash, so a relative remote name is read from the root:
                        // h0/a.bin becomes /h0/a.bin.
                        SFtpRemoteSourceFile = FormatFtpFileFormat(SFtpRemoteSourceFile);
                        // FileMode.Create replaces any existing local file before the download
                        // starts.
                        using (Stream fileStreamDest = new FileStream(LocalDestinationFile, FileMode.Create))
                        {
                            SFtpClient_m.DownloadFile(SFtpRemoteSourceFile, fileStreamDest);
                            fileSize += fileStreamDest.Length;
                            fileStreamDest.Close();
                        }
                        // A zero-length download leaves no local file behind; the result is still
                        // 0, which callers count as success.
                        if(fileSize == 0)
                        {
                            FileInfo locaFileInfo = new FileInfo(LocalDestinationFile);
                            locaFileInfo.Delete();
                        }
                    }
                    else
                    {
                        // -2: the folder still does not exist after the create attempt.
                        fileSize = -2;
                    }
                }
            }
            return fileSize;
        }

        public long FolderDownloadSFTP(string SFtpRemoteSourceFolder, string LocalDestinationFolder)
        {
            long nFileSize = 0;
            long nFolderSize = 0;

            if (SFtpClient_m != null)
            {
                if (SFtpClient_m.IsConnected)
                {

                    // Lists the folder exactly as given, without adding slashes; a missing folder
                    // throws SftpPathNotFoundException out of the whole walk.
                    var files = SFtpClient_m.ListDirectory(SFtpRemoteSourceFolder);
                    foreach (var file in files)
                    {
                        // Drops . and .. and names containing path separators, which keeps every
                        // local target inside LocalDestinationFolder.
                        if (!IsPlainFileName(file.Name))
                            continue;
                        // Reset for each entry, so entries that are neither a folder nor a regular
                        // file, such as links, add 0.
                        nFolderSize = 0;
                        if (file.IsDirectory == true && file.Name.EndsWith(".") == false)
                        {
                            nFolderSize = FolderDownloadSFTP(file.FullName, LocalDestinationFolder + "\\" + file.Name);
                        }
                        else if (file.IsRegularFile)
                        {
                            nFolderSize = FileDownloadSFTP(file.FullName, LocalDestinationFolder + "\\" + file.Name);
                        }
                        // Adds each result to the total; the first negative result replaces the
                        // total and ends the walk.
                        if (nFolderSize >= 0)
                        {
                            nFileSize += nFolderSize;
                        }
                        else
                        {
                            nFileSize = nFolderSize;
                            break;
                        }
                    }
                }
            }
            return nFileSize;
        }

        /// <summary>
        /// Checks that a name from a listing is a single local file or folder name
        /// </summary>
        /// <param name="strName">Name from the listing</param>
        /// <returns>true if the name has no path parts</returns>
        private static bool IsPlainFileName(string strName)
        {
            // Example: .. trims to an empty string and fails; a/b contains an invalid file-name
            // character and fails; a.bin passes.
            return strName != null
                && strName.TrimEnd('.', ' ').Length > 0
                && strName.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
        }

        /// <summary>
        /// FormatFtpFileFormat for the internal Functions
        /// </summary>
        /// <param name="strFullFileName">Filename to format</param>
        /// <returns>Formated string with / at the beginnig</returns>
        private string FormatFtpFileFormat(string strFullFileName)
        {
            // Example: h0/a.bin becomes /h0/a.bin.
            if (!strFullFileName.StartsWith("/"))
            {
                strFullFileName = "/" + strFullFileName;
            }
            return strFullFileName;
        }
        /// <summary>
        /// FormatFTPFolderFormat for the internal Functions
        /// </summary>
        /// <param name="strDirFolder">Folder to format</param>
        /// <returns>Formated String with / at the end/beginning</returns>
        private string FormatFtpFolderFormat(string strDirFolder)
        {
            // Example: h0/conf becomes /h0/conf/, and an empty string becomes /.
            if (!strDirFolder.EndsWith("/"))
            {
                strDirFolder += "/";
            }
            if (!strDirFolder.StartsWith("/"))
            {
                strDirFolder = "/" + strDirFolder;
            }
            return strDirFolder;
        }
        /// <summary>
        /// Gibt den vollen Ordner eines kompletten Dateinamen zurück
        /// </summary>
        /// <param name="strFullFileName">Voller Dateiname inkl Pfad</param>
        /// <returns>Den reinen Pfad zur Datei</returns>
        private string GetFullFolderFromFullFileName(string strFullFileName)
        {
            // Example: /h0/conf/ already ends with a slash and is returned unchanged.
            string strFullFolderName = strFullFileName;
            // Wenn der String nicht mit "/" endet, handelt es sich um einen Dateinamen:
            if (!strFullFileName.EndsWith("/") && strFullFolderName.Length > 0)
            {
                // Entferne den Dateinamen vom Ordner:
                // (a name without "/" lies in the working directory, given as an empty folder)
                strFullFolderName = strFullFolderName.Substring(0, Math.Max(strFullFolderName.LastIndexOf('/'), 0));
            }
            return strFullFolderName;
        }

    }   // class SFTP
}   // namespace ZALLENIX.DravaRo
