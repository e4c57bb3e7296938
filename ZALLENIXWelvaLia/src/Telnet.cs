/*
 * Talks to a device over a plain TCP connection, sending text commands line by line and collecting
 * ASCII replies. Connect opens the socket and keeps its NetworkStream. SendCommand writes to that
 * stream and polls it, raising OnStreamReceivedTelnet for every chunk read. It returns the
 * accumulated text once a completion marker arrives with nothing left to read. Error markers in
 * the reply raise exceptions, and running out of time raises TimeoutException. Disconnect closes
 * the stream and the client.
 */
using System;
using System.Net.Sockets;
using System.Net;
using System.IO;
using System.Text;

namespace ZALLENIX.WelvaLia
{
    public delegate void StreamReceivedTelnet(String Stream);

    public class Telnet
    {
        /// <summary>
        /// Raised only from SendCommand, once per chunk read and before that chunk is appended to
        /// the reply. No data is reported outside a SendCommand call.
        /// </summary>
        public event StreamReceivedTelnet OnStreamReceivedTelnet;

        private TcpClient m_TcpClient = null;
        NetworkStream m_NetworkStream = null;

        /// <summary>
        /// Open a connection
        /// </summary>
        /// <param name="address">IP adress</param>
        /// <param name="port">Port</param>
        /// <returns>true / false</returns>
        public bool Connect(string address, int port)
        {
            m_TcpClient = new TcpClient();
            // IPAddress.Parse accepts only a literal address, not a host name, and throws
            // FormatException for anything else. A failed connection throws from
            // TcpClient.Connect, so this method either returns true or throws.
            m_TcpClient.Connect(IPAddress.Parse(address), port);
            m_NetworkStream = m_TcpClient.GetStream();
            return true;
}

        /// <summary>
        /// Send command to the open Telnet connection
        /// </summary>
        /// <param name="sCommand">Command</param>
        /// <param name="iTimeout">Timeout</param>
        /// <returns>Return string</returns>
        public string SendCommand(string sCommand, int iTimeout)
        {
            StringBuilder ReceiveBuffer = new StringBuilder();

            // A timeout of 0 is replaced by a default: 1 second for an empty command and 30
            // seconds otherwise.
            if (sCommand == string.Empty && iTimeout == 0)
            {
                iTimeout = 1;
            }
            else if (iTimeout == 0)
            {
                iTimeout = 30;
            }

            if (m_TcpClient != null && m_TcpClient.Connected == true && m_NetworkStream != null)
            {
                bool bReady = false;
                DateTime dtActDate = DateTime.Now;

                if (sCommand != string.Empty)
                {
                    // For reboot the command is still sent, but the read loop is skipped and an
                    // empty string is returned.
                    if (sCommand == "reboot")
                    {
                        bReady = true;
                    }
                    // A newline ends the command. The byte count equals the string length because
                    // ASCII encodes one byte per character.
                    sCommand += "\n";
                    m_NetworkStream.Write(Encoding.ASCII.GetBytes(sCommand), 0, sCommand.Length);
                }
                
                while (bReady == false)
                {
                    if (m_NetworkStream.DataAvailable == false)
                    {
                        // An empty command stops as soon as no data is waiting, so it returns only
                        // output already in the stream and never reaches its timeout.
                        if (sCommand == string.Empty)
                        {
                            bReady = true;
                            break;
                        }
                        // Polls every 10 ms. Once more than iTimeout seconds have passed since the
                        // start, it throws TimeoutException. For example, a password sent with
                        // timeout 0 throws after 30 s. The partial reply is not returned.
                        System.Threading.Thread.Sleep(10);
                        if (iTimeout != 0)
                        {
                            if ((DateTime.Now - dtActDate).TotalSeconds > iTimeout)
                            {
                                ReceiveBuffer.Append("Send Command \"" + sCommand + "\" Result: Timeout!");
                                bReady = true;
                                throw new TimeoutException("Telnet Connection: Time Out!");
                                
                            }
                        }
                    }
                    else
                    {
                        // Reads at most 1024 bytes per pass and decodes them as ASCII.
                        Byte[] TmpBuf = new Byte[1024];
                        int iBytesReceived = m_NetworkStream.Read(TmpBuf, 0, TmpBuf.Length);
                        string strTmp = new ASCIIEncoding().GetString(TmpBuf, 0, iBytesReceived);
                        SendStreamReceived(strTmp);
                        ReceiveBuffer.Append(strTmp);
                    }

                    if (!bReady)
                    {

                        // Error handling matches the SSH class: any of these markers in the
                        // accumulated reply throws with that text. The exception is (E_PNNF) when
                        // the command contains del, list or swUpdateGenerateReport.
                        string[] strings = {"(E_CEF)", "(E_Share)", "(E_PNNF)" };
                        foreach (string s in strings)
                        {
                            if (ReceiveBuffer.ToString().Contains(s))
                            {
                                if (!(sCommand.Contains("del") && s=="(E_PNNF)") && !(sCommand.Contains("list") && s == "(E_PNNF)") && !(sCommand.Contains("swUpdateGenerateReport") && s == "(E_PNNF)"))
                                {
                                    throw new Exception(ReceiveBuffer.ToString()+"Operation could not been executed!");
                                } 
                            }
                        }

                        string[] endStrings = { ":", " ", "{reboot}" };
                        foreach (string s in endStrings)
                        {
                            // Unlike the SSH class, a trailing colon, space or {reboot} completes
                            // the reply only if no further data is already waiting. This keeps a
                            // colon partway through a longer burst from ending the read.
                            if(ReceiveBuffer.ToString().EndsWith(s) && !m_NetworkStream.DataAvailable)bReady = true;
                        }
                    }
                }
            }
            return ReceiveBuffer.ToString();
        }

        /// <summary>
        /// Close Telnet connection
        /// </summary>
        public void Disconnect()
        {
            try
            {
                // The stream is closed first. The client is closed, and its field cleared, only
                // while it still reports a connection.
                if (m_NetworkStream != null)
                {
                    m_NetworkStream.Close();
                    m_NetworkStream = null;
                }

                if (m_TcpClient != null && m_TcpClient.Connected == true)
                {
                    m_TcpClient.Close();
                    m_TcpClient = null;
                }
            }
            catch (Exception Exception)
            {
                throw Exception;
            }
        }

        /// <summary>
        /// Copies the event to a local before the null check, so a subscriber removed in between
        /// cannot cause a null invocation.
        /// </summary>
        protected virtual void SendStreamReceived(String strStream)
        {
            StreamReceivedTelnet handler = OnStreamReceivedTelnet;
            if (handler != null)
            {
                handler(strStream);
            }
        }
    }
}
