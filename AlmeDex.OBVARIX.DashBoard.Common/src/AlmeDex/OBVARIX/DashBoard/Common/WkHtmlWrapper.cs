using System;
using System.Diagnostics;
using System.IO;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// HTML to PDF through wkhtmltopdf. Debian ships the program and no libwkhtmltox, so
    /// InitWkHtml finds the program on the PATH (throwing when it is missing), each conversion
    /// runs it once, and ExitWkHtml forgets it. It needs no display.
    /// </summary>
    public static class WkHtmlWrapper
    {
        private static string program;

        public static void InitWkHtml()
        {
            program = null;
            foreach (string dir in (Environment.GetEnvironmentVariable("PATH") ?? "").Split(Path.PathSeparator))
            {
                string candidate = Path.Combine(dir, "wkhtmltopdf");
                if (File.Exists(candidate))
                {
                    program = candidate;
                    return;
                }
            }
            throw new FileNotFoundException("wkhtmltopdf non trovato nel PATH.");
        }

        public static void ExitWkHtml()
        {
            program = null;
        }

        /// <summary>
        /// Converts the HTML file html (UTF-8) into the PDF file pdf. Returns 0 when the PDF was
        /// written, else the program's exit code (-1 when it ended with 0 and wrote nothing).
        /// </summary>
        public static int WkHtmlDoConversion(string html, string pdf)
        {
            if (program == null)
                InitWkHtml();

            ProcessStartInfo info = new ProcessStartInfo(program, "--quiet --encoding utf-8 \"" + html + "\" \"" + pdf + "\"");
            info.UseShellExecute = false;
            info.CreateNoWindow = true;
            using (Process process = Process.Start(info))
            {
                process.WaitForExit();
                if (process.ExitCode != 0)
                    return process.ExitCode;
            }
            return File.Exists(pdf) ? 0 : -1;
        }
    }
}
