using System;
using System.Windows.Forms;

namespace ScanIns
{
    static class Program
    {
        /// <summary>Runs the scan window with the program's arguments (the file to write).</summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.Run(new ScanMainForm(args));
        }
    }
}
