// Stand-in for the software-update commands of an mPro controller (the ones ZallenixRemoteInstall sends).
using System.IO;
using System.IO.Compression;
using System.Text;

namespace Controller
{
    public static class InstallCommands
    {
        /// <summary>
        /// Shell.Execute calls this first for every command (the "|grep" part already split off).
        /// name: first word of the command; args: the rest, split on blanks; shell: gives
        /// MapPath(controllerPath) -> local path, Modules (module directory), Error(code) -> error line.
        /// Append the command's output lines ("\n"-separated) to output. Return true when handled here,
        /// false to let Shell handle the command.
        ///   free &lt;dir&gt;                      free bytes of the disk
        ///   swUpdateBackup &lt;folder&gt;         copies the folder to &lt;folder&gt;_Backup
        ///   swUpdateCheck &lt;pkg&gt;             unpacks the package (a zip) next to it into &lt;pkg without extension&gt;,
        ///                                  answers the version in its file "version"
        ///   swUpdateInstall [-p] &lt;pkg&gt; &lt;folder&gt;  copies the unpacked package into the folder; its param/
        ///                                  files only with -p
        ///   swUpdateVersion &lt;folder&gt;        the installed version (file "version" of the folder)
        /// </summary>
        public static bool TryHandle(Shell shell, string name, string[] args, StringBuilder output)
        {
            string path = args.Length > 0 ? shell.MapPath(args[args.Length - 1]) : shell.MapPath("/h0");
            switch (name)
            {
                case "free":
                    output.Append(new DriveInfo(Path.GetPathRoot(path)).AvailableFreeSpace);
                    return true;
                case "swUpdateBackup":
                    if (!Directory.Exists(path)) { output.Append(Shell.Error("E_PNNF")); return true; }
                    if (Directory.Exists(path + "_Backup")) Directory.Delete(path + "_Backup", true);
                    output.Append("Backup ").Append(args[0]).Append("_Backup: ").Append(Copy(path, path + "_Backup", true)).Append(" files");
                    return true;
                case "swUpdateCheck":
                    if (!File.Exists(path)) { output.Append(Shell.Error("E_PNNF")); return true; }
                    string unpacked = Path.ChangeExtension(path, null);
                    if (Directory.Exists(unpacked)) Directory.Delete(unpacked, true);
                    try { ZipFile.ExtractToDirectory(path, unpacked); }
                    catch (InvalidDataException e) { output.Append("Error: ").Append(args[0]).Append(" is no software package: ").Append(e.Message); return true; }
                    output.Append(Version(unpacked));
                    return true;
                case "swUpdateInstall":
                    string source = Path.ChangeExtension(shell.MapPath(args[args.Length - 2]), null);
                    if (!Directory.Exists(source)) { output.Append(Shell.Error("E_PNNF")); return true; }
                    Directory.CreateDirectory(path);
                    output.Append(Copy(source, path, args[0] == "-p")).Append(" files installed in ").Append(args[args.Length - 1]);
                    return true;
                case "swUpdateVersion":
                    output.Append(Version(path));
                    return true;
            }
            return false;
        }

        static string Version(string folder)
        {
            string file = Path.Combine(folder, "version");
            return File.Exists(file) ? File.ReadAllText(file).Trim() : "";
        }

        /// <summary>Copies all files of source into target (overwriting), the param/ folder only with withParams.</summary>
        static int Copy(string source, string target, bool withParams)
        {
            int count = 0;
            foreach (string file in Directory.GetFiles(source, "*", SearchOption.AllDirectories))
            {
                string relative = file.Substring(source.Length + 1);
                if (!withParams && relative.StartsWith("param" + Path.DirectorySeparatorChar)) continue;
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(target, relative)));
                File.Copy(file, Path.Combine(target, relative), true);
                count++;
            }
            return count;
        }
    }
}
