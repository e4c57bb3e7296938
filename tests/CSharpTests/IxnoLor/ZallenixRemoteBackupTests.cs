/*
 * Runs ZallenixRemoteBackup.CopyParameters against the controller fixture and checks how it names
 * the backup folder. The tests also cover how it moves an earlier backup to a _TMP folder while
 * copying, and how it restores that backup when connecting or downloading fails. Outcomes are read
 * from the returned result, from LastInfoMsg, RemoteBackupState and FullDestinationFolder, from
 * the OnInfoMessage events and from the files left on disk.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;
using ZALLENIX.IxnoLor;
using F = CSharpTests.ControllerFixture;
using S = ZALLENIX.IxnoLor.ZallenixRemoteBackupState;

namespace CSharpTests.IxnoLorTests
{
    [Collection("Controller")]
    public class ZallenixRemoteBackupTests
    {
        readonly F f;

        public ZallenixRemoteBackupTests(F fixture)
        {
            f = fixture;
        }

        /// <summary>A backup folder from an earlier run, holding old.cfg.</summary>
        string EarlierBackup(string name)
        {
            // The backup sits inside a new folder, so its parent can be passed as the destination
            // to CopyParameters.
            string full = f.NewFolder() + "/" + name;
            Directory.CreateDirectory(full);
            File.WriteAllText(full + "/old.cfg", "old");
            return full;
        }

        [Fact]
        public void CopyParameters_CopiesTheControllerFolder_KeepingTheEarlierBackupAsTmpUntilDone()
        {
            // The name equals what I_NAME | I_IP_ADDRESS produces for "Ctl" at the Ssh address, so
            // CopyParameters finds this folder already present.
            string full = EarlierBackup("Ctl_127.0.0.2"), dest = Path.GetDirectoryName(full);
            var backup = new ZallenixRemoteBackup();
            var messages = new List<string>();
            bool tmpWhileCopying = false;
            // The handler runs inside CopyParameters; at the Running_Copying event it records
            // whether old.cfg sits in the _TMP folder, showing the earlier backup was renamed
            // before the download.
            backup.OnInfoMessage += (b, message, state) =>
            {
                messages.Add(state + ": " + message);
                if (state == S.Running_Copying) tmpWhileCopying = File.Exists(full + "_TMP/old.cfg");
            };

            var result = backup.CopyParameters(F.Ssh, "Ctl", F.SftpUser, F.Password, dest, "/h0/mypara", ZallenixRemoteBackup.I_NAME | ZallenixRemoteBackup.I_IP_ADDRESS);

            Assert.Equal(ZallenixRemoteBackupResult.ParaBackupOK, result);
            // The expected messages join destination and folder name with a backslash, matching
            // the text CopyParameters reports.
            string fullName = dest + "\\Ctl_127.0.0.2";
            Assert.Equal(new[]
            {
                "Running: Created folder: Ctl_127.0.0.2",
                "Running: Folder " + fullName + " already exists. Renaming folder...",
                "Running: Creating folder " + fullName + "...",
                "Running_Connecting: Connecting to Controller 127.0.0.2...",
                "Running_Copying: Downloading files from Controller 127.0.0.2...",
                "Done: Download from Controller 127.0.0.2 done.",
            }, messages);
            Assert.True(tmpWhileCopying);
            // After success the _TMP folder is deleted and old.cfg is gone, since only the three
            // downloaded files remain.
            Assert.False(Directory.Exists(full + "_TMP"));
            Assert.Equal(new[] { "a.cfg", "b.cfg", "sub/c.cfg" },
                Directory.GetFiles(full, "*", SearchOption.AllDirectories).Select(p => p.Substring(full.Length + 1)).OrderBy(p => p));
        }

        [Fact]
        public void CopyParameters_WithNoConnection_RestoresTheEarlierBackup()
        {
            string full = EarlierBackup("Ctl");
            var backup = new ZallenixRemoteBackup();

            // Connecting to the Nobody address fails; the earlier folder must come back holding
            // old.cfg alone, with no _TMP left.
            var result = backup.CopyParameters(F.Nobody, "Ctl", F.SftpUser, F.Password, Path.GetDirectoryName(full), "/h0/mypara", ZallenixRemoteBackup.I_NAME);

            Assert.Equal(ZallenixRemoteBackupResult.ParaBackupNokNoConnection, result);
            Assert.Equal("Connecting to 127.0.0.9 not possible!", backup.LastInfoMsg);
            Assert.Equal(S.Error, backup.RemoteBackupState);
            Assert.Equal(new[] { full + "/old.cfg" }, Directory.GetFiles(full));
            Assert.False(Directory.Exists(full + "_TMP"));
        }

        [Fact]
        public void CopyParameters_WhenTheDownloadFails_RestoresTheEarlierBackup()
        {
            string full = EarlierBackup("Ctl");
            var backup = new ZallenixRemoteBackup();

            // The connection succeeds but /h0/missing cannot be downloaded, which yields
            // ParaBackupNokException rather than the no-connection result, with the same restore.
            var result = backup.CopyParameters(F.Ssh, "Ctl", F.SftpUser, F.Password, Path.GetDirectoryName(full), "/h0/missing", ZallenixRemoteBackup.I_NAME);

            Assert.Equal(ZallenixRemoteBackupResult.ParaBackupNokException, result);
            Assert.Equal(new[] { full + "/old.cfg" }, Directory.GetFiles(full));
            Assert.False(Directory.Exists(full + "_TMP"));
        }

        [Fact]
        public void CopyParameters_NamesTheFolderFromTheFormatBits_AndRefusesAFormatWithNoKnownBit()
        {
            string dest = f.NewFolder();
            var backup = new ZallenixRemoteBackup();
            // This call fails to connect, yet FullDestinationFolder is already set; the regex
            // expects name, address, date and time parts joined by underscores.
            backup.CopyParameters(F.Nobody, "Ctl", F.SftpUser, F.Password, dest, "/h0/mypara", 0x0F);
            Assert.Matches(@"\\Ctl_127\.0\.0\.9_\d{4}-\d\d-\d\d_\d\d-\d\d-\d\d$", backup.FullDestinationFolder);

            var refused = new ZallenixRemoteBackup();
            // A fresh instance is used so state from the previous call cannot affect the result;
            // the message shows the rejected value as 10, which is 0x10 written in hex.
            Assert.Equal(ZallenixRemoteBackupResult.ParaBackupNokFolderFormatError, refused.CopyParameters(F.Nobody, "Ctl", F.SftpUser, F.Password, dest, "/h0/mypara", 0x10));
            Assert.Equal("Error: can't create folder: 10", refused.LastInfoMsg);
            Assert.Equal(S.Error, refused.RemoteBackupState);
        }
    }
}
