/*
 * TCP client that sends one ASCII message, reads one reply and then closes the connection. Because
 * SendMessage closes the client after each exchange, Connect has to be called again before the
 * next message. SendMsgDelegate passes the reply to subscribers of TcpRetMessage. SendMessage
 * reports its handled failures as an empty string instead of throwing.
 */
using System;
using System.Text;
using System.Net.Sockets;

namespace TcpClasses
{
    public class TcpDPSClient : IDisposable
    {
        private TcpClient client;
        private string TcpIp = "127.0.0.1";
        private int TcpPort = 2191;

        private System.Runtime.InteropServices.SafeHandle handle = new Microsoft.Win32.SafeHandles.SafeFileHandle(IntPtr.Zero, true);
        private bool disposed = false;
        private event TcpClasses.DelegateResponseMessage _TcpRetMessage;
        public event TcpClasses.DelegateResponseMessage TcpRetMessage
        {
            add { _TcpRetMessage += value; }
            remove { _TcpRetMessage -= value; }
        }

        public TcpDPSClient()
        {
        }

        /// <summary>
        /// Only a non-empty host and a positive port replace the defaults.
        /// </summary>
        public TcpDPSClient(string _tcpip, int _tcpport)
        {
            if (!string.IsNullOrEmpty(_tcpip))
                TcpIp = _tcpip;
            if (_tcpport > 0)
                TcpPort = _tcpport;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);           
        }

        /// <summary>
        /// The disposed flag turns any second call into a no-op.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
                return;

            if (disposing)
            {
                handle.Dispose();
            }

            disposed = true;
        }


        /// <summary>
        /// The TcpClient constructor connects synchronously and throws SocketException when it
        /// can't connect.
        /// </summary>
        public bool Connect(string _tcpip, int _tcpport)
        {
            client = new TcpClient(_tcpip, _tcpport);

            return client.Connected;
        }

        public bool IsConnected() { return client.Connected; }

        public void SendMsgDelegate(string message)
        {
            string ret = SendMessage(message);
            // Subscribers get the reply, or an empty string when the exchange failed.
            _TcpRetMessage(ret);
        }

        public string SendMessage(string message)
        {
            string ret = String.Empty;
            try
            {
                if (client == null) return String.Empty;

                if (!client.Connected) return String.Empty;
    
                // Encoding.ASCII turns any character outside ASCII into '?'.
                Byte[] data = System.Text.Encoding.ASCII.GetBytes(message);
                NetworkStream stream = client.GetStream();

                try
                {
                    stream.Write(data, 0, data.Length);
                }
                catch (System.IO.IOException e)
                {
                    stream.Close();
                    client.Close();
                    return String.Empty;
                }

                data = new Byte[1024];

                try
                {
                    // A single Read of at most 1024 bytes. It returns whatever has arrived so far,
                    // and a closed peer gives 0 bytes, so an empty string.
                    int bytes = stream.Read(data, 0, data.Length);
                    ret = System.Text.Encoding.ASCII.GetString(data, 0, bytes);
                }
                catch (Exception e)
                {
                    ret = String.Empty;
                }

                // Each exchange ends the connection; IsConnected is false afterwards.
                stream.Close();
                client.Close();
            }
            catch (ArgumentNullException e)
            {
                ret = String.Empty;
            }
            catch (SocketException e)
            {
                ret = String.Empty;
            }

            return ret;
        }
    }
}
