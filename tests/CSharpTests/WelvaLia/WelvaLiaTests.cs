/*
 * Drives the WelvaLia shell client over SSH or telnet, depending on the address, and also drives
 * the SSH class directly. Each test calls Connect and then SendCommand with a command and a
 * number. It reads the answer from the call's return value or from GetLastReturnValue, and
 * Disconnect ends the test. One test plays the controller itself with a TcpListener, so it can
 * send an answer that does not end in the prompt.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using Xunit;
using ZALLENIX.WelvaLia;
using F = CSharpTests.ControllerFixture;

namespace CSharpTests.WelvaLiaTests
{
    [Collection("Controller")]
    public class WelvaLiaTests
    {
        readonly F f;

        public WelvaLiaTests(F fixture)
        {
            f = fixture;
        }

        [Fact]
        public void Connect_TakesSshFirst_TelnetOtherwise_FindsThePrompt_AndJoinsBothErrorsWhenNeither()
        {
            // GetPrompt returns the prompt found during Connect, "mpro:" for both protocols.
            var ssh = new WelvaLia(F.Ssh, F.ShellUser, F.Password);
            ssh.Connect();
            Assert.Equal(ConnectionType.CONNECTION_TYPE_SSH, ssh.GetState());
            Assert.Equal("mpro:", ssh.GetPrompt());
            ssh.Disconnect();

            var telnet = new WelvaLia(F.NoSsh, F.ShellUser, F.Password);
            telnet.Connect();
            Assert.Equal(ConnectionType.CONNECTION_TYPE_TELNET, telnet.GetState());
            Assert.Equal("mpro:", telnet.GetPrompt());
            telnet.Disconnect();

            var none = new WelvaLia(F.Nobody, F.ShellUser, F.Password);
            string text = none.Connect();
            // The joined error text lists the telnet failure first and the SSH failure on the next
            // line.
            Assert.StartsWith("Telnet Error: ", text);
            Assert.Contains(Environment.NewLine + "SSH Error: ", text);
            Assert.Equal(ConnectionType.CONNECTION_TYPE_NOT_CONNECT, none.GetState());
        }

        /// <summary>The commands frmMain sends for the controller info; the report validates against the shipped schema.</summary>
        [Theory]
        [InlineData(F.Ssh)]
        [InlineData(F.NoSsh)]
        public void ReportCommands_GiveTheirLastReturnValues(string address)
        {
            var shell = new WelvaLia(address, F.ShellUser, F.Password);
            shell.Connect();
            // An empty answer here means grep found no match before the load; after load -d the
            // same kind of query returns the module name.
            shell.SendCommand("mdir |grep SwUpdate", 0);
            Assert.Equal("", shell.GetLastReturnValue());
            shell.SendCommand("load -d /h0/MPRO/SwUpdate", 5);
            shell.SendCommand("mdir |grep swUpdateGenerateReport", 0);
            Assert.Equal("swUpdateGenerateReport", shell.GetLastReturnValue());
            shell.SendCommand("swUpdateGenerateReport -c", 0);
            var report = new XmlDocument();
            // The whole answer must parse as XML; Validate(null) throws on the first schema error
            // because no handler is given, which fails the test.
            report.LoadXml(shell.GetLastReturnValue());
            report.Schemas.Add(null, F.RepoFile("ZALLENIXmProRemote/src/ZallenixAssemblyData-1.0.xsd"));
            report.Validate(null);
            // XPath positions start at 1, so Record[2] is the second record.
            Assert.Equal("MB2002", report.SelectSingleNode("//Record[2]/BaseComponent/UniqueSerialNumber").InnerText);
            shell.Disconnect();
        }

        [Theory]
        [InlineData(F.Ssh)]
        [InlineData(F.NoSsh)]
        public void ErrorMarkers_RaiseExceptForDelListAndReport_AndASlowAnswerTimesOut(string address)
        {
            // Writing under f.Disk(address) puts the file where the controller sees /h0/temp, so
            // dir, list and del can act on it.
            File.WriteAllText(f.Disk(address) + "/h0/temp/old.xml", "<old/>");
            var shell = new WelvaLia(address, F.ShellUser, F.Password);
            shell.Connect();
            shell.SendCommand("dir /h0/temp/*.xml", 0);
            Assert.Equal("old.xml", shell.GetLastReturnValue());
            shell.SendCommand("list /h0/temp/old.xml", 0);
            Assert.Equal("<old/>", shell.GetLastReturnValue());
            shell.SendCommand("del /h0/temp/old.xml", 4);
            Assert.False(File.Exists(f.Disk(address) + "/h0/temp/old.xml"));

            foreach (var allowed in new[] { "del /h0/temp/old.xml", "list /h0/temp/old.xml", "swUpdateGenerateReport -c" })
                Assert.Contains("(E_PNNF)", shell.SendCommand(allowed, 4));
            // dir is not among those commands, so the same marker makes it throw plain Exception,
            // with the marker in the message.
            var e = Assert.Throws<Exception>(() => shell.SendCommand("dir /h0/missing", 4));
            Assert.Contains("(E_PNNF)", e.Message);

            // With 1 as the number, a command that sleeps three seconds must end in
            // TimeoutException rather than return.
            Assert.Throws<TimeoutException>(() => shell.SendCommand("sleep 3", 1));
            shell.Disconnect();
        }

        /// <summary>A 4.8 KB answer full of ": " is read whole over telnet, and the next command gets its own answer.</summary>
        [Fact]
        public void Telnet_LongAnswer_ComesBackWhole_AndTheNextCommandGetsItsOwn()
        {
            // Each line is 39 copies of ": " plus a final colon, 79 characters; 60 lines joined by
            // 59 newlines give 4,799 characters. The answer thus holds thousands of colons besides
            // the one ending the prompt.
            string text = string.Join("\n", System.Linq.Enumerable.Repeat(string.Concat(System.Linq.Enumerable.Repeat(": ", 39)) + ":", 60));
            File.WriteAllText(f.Disk(F.NoSsh) + "/h0/temp/long.txt", text);
            var shell = new WelvaLia(F.NoSsh, F.ShellUser, F.Password);
            shell.Connect();
            shell.SendCommand("list /h0/temp/long.txt", 0);
            // Line endings are turned to \n before comparing, since the answer may carry \r\n.
            Assert.Equal(text, shell.GetLastReturnValue().Replace("\r\n", "\n"));
            shell.SendCommand("dir /h0/temp/*.txt", 0);
            // A short, exact answer here shows no tail of the long answer was left over for this
            // command.
            Assert.Equal("long.txt", shell.GetLastReturnValue());
            shell.Disconnect();
        }

        /// <summary>A controller over telnet (127.0.0.4) whose install answer ends with "{reboot}" instead of the prompt.</summary>
        [Fact]
        public void AnswerNotEndingWithThePrompt_IsTheLastReturnValue()
        {
            // Only port 23, the telnet port, is opened on this address, so the client ends up on
            // telnet.
            var listener = new TcpListener(IPAddress.Parse("127.0.0.4"), 23);
            listener.Start();
            var device = Task.Run(() =>
            {
                using (var client = listener.AcceptTcpClient())
                {
                    var stream = client.GetStream();
                    var reader = new StreamReader(stream, Encoding.ASCII);
                    Action<string> send = s => { var b = Encoding.ASCII.GetBytes(s); stream.Write(b, 0, b.Length); };
                    // The fake device asks for the user name and echoes each line it reads, as a
                    // terminal does. It then sends the prompt and, for the command, an answer
                    // ending in {reboot} with no prompt after it.
                    send("User name?");
                    send(reader.ReadLine() + "\r\nPassword: ");
                    reader.ReadLine();
                    send("\r\nmpro:");
                    send(reader.ReadLine() + "\r\n3 files installed, restarting {reboot}");
                    // This read returns once the client sends another line or closes the socket,
                    // so device.Wait below finishes after Disconnect.
                    reader.ReadLine();
                }
            });
            var shell = new WelvaLia("127.0.0.4", F.ShellUser, F.Password);
            shell.Connect();
            Assert.Equal("mpro:", shell.GetPrompt());
            shell.SendCommand("swUpdateInstall /h0/temp/pkg.zip /h0/MPRO", 0);
            // The answer becomes the last return value even though the prompt never followed it.
            Assert.Equal("3 files installed, restarting {reboot}", shell.GetLastReturnValue());
            shell.Disconnect();
            device.Wait();
            listener.Stop();
        }

        [Fact]
        public void Ssh_DisconnectedTwice_StaysDisconnected()
        {
            // A bare SSH object is used here, without WelvaLia; Connect returns true on success.
            var ssh = new SSH();
            Assert.True(ssh.Connect(F.Ssh, F.ShellUser, F.Password));
            ssh.Disconnect();
            ssh.Disconnect();
            // A second Disconnect does not throw, and SendCommand on the closed session returns an
            // empty string instead of throwing.
            Assert.Equal("", ssh.SendCommand("mdir", 1));
        }
    }
}
