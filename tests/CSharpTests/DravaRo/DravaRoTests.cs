/*
 * Exercises the DravaRo file-transfer client and the FileListInfo attribute parser against the
 * controller fixture. Each DravaRo test builds its own client and calls Connect before any
 * transfer. It then checks the byte counts the transfer methods return and the files they leave
 * under f.Disk(address), where the remote /h0 paths appear. Disconnect ends each test.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;
using ZALLENIX.DravaRo;
using F = CSharpTests.ControllerFixture;

namespace CSharpTests.DravaRoTests
{
    /// <summary>
    /// xUnit does not run tests of the same collection in parallel with each other.
    /// </summary>
    [Collection("Controller")]
    public class DravaRoTests
    {
        readonly F f;

        public DravaRoTests(F fixture)
        {
            f = fixture;
        }

        [Fact]
        public void Connect_TakesSftpWhenSshAnswers_FtpOtherwise_AndJoinsBothErrorsWhenNeither()
        {
            // All three clients use the same user and password, so only the address decides which
            // protocol Connect settles on; an empty string from Connect means success.
            var sftp = new DravaRo(F.Ssh, F.SftpUser, F.Password);
            Assert.Equal("", sftp.Connect());
            Assert.Equal(ConnectionType.CONNECTION_TYPE_SFTP, sftp.GetState());
            sftp.Disconnect();

            var ftp = new DravaRo(F.NoSsh, F.SftpUser, F.Password);
            Assert.Equal("", ftp.Connect());
            Assert.Equal(ConnectionType.CONNECTION_TYPE_FTP, ftp.GetState());
            ftp.Disconnect();

            var none = new DravaRo(F.Nobody, F.SftpUser, F.Password);
            string error = none.Connect();
            Assert.StartsWith("FTP Error: ", error);
            Assert.Contains(Environment.NewLine + "SFTP Error:", error);
            // The length check demands real error text after both labels: with a two-character
            // NewLine the labels total 11 + 2 + 11 = 24 characters, so the message must be longer
            // than 34.
            Assert.True(error.Length > ("FTP Error: " + Environment.NewLine + "SFTP Error:").Length + 10);
            Assert.Equal(ConnectionType.CONNECTION_TYPE_NOT_CONNECTED, none.GetState());
        }

        [Theory]
        [InlineData(F.Ssh)]
        [InlineData(F.NoSsh)]
        public void UploadsAndDownloadsFilesAndFolders_ListsAndDisconnects(string address)
        {
            string disk = f.Disk(address), local = f.NewFolder();
            var c = new DravaRo(address, F.SftpUser, F.Password);
            c.Connect();

            // a file into a folder the controller lacks
            File.WriteAllText(local + "/one.txt", "12345");
            // The returned count is the number of bytes sent, 5 for "12345"; the local path mixes
            // / and \, which Windows file APIs treat as the same separator.
            Assert.Equal(5, c.ZallenixFileUpload(local + "\\one.txt", "/h0/newdir/one.txt"));
            Assert.Equal("12345", File.ReadAllText(disk + "/h0/newdir/one.txt"));

            // a folder with a subfolder; missing remote folders are created
            Directory.CreateDirectory(local + "/up/sub");
            File.WriteAllText(local + "/up/x.txt", "xx");
            File.WriteAllText(local + "/up/sub/y.txt", "yyy");
            // 5 is the total over both files, 2 bytes of x.txt plus 3 of y.txt, so the folder
            // upload counts files in nested folders too.
            Assert.Equal(5, c.ZallenixUploadFolder(local + "\\up", "/h0/upload"));
            Assert.Equal("yyy", File.ReadAllText(disk + "/h0/upload/sub/y.txt"));

            var list = c.GetFileList("/h0/mypara");
            // The directory flag and the owner-read flag come from the attributes in the listing,
            // not from a local file check.
            Assert.Contains(list, i => i.FileName == "a.cfg" && i.FileSize == 5 && !i.IsAttributeDirectory() && i.IsAttributeOwnerRead());
            Assert.Contains(list, i => i.FileName == "sub" && i.IsAttributeDirectory());

            // The local folder down does not exist yet, so the download must create it; 6 is the
            // length of "bravo!".
            Assert.Equal(6, c.ZallenixFileDownload("/h0/mypara/b.cfg", local + "\\down\\b.cfg"));
            Assert.Equal("bravo!", File.ReadAllText(local + "/down/b.cfg"));

            // "." and ".." of the listing are skipped, the subfolder is taken
            Assert.Equal(18, c.ZallenixFolderDownload("/h0/mypara", local + "\\para"));
            // Substring drops local plus the six characters of "\para\" so paths compare relative;
            // the 18 above is 5 for a.cfg, 6 for b.cfg and so 7 for sub/c.cfg.
            Assert.Equal(new[] { "a.cfg", "b.cfg", "sub/c.cfg" },
                Directory.GetFiles(local + "/para", "*", SearchOption.AllDirectories).Select(p => p.Substring(local.Length + 6)).OrderBy(p => p));

            c.Disconnect();
            Assert.Equal(ConnectionType.CONNECTION_TYPE_NOT_CONNECTED, c.GetState());
            // Assert.Throws needs exactly System.Exception, so a derived exception type from the
            // closed client would fail this check.
            Assert.Throws<Exception>(() => c.GetFileList("/h0/mypara"));
        }

        [Fact]
        public void FileUpload_BeforeConnect_Throws()
        {
            string local = f.NewFolder();
            File.WriteAllText(local + "/one.txt", "12345");
            var c = new DravaRo(F.Ssh, F.SftpUser, F.Password);
            // Without Connect the upload throws plain Exception rather than returning a count.
            Assert.Throws<Exception>(() => c.ZallenixFileUpload(local + "\\one.txt", "/h0/one.txt"));
        }

        [Fact]
        public void SftpFileUpload_CreatesEachMissingFolderLevel()
        {
            string disk = f.Disk(F.Ssh), local = f.NewFolder();
            File.WriteAllText(local + "/one.txt", "12345");
            var c = new DravaRo(F.Ssh, F.SftpUser, F.Password);
            c.Connect();
            // Both levels, deep and er, are absent before the call and must be created for the
            // upload to return 5.
            Assert.Equal(5, c.ZallenixFileUpload(local + "\\one.txt", "/h0/deep/er/one.txt"));
            Assert.Equal("12345", File.ReadAllText(disk + "/h0/deep/er/one.txt"));
            c.Disconnect();
        }

        [Fact]
        public void SftpFileDownload_ToABareFileName_WritesIntoTheWorkingDirectory()
        {
            string local = f.NewFolder(), current = Environment.CurrentDirectory;
            var c = new DravaRo(F.Ssh, F.SftpUser, F.Password);
            c.Connect();
            try
            {
                // CurrentDirectory is process-wide, so the bare name resolves under local only
                // while it is set; the finally restores it and disconnects even when the assertion
                // fails.
                Environment.CurrentDirectory = local;
                Assert.Equal(6, c.ZallenixFileDownload("/h0/mypara/b.cfg", "b.cfg"));
            }
            finally
            {
                Environment.CurrentDirectory = current;
                c.Disconnect();
            }
            // The file is checked by its full path, after the working directory is back to its old
            // value.
            Assert.Equal("bravo!", File.ReadAllText(local + "/b.cfg"));
        }
    }

    public class FileListInfoTests
    {
        [Fact]
        public void SetAttributes_ReadsASixteenCharacterOs9String_AndNothingFromAnotherLength()
        {
            var info = new FileListInfo();
            // The five non-dash characters of this 16-character string match the five flags
            // expected true; every dash leaves its flag false.
            info.SetAttributes("d----e-r--w----r");
            Assert.Equal(new[] { true, true, false, true, false, true, false, false, false, true },
                new[] { info.IsAttributeDirectory(), info.IsAttributeOwnerExecute(), info.IsAttributeOwnerWrite(), info.IsAttributeOwnerRead(),
                        info.IsAttributeGroupExecute(), info.IsAttributeGroupWrite(), info.IsAttributeGroupRead(),
                        info.IsAttributeExecute(), info.IsAttributeWrite(), info.IsAttributeRead() });
            // The same object is reused, so this result also shows that an 8-character string
            // clears the Directory and Read flags set by the previous call.
            info.SetAttributes("d-ewrewr");
            Assert.False(info.IsAttributeDirectory() || info.IsAttributeOwnerRead() || info.IsAttributeRead());
        }
    }
}
