/*
 * Backs up a folder from a remote controller into a local folder whose name is built from selected
 * parts, and keeps the previous backup until the new one is complete. CopyParameters drives the
 * run: it builds the folder name from the format bits, renames any existing folder of that name to
 * a "_TMP" sibling and creates an empty one, then connects through DravaRo and downloads the
 * source folder into it. After a successful download the "_TMP" copy is deleted. If the connection
 * fails, or an exception occurs while connecting or copying, the new folder is removed and the
 * "_TMP" copy is moved back. Progress goes through SendInfoMessage, which updates the shared state
 * and last message before raising OnInfoMessage.
 */
using System;
using System.IO;

namespace ZALLENIX.IxnoLor
{
    public enum ZallenixRemoteBackupResult
    {
        ParaBackupOK = 0,                           // All fine
        ParaBackupUnknown = 1,                      // dont know
        ParaBackupNokFolderFormatError = 2,         // Formaterror (no namepart selected)
        ParaBackupNokNoConnection = 3,              // cant connect to hardware
        ParaBackupNokHdError = 4,                   // cant write to hd
        ParaBackupNokAbort = 5,                     // aborted
        ParaBackupNokException = 6,                 // execption occurs
    }

    /// <summary>
    /// Progress states. Running_Connecting and Running_Copying are set only after the destination
    /// folder has been prepared, and the catch in CopyParameters uses them to decide whether to
    /// restore the earlier backup.
    /// </summary>
    public enum ZallenixRemoteBackupState
    {
        None = 0,
        Waiting = 1,
        Running = 2,
        Running_Connecting = 3,
        Running_Copying = 4,
        Done = 5,
        Abort = 6,
        Error = 7,
    }

    /// <summary>
    /// Raised with the sending instance, the message text and the state that SendInfoMessage has
    /// just stored.
    /// </summary>
    public delegate void InfoMessage(ZallenixRemoteBackup ZallenixRemoteBackup, string message, ZallenixRemoteBackupState RemoteBackupState);

    public class ZallenixRemoteBackup
    {

        /// <summary>
        /// Bit flags combined in the format argument of CopyParameters. The chosen parts are joined
        /// with "_" in the fixed order name, IP, date, time, whatever order the bits are given in;
        /// for example 0x01 | 0x04 gives the name followed by the date.
        /// </summary>
        public const int I_NAME = 0x01;
        public const int I_IP_ADDRESS = 0x02;
        public const int I_DATE = 0x04;
        public const int I_TIME = 0x08;

        /// <summary>
        /// Created anew for each connection attempt in CopyParameters and left in place after the
        /// call returns.
        /// </summary>
        ZALLENIX.DravaRo.DravaRo m_ZallenixFileTransfer;

        public event InfoMessage OnInfoMessage;

        readonly bool m_boAbort = false;
        string m_HostIP = String.Empty;
        string m_HostName = String.Empty;
        string m_SourceFolder = String.Empty;
        string m_FolderNameFormat = String.Empty;
        /// <summary>
        /// Set to destinationFolder plus a backslash plus the built name. The earlier backup is
        /// parked at this value with "_TMP" appended, and every cleanup method reads it, so it must
        /// be set before they run.
        /// </summary>
        string m_FullDestinationFolder = String.Empty;
        string m_LastInfoMsg = String.Empty;

        ZallenixRemoteBackupState m_RemoteBackupState = ZallenixRemoteBackupState.None;

        public ZallenixRemoteBackup()
        {
            m_RemoteBackupState = ZallenixRemoteBackupState.Waiting;
            m_LastInfoMsg = "Waiting for start...";
        }

        public string HostIp
        {
            get { return m_HostIP; }
        }

        public string HostName
        {
            get { return m_HostName; }
        }

        public string SourceFolder
        {
            get { return m_SourceFolder; }
        }

        public string FolderNameFormat
        {
            get { return m_FolderNameFormat; }
        }

        public string FullDestinationFolder
        {
            get { return m_FullDestinationFolder; }
        }

        public string LastInfoMsg
        {
            get { return m_LastInfoMsg; }
        }

        public ZallenixRemoteBackupState RemoteBackupState
        {
            get { return m_RemoteBackupState; }
        }

        /// <summary>
        /// Returns a result code instead of throwing. Each later stage runs only while result is
        /// still ParaBackupUnknown, so the first failure skips the rest; exceptions are caught
        /// below and become ParaBackupNokException.
        /// </summary>
        public ZallenixRemoteBackupResult CopyParameters(string ip, string controllerName, string user, string password, string destinationFolder, string sourceFolder, int format)
        {
            ZallenixRemoteBackupResult result = ZallenixRemoteBackupResult.ParaBackupUnknown;

            try
            {
                m_HostIP = ip;
                m_HostName = controllerName;
                m_SourceFolder = sourceFolder;

                if (!m_boAbort)
                {
                    m_RemoteBackupState = ZallenixRemoteBackupState.Running;
                    if (!CreateFolderNameFormat(ip, controllerName, format)) { result = ZallenixRemoteBackupResult.ParaBackupNokFolderFormatError; }
                }

                if (!m_boAbort && result == ZallenixRemoteBackupResult.ParaBackupUnknown)
                {
                    // Example: destination D and built name N give "D\N", and any earlier backup
                    // is moved to "D\N_TMP".
                    m_FullDestinationFolder = destinationFolder + "\\" + m_FolderNameFormat;
                    if (!CreateEmptyOrClearFolder()) { result = ZallenixRemoteBackupResult.ParaBackupNokHdError; }
                }

                if (!m_boAbort && result == ZallenixRemoteBackupResult.ParaBackupUnknown)
                {
                    SendInfoMessage("Connecting to Controller " + ip + "...", ZallenixRemoteBackupState.Running_Connecting);
                    m_ZallenixFileTransfer = new ZALLENIX.DravaRo.DravaRo(ip, user, password);
                    m_ZallenixFileTransfer.Connect();

                    // Compares by enum order, so any connection type ranked above
                    // CONNECTION_TYPE_NOT_CONNECTED counts as connected.
                    if (m_ZallenixFileTransfer.GetState() > ZALLENIX.DravaRo.ConnectionType.CONNECTION_TYPE_NOT_CONNECTED)
                    {
                        if (!m_boAbort)
                        {
                            SendInfoMessage("Downloading files from Controller " + ip + "...", ZallenixRemoteBackupState.Running_Copying);
                            m_ZallenixFileTransfer.ZallenixFolderDownload(sourceFolder, m_FullDestinationFolder);
                        }

                        if (!m_boAbort)
                        {
                            result = ZallenixRemoteBackupResult.ParaBackupOK;
                            SendInfoMessage("Download from Controller " + ip + " done.", ZallenixRemoteBackupState.Done);
                            // The earlier backup is deleted only after the download call has
                            // returned. If the deletion throws, DeleteTmpFolder reports it and
                            // sets Error, but result stays ParaBackupOK.
                            DeleteTmpFolder();
                        }
                        // Reached whether or not the download branch ran, so the connection opened
                        // above is closed on this path.
                        m_ZallenixFileTransfer.Disconnect();
                    }
                    else
                    {
                        SendInfoMessage("Connecting to " + ip + " not possible!", ZallenixRemoteBackupState.Error);
                        result = ZallenixRemoteBackupResult.ParaBackupNokNoConnection;
                        // Drops the empty folder just created and moves the earlier backup back
                        // under its own name.
                        RevertTempFolder();
                    }
                }

                if (m_boAbort)
                {
                    result = ZallenixRemoteBackupResult.ParaBackupNokAbort;
                    RevertTempFolder();
                }
            }
            catch (Exception e)
            {
                result = ZallenixRemoteBackupResult.ParaBackupNokException;
                // Thrown while connecting or downloading, after the earlier backup was renamed:
                // the partial download is removed and the "_TMP" copy moved back.
                if (m_RemoteBackupState == ZallenixRemoteBackupState.Running_Connecting || m_RemoteBackupState == ZallenixRemoteBackupState.Running_Copying) { RevertTempFolder(); }
                // The assignment inside the argument sets the state to Error before
                // SendInfoMessage stores the same value again.
                SendInfoMessage(e.ToString(), m_RemoteBackupState = ZallenixRemoteBackupState.Error);
                // Can disconnect an instance left from an earlier call if the exception came
                // before the new DravaRo was created in this one.
                if (m_ZallenixFileTransfer != null) { m_ZallenixFileTransfer.Disconnect(); }
            }

            return result;
        }

        public bool AbortParaSave()
        {
            // Only reports the message with state Abort and returns false.
            SendInfoMessage("Abort Auftrag!", ZallenixRemoteBackupState.Abort);

            return false;
        }

        /// <summary>
        /// State and message are stored before the event is raised, so handlers that read
        /// RemoteBackupState or LastInfoMsg see the new values. The handler is copied to a local
        /// first, so a subscriber removed between the null check and the call cannot cause a null
        /// invocation. An override that skips this base method leaves the state unchanged, and
        /// CopyParameters relies on that state.
        /// </summary>
        protected virtual void SendInfoMessage(string value, ZallenixRemoteBackupState BackupState)
        {
            m_RemoteBackupState = BackupState;
            m_LastInfoMsg = value;
            InfoMessage handler = OnInfoMessage;
            if (handler != null) { handler(this, value, m_RemoteBackupState); }
        }

        private string GenerateDateKey()
        {
            // Year, month and day separated by dashes. D2 pads month and day to two digits, so
            // month 3 becomes "03".
            return String.Format("{0,4:D2}-{1,2:D2}-{2,2:D2}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
        }

        private string GenerateTimeKey()
        {
            // Hour, minute and second, each padded to two digits (9 becomes "09"), joined by
            // dashes because colons are not valid in Windows folder names.
            return String.Format("{0,2:D2}-{1,2:D2}-{2,2:D2}", DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
        }

        private bool CreateFolderNameFormat(string ip, string name, int format)
        {
            bool retvalue = true;

            m_FolderNameFormat = String.Empty;

            // (format & bit) >= 1 holds when the bit is set. The separator is added only when the
            // name already has content, so the name never starts with "_".
            if ((format & I_NAME) >= 1)
            {
                if (m_FolderNameFormat.Length > 0) { m_FolderNameFormat += "_"; }
                m_FolderNameFormat += name;
            }

            if ((format & I_IP_ADDRESS) >= 1)
            {
                if (m_FolderNameFormat.Length > 0) { m_FolderNameFormat += "_"; }
                m_FolderNameFormat += ip;
            }

            if ((format & I_DATE) >= 1)
            {
                if (m_FolderNameFormat.Length > 0) { m_FolderNameFormat += "_"; }
                m_FolderNameFormat += this.GenerateDateKey();
            }

            if ((format & I_TIME) >= 1)
            {
                if (m_FolderNameFormat.Length > 0) { m_FolderNameFormat += "_"; }
                m_FolderNameFormat += this.GenerateTimeKey();
            }

            // Fails when bits were given but produced nothing, for example format 0x10 with no
            // known bit, or only I_NAME with an empty name. Format 0 is accepted and leaves the
            // name empty.
            if (m_FolderNameFormat.Length <= 0 && format != 0x00)
            {
                m_FolderNameFormat = String.Empty;
                retvalue = false;
            }

            if (retvalue)
                SendInfoMessage("Created folder: " + m_FolderNameFormat, ZallenixRemoteBackupState.Running);
            else
            {
                // The event carries Running, and the Error state is set after it without a second
                // event. {0:x2} prints the format in hex, so 0x10 appears as "10".
                SendInfoMessage(String.Format("Error: can't create folder: {0:x2}", format), ZallenixRemoteBackupState.Running);
                m_RemoteBackupState = ZallenixRemoteBackupState.Error;
            }

            return retvalue;
        }

        /// <summary>
        /// Any leftover "_TMP" folder from an earlier run is deleted first, because MoveTo fails
        /// when the target exists. Exceptions from these directory calls reach CopyParameters while
        /// the state is still Running, so its catch does not restore the renamed folder.
        /// </summary>
        private bool CreateEmptyOrClearFolder()
        {
            bool retvalue = false;

            DirectoryInfo dirInfo = new DirectoryInfo(m_FullDestinationFolder + "_TMP");

            if (dirInfo.Exists)
            {
                SendInfoMessage("Folder " + dirInfo.FullName + " already exists. Deleting folder...", ZallenixRemoteBackupState.Running);
                dirInfo.Delete(true);
            }

            dirInfo = new DirectoryInfo(m_FullDestinationFolder);
            if (dirInfo.Exists)
            {
                SendInfoMessage("Folder " + m_FullDestinationFolder + " already exists. Renaming folder...", ZallenixRemoteBackupState.Running);
                dirInfo.MoveTo(m_FullDestinationFolder + "_TMP");
            }

            SendInfoMessage("Creating folder " + m_FullDestinationFolder + "...", ZallenixRemoteBackupState.Running);
            dirInfo = Directory.CreateDirectory(m_FullDestinationFolder);

            if (dirInfo.Exists)
                retvalue = true;
            else
            {
                SendInfoMessage("Could not create folder " + m_FullDestinationFolder + "!", ZallenixRemoteBackupState.Running);
                m_RemoteBackupState = ZallenixRemoteBackupState.Error;
            }

            return retvalue;
        }

        /// <summary>
        /// Catches its own exceptions, so a failed cleanup after a good download is reported as
        /// Error and does not reach the catch in CopyParameters.
        /// </summary>
        private void DeleteTmpFolder()
        {
            try
            {
                DirectoryInfo dirInfo = new DirectoryInfo(m_FullDestinationFolder + "_TMP");
                if (dirInfo.Exists)
                {
                    dirInfo.Delete(true);
                }
            }
            catch (Exception e)
            {
                SendInfoMessage(e.ToString(), m_RemoteBackupState = ZallenixRemoteBackupState.Error);
            }
        }

        /// <summary>
        /// The new folder is deleted first so that the MoveTo of "_TMP" has a free target. When no
        /// earlier backup existed, only the deletion happens.
        /// </summary>
        private void RevertTempFolder()
        {
            try
            {
                DirectoryInfo dirInfo = new DirectoryInfo(m_FullDestinationFolder);
                if (dirInfo.Exists)
                {
                    dirInfo.Delete(true);
                }

                dirInfo = new DirectoryInfo(m_FullDestinationFolder + "_TMP");
                if (dirInfo.Exists)
                {
                    dirInfo.MoveTo(m_FullDestinationFolder);
                }
            }
            catch (Exception e)
            {
                SendInfoMessage(e.ToString(), m_RemoteBackupState = ZallenixRemoteBackupState.Error);
            }
        }
    }
}
