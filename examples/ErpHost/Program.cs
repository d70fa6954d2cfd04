// The ERP host's part, as a short example: it creates the bridge, prints each event the library raises, calls
// Execute for each "action parameter" pair of its command line (a parameter @file is read from that file), prints
// each return value, then runs the message loop while a window of the library is open.
//   mono ErpHost.exe 0 @param.xml 51 ""
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DotNetBridge4;

namespace ErpHost
{
    static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length == 0 || args.Length % 2 != 0)
            {
                Console.Error.WriteLine("usage: ErpHost.exe action parameter [action parameter ...]   (parameter: text or @file)");
                return 2;
            }
            DotNetBridge4 bridge = new DotNetBridge4();
            bridge.OnFireEvent += (eventId, parameter, hwnd) => Console.WriteLine("event " + eventId + " " + parameter + " (hwnd " + hwnd + ")");

            for (int i = 0; i < args.Length; i += 2)
            {
                int action = int.Parse(args[i]);
                string parameter = args[i + 1].StartsWith("@") ? File.ReadAllText(args[i + 1].Substring(1)) : args[i + 1];
                Console.WriteLine("Execute(" + action + ") = " + bridge.Execute(action, parameter, 0));
            }

            while (Application.OpenForms.Count > 0)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            return 0;
        }
    }
}
