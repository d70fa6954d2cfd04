/*
 * Finds top-level windows through the Win32 EnumWindows callback: FindWindows runs a caller's
 * filter on each window handle and collects the matches, and FindWindowsWithText builds that
 * filter from window titles read by the managed GetWindowText wrapper.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.Utilities
{
    public delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

    public class DPFindWindows
    {
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        static extern bool EnumWindows(EnumWindowsProc enumProc, IntPtr lParam);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        static extern int GetWindowText(IntPtr hWnd, StringBuilder strText, int maxCount);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        static extern int GetWindowTextLength(IntPtr hWnd);

        [DllImport("user32.dll")]
        static extern bool IsWindowVisible(IntPtr hWnd);

        public static string GetWindowText(IntPtr hWnd)
        {
            int size = GetWindowTextLength(hWnd);
            if (size > 0)
            {
                // The extra slot holds the terminating null the native call writes; a 5-character
                // title gives capacity 6.
                var builder = new StringBuilder(size + 1);
                GetWindowText(hWnd, builder, builder.Capacity);
                return builder.ToString();
            }

            return String.Empty;
        }


        public static IEnumerable<IntPtr> FindWindows(EnumWindowsProc filter)
        {
            List<IntPtr> windows = new List<IntPtr>();

            // The callback runs synchronously during EnumWindows, so the list is complete once it
            // returns; the filter always gets IntPtr.Zero as its second argument.
            EnumWindows(delegate (IntPtr wnd, IntPtr param)
            {
                if (filter(wnd, param))
                {
                    // only add the windows that pass the filter
                    windows.Add(wnd);
                }

                // but return true here so that we iterate all windows
                return true;
            }, IntPtr.Zero);

            return windows;
        }

        public static IEnumerable<IntPtr> FindWindowsWithText(string titleText)
        {
            return FindWindows(delegate (IntPtr wnd, IntPtr param)
            {
                // Contains is ordinal and case-sensitive, and an empty titleText matches every
                // window, untitled ones included.
                return GetWindowText(wnd).Contains(titleText);
            });
        }

        static List<string> lstTitles = new List<string>();

        /// <summary>
        /// Adds the title of each visible, titled window to the static lstTitles and returns true
        /// to keep enumeration going.
        /// </summary>
        static bool EnumWindowsProc(IntPtr hWnd, int lParam)
        {
            string text = GetWindowText(hWnd);
            if (text != "" && IsWindowVisible(hWnd))
            {
                lstTitles.Add(text);    //Window title
            }
            return true;
        }
    }
}
