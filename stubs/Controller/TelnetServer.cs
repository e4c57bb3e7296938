// Stand-in for the telnet service of an mPro controller: user and password prompts on port 23, then the
// controller shell (Shell) with its prompt; the server echoes each command line as a telnet server does.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace Controller
{
    public class TelnetServer
    {
        readonly IPAddress address;
        readonly string diskFolder;
        TcpListener listener;

        public TelnetServer(IPAddress address, string diskFolder)
        {
            this.address = address;
            this.diskFolder = diskFolder;
        }

        public void Start()
        {
            listener = StandIn.Listen(address, 23, Session);
        }

        public void Stop()
        {
            listener.Stop();
        }

        /// <summary>
        /// No telnet options are negotiated, and any option bytes from the client stay in the line
        /// read, unlike a telnet server, which negotiates options such as echo.
        /// </summary>
        void Session(TcpClient client)
        {
            using (client)
            {
                var stream = client.GetStream();
                var reader = new StreamReader(stream, Encoding.ASCII);
                Action<string> send = s => { var b = Encoding.ASCII.GetBytes(s); stream.Write(b, 0, b.Length); };
                try
                {
                    send(Shell.Banner + "\r\nUser name?");
                    string line = reader.ReadLine();
                    if (line == null) return;
                    send(line.TrimEnd('\r') + "\r\nPassword: ");
                    if (reader.ReadLine() == null) return;
                    send("\r\n" + Shell.Prompt);
                    var shell = new Shell(diskFolder);
                    while ((line = reader.ReadLine()) != null && line.Trim() != "logout")
                    {
                        line = line.TrimEnd('\r');
                        var text = shell.Execute(line.Trim());
                        send(line + "\r\n" + (text.Length > 0 ? text.Replace("\n", "\r\n") + "\r\n" : "") + Shell.Prompt);
                    }
                }
                catch (IOException) { }
            }
        }
    }
}
