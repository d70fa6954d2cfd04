// Stand-in for the Var Hub service (the maker's package server at VARHUBSrvDedicato:VARHUBSrvPort, not to be had),
// written from what 002's TcpDPSClient sends and 004's MainForm.ReceiveInvoices.cs expects. It listens on 127.0.0.1 at the port
// given and answers each connection's one request with one <params> message:
//   <params><ser/><ver/></params>                  the release: <resp>0</resp><ver>2</ver><verstr/>
//   <params><ser/><dit/><usr/><rsi/></params>      the download: the files waiting in the hub folder go to the
//                                                  download folder (a .zip is unpacked there) and resp is 0; 1 while
//                                                  another download runs, 100 without a hub folder, 101 when a file
//                                                  cannot be moved, 2 when a .zip cannot be unpacked.
// The hub folder stands for what the exchange system sent to the company (received invoices and the notifications of
// the invoices sent); the download folder is the company's VARHUBFrNotifSdiPath. It writes no delivery reports of its
// own (no rsi index in VARHUBSelfNotifPath).
//   mono VarHub.exe PORT HUBFOLDER DOWNLOADFOLDER
// 002's TcpDPSServer is not used: it listens on every address and puts "Server received: " before each reply, which
// MainForm.ReceiveInvoices.cs would not read as XML.
using System;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;

namespace VarHub
{
    static class Program
    {
        /// <summary>The release this service answers (MainDll.RequestedServiceMinRelease is the lowest the dashboard takes).</summary>
        const int Release = 2;

        static string hub, download;
        static readonly object busy = new object();

        static int Main(string[] args)
        {
            int port;
            if (args.Length != 3 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: VarHub.exe PORT HUBFOLDER DOWNLOADFOLDER");
                return 2;
            }
            hub = args[1];
            download = args[2];
            TcpListener listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("Var Hub on 127.0.0.1:" + port + ", hub folder " + hub + ", download folder " + download);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        static void Serve(TcpClient client)
        {
            try
            {
                using (client)
                using (NetworkStream stream = client.GetStream())
                {
                    stream.ReadTimeout = 5000;
                    XmlDocument request = Read(stream);
                    string reply = request == null ? Reply(100) : Answer(request.DocumentElement);
                    byte[] data = Encoding.ASCII.GetBytes(reply);
                    stream.Write(data, 0, data.Length);
                    Console.WriteLine((request == null ? "?" : request.DocumentElement.OuterXml) + " -> " + reply);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("error: " + ex.Message);
            }
        }

        /// <summary>The request: what the client wrote, once it reads as XML; null when the client stops first.</summary>
        static XmlDocument Read(NetworkStream stream)
        {
            var text = new StringBuilder();
            byte[] buffer = new byte[4096];
            int read;
            while ((read = stream.Read(buffer, 0, buffer.Length)) > 0)
            {
                text.Append(Encoding.ASCII.GetString(buffer, 0, read));
                var doc = new XmlDocument();
                try
                {
                    doc.LoadXml(text.ToString());
                    return doc;
                }
                catch (XmlException)
                {
                }
            }
            return null;
        }

        static string Answer(XmlElement request)
        {
            if (request.SelectSingleNode("rsi") != null)
                return Reply(Download());
            if (request.SelectSingleNode("ver") != null)
                return "<params><resp>0</resp><ver>" + Release + "</ver><verstr>" + Release + ".0 (stand-in)</verstr></params>";
            return Reply(100);
        }

        static string Reply(int resp)
        {
            return "<params><resp>" + resp + "</resp></params>";
        }

        static int Download()
        {
            if (!Monitor.TryEnter(busy))
                return 1;
            try
            {
                if (!Directory.Exists(hub))
                    return 100;
                Directory.CreateDirectory(download);
                int resp = 0;
                foreach (string file in Directory.GetFiles(hub))
                {
                    try
                    {
                        if (Path.GetExtension(file).Equals(".zip", StringComparison.OrdinalIgnoreCase))
                        {
                            try
                            {
                                using (ZipArchive zip = ZipFile.OpenRead(file))
                                    foreach (ZipArchiveEntry entry in zip.Entries)
                                    {
                                        // the entry's name alone, whichever separator its path has
                                        string name = Path.GetFileName(entry.FullName.Replace('\\', '/'));
                                        if (name.Length > 0)
                                            entry.ExtractToFile(Path.Combine(download, name), true);
                                    }
                            }
                            catch (InvalidDataException)
                            {
                                resp = 2;
                                continue;
                            }
                            File.Delete(file);
                        }
                        else
                        {
                            string target = Path.Combine(download, Path.GetFileName(file));
                            File.Delete(target);
                            File.Move(file, target);
                        }
                    }
                    catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
                    {
                        Console.WriteLine("error: " + file + ": " + ex.Message);
                        resp = 101;
                    }
                }
                return resp;
            }
            finally
            {
                Monitor.Exit(busy);
            }
        }
    }
}
