/*
 * Gives callers one connection object that tries SSH on port 22 first and falls back to Telnet on
 * port 23, using the address and credentials given at construction. Connect records which
 * transport succeeded in m_ConnectionTyp, and SendCommand and Disconnect dispatch on that value,
 * so Connect must succeed before commands are sent. Output chunks from either transport are
 * forwarded to OnStreamReceived. Connect also takes the device prompt from the welcome text.
 * SendCommand uses that prompt and the command length to cut the echo and prompt out of each
 * reply, keeping the result for GetLastReturnValue.
 */
using System;

namespace ZALLENIX.WelvaLia
{
    /// <summary>
    /// Connection Types
    /// </summary>
    public enum ConnectionType
    {
        /// <summary>
        /// Connect tries a transport only from NOT_CONNECT, and sets ERROR when it throws. In both
        /// ERROR and NOT_CONNECT, SendCommand throws instead of sending.
        /// </summary>
        CONNECTION_TYPE_TELNET = 2,
        CONNECTION_TYPE_SSH = 1,
        CONNECTION_TYPE_ERROR = -1,
        CONNECTION_TYPE_NOT_CONNECT = 0
    }
    public delegate void StreamReceived(string Stream);

    public class WelvaLia
    {
        public event StreamReceived OnStreamReceived;

        #region Variable Declaration
        /// <summary>
        /// Both transports are created up front and live as long as this object. After Connect,
        /// only the one named by m_ConnectionTyp is used.
        /// </summary>
        private SSH m_Ssh = new SSH();
        private Telnet m_Telnet = new Telnet();

        private string m_strAddress = "";
        private string m_strUser = "";
        private string m_strPassword = "";
        /// <summary>
        /// Set by Connect from the welcome text, and emptied when neither transport connects.
        /// </summary>
        private string m_strPrompt = "";
        private string m_strLastCommand = "";
        private string m_strLastReturnValue = "";

        private ConnectionType m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_NOT_CONNECT;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public WelvaLia()
        {
            m_strAddress = string.Empty;
            m_strUser = string.Empty;
            m_strPassword = string.Empty;
            m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_NOT_CONNECT;

            // Subscribing to both children here means every chunk from either transport reaches
            // OnStreamReceived, including output during Connect's login exchange.
            m_Telnet.OnStreamReceivedTelnet += new StreamReceivedTelnet(OnStreamReceivedFromChild);
            m_Ssh.OnStreamReceivedSsh += new StreamReceivedSsh(OnStreamReceivedFromChild);
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public WelvaLia(string address, string user, string password)
        {
            // The address is stored as given, even if null. A null user or password keeps the
            // empty default. m_ConnectionTyp keeps its NOT_CONNECT initializer.
            m_strAddress = address;

            if (user != null)
                m_strUser = user;

            if (password != null)
                m_strPassword = password;

            m_Telnet.OnStreamReceivedTelnet += new StreamReceivedTelnet(OnStreamReceivedFromChild);
            m_Ssh.OnStreamReceivedSsh += new StreamReceivedSsh(OnStreamReceivedFromChild);
        }

        /// <summary>
        /// Get the connection State
        /// </summary>
        /// <returns>Connection State</returns>
        public ConnectionType GetState()
        {
            return m_ConnectionTyp;
        }

        /// <summary>
        /// Open a connection
        /// </summary>
        /// <returns>WelcomeInfo</returns>
        public string Connect()
        {
            string strWelcomInfo = string.Empty;
            string strExceptionMessageSsh = string.Empty;
            string strExceptionMessageTelnet = string.Empty;

            bool bTelnetSuccess = false;
            bool bSshSuccess = false;

            try
            {
                try
                {
                    //First try to connect via SSH
                    if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_NOT_CONNECT)
                    {
                        // SSH is attempted only from the NOT_CONNECT state. After connecting, an
                        // empty command with a 10 s limit collects the banner up to the first
                        // prompt.
                        if (m_Ssh.Connect(m_strAddress, m_strUser, m_strPassword))
                        {
                            //Get the welcome Info
                            strWelcomInfo += m_Ssh.SendCommand("", 10);
                            m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_SSH;
                            bSshSuccess = true;
                        }
                    }
                }
                catch (Exception Exception)
                {
                    // An SSH exception is recorded instead of thrown. The state stays NOT_CONNECT,
                    // so the Telnet attempt below runs.
                    strExceptionMessageSsh = Exception.Message;
                }

                try
                {
                    //If no SSH connection is established, try Telnet
                    if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_NOT_CONNECT)
                    {
                        // The Telnet login sends the user name and password as plain lines, each
                        // with timeout 0 (30 s in the Telnet class). It then sends an empty
                        // command to pick up output still waiting.
                        if (m_Telnet.Connect(m_strAddress, 23))
                        {
                            //Login on Telnet connection
                            strWelcomInfo += m_Telnet.SendCommand(m_strUser, 0);
                            strWelcomInfo += m_Telnet.SendCommand(m_strPassword, 0);
                            strWelcomInfo += m_Telnet.SendCommand("", 1);

                            // Failure is read from the text: "Timeout!" marks a failed login and
                            // "Password: Invalid password" a rejected one. Because the tests are
                            // IndexOf greater than 0, only a match after the first character
                            // counts.
                            if (strWelcomInfo.IndexOf("Timeout!") > 0)
                            {
                                strExceptionMessageTelnet = strWelcomInfo;
                            }
                            else
                            {
                                if (strWelcomInfo.IndexOf("Password: Invalid password") <= 0)
                                {
                                    bTelnetSuccess = true;
                                }

                            }
                        }
                    }
                }
                catch (Exception Exception)
                {
                    strExceptionMessageTelnet = Exception.Message;
                }

                // The prompt is taken from the combined welcome text of whichever transport ran.
                m_strPrompt = SearchPrompt(strWelcomInfo);

                // SSH wins when it connected without error, then Telnet. Otherwise the returned
                // text becomes the two error messages and the state is NOT_CONNECT.
                if (bSshSuccess == true && strExceptionMessageSsh == string.Empty)
                {
                    m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_SSH;
                }

                else if (bTelnetSuccess == true && strExceptionMessageTelnet == string.Empty)
                {
                    m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_TELNET;
                }
                else
                {
                    m_strPrompt = string.Empty;
                    strWelcomInfo = "Telnet Error: " + strExceptionMessageTelnet + Environment.NewLine + "SSH Error: " + strExceptionMessageSsh;
                    m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_NOT_CONNECT;
                }
            }
            catch (Exception Exception)
            {
                // Exceptions not caught by the inner handlers mark the object as ERROR and are
                // passed on to the caller.
                m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_ERROR;
                throw Exception;
            }

            return strWelcomInfo;
        }

        /// <summary>
        /// Disconnect
        /// </summary>
        public void Disconnect()
        {
            // Only the transport named by the state is closed, and nothing is closed in the ERROR
            // state. The state is reset to NOT_CONNECT in every case.
            if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_SSH)
            {
                m_Ssh.Disconnect();
            }
            else if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_TELNET)
            {
                m_Telnet.Disconnect();
            }
            else if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_ERROR)
            {
            }

            m_ConnectionTyp = ConnectionType.CONNECTION_TYPE_NOT_CONNECT;
        }

        /// <summary>
        /// Send commands to the connection depending on connection type
        /// </summary>
        /// <param name="sCommand">Command</param>
        /// <param name="iTimeout">Timeout</param>
        /// <returns>Return value</returns>
        public string SendCommand(string sCommand, int iTimeout)
        {
            string strReceive = string.Empty;

            // The command is recorded before dispatch, so GetLastCommand reports it even if the
            // send throws.
            m_strLastCommand = sCommand;

            if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_SSH)
            {
                strReceive = m_Ssh.SendCommand(sCommand, iTimeout);
            }
            else if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_TELNET)
            {
                strReceive = m_Telnet.SendCommand(sCommand, iTimeout);
            }
            else if (m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_ERROR || m_ConnectionTyp == ConnectionType.CONNECTION_TYPE_NOT_CONNECT)
            {
                throw new Exception("No TCP Connection available");
            }

            // The reply is taken to start with the echoed command plus two line-end characters.
            // When it ends with the prompt, the prompt and the two characters before it are cut as
            // well. For example, command "ver" and reply ver, CR LF, 1.2, CR LF, admin: (16
            // characters) with prompt "admin:" give start 5 and length 11 - 6 - 2 = 3, so the
            // value is "1.2".
            int iStart = m_strLastCommand.Length + 2;
            int iLength = strReceive.Length - iStart;

            // An empty prompt matches every reply, so two trailing characters are still dropped in
            // that case.
            if (strReceive.EndsWith(m_strPrompt))
            {
                iLength = iLength - m_strPrompt.Length - 2;
            }
            // A length of zero or less, as for a reply no longer than the echo, leaves the last
            // return value empty.
            if (iLength > 0 && strReceive.Length >= iStart + iLength)
            {
                m_strLastReturnValue = strReceive.Substring(iStart, iLength);
            }
            else
            {
                m_strLastReturnValue = string.Empty;
            }

            // The full, untrimmed reply is returned. The trimmed part is available only through
            // GetLastReturnValue.
            return strReceive;
        }

        /// <summary>
        /// Provide the command Prompt of the device
        /// </summary>
        /// <returns>Prompt</returns>
        public string GetPrompt()
        {
            return m_strPrompt;
        }

        /// <summary>
        /// Provide the last run command
        /// </summary>
        /// <returns>Last Command</returns>
        public string GetLastCommand()
        {
            return m_strLastCommand;
        }

        /// <summary>
        /// Provide the last retrun value
        /// </summary>
        /// <returns>Last Return Value</returns>
        public string GetLastReturnValue()
        {
            return m_strLastReturnValue;
        }

        /// <summary>
        /// Find out the prompt
        /// </summary>
        /// <param name="strWelcomeInfo">WelcomeInfot</param>
        /// <returns>Prompt</returns>
        private string SearchPrompt(string strWelcomeInfo)
        {
            string strPrompt = string.Empty;

            // The prompt is the last line of the welcome text, taken only when the text ends with
            // a colon. For example, "Welcome", a newline and "admin:" give "admin:". Text with no
            // newline is returned whole, because LastIndexOf yields -1 and adding 1 starts at
            // index 0. Any other text gives an empty prompt.
            if (strWelcomeInfo.EndsWith(":"))
            {
                strPrompt = strWelcomeInfo.Substring(strWelcomeInfo.LastIndexOf('\n')+1);
            }

            return strPrompt;
        }

        /// <summary>
        /// Event handler
        /// </summary>
        /// <param name="strStream">Data Stream</param>
        private void OnStreamReceivedFromChild(String strStream)
        {
            // Forwards child data only when a caller has subscribed.
            if (OnStreamReceived != null)
                OnStreamReceived(strStream);
        }
    }
}
