// Stand-in for XiBase9.exe and XiLinkS.exe, the remote client of another maker that the program
// starts from <program folder>\XIBASE9\BIN32: XiBase9 (its local server, "-log" or "-debug -log")
// and XiLinkS (the link to a controller: "-host=<ip> -e ofmpro [-u= -b=]" or
// "-s=COMn -baud=38400 -p=8n1 -e ofmpro ..."). One program under both names; it does none of
// their work. It appends "<process id> <arguments>" to <its folder>/<its name>.args and stays
// running until it is ended, or until the program that started it ends. As XiLinkS with -host=,
// it ends by itself (exit code 1) as soon as that host stops answering pings.
using System;
using System.IO;
using System.Net.NetworkInformation;
using System.Runtime.InteropServices;
using System.Threading;

namespace XiBase9
{
    static class Program
    {
        [DllImport("libc")]
        static extern int getppid();

        static int Main(string[] args)
        {
            var name = Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetEntryAssembly().Location);
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name + ".args"),
                System.Diagnostics.Process.GetCurrentProcess().Id + " " + string.Join(" ", args) + Environment.NewLine);

            string host = null;
            if (string.Equals(name, "XiLinkS", StringComparison.OrdinalIgnoreCase))
                foreach (var arg in args)
                    if (arg.StartsWith("-host=")) host = arg.Substring(6);

            var parent = getppid();
            while (getppid() == parent)
            {
                if (host != null && !Answers(host)) return 1;
                Thread.Sleep(1000);
            }
            return 0;
        }

        // Up to four pings of 500 ms, as the program itself pings a controller.
        static bool Answers(string host)
        {
            using (var pinger = new Ping())
                for (var i = 0; i < 4; i++)
                    try
                    {
                        if (pinger.Send(host, 500).Status == IPStatus.Success) return true;
                    }
                    catch (Exception)
                    {
                        return false;
                    }
            return false;
        }
    }
}
