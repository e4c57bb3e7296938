// Stand-in for the command shell of an mPro controller (OS-9): the commands the program sends over
// telnet or SSH, run on one local folder that stands for the controller's disk (/h0/... = <disk>/h0/...).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security;
using System.Text;
using System.Threading;

namespace Controller
{
    public class Shell
    {
        public const string Banner = "Controller stand-in (OS-9)";
        public const string Prompt = "mpro:";
        static readonly Dictionary<string, int> ErrorCodes = new Dictionary<string, int> { { "E_PNNF", 216 }, { "E_CEF", 218 }, { "E_Share", 253 } };

        readonly string disk;

        /// <summary>Module directory (what mdir shows) of this session.</summary>
        public readonly List<string> Modules = new List<string> { "kernel", "init", "shell", "mdir", "load", "dir", "list", "del", "sleep" };

        public Shell(string diskFolder)
        {
            disk = Path.GetFullPath(diskFolder);
        }

        public static string Error(string name)
        {
            return "Error #000:" + ErrorCodes[name] + " (" + name + ")";
        }

        /// <summary>Controller path (absolute, or relative to /h0) to the local path in the disk folder.</summary>
        public string MapPath(string path)
        {
            var parts = new List<string> { disk };
            foreach (var p in (path.StartsWith("/") ? path : "/h0/" + path).Split('/'))
            {
                if (p == "..") { if (parts.Count > 1) parts.RemoveAt(parts.Count - 1); }
                else if (p != "" && p != ".") parts.Add(p);
            }
            return Path.Combine(parts.ToArray());
        }

        /// <summary>Runs one command line ("cmd args [|grep text]"); returns its output lines joined by "\n".</summary>
        public string Execute(string line)
        {
            string grep = null;
            int bar = line.IndexOf('|');
            if (bar >= 0)
            {
                var filter = line.Substring(bar + 1).Trim();
                if (filter.StartsWith("grep ")) grep = filter.Substring(5).Trim();
                line = line.Substring(0, bar);
            }
            var words = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return "";
            var output = new StringBuilder();
            var args = words.Skip(1).ToArray();
            if (!InstallCommands.TryHandle(this, words[0], args, output)) Run(words[0], args, output);
            var text = output.ToString().TrimEnd('\n');
            if (grep != null) text = string.Join("\n", text.Split('\n').Where(l => l.Contains(grep)));
            return text;
        }

        void Run(string name, string[] args, StringBuilder output)
        {
            string path = MapPath(args.Length > 0 ? args[args.Length - 1] : "/h0");
            switch (name)
            {
                case "mdir":
                    foreach (var m in Modules) output.Append(m).Append('\n');
                    break;
                case "load": // load <file>, or load -d <folder>: every file of the folder
                    // Each file becomes one module named after the file, whereas OS-9 load takes
                    // module names from the module headers and can add several modules from one
                    // file.
                    var files = args.Contains("-d") ? (Directory.Exists(path) ? Directory.GetFiles(path) : null) : (File.Exists(path) ? new[] { path } : null);
                    if (files == null) output.Append(Error("E_PNNF"));
                    else foreach (var f in files) if (!Modules.Contains(Path.GetFileName(f))) Modules.Add(Path.GetFileName(f));
                    break;
                case "dir": // dir <folder> or dir <folder>/<pattern with * ?>: names separated by blanks
                    string pattern = "*";
                    if (Path.GetFileName(path).IndexOfAny(new[] { '*', '?' }) >= 0) { pattern = Path.GetFileName(path); path = Path.GetDirectoryName(path); }
                    if (!Directory.Exists(path)) output.Append(Error("E_PNNF"));
                    else output.Append(string.Join(" ", Directory.GetFileSystemEntries(path, pattern).Select(Path.GetFileName).OrderBy(n => n, StringComparer.Ordinal)));
                    break;
                case "list":
                    if (File.Exists(path)) output.Append(File.ReadAllText(path).Replace("\r\n", "\n").Replace('\r', '\n'));
                    else output.Append(Error("E_PNNF"));
                    break;
                case "del":
                    if (File.Exists(path)) File.Delete(path);
                    else output.Append(Error("E_PNNF"));
                    break;
                case "sleep":
                    Thread.Sleep(int.Parse(args[0]) * 1000);
                    break;
                case "swUpdateGenerateReport": // -c: report to the console, else into /h0/temp
                    if (!Modules.Contains(name)) output.Append(Error("E_PNNF"));
                    else if (args.Contains("-c")) output.Append(Report());
                    else File.WriteAllText(MapPath("/h0/temp/report_" + DateTime.Now.ToString("yyMMddHHmmss") + ".xml"), Report());
                    break;
                default:
                    // A command whose name is in Modules does nothing and prints nothing here,
                    // whereas OS-9 runs that module.
                    if (!Modules.Contains(name)) output.Append(Error("E_PNNF"));
                    break;
            }
        }

        /// <summary>
        /// Assembly report from the folder tree /h0/SYS/Assembly: each folder is a component named
        /// "PartType,SapNumber,UniqueSerialNumber"; a record per top folder and per folder with subfolders.
        /// </summary>
        string Report()
        {
            var sb = new StringBuilder("<ZallenixAssemblyData>");
            var root = MapPath("/h0/SYS/Assembly");
            if (Directory.Exists(root))
                foreach (var d in Directory.GetDirectories(root).OrderBy(d => d, StringComparer.Ordinal)) AddRecords(sb, d);
            return sb.Append("</ZallenixAssemblyData>").ToString();
        }

        void AddRecords(StringBuilder sb, string folder)
        {
            var subs = Directory.GetDirectories(folder).OrderBy(d => d, StringComparer.Ordinal).ToArray();
            sb.Append("<Record><Date>").Append(DateTime.Now.ToString("s")).Append("</Date>").Append(Component("BaseComponent", folder)).Append("<AssembledComponents>");
            foreach (var s in subs) sb.Append(Component("Component", s));
            sb.Append("</AssembledComponents></Record>");
            foreach (var s in subs) if (Directory.GetDirectories(s).Length > 0) AddRecords(sb, s);
        }

        static string Component(string tag, string folder)
        {
            var f = (Path.GetFileName(folder) + ",,").Split(',').Select(SecurityElement.Escape).ToArray();
            return "<" + tag + "><UniqueSerialNumber>" + f[2] + "</UniqueSerialNumber><SapNumber>" + f[1] + "</SapNumber><PartType>" + f[0] + "</PartType></" + tag + ">";
        }

        /// <summary>Shell on stdin/stdout (login shell under sshd; the pty echoes the input).</summary>
        public static void RunConsole(string diskFolder)
        {
            var shell = new Shell(diskFolder);
            var input = new StreamReader(Console.OpenStandardInput(), Encoding.ASCII);
            var output = Console.OpenStandardOutput();
            Action<string> send = s => { var b = Encoding.ASCII.GetBytes(s); output.Write(b, 0, b.Length); output.Flush(); };
            send(Banner + "\n" + Prompt);
            string line;
            while ((line = input.ReadLine()) != null && line.Trim() != "logout")
            {
                var text = shell.Execute(line.Trim());
                send((text.Length > 0 ? text + "\n" : "") + Prompt);
            }
        }
    }
}
