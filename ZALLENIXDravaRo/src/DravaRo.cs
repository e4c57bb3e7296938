using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALLENIX.DravaRo
{
    public class DravaRo
    {
        private FTP ftp;
        private SFTP SFtp_m;

        private string m_strAddress = "";
        private string m_strUser = "";
        private string m_strPassword = "";

        private ConnectionType connection = ConnectionType.CONNECTION_TYPE_NOT_CONNECTED;

        
        /// <summary>
        /// Constructor for DravaRo
        /// </summary>
        public DravaRo()
        {
            ftp = new FTP();
            SFtp_m = new SFTP();
            m_strAddress = string.Empty;
            m_strUser = string.Empty;
            m_strPassword = string.Empty;
        }

        /// <summary>
        /// Constructor for DravaRo
        /// With parameters direct
        /// </summary>
        /// <param name="strMproTelnetAddress">IP Address for FTP/SFTP</param>
        /// <param name="strMproUsername">Username for FTP/SFTP</param>
        /// <param name="strMproPassword">Password for FTP/SFTP</param>
        public DravaRo(string strMproTelnetAddress, string strMproUsername, string strMproPassword)
        {
            m_strAddress = strMproTelnetAddress;
            m_strUser = strMproUsername;
            m_strPassword = strMproPassword;
            ftp = new FTP();
            SFtp_m = new SFTP();
        }

        /// <summary>
        /// Abfrage Connection Status
        /// </summary>
        /// <returns>ConnectionType Wert:
        /// CONNECTION_TYPE_FTP: Mit FTP Verbunden
        /// CONNECTION_TYPE_SFTP: Mit SFTP Verbunden
        /// CONNECTION_TYPE_ERROR: Fehler mit FTP und SFTP 
        /// CONNECTION_TYPE_NOT_CONNECTED: Nicht zu einem FTP Server verbunden
        /// </returns>
        public ConnectionType GetState()
        {
            return connection;
        }

        /// <summary>
        /// Connect to the FTP Server
        /// </summary>
        /// <returns>return no string if successful or the error</returns>
        public string Connect()
        {
            string strrtn = string.Empty;
            string strSFtpResult = string.Empty;
            string strFtpResult = string.Empty;
            try
            {
                if(connection == ConnectionType.CONNECTION_TYPE_NOT_CONNECTED)
                {
                    try
                    {
                        if(SFtp_m.Connect(m_strAddress, m_strUser, m_strPassword) == true)
                        {
                            connection = ConnectionType.CONNECTION_TYPE_SFTP;
                        }
                    }
                    catch(Exception ex)
                    {
                        strSFtpResult = ex.Message;
                    }
                }
                if (connection == ConnectionType.CONNECTION_TYPE_NOT_CONNECTED)
                {
                    try
                    {
                        if (ftp.Connect(m_strAddress, m_strUser, m_strPassword) == true)
                        {
                            connection = ConnectionType.CONNECTION_TYPE_FTP;
                        }
                    }
                    catch (Exception ex)
                    {
                        strFtpResult = ex.Message;
                    }
                }
                if (connection == ConnectionType.CONNECTION_TYPE_NOT_CONNECTED)
                    strrtn = "FTP Error: " + strFtpResult + Environment.NewLine + "SFTP Error:" + strSFtpResult;
            }
            catch(Exception e)
            {
                connection = ConnectionType.CONNECTION_TYPE_ERROR;
                strrtn = e.Message;
                throw;
            }
            return strrtn;
        }

        /// <summary>
        /// Disconnect from FTP Server
        /// </summary>
        public void Disconnect()
        {
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                ftp.Disconnect();
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                SFtp_m.Disconnect();
            }
            connection = ConnectionType.CONNECTION_TYPE_NOT_CONNECTED;
        }

        /// <summary>
        /// Upload a File to FTP/SFTP Server 
        /// If the Folder on the Server does not exist, it will we created
        /// </summary>
        /// <param name="LocalSourceFile">Local Source File with full path.
        /// e.g. C:\MP55Sources\Moppets\daymon\phxd001.bin
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004755\dtrd001.bin
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855@\dt.en_45004855\dtrd001
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855@\dt.en_45004755\dtrd001.F1
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855@\dt.en_45004855\dtrd001.F1
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855@\dt.en_45004855\bisearch.F4
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855@\dt.en_45002855\bisearch.F4
        /// </param>
        /// <param name="FullDestinationFile">FTP/SFTP full destination filename
        /// e.g. /daymon/phxd001.bin
        /// e.g. /h0/Phx45055/mgr/conf/dtrd001.bin
        /// e.g. /h0/Phx45055/mgr/conf/dtrd001
        /// e.g. /h0/Phx45155/mgr/conf/dtrd001.F1
        /// e.g. /h0/Phx45155/mgr/conf/dtrd001.F1
        /// e.g. /h0/Phx45155/mgr/conf/bisearch.F4
        /// e.g. /h0/Phx45055/mgr/conf/bisearch.F4
        /// </param>
        /// <returns>result >= 0 (filesize = result) means successful
        /// result &lt; 0 File not Found
        /// result &lt; 0 Folder not found
        /// </returns>
        public long ZallenixFileUpload(string LocalSourceFile, string FullDestinationFile)
        {
            long nState = 0;
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                nState = ftp.UploadFileFTP(LocalSourceFile, FullDestinationFile);
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                nState = SFtp_m.UploadFileSFTP(LocalSourceFile, FullDestinationFile);
            }
            else
            {
                throw new Exception("No FTP Connection available");
            }
            return nState;
        }

        /// <summary>
        /// Upload a Folder to FTP Server 
        /// If the Folder on the Server does not exist, it will we created
        /// </summary>
        /// <param name="LocalSourceFolder">Local Source Folder with full path.
        /// e.g. C:\MP55Sources\Moppets\daymon\
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004755\
        /// e.g. C:\MP55Sources\Cmoon3.5.06_45002755_45002855_45012755_45012855\dt.en_45012755\
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004855\
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004855\
        /// e.g. C:\MP55Sources\Cmoon3.5.06_45002755_45002855_45012755_45012855\dt.en_45002855\
        /// </param>
        /// <param name="DestinationFolder">DTMF full destination FTP/SFTP folder
        /// e.g. /daymon/
        /// e.g. /h0/Phx45055/mgr/conf/
        /// e.g. /h0/Phx45155/mgr/conf/
        /// e.g. /h0/Phx45155/mgr/conf/
        /// e.g. /h0/Phx45255/mgr/conf/
        /// e.g. /h0/Phx45255/mgr/conf/
        /// </param>
        /// <returns>result >= 0 (filesize = result) means successful
        /// result &lt; 0 Error
        /// </returns>
        public long ZallenixUploadFolder(string LocalSourceFolder, string DestinationFolder)
        {
            long nState = 0;
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                nState = ftp.UploadFolderFtp(LocalSourceFolder, DestinationFolder);
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                nState = SFtp_m.UploadFolderSFtp(LocalSourceFolder, DestinationFolder);
            }
            else
            {
                throw new Exception("No FTP Connection available");
            }
            return nState;
        }

        /// <summary>
        /// Download a File from FTP/SFTP Server 
        /// </summary>
        /// <param name="FullSourceFileName">FTP/SFTP Source File with full path.
        /// e.g. /h0/Phx45055/mgr/conf/dtrd001.bin
        /// e.g. /h0/Phx45055/conf/timeon/timeon.cfg
        /// 
        /// </param>
        /// <param name="FullDestinationFileName">Local destination folder with the filename
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004755\dtrd001.bin
        /// e.g. C:\MP55Sources\Cmoon3.5\45004755\timeon.cfg
        /// 
        /// </param>
        /// <returns>result >= 0 (filesize = result) means successful
        /// result &lt; 0 File not Found
        /// result &lt; 0 Folder not found
        /// </returns>
        public long ZallenixFileDownload(string FullSourceFileName, string FullDestinationFileName)
        {
            long nState = 0;
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                nState = ftp.FileDownloadFTP(FullSourceFileName, FullDestinationFileName);
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                nState = SFtp_m.FileDownloadSFTP(FullSourceFileName, FullDestinationFileName);
            }
            else
            {
                throw new Exception("No FTP Connection available");
            }
            return nState;
        }

        /// <summary>
        /// Download a Folder from FTP Server 
        /// </summary>
        /// <param name="SourceFolder">DTMF full Source FTP/SFTP folder
        /// e.g. /daymon/rag
        /// e.g. /h0/Phx45055/mgr/conf
        /// 
        /// </param>
        /// <param name="LocalDestinationFolder">Local Destinations Folder
        /// e.g. C:\MP55Sources\Cmoon3.5.08_45004755_45004855_45014755_45014855\dt.en_45004755
        /// e.g. C:\MP55Sources\Moppets\daymon  
        /// e.g. C:\MP55Sources\Moppets\45057
        /// e.g. C:\MP55Sources\Cmoon3.5\45004755
        /// e.g. C:\MP55Sources\Cmoon3.5\45004855
        /// e.g. C:\MP55Sources\Cmoon3.5\45012755
        /// e.g. C:\MP55Sources\Cmoon3.5\45012855
        /// 
        /// 
        /// </param>
        /// <returns>result >= 0 (filesize = result) means successful
        /// result &lt; 0 Error
        /// </returns>
        public long ZallenixFolderDownload(string SourceFolder, string LocalDestinationFolder)
        {
            long nState = 0;
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                nState = ftp.FolderDownloadFTP(SourceFolder, LocalDestinationFolder);
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                nState = SFtp_m.FolderDownloadSFTP(SourceFolder, LocalDestinationFolder);
            }
            else
            {
                throw new Exception("No FTP Connection available");
            }
            return nState;
        }

        /// <summary>
        /// Get a List of files from a folder
        /// </summary>
        /// <param name="sSourceFolder">SFTP Folder
        /// e.g. /daymon/rag
        /// e.g. /h0/Phx45055/mgr/conf
        /// 
        /// </param>
        /// <returns>FileListInfo with Foldername, Filename, Filesize and LastModifikation</returns>
        public List<FileListInfo> GetFileList(string sSourceFolder)
        {
            List<FileListInfo> file_list = new List<FileListInfo>();
            if (connection == ConnectionType.CONNECTION_TYPE_FTP)
            {
                file_list = ftp.GetFolderInfoList(sSourceFolder);
            }
            else if (connection == ConnectionType.CONNECTION_TYPE_SFTP)
            {
                file_list = SFtp_m.GetFolderInfoList(sSourceFolder);
            }
            else
            {
                throw new Exception("No FTP Connection available");
            }
            return file_list;
        }   // public List<FileListInfo> GetFileList(string sSourceFolder)
    }   // public class DravaRo
}   // namespace ZALLENIX.DravaRo
