/*
 * Shows a PDF either through the shell's default handler in a separate process or in an in-process
 * tabbed viewer form that is reused when one is already open. Stream input is first written to a
 * temporary .pdf file and then passed to ViewPdf. On the shell path, the launched process's exit
 * event deletes the shown file. On the viewer path, an open viewer is found by its exact caption,
 * either as a top-level window or as a child of a host window, and turned back into its form.
 * Otherwise a new viewer is created, placed, attached to the host when there is one, and shown.
 */
using DevExpress.Utils;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Diagnostics;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public class ShowPdfClass
    {
        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        static extern IntPtr FindWindow(string lpClassName, string lpWindowName);
        /// <summary>
        /// Same entry point as FindWindow, but the class name is an IntPtr, so passing IntPtr.Zero
        /// matches windows of any class by caption alone.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        static extern IntPtr FindWindowByCaption(IntPtr ZeroOnly, string lpWindowName);
        /// <summary>
        /// With a null class and IntPtr.Zero as childAfter, this returns the first child of
        /// parentHandle whose title equals the caption exactly, or IntPtr.Zero.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FindWindowEx", CharSet = CharSet.Unicode)]
        static extern IntPtr FindWindowEx(IntPtr parentHandle, IntPtr childAfter, string lclassName, string windowTitle);

        /// <summary>
        /// Every alias shares the value of one of the two base members, so the == checks below
        /// match whichever name a caller uses.
        /// </summary>
        public enum ViewerTypeEnum
        {
            DevExpress,
            WindowsViewer,
            // the names the callers use for the same two viewers
            DevExViewer = DevExpress, DEVEXPRESS = DevExpress, DEVEXVIEWER = DevExpress, AS_APP_VIEWER = DevExpress,
            WINDOWS = WindowsViewer, WINVIEWER = WindowsViewer, AS_WINDOWS_VIEWER = WindowsViewer
        }

        public static void ViewPdfFromStream(ViewerTypeEnum viewerType, MemoryStream pdf, string Title, IntPtr parentHandle = new IntPtr(),  bool isMultiMonitor = false, string skinName = "Office 2013 Dark Gray")
        {
            string strFile = Path.GetTempFileName();
            // GetTempFileName creates an empty .tmp file; the PDF bytes go to a sibling path with
            // a .pdf extension so the viewer or shell sees a PDF.
            string strPdf = strFile.Replace(".tmp", ".pdf");
            File.WriteAllBytes(strPdf, pdf.ToArray());

            ViewPdf(viewerType, strPdf, Title, parentHandle  ,true, isMultiMonitor, skinName);

            // Only the empty .tmp placeholder is removed here; the .pdf stays for the viewer, and
            // on the shell path Proc_Exited deletes it when the launched process exits.
            File.Delete(strFile);
        }


        public static void ViewPdfAndAttachs(ViewerTypeEnum viewerType, DataModule dmodule, string pdfName, bool hasAttach, List<CAttachedFiles> attachList, string attachFile, IntPtr parentHandle = new IntPtr(), bool deleteFile = true, string skinName = "Office 2013 Dark Gray")
        {
            PdfViewerFormMT pdfForm = null;
            if (viewerType == ViewerTypeEnum.WindowsViewer)
            {
                //visualizazzione tramite shellexecute

                DPSLogger.WriteLog(DPSLogger.LogLevel.VERBOSE, "Visualizzazione PDF tramite shellexecute");
                // The shell viewer cannot show attachments, so the list is emptied and the
                // attachment file is deleted before launching.
                attachList.Clear();
                File.Delete(attachFile);

                ProcessStartInfo proc = new ProcessStartInfo();

                proc.FileName = pdfName;
                proc.WindowStyle = ProcessWindowStyle.Normal;
                proc.WorkingDirectory = Path.GetTempPath();
                proc.Verb = "Open";
                Process exep = new Process();
                exep.StartInfo = proc;
                exep.Start();
                // Exited is raised only when EnableRaisingEvents is true, so the file is kept when
                // deleteFile is false.
                exep.EnableRaisingEvents = deleteFile;
                if (deleteFile)
                    exep.Exited += new EventHandler(Proc_Exited);
                return;
            }
            else if (viewerType == ViewerTypeEnum.DevExpress)
            {
                //check se già aperta
                IntPtr hWnd = new IntPtr();
                // A default IntPtr equals IntPtr.Zero, meaning no host window was given.
                if (parentHandle == new IntPtr())
                    hWnd = ShowPdfClass.FindWindowByCaption(IntPtr.Zero, "Fattura Elettronica Pro - Visualizzatore file ");
                else
                    hWnd = ShowPdfClass.FindWindowEx(parentHandle, IntPtr.Zero, null, "Fattura Elettronica Pro - Visualizzatore file ");
                // FromHandle returns a form only for a handle of a control in this process, and
                // null for IntPtr.Zero, so an unmatched caption or another program's window leads
                // to a new viewer.
                pdfForm = Form.FromHandle(hWnd) as PdfViewerFormMT;
                if (pdfForm == null)
                {
                    pdfForm = new PdfViewerFormMT(dmodule, pdfName, hasAttach, attachList, attachFile);
                    // The caption, including its trailing space, must match the search string
                    // above exactly, or later calls will not find this viewer.
                    pdfForm.Text = "Fattura Elettronica Pro - Visualizzatore file ";
                    pdfForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
                    if (parentHandle != new IntPtr())
                        MainDll.SetParent(pdfForm.Handle, parentHandle);
                    pdfForm.Show();
                }
                else
                {
                    // An already-open viewer gets the document as an extra tab instead of a second
                    // window.
                    pdfForm.OpenPdfTab(dmodule, pdfName, hasAttach, attachList, attachFile);
                }
            }
        }

        public static void ViewPdf(ViewerTypeEnum viewerType, string pdfName, string Title, IntPtr parentHandle = new IntPtr(), bool deleteFile=true, bool openon2monitor = false, string skinName = "Office 2013 Dark Gray")
        {
            PdfViewerFormMT pdfForm = null;
            if (viewerType == ViewerTypeEnum.WindowsViewer)
            {
                //visualizazzione tramite shellexecute

                DPSLogger.WriteLog(DPSLogger.LogLevel.VERBOSE, "Visualizzazione PDF tramite shellexecute");

                ProcessStartInfo proc = new ProcessStartInfo();
                
                proc.FileName = pdfName;
                proc.WindowStyle = ProcessWindowStyle.Normal;
                proc.WorkingDirectory = Path.GetTempPath();
                proc.Verb = "Open";
                Process exep = new Process();
                exep.StartInfo = proc;
                exep.Start();
                exep.EnableRaisingEvents = deleteFile;
                if (deleteFile)
                    exep.Exited += new EventHandler(Proc_Exited);
                return;
            }
            else if (viewerType == ViewerTypeEnum.DevExpress)
            {
                //check se già aperta
                IntPtr hWnd = new IntPtr();
                // Without a host, a window is searched for whose text contains the caption, and
                // the first match is reused when it is a viewer of this process.
                if (parentHandle == new IntPtr())
                    hWnd = DPFindWindows.FindWindowsWithText("Fattura Elettronica Pro - Visualizzatore file ").FirstOrDefault();
                else
                    hWnd = ShowPdfClass.FindWindowEx(parentHandle, IntPtr.Zero, null, "Fattura Elettronica Pro - Visualizzatore file ");
                pdfForm = Form.FromHandle(hWnd) as PdfViewerFormMT;
                if (pdfForm == null)
                {
                    // The constructor tries to load the file; PdfOpened and eMessage report the
                    // outcome, which is checked below.
                    pdfForm = new PdfViewerFormMT(skinName, pdfName, 0);
                    pdfForm.Text = "Fattura Elettronica Pro - Visualizzatore file ";
                    if (openon2monitor)
                        pdfForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
                    else
                        pdfForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
                    if (pdfForm.PdfOpened)
                    {
                        if (openon2monitor)
                        {

                            // The first entry of AllScreens is treated as the main display;
                            // screen2 is the first other screen, or the same display when only one
                            // exists.
                            Screen m_primaryDisplay = Screen.AllScreens.ElementAtOrDefault(0);
                            var scr = Screen.FromHandle(parentHandle);
                            Screen screen2 = Screen.AllScreens.FirstOrDefault(s => s != m_primaryDisplay) ?? m_primaryDisplay;
                            // The viewer goes to whichever of the two displays does not hold the
                            // host. It is centred using the working-area origin plus half the
                            // screen bounds: a 1920-wide screen2 whose working area starts at
                            // 1920, with an 800-wide form, gives Left = 1920 + 960 - 400 = 2480.
                            if (m_primaryDisplay.Equals(scr))
                            {
                                //finestra principale su screen 1, metto su screen2
                                pdfForm.Left =  screen2.WorkingArea.Left + (screen2.Bounds.Size.Width  / 2) - (pdfForm.Size.Width  / 2);
                                pdfForm.Top  =  screen2.WorkingArea.Top  + (screen2.Bounds.Size.Height / 2) - (pdfForm.Size.Height / 2);
                            }
                            else
                            {
                                //screen1
                                pdfForm.Left =  m_primaryDisplay.WorkingArea.Left + (m_primaryDisplay.Bounds.Size.Width  / 2) - (pdfForm.Size.Width  / 2);
                                pdfForm.Top  =  m_primaryDisplay.WorkingArea.Top  + (m_primaryDisplay.Bounds.Size.Height / 2) - (pdfForm.Size.Height / 2);
                            }
                        }
                        pdfForm.Show();
                        // On the second monitor the form stays unparented, so its manual position
                        // is not tied to the host window.
                        if (!openon2monitor)
                        {
                            MainDll.SetParent(pdfForm.Handle, parentHandle);
                            MainDll.SetOpenedWindowsForm(pdfForm.Handle);
                        }
                    }
                    else
                    {
                        // The message is read before Close so the form is not used after it is
                        // closed; the failed viewer is discarded and the error shown.
                        string res = pdfForm.eMessage;
                        pdfForm.Close();
                        AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage(res, "Fattura Elettronica Pro");
                    }

                }
                else
                {
                    // A reused viewer stays open even if this tab fails; only the error is shown.
                    pdfForm.OpenPdfTab(pdfName, 0, "Report " + Title);
                    MainDll.SetOpenedWindowsForm(pdfForm.Handle);
                    if (!pdfForm.PdfOpened)
                        WinControls.WinControl.DPErrorMessage(pdfForm.eMessage, "Fattura Elettronica Pro");
                }
            }
        }

        /// <summary>
        /// Runs when a shell-launched viewer exits; the process's FileName is the shown PDF, so
        /// that file is deleted.
        /// </summary>
        static void Proc_Exited(object sender, EventArgs e)
        {
            // Exited is raised on a thread-pool thread when no synchronizing object is set, so an
            // uncaught exception here would end the application; failures such as a file still in
            // use are only logged.
            try
            {
                File.Delete(((Process)sender).StartInfo.FileName);
                DPSLogger.WriteLog(DPSLogger.LogLevel.VERBOSE, "File temporaneo " + ((Process)sender).StartInfo.FileName + " cancellato correttamente");
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.VERBOSE, "Errore cancellazione file temporaneo " + ((Process)sender).StartInfo.FileName + " : " + ex.Message);
            }

        }
    }
}
