// Stand-in for an mPro controller (OS-9 device): serves one local folder as the controller's disk.
//   mono Controller.exe <127.0.0.x> <diskFolder>   FTP (port 21) and telnet (port 23) on that address
//   mono Controller.exe --shell <diskFolder>        the controller shell on stdin/stdout (login shell under sshd, see start-sshd.sh)
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Controller
{
    public class StandIn : IDisposable
    {
        readonly FtpServer ftp;
        readonly TelnetServer telnet;

        public StandIn(string address, string diskFolder)
        {
            ftp = new FtpServer(IPAddress.Parse(address), diskFolder);
            telnet = new TelnetServer(IPAddress.Parse(address), diskFolder);
            ftp.Start();
            telnet.Start();
        }

        // Starts a listener on the port; each client gets its session on a thread of its own.
        internal static TcpListener Listen(IPAddress address, int port, Action<TcpClient> session)
        {
            var listener = new TcpListener(address, port);
            listener.Start();
            new Thread(() => { try { while (true) { var c = listener.AcceptTcpClient(); new Thread(() => session(c)) { IsBackground = true }.Start(); } } catch (SocketException) { } catch (ObjectDisposedException) { } }) { IsBackground = true }.Start();
            return listener;
        }

        public void Dispose()
        {
            ftp.Stop();
            telnet.Stop();
        }

        static int Main(string[] args)
        {
            if (args.Length == 2 && args[0] == "--shell")
            {
                Shell.RunConsole(args[1]);
                return 0;
            }
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: Controller.exe <127.0.0.x> <diskFolder> | --shell <diskFolder>");
                return 2;
            }
            new StandIn(args[0], args[1]);
            Console.WriteLine("Controller stand-in on " + args[0] + " (FTP 21, telnet 23), disk " + args[1]);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
