// Stand-in for the software-update commands of an mPro controller (the ones ZallenixRemoteInstall sends).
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
        /// </summary>
        public static bool TryHandle(Shell shell, string name, string[] args, StringBuilder output)
        {
            return false;
        }
    }
}
