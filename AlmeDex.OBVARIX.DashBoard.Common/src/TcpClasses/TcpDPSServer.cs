/*
 * Runs a small TCP request/reply server. Start launches a listener thread that polls for pending
 * connections and hands each one to a thread of its own. A client thread waits up to five seconds
 * for data, reads one chunk and passes the ASCII text to the TcpMessage handler. It then sends
 * back the handler's result prefixed with "Server received: ". Setting the volatile m_stop flag in
 * Stop ends the listener loop and any wait in DataAvailable.
 */
using System;
using System.IO;
using System.Net.Sockets;
using System.Threading;
using System.Text;

namespace TcpClasses
{
    public class TcpDPSServer
    {
        private Thread m_thread;
        /// <summary>
        /// Volatile because Stop writes it while the listener and client threads read it.
        /// </summary>
        private volatile bool m_stop;

        public event DelegateMessage TcpMessage;

        private int TcpPort = 2191;

        public TcpDPSServer() { }

        public TcpDPSServer(int _tcpport)
        {
            // A port of zero or below keeps the default, so new TcpDPSServer(0) listens on 2191.
            if (_tcpport > 0) { TcpPort = _tcpport; }
        }

        public void Start()
        {
            m_stop = false;
            m_thread = new Thread(new ThreadStart(Listen));
            m_thread.Start();
        }
        
        private void Listen()
        {
            TcpListener l_Listen = new TcpListener(System.Net.IPAddress.Any, TcpPort);
            l_Listen.Start();
            try
            {
                while (!m_stop)
                {
                    // Polling Pending instead of blocking in AcceptTcpClient lets the loop notice
                    // m_stop within about 10 ms.
                    if (l_Listen.Pending())
                    {
                        TcpClient C_Client = l_Listen.AcceptTcpClient();
                        Thread C_Thread = new Thread(new ParameterizedThreadStart(ClientConnection));
                        C_Thread.Start(C_Client);
                    }
                    else
                        Thread.Sleep(10);
                }
            }
            finally
            {
                // Stopping the listener in finally frees the port even if accepting a client
                // throws.
                l_Listen.Stop();
            }
        }

        private void ClientConnection(object client)
        {
            // IO, socket and invalid-operation errors are swallowed below, so a failing connection
            // just ends with no reply.
            try
            {
                using (NetworkStream l_netStream = ((TcpClient)client).GetStream())
                {
                    if (DataAvailable(l_netStream, 5000))
                    {
                        byte[] receivedBytes = new byte[4096];
                        // Only one Read is done, so only the first chunk is handled: at most 4096
                        // bytes, or less when the message arrives in several segments.
                        int bytesRead = l_netStream.Read(receivedBytes, 0, receivedBytes.Length);

                        if (bytesRead > 0)
                        {
                            ASCIIEncoding encoder = new ASCIIEncoding();
                            // ASCII decoding turns any byte above 127 into '?'.
                            string GetDataString = encoder.GetString(receivedBytes, 0, bytesRead);

                            // With no handler subscribed to TcpMessage the client gets no reply.
                            DelegateMessage handler = TcpMessage;
                            if (handler == null)
                            {
                                return;
                            }
                            // The handler runs on the client's own thread, so subscribers can be
                            // called concurrently for different connections.
                            string sendResult = handler(GetDataString);

                            byte[] replyBytes = encoder.GetBytes("Server received: " + sendResult);
                            l_netStream.Write(replyBytes, 0, replyBytes.Length);
                            l_netStream.Flush();
                        }
                    }
                }
            }
            catch (IOException)
            {
            }
            catch (SocketException)
            {
            }
            catch (InvalidOperationException)
            {
            }
        }

        public bool DataAvailable(NetworkStream netStream, int timeout)
        {
            // Accounts for overflow but will still break with timeouts > ~24 days (0xffffffff / 2 / 1000 / 60 / 60 / 24)
            int startTick = Environment.TickCount;
            while (!netStream.DataAvailable)
            {
                // Also gives up when Stop has set m_stop, so a waiting client thread ends without
                // reading.
                if (Environment.TickCount - startTick > timeout || m_stop)
                {
                    return false;
                }
                Thread.Sleep(1);
            }
            return true;
        }

        public void Stop()
        {
            m_stop = true;
            // Start must have run first, since only it assigns m_thread. Only the listener thread
            // is joined, for up to one second. Client threads are not waited for, and m_stop stays
            // true even when this throws.
            if (!m_thread.Join(1000))
            {
                throw new Exception("Stop server failed");
            }
        }
    }
}
