using System;
using System.Diagnostics;
using System.IO;
using Controller;
using Xunit;

namespace CSharpTests
{
    /// <summary>
    /// Stand-in controllers: 127.0.0.2 with FTP, telnet and sshd (SSH and SFTP), 127.0.0.3 with FTP and
    /// telnet only; nothing answers on 127.0.0.9. Disks lie under /run (sshd's chroot wants root-owned parents).
    /// </summary>
    public class ControllerFixture : IDisposable
    {
        public const string Ssh = "127.0.0.2", NoSsh = "127.0.0.3", Nobody = "127.0.0.9";
        public const string SftpUser = "mprosftp", ShellUser = "mpro", Password = "mpro";
        /// <summary>
        /// A fresh GUID folder per fixture instance, so separate runs never share disks or local
        /// folders.
        /// </summary>
        public readonly string Root = Path.Combine("/run/mpro-standin-tests", Guid.NewGuid().ToString("N"));
        readonly StandIn withSsh, withoutSsh;
        readonly int sshdPid;

        public ControllerFixture()
        {
            // Each MakeDisk call finishes before its StandIn is constructed, so the files exist
            // first, and sshd is started only after both disks are built.
            withSsh = new StandIn(Ssh, MakeDisk(Ssh));
            withoutSsh = new StandIn(NoSsh, MakeDisk(NoSsh));
            var start = new ProcessStartInfo("bash", "\"" + RepoFile("stubs/Controller/start-sshd.sh") + "\" " + Ssh + " \"" + Disk(Ssh) + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (var p = Process.Start(start))
            {
                string pid = p.StandardOutput.ReadToEnd(), error = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new Exception("start-sshd.sh failed: " + error);
                // The script's standard output must hold only the sshd process ID; int.Parse
                // throws on anything else, and the fixture then fails to construct.
                sshdPid = int.Parse(pid.Trim());
            }
        }

        public static string RepoFile(string relative)
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, relative))) dir = Path.GetDirectoryName(dir);
            return Path.Combine(dir, relative);
        }

        public string Disk(string address)
        {
            return Path.Combine(Root, address);
        }

        /// <summary>A new empty local folder for one test.</summary>
        public string NewFolder()
        {
            return Directory.CreateDirectory(Path.Combine(Root, "local", Guid.NewGuid().ToString("N"))).FullName;
        }

        string MakeDisk(string address)
        {
            string h0 = Path.Combine(Disk(address), "h0");
            Directory.CreateDirectory(Path.Combine(h0, "mypara/sub"));
            File.WriteAllText(Path.Combine(h0, "mypara/a.cfg"), "alpha");
            File.WriteAllText(Path.Combine(h0, "mypara/b.cfg"), "bravo!");
            File.WriteAllText(Path.Combine(h0, "mypara/sub/c.cfg"), "charlie");
            Directory.CreateDirectory(Path.Combine(h0, "MPRO/SwUpdate"));
            File.WriteAllText(Path.Combine(h0, "MPRO/SwUpdate/SwUpdate"), "module");
            File.WriteAllText(Path.Combine(h0, "MPRO/SwUpdate/swUpdateGenerateReport"), "module");
            Directory.CreateDirectory(Path.Combine(h0, "temp"));
            // One call creates the whole nested path, since CreateDirectory makes every missing
            // parent folder.
            Directory.CreateDirectory(Path.Combine(h0, "SYS/Assembly/ControllerComplete,4500100,SN1001/ControllerMainboard,4500200,MB2002/Software,Sysdisk 2.4,/Software,MPPCC 1.2,"));
            return Disk(address);
        }

        public void Dispose()
        {
            Process.GetProcessById(sshdPid).Kill();
            withSsh.Dispose();
            withoutSsh.Dispose();
            Directory.Delete(Root, true);
        }
    }

    [CollectionDefinition("Controller")]
    public class ControllerCollection : ICollectionFixture<ControllerFixture> { }
}
