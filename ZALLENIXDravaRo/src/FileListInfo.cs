using System;

namespace ZALLENIX.DravaRo
{
    /// <summary>
    /// Store File Information
    /// </summary>
    public struct FileListInfo
    {
        /// <summary>
        /// FTP FolderName
        /// </summary>
        public string FolderName;
        /// <summary>
        /// FTP FileName
        /// </summary>
        public string FileName;
        /// <summary>
        /// FTP Filesize
        /// </summary>
        public long FileSize;
        /// <summary>
        /// FTP lastModifikation
        /// </summary>
        public DateTime lastModifikation;
        private long FileAttribute;
        private const long Directory = 0x00000001;
        private const long OwnerRead = 0x00000002;
        private const long OwnerWrite = 0x00000004;
        private const long OwnerExecute = 0x00000008;
        private const long GroupRead = 0x00000010;
        private const long GroupWrite = 0x00000020;
        private const long GroupExecute = 0x00000040;
        private const long Read = 0x00000080;
        private const long Write = 0x00000100;
        private const long Execute = 0x00000200;

        /// <summary>
        /// Combination of Folder and Filename
        /// </summary>
        /// <returns>Folder and filename in a string</returns>
        public string FullFileName()
        {
            return FolderName + FileName;
        }

        /// <summary>
        /// Write Os9 attribut to structure
        /// e.g. dwewewer
        /// </summary>
        /// <param name="Os9Attributs"></param>
        public void SetAttributes(string Os9Attributs)
        {
            FileAttribute = 0;
            if (Os9Attributs.Length == 16)
            {
                SetAttributeDirectory(Os9Attributs.Substring(0, 1) == "d");
                SetAttributeOwnerExecute(Os9Attributs.Substring(5, 1) == "e");
                SetAttributeOwnerWrite(Os9Attributs.Substring(6, 1) == "w");
                SetAttributeOwnerRead(Os9Attributs.Substring(7, 1) == "r");
                SetAttributeGroupExecute(Os9Attributs.Substring(9, 1) == "e");
                SetAttributeGroupWrite(Os9Attributs.Substring(10, 1) == "w");
                SetAttributeGroupRead(Os9Attributs.Substring(11, 1) == "r");
                SetAttributeExecute(Os9Attributs.Substring(13, 1) == "e");
                SetAttributeWrite( Os9Attributs.Substring(14, 1) == "w");
                SetAttributeRead( Os9Attributs.Substring(15, 1) == "r");
            }
        }

        /// <summary>
        /// Is Attribute Directory set
        /// </summary>
        /// <returns>true if Attribute Directory is set</returns>
        public bool IsAttributeDirectory()
        {
            if ((FileAttribute & Directory) > 0) return true; else return false;
        }
        /// <summary>
        /// Set the Attribute Directory
        /// </summary>
        /// <param name="isDirectory">Attribute Directory</param>
        public void SetAttributeDirectory(bool isDirectory)
        {
            if (isDirectory) FileAttribute |= Directory; else FileAttribute &= ~Directory;
        }
        /// <summary>
        /// Attribute Owner Read
        /// </summary>
        /// <returns>true if is Attribute Owner Read is set</returns>
        public bool IsAttributeOwnerRead()
        {
            if ((FileAttribute & OwnerRead) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Owner Read 
        /// </summary>
        /// <param name="isOwnerRead">Attribute Owner Read</param>
        public void SetAttributeOwnerRead(bool isOwnerRead)
        {
            if (isOwnerRead) FileAttribute |= OwnerRead; else FileAttribute &= ~OwnerRead;
        }
        /// <summary>
        /// Is Attribute Owner Write set
        /// </summary>
        /// <returns>true if is Attribute Owner Write set</returns>
        public bool IsAttributeOwnerWrite()
        {
            if ((FileAttribute & OwnerWrite) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Owner Write 
        /// </summary>
        /// <param name="isOwnerWrite">Attribute Owner Write</param>
        public void SetAttributeOwnerWrite(bool isOwnerWrite)
        {
            if (isOwnerWrite) FileAttribute |= OwnerWrite; else FileAttribute &= ~OwnerWrite;
        }
        /// <summary>
        /// Is Attribute Owner Execute set
        /// </summary>
        /// <returns>true if Attribute Owner Execute is set</returns>
        public bool IsAttributeOwnerExecute()
        {
            if ((FileAttribute & OwnerExecute) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Owner Execute 
        /// </summary>
        /// <param name="isOwnerExecute">Attribute Owner Execute</param>
        public void SetAttributeOwnerExecute(bool isOwnerExecute)
        {
            if (isOwnerExecute) FileAttribute |= OwnerExecute; else FileAttribute &= ~OwnerExecute;
        }
        /// <summary>
        /// Is Attribute Group Read set
        /// </summary>
        /// <returns>true if Attribute Group Read is set</returns>
        public bool IsAttributeGroupRead()
        {
            if ((FileAttribute & GroupRead) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Group Read 
        /// </summary>
        /// <param name="isGroupRead">Attribute Group Read</param>
        public void SetAttributeGroupRead(bool isGroupRead)
        {
            if (isGroupRead) FileAttribute |= GroupRead; else FileAttribute &= ~GroupRead;
        }
        /// <summary>
        /// Is Attribute Group Write set
        /// </summary>
        /// <returns>true if Attribute Group Write is set</returns>
        public bool IsAttributeGroupWrite()
        {
            if ((FileAttribute & GroupWrite) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Group Write 
        /// </summary>
        /// <param name="isGroupWrite">Attribute Group Write</param>
        public void SetAttributeGroupWrite(bool isGroupWrite)
        {
            if (isGroupWrite) FileAttribute |= GroupWrite; else FileAttribute &= ~GroupWrite;
        }
        /// <summary>
        /// Is Attribute Group Execute set
        /// </summary>
        /// <returns>true if Attribute Group Execute is set</returns>
        public bool IsAttributeGroupExecute()
        {
            if ((FileAttribute & GroupExecute) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Group Execute 
        /// </summary>
        /// <param name="isGroupExecute">Attribute Group Execute</param>
        public void SetAttributeGroupExecute(bool isGroupExecute)
        {
            if (isGroupExecute) FileAttribute |= GroupExecute; else FileAttribute &= ~GroupExecute;
        }
        /// <summary>
        /// Is Attribute Read set
        /// </summary>
        /// <returns>true if Attribute Read is set</returns>
        public bool IsAttributeRead()
        {
            if ((FileAttribute & Read) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Read 
        /// </summary>
        /// <param name="isRead">Attribute Read</param>
        public void SetAttributeRead(bool isRead)
        {
            if (isRead) FileAttribute |= Read; else FileAttribute &= ~Read;
        }
        /// <summary>
        /// Is Attribute Write set
        /// </summary>
        /// <returns>true if Attribute Write is set</returns>
        public bool IsAttributeWrite()
        {
            if ((FileAttribute & Write) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Write 
        /// </summary>
        /// <param name="isWrite">Attribute Write</param>
        public void SetAttributeWrite(bool isWrite)
        {
            if (isWrite) FileAttribute |= Write; else FileAttribute &= ~Write;
        }
        /// <summary>
        /// Is Attribute Execute set
        /// </summary>
        /// <returns>true if Attribute Execute is set</returns>
        public bool IsAttributeExecute()
        {
            if ((FileAttribute & Execute) > 0) return true; else return false;
        }
        /// <summary>
        /// Set Attribute Execute 
        /// </summary>
        /// <param name="isExecute">Attribute Execute</param>
        public void SetAttributeExecute(bool isExecute)
        {
            if (isExecute) FileAttribute |= Execute; else FileAttribute &= ~Execute;
        }
    }   //  public struct FileListInfo

    public enum ConnectionType
    {
        CONNECTION_TYPE_FTP = 2, //Mit FTP Verbunden
        CONNECTION_TYPE_SFTP = 1, //Mit SFTP verbunden
        CONNECTION_TYPE_ERROR = -1, //Fehler mit FTP und SFTP 
        CONNECTION_TYPE_NOT_CONNECTED = 0, //Nicht zu einem FTP Server verbunden
    }

}   // namespace ZALLENIX.DravaRo
