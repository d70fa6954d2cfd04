/*
 * Static helpers for the viewer: a decoder for hex-pair strings keyed by another string, a check
 * whether a file can be opened for writing, and a reader that fetches numbered messages from a
 * binary message file beside the executing assembly. DPMsgRead locates that file and caches its
 * path in MsgFileName.
 */
namespace Viewer
{
    using System;
    using System.IO;
    using System.Text;
    using System.Reflection;
    using System.Windows.Forms;

    public class UtilityU
    {
        public UtilityU()
        {
        }

        /// <summary>
        /// Stays empty until DPMsgRead finds a file; while it is empty, every call searches again.
        /// </summary>
        public static string MsgFileName = "";
        public static string MsgLanguage = "it-IT";

        /// <summary>
        /// Reads CodedStr two hex characters at a time, subtracts the code of the next Key
        /// character, and keeps the low byte of the difference as an ASCII character, so Key needs
        /// one character per pair. For example, pair 4B with key character A gives 75 minus 65,
        /// character code 10.
        /// </summary>
        public static string DecodeString(string Key, string CodedStr)
        {
            string res = "";

            string theByte = "";
            int i = 0;
            int k = 0;

            while (i < CodedStr.Length)
            {
                theByte = CodedStr[i].ToString() + CodedStr[i + 1].ToString().ToUpper();
                res = res +
                      Encoding.ASCII.GetChars(BitConverter.GetBytes(
                                        int.Parse(theByte,
                                                  System.Globalization.NumberStyles.HexNumber) -
                                         Key[k]
                                        ))[0].ToString();
                i += 2;
                k += 1;
            }

            return res;
        }

        /// <summary>
        /// A missing file returns false; any failure to open an existing file for writing, whatever
        /// its cause, counts as in use.
        /// </summary>
        public static bool FileInUse(string filename)
        {
            bool result = false;

            if (!File.Exists(filename)) return false;

            try
            {
                FileStream stream = File.OpenWrite(filename);
                stream.Close();
                stream.Dispose();
            }
            catch
            {
                result = true;
            }
            return result;
        }
        public static string DPMsgRead(int MsgN)
        {
            byte[] msgs = new byte[512];

            // Init MsgFileName
            if (MsgFileName.Equals(""))
            {
                string dir;
                Assembly a = Assembly.GetExecutingAssembly();
                dir = a.CodeBase;
                // Strips the URI scheme from CodeBase: eight characters on Windows, leaving a
                // drive path, or seven where the separator is a slash, keeping the leading slash.
                if (dir.IndexOf("file:///") >= 0)
                    dir = dir.Substring(Path.DirectorySeparatorChar == '/' ? 7 : 8);
                else if (dir.IndexOf("file://") >= 0)
                    if (!dir[7].ToString().Equals("/")) dir = dir.Substring(5, dir.Length - 5);
                dir = Path.GetDirectoryName(dir);
                string[] fileName = Directory.GetFiles(dir, "ScanViewerMsg.*", SearchOption.TopDirectoryOnly);
                if (fileName.Length > 0) MsgFileName = fileName[0];
                // The language is filled from the extension only when it has been set empty, since
                // it defaults to it-IT.
                if (MsgLanguage.Equals(""))
                {
                    switch (Path.GetExtension(MsgFileName).ToUpper())
                    {
                        case ".ITA":
                            MsgLanguage = "it-IT";
                            break;

                        case ".ENG":
                            MsgLanguage = "en-US";
                            break;
                    }
                }
            }

            // Read from MsgN
            string text = "";
            // Any exception here, such as when no message file was found, yields an empty string.
            try
            {
                FileStream fs = File.Open(MsgFileName, FileMode.Open, FileAccess.Read);
                // Entry MsgN is a 4-byte index record at MsgN times 4: three little-endian offset
                // bytes, then a length byte. For example, MsgN 3 reads at 12, and bytes 10 02 00
                // 07 give offset 16 + 2*256 = 528 and length 7.
                long position = MsgN * 4L;
                fs.Seek(position, SeekOrigin.Begin);
                fs.Read(msgs, 0, 4);
                int length = (int)msgs[3];
                position = ((int)msgs[0] + (int)msgs[1] * 256 + (int)msgs[2] * 65536);
                fs.Seek(position, SeekOrigin.Begin);
                fs.Read(msgs, 0, length);

                // Each byte maps directly to the char with the same code; the length byte caps a
                // message at 255 characters, well within the 512-byte buffer.
                for (int i = 0; i < length; i++)
                    text += ((char)msgs[i]).ToString();
                fs.Close();
            }
            catch (Exception)
            {
                text = "";
            }
            return text;
        }

    }
}
