/*
 * Wraps an SSH.NET client and one interactive shell stream on port 22 for a request-and-reply
 * dialogue with a device. Connect must run first. It opens the client, creates the shell stream
 * and subscribes to the stream's data event, which passes each received chunk, ASCII-decoded, to
 * OnStreamReceivedSsh. SendCommand writes a line to the same stream and polls it until the
 * collected text ends with a completion marker, an error marker appears or the timeout passes.
 * Disconnect unsubscribes, closes both objects and clears the fields so Connect can be called
 * again.
 */
using Renci.SshNet;
using System;
using System.IO;
using Renci.SshNet.Common;
using System.Text;


namespace ZALLENIX.WelvaLia
{
    public delegate void StreamReceivedSsh(String Stream);

    public class SSH
    {
        /// <summary>
        /// Raised for each chunk the shell stream reports through its DataReceived event, whether
        /// or not SendCommand is reading at the time.
        /// </summary>
        public event StreamReceivedSsh OnStreamReceivedSsh;

        /// <summary>
        /// Both fields are set by Connect and reset to null by Disconnect. While either is null or
        /// the client is not connected, SendCommand sends nothing and returns an empty string.
        /// </summary>
        private SshClient m_SshClient = null;
        ShellStream m_SshStream = null;

        /// <summary>
        /// Open a connection
        /// </summary>
        /// <param name="address">IP adress</param>
        /// <param name="user">Username</param>
        /// <param name="password">Password</param>
        /// <returns>true / false</returns>
        public bool Connect(string address, string user, string password)
        {
            bool bSuccess = false;

            // Port 22 is fixed. The constructor only stores the settings; the Connect call on the
            // next line opens the session and authenticates with the password, throwing if that
            // fails.
            m_SshClient = new SshClient(address, 22, user, password);

            if (m_SshClient != null)
            {
                m_SshClient.Connect();
                // The arguments are the terminal name, 80 columns by 24 rows, 800 by 600 pixels
                // and a 2048-byte buffer.
                m_SshStream = m_SshClient.CreateShellStream("mPro", 80, 24, 800, 600, 2048);

                if (m_SshStream != null)
                    bSuccess = true;
            }
            m_SshStream.DataReceived += OnDataReceived;
            return bSuccess;
        }

        /// <summary>
        /// Event handler
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">Event Arguments</param>
        private void OnDataReceived(object sender, ShellDataEventArgs e)
        {
            // The data is decoded as ASCII, so bytes above 127 reach subscribers as replacement
            // characters rather than their original values.
            SendStreamReceived(Encoding.ASCII.GetString(e.Data));
        }

        /// <summary>
        /// Send command to the open SSH connection
        /// </summary>
        /// <param name="sCommand">Command</param>
        /// <param name="iTimeout">Timeout</param>
        /// <returns>Return string</returns>
        public string SendCommand(string sCommand, int iTimeout)
        {
            // Each read takes at most 10000 bytes, so longer output is gathered into ReceiveBuffer
            // over several loop passes.
            byte[] TmpBuf = new byte[10000];
            StringBuilder ReceiveBuffer = new StringBuilder();
            Encoding objEncoding = new ASCIIEncoding();

            if (m_SshClient != null && m_SshClient.IsConnected == true && m_SshStream != null)
            {
                bool bReady = false;
                DateTime dtActDate = DateTime.Now;

                // An empty command sends nothing and only collects pending output, which is how
                // Connect reads the welcome text.
                if (sCommand != string.Empty)
                {
                    m_SshStream.WriteLine(sCommand);
                }

                while (bReady == false)
                {
                    // With no data the loop sleeps 20 ms. A timeout of 0 means no limit; otherwise
                    // TimeoutException is thrown once more than iTimeout seconds have passed since
                    // the start. The clock is checked only on passes where no data is waiting.
                    if (m_SshStream.DataAvailable == false)
                    {
                        System.Threading.Thread.Sleep(20);
                        if (iTimeout != 0)
                        {
                            if ((DateTime.Now - dtActDate).TotalSeconds > iTimeout)
                            {
                                bReady = true;
                                throw new TimeoutException("SSH Connection: Time Out!");
                            }
                        }
                    }
                    else
                    {
                        int iBytesReceived = m_SshStream.Read(TmpBuf, 0, TmpBuf.Length);
                        string strTmp = objEncoding.GetString(TmpBuf, 0, iBytesReceived);
                        ReceiveBuffer.Append(strTmp);
                    }
                    if (!bReady)
                    {


                        // The whole buffer is searched after every pass, so an error marker
                        // anywhere in the output aborts with the collected text in the message.
                        // (E_PNNF) is tolerated when the command contains del, list or
                        // swUpdateGenerateReport.
                        string[] strings = { "(E_CEF)", "(E_Share)", "(E_PNNF)" };
                        foreach (string s in strings)
                        {
                            if (ReceiveBuffer.ToString().Contains(s))
                            {
                                if (!(sCommand.Contains("del") && s == "(E_PNNF)") && !(sCommand.Contains("list") && s == "(E_PNNF)") && !(sCommand.Contains("swUpdateGenerateReport") && s == "(E_PNNF)"))
                                {
                                    throw new Exception(ReceiveBuffer.ToString() + "Operation could not been executed!");
                                }
                                
                            }
                        }

                        // The reply counts as complete once the text ends with a colon, a space or
                        // {reboot}. For example, output ending in "admin:" stops the loop, while
                        // output ending in a newline keeps it polling.
                        string[] endStrings = { ":", " ", "{reboot}" };
                        foreach (string s in endStrings)
                        {
                           if(ReceiveBuffer.ToString().EndsWith(s))bReady = true;
                        }
                    }
                }
            }
            // Returns everything read, including the echoed command and any trailing prompt.
            // Returns an empty string when no connection is open.
            return ReceiveBuffer.ToString();
        }

        /// <summary>
        /// Close SSH connection
        /// </summary>
        public void Disconnect()
        {
            // The stream is closed and its handler removed before the client is disconnected. Both
            // fields end as null whatever their earlier state.
            if (m_SshStream != null)
            {
                m_SshStream.Close();
                m_SshStream.DataReceived -= OnDataReceived;
            }

            m_SshStream = null;

            if (m_SshClient != null)
            {
                if (m_SshClient.IsConnected == true)
                {
                    m_SshClient.Disconnect();
                }
            }
            m_SshClient = null;
        }

        /// <summary>
        /// Copies the event to a local first, so a subscriber removed between the null check and
        /// the call cannot cause a null invocation.
        /// </summary>
        protected virtual void SendStreamReceived(String strStream)
        {
            StreamReceivedSsh handler = OnStreamReceivedSsh;
            if (handler != null)
            {
                handler(strStream);
            }
        }
    }
}
