// Stand-in for the FTP server of an mPro controller (OS-9): serves the disk folder on port 21, with the
// OS-9 style LIST lines (ended by CR, the OS-9 line end) that FTP.cs parses.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace Controller
{
    public class FtpServer
    {
        readonly IPAddress address;
        readonly Shell disk;
        TcpListener listener;

        public FtpServer(IPAddress address, string diskFolder)
        {
            this.address = address;
            disk = new Shell(diskFolder);
        }

        public void Start()
        {
            listener = StandIn.Listen(address, 21, Session);
        }

        public void Stop()
        {
            listener.Stop();
        }

        void Session(TcpClient client)
        {
            using (client)
            {
                var stream = client.GetStream();
                var reader = new StreamReader(stream, Encoding.ASCII);
                Action<string> reply = s => { var b = Encoding.ASCII.GetBytes(s + "\r\n"); stream.Write(b, 0, b.Length); };
                string cwd = "/";
                TcpListener pasv = null;
                IPEndPoint port = null;
                reply("220 Controller stand-in FTP server ready");
                try
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        int sp = line.IndexOf(' ');
                        string cmd = (sp < 0 ? line : line.Substring(0, sp)).ToUpperInvariant();
                        string arg = sp < 0 ? "" : line.Substring(sp + 1);
                        if (arg.StartsWith("-")) arg = "";
                        string path = arg.StartsWith("/") ? arg : cwd + "/" + arg;
                        string local = disk.MapPath(path);
                        switch (cmd)
                        {
                            // Any user name and any password are accepted here, and no command
                            // checks for a login first, whereas an FTP server that keeps accounts
                            // checks them at PASS and answers 530 until a login succeeds.
                            case "USER": reply("331 Password required"); break;
                            case "PASS": reply("230 User logged in"); break;
                            case "SYST": reply("215 OS-9"); break;
                            case "PWD": reply("257 \"" + cwd + "\""); break;
                            case "CWD":
                                if (Directory.Exists(local)) { cwd = "/" + local.Substring(disk.MapPath("/").Length).TrimStart('/'); reply("250 OK"); }
                                else reply("550 " + arg + ": not found");
                                break;
                            case "CDUP": cwd = "/" + disk.MapPath(cwd + "/..").Substring(disk.MapPath("/").Length).TrimStart('/'); reply("250 OK"); break;
                            case "TYPE": case "MODE": case "STRU": case "OPTS": case "NOOP": reply("200 OK"); break;
                            case "PASV":
                                pasv = new TcpListener(address, 0);
                                pasv.Start();
                                port = null;
                                int p = ((IPEndPoint)pasv.LocalEndpoint).Port;
                                reply("227 Entering Passive Mode (" + address.ToString().Replace('.', ',') + "," + (p >> 8) + "," + (p & 255) + ")");
                                break;
                            case "PORT":
                                var n = arg.Split(',');
                                port = new IPEndPoint(IPAddress.Parse(string.Join(".", n.Take(4))), int.Parse(n[4]) * 256 + int.Parse(n[5]));
                                pasv = null;
                                reply("200 PORT OK");
                                break;
                            case "LIST": case "NLST":
                                if (!Directory.Exists(local)) { reply("550 " + arg + ": not found"); break; }
                                var text = Encoding.ASCII.GetBytes(cmd == "LIST" ? Listing(local) : string.Concat(Directory.GetFileSystemEntries(local).Select(e => Path.GetFileName(e) + "\r\n")));
                                Transfer(reply, ref pasv, port, s => s.Write(text, 0, text.Length));
                                break;
                            case "RETR":
                                if (!File.Exists(local)) { reply("550 " + arg + ": not found"); break; }
                                Transfer(reply, ref pasv, port, s => { using (var f = File.OpenRead(local)) f.CopyTo(s); });
                                break;
                            case "STOR":
                                if (!Directory.Exists(Path.GetDirectoryName(local))) { reply("550 " + arg + ": folder not found"); break; }
                                Transfer(reply, ref pasv, port, s => { using (var f = File.Create(local)) s.CopyTo(f); });
                                break;
                            case "MKD":
                                if (Directory.Exists(local) || File.Exists(local) || !Directory.Exists(Path.GetDirectoryName(local))) { reply("550 " + arg + ": cannot create"); break; }
                                Directory.CreateDirectory(local);
                                reply("257 \"" + arg + "\" created");
                                break;
                            case "DELE":
                                if (!File.Exists(local)) { reply("550 " + arg + ": not found"); break; }
                                File.Delete(local);
                                reply("250 Deleted");
                                break;
                            case "SIZE":
                                if (File.Exists(local)) reply("213 " + new FileInfo(local).Length); else reply("550 " + arg + ": not found");
                                break;
                            case "QUIT": reply("221 Bye"); return;
                            default: reply("502 Command not implemented"); break;
                        }
                    }
                }
                catch (IOException) { }
            }
        }

        void Transfer(Action<string> reply, ref TcpListener pasv, IPEndPoint port, Action<Stream> work)
        {
            if (pasv == null && port == null) { reply("425 Use PASV or PORT first"); return; }
            reply("150 Opening data connection");
            TcpClient data;
            if (pasv != null) { data = pasv.AcceptTcpClient(); pasv.Stop(); pasv = null; }
            else { data = new TcpClient(new IPEndPoint(address, 0)); data.Connect(port); }
            using (data)
            using (var s = data.GetStream()) work(s);
            reply("226 Transfer complete");
        }

        /// <summary>OS-9 directory listing: ".", ".." and the entries, each line ended by CR.</summary>
        static string Listing(string folder)
        {
            var dir = new DirectoryInfo(folder);
            var sb = new StringBuilder();
            sb.Append(Line(dir, ".")).Append(Line(dir.Parent ?? dir, ".."));
            foreach (var e in dir.GetFileSystemInfos().OrderBy(e => e.Name, StringComparer.Ordinal)) sb.Append(Line(e, e.Name));
            return sb.ToString();
        }

        static string Line(FileSystemInfo e, string name)
        {
            bool isDir = e is DirectoryInfo;
            string g = (isDir ? "e" : "-") + (!isDir && ((FileInfo)e).IsReadOnly ? "-" : "w") + "r";
            string attr = (isDir ? "d" : "-") + "----" + g + "-" + g + "-" + g;
            // Every folder is listed with the fixed size 64 and every entry with the fixed owner
            // 1.0 and link count 0, whatever the disk folder holds.
            long size = isDir ? 64 : ((FileInfo)e).Length;
            return "  1.0     " + e.LastWriteTime.ToString("yy'/'MM'/'dd HHmm", CultureInfo.InvariantCulture) + " " + attr + "      0 " + size.ToString().PadLeft(9) + " " + name + "\r";
        }
    }
}
