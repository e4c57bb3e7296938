/*
 * Talks to an FTP server through FtpWebRequest, building one new request per operation from the
 * host, user and password that Connect stores. Folder contents come from parsing each piece of a
 * detailed listing reply with a fixed pattern into FileListInfo entries. Those listings also serve
 * as the folder existence test before uploads and as the source of names for recursive downloads.
 * Uploads and downloads copy in fixed-size chunks and return the byte count, or a negative code:
 * -2 for a missing local folder, -3 for a missing local file, -4 for an unavailable local folder
 * and -6 for a remote folder that is still missing. Connect must run first, because every later
 * URI and credential is built from the values it stores.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Net;
using System.IO;


namespace ZALLENIX.DravaRo
{
    class FTP
    {
        /// <summary>
        /// Matches one line of the detailed listing: a digit.digit field, a two-digit
        /// year/month/day, a four-digit hhmm time, a 16-character attribute field starting with d
        /// or -, a hex field, the size, and the rest of the line as the name. The attr group is
        /// exactly the 16 characters SetAttributes expects.
        /// </summary>
        private string regex = @"^  \d\.\d     (?<year>\d\d)/(?<month>\d\d)/(?<day>\d\d) (?<hour>\d\d)(?<minute>\d\d) (?<attr>[d\-][rwes\-]{15}) +[0-9A-F]+ +(?<size>\d+) (?<name>.*)$";
        /// <summary>
        /// Host, user and password stored by Connect; every later URI and NetworkCredential is
        /// built from these three fields.
        /// </summary>
        private string strHostAddress_m = String.Empty;
        private string strUser_m = String.Empty;
        private string strPassword_m = String.Empty;
        private bool Connected_m = false;
        /// <summary>
        /// Each operation replaces this with a new request, so no request object is carried from
        /// one call to the next.
        /// </summary>
        private FtpWebRequest ftpWebRequest_m;
        private Uri ftpUri_m = null;

        /// <summary>
        /// Function to connect to FTP Server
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
            ftpUri_m = new Uri(@"ftp://" + strHostAddress_m + "/" + "%2F" + "/h0/");
            // Clearing the default proxy affects every WebRequest created in the process, not only
            // this one.
            WebRequest.DefaultWebProxy = null;
            ftpWebRequest_m = (FtpWebRequest)WebRequest.Create(ftpUri_m);
            // Only this probe request is set to active mode; requests made by the other methods
            // keep FtpWebRequest's default.
            ftpWebRequest_m.UsePassive = false;
            ftpWebRequest_m.UseBinary = true;
            ftpWebRequest_m.Proxy = null;
            ftpWebRequest_m.Credentials = new NetworkCredential(strUser_m, strPassword_m);
            // A plain name listing of /h0/ serves as the login test.
            ftpWebRequest_m.Method = WebRequestMethods.Ftp.ListDirectory;

            // GetResponse throws a WebException when login or the listing fails, so Connect
            // returns true or throws, never false; DravaRo catches the throw and reports it in its
            // combined error text.
            WebResponse ftpResponse = ftpWebRequest_m.GetResponse();
            Connected_m = true;
            ftpResponse.Close();
            return Connected_m;
        }

        /// <summary>
        /// Function to disconnect FTP Connection
        /// </summary>
        public void Disconnect()
        {
            // Only clears the flag; there is no persistent session to close, because each
            // operation opens its own request.
            if(Connected_m)
            {
                Connected_m = false;
            }
        }

        /// <summary>
        /// Abfrage von Ordner für Ordner, Dateinamen, Größe und letzte Änderung
        /// </summary>
        /// <param name="strDirFolder">Pfad des Ordners. z.B. /h0/Phx456/mgr/conf/</param>
        /// <returns>Listliste von Ordner, Dateinamen, Größe und letzte Änderung</returns>
        public List<FileListInfo> GetFolderInfoList(string strDirFolder)
        {
            List<FileListInfo> file_list = new List<FileListInfo>();
            // Normalises to a leading and trailing slash, e.g. h0/conf becomes /h0/conf/. This
            // value is also stored as FolderName, so FullFileName can simply append the entry
            // name.
            strDirFolder = FormatFtpFolderFormat(strDirFolder);
            ftpUri_m = new Uri(@"ftp://" + strHostAddress_m + "/" + "%2F" + strDirFolder);
            ftpWebRequest_m = (FtpWebRequest)WebRequest.Create(ftpUri_m);
            ftpWebRequest_m.Method = WebRequestMethods.Ftp.ListDirectoryDetails;
            int month;
            int day;
            int hour;
            int minute;
            int year;
            FileListInfo new_file_info;

            FtpWebResponse ftpWebResponse = null;
            ftpWebRequest_m.UseBinary = true;
            ftpWebRequest_m.Credentials = new NetworkCredential(strUser_m, strPassword_m);
            // Throws a WebException if the folder does not exist; getFtpFolderExists relies on
            // this.
            ftpWebResponse = (FtpWebResponse)ftpWebRequest_m.GetResponse();
            Stream rs_ = ftpWebResponse.GetResponseStream();
            StreamReader streamReader = new StreamReader(rs_);
            // The reply is split on carriage returns only; each piece is matched on its own, and
            // pieces that do not match the pattern are skipped.
            string[] files = streamReader.ReadToEnd().Split('\r');

            foreach (string file in files)
            {
                Regex r = new Regex(regex);
                Match match = r.Match(file);

                if (match.Groups.Count > 0)
                {
                    if (match.Groups[0].Success == true)
                    {
                        // Two-digit year pivot: 95 becomes 1995, 80 becomes 2080 and 07 becomes
                        // 2007.
                        year = Int32.Parse(match.Groups["year"].ToString().Trim());
                        if (year > 80)
                            year += 1900;
                        else
                            year += 2000;

                        new_file_info = new FileListInfo();
                        new_file_info.FolderName = strDirFolder;
                        new_file_info.FileName = match.Groups["name"].ToString();
                        new_file_info.FileSize = Int32.Parse(match.Groups["size"].ToString().Trim());
                        // The listing carries no seconds, so they are set to 0. An impossible date
                        // such as month 13 makes the DateTime constructor throw and ends the whole
                        // listing.
                        new_file_info.lastModifikation = new DateTime(year, Int32.Parse(match.Groups["month"].ToString().Trim()), Int32.Parse(match.Groups["day"].ToString().Trim()), Int32.Parse(match.Groups["hour"].ToString().Trim()), Int32.Parse(match.Groups["minute"].ToString().Trim()), 0);

                        // The attribute text feeds SetAttributes, which sets the
                        // IsAttributeDirectory flag that the download recursion branches on.
                        new_file_info.SetAttributes(match.Groups["attr"].ToString());
                        file_list.Add(new_file_info);
                    }
                }
            }
            rs_.Close();
            streamReader.Close();
            ftpWebResponse.Close();

            return file_list;
        }

        /// <summary>
        /// Abfrage von Ordner für Ordner, Dateinamen mit Pfad ohne Größe und letzte Änderung
        /// </summary>
        /// <param name="strDirFolder">Pfad des Ordners. z.B. /h0/Phx456/mgr/conf/</param>
        /// <returns>Listliste von Ordner, Dateinamen mit Pfad ohne Größe und letzte Änderung</returns>
        public List<string> GetFileList(string strDirFolder)
        {
            List<string> file_list = new List<string>();

            List<FileListInfo> MyFileList = GetFolderInfoList(strDirFolder);
            foreach (FileListInfo myFileInfo in MyFileList)
            {
                // Entries with an empty name and folders are left out; the result holds full paths
                // such as /h0/conf/a.bin.
                if (myFileInfo.FileName != "" && myFileInfo.IsAttributeDirectory() == false)
                {
                    file_list.Add(myFileInfo.FullFileName());
                }
            }

            return file_list;
        } // public List<string> GetFileList(string strDirFolder)

        public long UploadFileFTP(string LocalSourceFile, string FtpDestinationFile)
        {
            long nState = 0;
            string strFtpDestinationDir;
            FileInfo localFile = new FileInfo(LocalSourceFile);
            // A missing local file returns -3 before the server is contacted.
            if (localFile.Exists)
            {
                // Example: h0/conf/a.bin becomes /h0/conf/a.bin, whose folder is /h0/conf.
                FtpDestinationFile = FormatFtpFileFormat(FtpDestinationFile);
                strFtpDestinationDir = GetFullFolderFromFullFileName(FtpDestinationFile);
                // Existence is tested by listing the folder. If that fails, a single MakeDirectory
                // is sent for the whole path, and a WebException from that request is not caught
                // here but reaches the caller.
                if (getFtpFolderExists(strFtpDestinationDir) == false)
                {
                    FtpFolderCreate(strFtpDestinationDir);
                }
                // The folder is checked again after the create attempt; if it still cannot be
                // listed, the result is -6 and nothing is sent.
                if (getFtpFolderExists(strFtpDestinationDir))
                {
                    ftpUri_m = new Uri(@"ftp://" + strHostAddress_m + "/" + "%2F" + FtpDestinationFile);
                    ftpWebRequest_m = (FtpWebRequest)WebRequest.Create(ftpUri_m);
                    ftpWebRequest_m.UseBinary = true;
                    ftpWebRequest_m.Method = WebRequestMethods.Ftp.UploadFile;
                    ftpWebRequest_m.Credentials = new NetworkCredential(strUser_m, strPassword_m);

                    using (FileStream fileStreamSource = localFile.OpenRead())
                    using (Stream FtpStreamDestination = ftpWebRequest_m.GetRequestStream())
                    {
                        // Copies in 1024-byte chunks; the last pass reads 0 bytes, writes nothing
                        // and ends the loop, so nState ends as the file size.
                        int Length = 1024;
                        byte[] buffer = new byte[Length];
                        int bytesRead = 0;

                        do
                        {
                            bytesRead = fileStreamSource.Read(buffer, 0, Length);

                            FtpStreamDestination.Write(buffer, 0, bytesRead);
                            nState += bytesRead;
                        }
                        while (bytesRead != 0);
                        fileStreamSource.Close();
                        FtpStreamDestination.Close();
                    }
                }
                else
                {
                    nState = -6;
                }
            }
            else
            {
                nState = -3;
            }
            return nState;
        }

        public long UploadFolderFtp(string LocalSourceFolder, string FtpDestinationFolder)
        {
            long nState = 0;
            long nState_Folder = 0;

            // Files are sent to this folder plus their name, so the folder needs its trailing
            // slash.
            FtpDestinationFolder = FormatFtpFolderFormat(FtpDestinationFolder);

            DirectoryInfo localFolder = new DirectoryInfo(LocalSourceFolder);
            if (localFolder.Exists)
            {
                FileSystemInfo[] fil = localFolder.GetFiles();
                foreach (FileSystemInfo fi in fil)
                {
                    // Each file's byte count is added to the total; the first negative code
                    // replaces the sum and stops the file loop.
                    nState_Folder = UploadFileFTP(LocalSourceFolder + "\\" + fi.Name, FtpDestinationFolder + (fi.Name));
                    if (nState_Folder >= 0)
                        nState += nState_Folder;
                    else
                    {
                        nState = nState_Folder;
                        break;
                    }
                }
                DirectoryInfo[] di = localFolder.GetDirectories();
                for (int i = 0; di.Length > i; i++)
                {
                    // The joined path lacks a trailing slash, which the recursive call's
                    // FormatFtpFolderFormat adds: /h0/conf/ plus sub becomes /h0/conf/sub/.
                    nState_Folder = UploadFolderFtp(LocalSourceFolder + "\\" + di[i].Name, FtpDestinationFolder + di[i].Name); //recursion

                    if (nState_Folder >= 0)
                        nState += nState_Folder;
                    else
                    {
                        nState = nState_Folder;
                        break;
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

        public int FileDownloadFTP(string FtpSourceFile, string LocalDestinationFile)
        {
            int totalBytes = 0;
            FtpWebResponse response = null;
            Stream responseStream = null;
            FileStream writeStream = null;
            // A bare file name lies in the working directory
            string strLocalDestinationFolder = ".";

            FtpSourceFile = FormatFtpFileFormat(FtpSourceFile);
            // Find out PATH without FileName
            if (LocalDestinationFile.LastIndexOf("\\") > 0)
                strLocalDestinationFolder = LocalDestinationFile.Substring(0, LocalDestinationFile.LastIndexOf("\\"));
            // Example: C:\a\b.bin gives the local folder C:\a. A missing folder is created, and
            // Refresh re-reads its state before the check below.
            DirectoryInfo dirInfo = new DirectoryInfo(strLocalDestinationFolder);
            if (!dirInfo.Exists)
                dirInfo.Create();
            dirInfo.Refresh();

            if (dirInfo.Exists)
            {
                //Set request to download a file in binary mode
                ftpUri_m = new Uri(@"ftp://" + strHostAddress_m + "/" + "%2F" + FtpSourceFile);
                ftpWebRequest_m = (FtpWebRequest)WebRequest.Create(ftpUri_m);
                ftpWebRequest_m.Credentials = new NetworkCredential(strUser_m, strPassword_m);
                ftpWebRequest_m.Method = WebRequestMethods.Ftp.DownloadFile;


                //Read the file from the server & write to destination
                //using file stream

                try
                {
                    response = (FtpWebResponse)ftpWebRequest_m.GetResponse();

                    responseStream = response.GetResponseStream();
                    // FileMode.Create overwrites an existing local file.
                    writeStream = new FileStream(LocalDestinationFile, FileMode.Create);

                    // Copies in 2048-byte chunks; the loop ends on the first zero-length read, and
                    // totalBytes then equals the downloaded size.
                    int Length = 2048;
                    byte[] buffer = new byte[Length];
                    int bytesRead = 0;

                    do
                    {
                        bytesRead = responseStream.Read(buffer, 0, buffer.Length);
                        writeStream.Write(buffer, 0, bytesRead);
                        totalBytes = totalBytes + bytesRead;
                    }
                    while (bytesRead > 0);
                    writeStream.Close();
                }
                finally
                {
                    // Runs on both success and failure. Closing an already closed stream has no
                    // effect, and exceptions from GetResponse or from reading still propagate
                    // after cleanup.
                    if (response != null)
                        response.Close();
                    if (writeStream != null)
                        writeStream.Close();
                    if (responseStream != null)
                        responseStream.Close();
                }
            }
            else
            {
                totalBytes = -4;
            }
            return totalBytes;

        } // public int FileDownloadFTP

        public long FolderDownloadFTP(string FtpSourceFolder, string LocalDestinationFolder)
        {
            long nFileSize = 0;
            long nFolderSize = 0;

            FtpSourceFolder = FormatFtpFolderFormat(FtpSourceFolder);

            // One listing drives the recursion; each folder entry triggers a nested listing of
            // that folder.
            List<FileListInfo> file_list = GetFolderInfoList(FtpSourceFolder);
            foreach (FileListInfo myFileInfo in file_list)
            {
                // Names such as . or .. and names containing path separators are skipped, so every
                // local target stays inside LocalDestinationFolder.
                if (myFileInfo.FileName != "" && !IsPlainFileName(myFileInfo.FileName))
                    continue;
                if (myFileInfo.FileName != "" && myFileInfo.IsAttributeDirectory() == false)
                {
                    nFolderSize = FileDownloadFTP(myFileInfo.FullFileName(), LocalDestinationFolder + "\\" + myFileInfo.FileName);
                }
                else if (myFileInfo.FileName != "" && myFileInfo.IsAttributeDirectory())
                {
                    // Folder entries recurse with the entry's full remote path and a matching
                    // local subfolder.
                    nFolderSize = FolderDownloadFTP(myFileInfo.FullFileName(), LocalDestinationFolder + "\\" + myFileInfo.FileName);
                }
                // Adds each result to the total; the first negative result replaces the total and
                // stops the walk.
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

            return nFileSize;
        }

        /// <summary>
        /// Checks that a name from a listing is a single local file or folder name
        /// </summary>
        /// <param name="strName">Name from the listing</param>
        /// <returns>true if the name has no path parts</returns>
        private static bool IsPlainFileName(string strName)
        {
            // Example: .. trims to an empty string and fails; a/b fails because / is an invalid
            // file-name character; a.bin passes.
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
            // Example: h0/a.bin becomes /h0/a.bin; the result is appended after %2F in every URI.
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
            // Example: /h0/conf/a.bin gives /h0/conf, and /a.bin gives an empty string, which
            // later formats to /. The only caller passes a path already prefixed with /, so
            // LastIndexOf is never -1 here.
            string strFullFolderName = strFullFileName;
            // Wenn der String nicht mit "/" endet, handelt es sich um einen Dateinamen:
            if (!strFullFileName.EndsWith("/") && strFullFolderName.Length > 0)
            {
                // Entferne den Dateinamen vom Ordner:
                strFullFolderName = strFullFolderName.Substring(0, strFullFolderName.LastIndexOf('/'));
            }
            return strFullFolderName;
        }
        /// <summary>
        /// Prüft ob ein Ordner ausgehand des Dateinamen auf den FTP Server exisitert
        /// </summary>
        /// <param name="strFullFolderName">FTP Dateinamen</param>
        /// <returns>true wenn der Ordner existiert, false wenn nicht</returns>
        private bool getFtpFolderExists(string strFullFolderName)
        {
            // Only a WebException counts as missing; other exceptions, such as a parse failure
            // inside the listing, propagate.
            bool bFolderExists = false;
            try
            {
                // Versuch auf den Ordner zuzugreifen:
                GetFolderInfoList(strFullFolderName);
                bFolderExists = true;
            }
            catch (WebException)
            {
                bFolderExists = false;
            }
            return bFolderExists;
        }

        private bool FtpFolderCreate(string strFullFolderName)
        {
            bool bFolderExists = false;
            FtpWebResponse response_ = null;
            Stream rs_ = null;
            strFullFolderName = FormatFtpFolderFormat(strFullFolderName);

            // After formatting, the folder path ends with a slash, e.g. /h0/new/.
            ftpUri_m = new Uri(@"ftp://" + strHostAddress_m + "/" + "%2F" + strFullFolderName);
            ftpWebRequest_m = (FtpWebRequest)WebRequest.Create(ftpUri_m);
            ftpWebRequest_m.Method = WebRequestMethods.Ftp.MakeDirectory;
            ftpWebRequest_m.UseBinary = true;
            ftpWebRequest_m.Credentials = new NetworkCredential(strUser_m, strPassword_m);
            // Throws a WebException if the server refuses to create the folder.
            response_ = (FtpWebResponse)ftpWebRequest_m.GetResponse();
            rs_ = response_.GetResponseStream();
            if (response_ != null)
                response_.Close();
            if (rs_ != null)
                rs_.Close();

            // This flag is never set to true; UploadFileFTP ignores the return value and re-checks
            // by listing.
            return bFolderExists;
        }
    } // public class FTP
} // namespace ZALLENIX.DravaRo
