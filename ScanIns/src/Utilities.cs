/*
 * Reads message text by number from a binary message file next to the executing assembly, caching
 * the resolved path. The file starts with 4-byte entries, and entry N sits at offset N*4. The
 * first three bytes give the text's offset, low byte first, and the fourth byte gives its length,
 * so a message holds at most 255 bytes. Each byte becomes one char, and any failure gives an empty
 * string.
 */
using System;
using System.IO;

namespace ScanIns
{
    public class Utilities
    {
        /// <summary>
        /// An empty value means the path is not resolved yet; setting it first sends lookups
        /// elsewhere.
        /// </summary>
        static public string MsgFileName = "";

        // Ritorna la stringa del Messaggio letto da ScanViewerMsg.ita
        static public string DPMsgRead(int MsgN)
        {
            Byte[] Buf = new Byte[512];
            string Msg = "";

            try
            {
                long MsgOffset;

                if (MsgFileName.Equals(""))
                { // assembly location
                    string L_WsPath = System.Reflection.Assembly.GetExecutingAssembly().CodeBase;

                    if (L_WsPath.IndexOf(@"file:///") >= 0)
                        L_WsPath = L_WsPath.Substring(Path.DirectorySeparatorChar == '/' ? 7 : 8);
                    else
                        if (L_WsPath.IndexOf(@"file://") >= 0 && !L_WsPath[7].ToString().Equals("/"))
                            L_WsPath = L_WsPath.Substring(5, L_WsPath.Length - 5);

                    L_WsPath = Path.GetDirectoryName(L_WsPath);
                    MsgFileName = L_WsPath + @"\ScanViewerMsg.ita";
                }
                FileStream file = File.Open(MsgFileName, FileMode.Open, FileAccess.Read);
                MsgOffset = MsgN * 4L;
                file.Seek(MsgOffset, SeekOrigin.Begin);
                file.Read(Buf, 0, 4);
                int MsgLen = Buf[3];
                // Example: entry bytes 0x10, 0x02, 0x00, 0x05 give offset 16 + 2*256 = 528 and a
                // length of 5.
                MsgOffset = Buf[0] + (Buf[1] * 256) + (Buf[2] * 65536);
                file.Seek(MsgOffset, SeekOrigin.Begin);
                file.Read(Buf, 0, MsgLen);

                for (int i = 0; i < MsgLen; i++)
                    Msg = Msg + ((char)Buf[i]);

                file.Close();

            }
            catch
            {
                Msg = "";
            }

            return Msg;
        }
    }
}
