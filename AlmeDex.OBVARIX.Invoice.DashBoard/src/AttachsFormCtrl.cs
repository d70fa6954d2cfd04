/*
 * Lays out one AttachItem per attached file in a grid of columns, and opens or saves the file the
 * user clicks. Callers fill Attachs and set AllAttachFileText, SkinName and ShowHeaderPanel, then
 * call ShowControl, which records the parent window handle, rebuilds the items and returns the
 * size it needs. Picture clicks go to Item_OnPictureClick and download clicks go to
 * Item_OnDownlPictureClick. Both get the file's base64 content from GetFileText, using the item's
 * position in the XML file named by AllAttachFileText. Non-PDF files that are viewed are written
 * to a temporary path kept in tempF, and Proc_Exited deletes it when the opened program ends.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraEditors;
using Monitor = System.Windows.Forms.Screen;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// AttachsFormCtrl
    /// </summary>
    public partial class AttachsFormCtrl : DevExpress.XtraEditors.XtraUserControl
    {
        /// <summary>
        /// On complete event handler
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">args</param>
        public delegate void OnCompleteEventHandler(object sender, OnCompleteEventArgs e);

        /// <summary>
        /// On complete args
        /// </summary>
        public class OnCompleteEventArgs : EventArgs
        {
            /// <summary>
            /// string message
            /// </summary>
            public string Message { get; }
            /// <summary>
            /// OnCompleteEventArgs cosntructor from a string
            /// </summary>
            /// <param name="message">string message</param>
            public OnCompleteEventArgs(string message)
            {
                Message = message;
            }
        }

        /// <summary>
        /// On before show attach event handler
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">args</param>
        public delegate void OnBeforeShowAttachEventHandler(object sender, OnBeforeShowAttachEventArgs e);

        /// <summary>
        /// On before show attach args
        /// </summary>
        public class OnBeforeShowAttachEventArgs : EventArgs
        {
            /// <summary>
            /// string message
            /// </summary>
            public string Message { get; }
            /// <summary>
            /// OnBeforeShowAttachEventArgs constructor from a string
            /// </summary>
            /// <param name="message">string message</param>
            public OnBeforeShowAttachEventArgs(string message)
            {
                Message = message;
            }
        }

        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        private static extern System.IntPtr FindWindow(string lpClassName,string lpWindowName);

        [DllImport("user32.dll", EntryPoint = "FindWindowEx", CharSet = CharSet.Unicode)]
        static extern System.IntPtr FindWindowEx(System.IntPtr parentHandle, System.IntPtr childAfter, string lclassName, string windowTitle);

        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        static extern System.IntPtr FindWindowByCaption(System.IntPtr ZeroOnly, string lpWindowName);
        
        /// <summary>
        /// The event fired when the awaited event is completed
        /// </summary>
        [Description("Occurs when action completed.")]
        [Category("AlmeDex")]
        public event OnCompleteEventHandler OnComplete;

        /// <summary>
        /// The event fired when an attachment is requested
        /// </summary>
        [Description("Occurs before displaying the requested attachment")]
        [Category("AlmeDex")]
        public event OnBeforeShowAttachEventHandler OnBeforeShowAttach;

        /// <summary>
        /// Temporary variable for attachments path
        /// </summary>
        private string tempF;
        /// <summary>
        /// Variable to save the forms parent's handle
        /// </summary>
        private UInt32 ParentHandle;

        /// <summary>
        /// Get or set the list of attach files
        /// </summary>
        [Description("Get or set the list of attach files")]
        [Category("AlmeDex")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public System.Collections.ObjectModel.Collection<CAttachedFiles> Attachs
        {
            get
            {
                return _Attachs;
            }
            set
            {
                // Replacing the collection does not change the items already on screen until
                // ShowControl runs again.
                _Attachs = value;
            }
        }
        /// <summary>
        /// Private variable containing the attachment list
        /// </summary>
        private System.Collections.ObjectModel.Collection<CAttachedFiles> _Attachs = new System.Collections.ObjectModel.Collection<CAttachedFiles>();

        /// <summary>
        /// Temporary file name containing the attachment section of the xml file
        /// </summary>
        [Description("Temporary file name containing the attachment section of the xml file")]
        [Category("AlmeDex")]
        public String AllAttachFileText { get; set; }

        /// <summary>
        /// Skin name to be applied to the control
        /// </summary>
        [Description("Skin name to be applied to the control")]
        [Category("AlmeDex")]
        public String SkinName { get; set; }

        /// <summary>
        /// Language to be applied to the control
        /// </summary>
        [Description("Language to be applied to the control")]
        [Category("AlmeDex")]
        public String Language { get; set; }

        /// <summary>
        /// Defines whether the header panel should be displayed
        /// </summary>
        [Description("Defines whether the header panel should be displayed")]
        [Category("AlmeDex")]
        public bool ShowHeaderPanel { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        public AttachsFormCtrl()
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);

            InitializeComponent();
            // ShowControl reads this flag to decide whether the header strip is visible and
            // whether item rows start below it.
            ShowHeaderPanel = true;
        }

        /// <summary>
        /// Sets the document number
        /// </summary>
        /// <param name="text">String text</param>
        public void SetNumFattLabel(String text)
        {
            lNumFattAttach.Text = text;
        }

        /// <summary>
        /// Sets the document date
        /// </summary>
        /// <param name="text">String text</param>
        public void SetDataFattLabel(String text)
        {
            lDataFattAttach.Text = text;
        }

        /// <summary>
        /// Display the content of the control
        /// </summary>
        /// <param name="parent"></param>
        /// <returns></returns>
        public Size ShowControl(Form parent)
        {
            // The parent decides the owner handle later given to the PDF viewer. A PdfViewerFormMT
            // gives its own window handle, and an AttachListForm gives its iParentHandle as it
            // stands at this call. Any other form must be a MainForm, or the cast throws
            // InvalidCastException. A null parent leaves 0.
            if (parent != null)
            {
                if (parent is PdfViewerFormMT)
                {
                    ParentHandle = (UInt32)(parent.Handle).ToInt32();
                }
                else if (parent is AttachListForm)
                {
                    ParentHandle = ((AttachListForm)parent).iParentHandle;
                }
                else
                {
                    ParentHandle = ((MainForm)parent).ParentHandle;
                }
            }
            else
            {
                ParentHandle = 0;
            }
            // When Attachs is empty nothing is rebuilt and the current panel size is returned. On
            // a first call that is the designer's 506 by 150.
            Size pBaseSize = panelBase.Size;
            if (this.Attachs.Count > 0)
            {
                int iPanelW = 200;
                int iPanelH = 200;

                // This is the number of rows per column. Fewer than five files go in one column.
                // Five or more use Count / 2 rows, so 5 files give 2 rows and 3 columns, 7 files
                // give 3 rows and 3 columns, and 10 files give 5 rows and 2 columns.
                int ipanelTotalHeight = (Attachs.Count >= 5) ? (Attachs.Count / 2) : Attachs.Count;
                int i = 0;
                panelAttachDetails.Visible = this.ShowHeaderPanel;
                // The children are copied to a list first because disposing a child removes it
                // from panelBase.Controls, which would change the collection during enumeration.
                // Only AttachItem children are removed, so the header panel stays.
                foreach (Control ctl in panelBase.Controls.Cast<Control>().ToList())
                {
                    if (ctl is AttachItem)
                    {
                        ctl.Dispose();
                    }
                }
                foreach (CAttachedFiles adItem in this.Attachs)
                {
                    AttachItem item = new AttachItem();
                    item.FileName = adItem.fileName;
                    item.AlgoritmoCompressione = adItem.algoritmoCompressione;
                    item.Description = adItem.fileDesrc;
                    // Compressed attachments get image index 6 whatever fileImgIx holds.
                    if(!String.IsNullOrEmpty(item.AlgoritmoCompressione))
                    {
                        item.ImageIndex = 6;
                    }
                    else {
                        item.ImageIndex = adItem.fileImgIx;
                    }
                    item.FileType = adItem.tipoFile;
                    item.Tag = adItem.Tag;
                    if (this.ShowHeaderPanel)
                    {
                        // Each item goes to row i % rows and column i / rows, so a column fills
                        // from top to bottom before the next one starts. With 5 files in 2 rows,
                        // item 4 lands in row 0, column 2, with Left = 2 + 2·(10 + Width). With
                        // the header shown, rows start below panelAttachDetails.
                        item.Top = 2 + item.Height * (i % ipanelTotalHeight) + panelAttachDetails.Height;
                    }
                    else
                    {
                        item.Top = 2 + item.Height * (i % ipanelTotalHeight);
                    }
                    int c_panelcolumn = i / ipanelTotalHeight; // recupero colonna
                    item.Left = 2 + (10 + item.Width) * c_panelcolumn;
                    item.Parent = this.panelBase;
                    // All items have the same size, so the last item sets the cell size used for
                    // the panel. The 200 defaults never survive a non-empty list.
                    iPanelW = item.Width + 10;
                    iPanelH = item.Height + 10;
                    item.OnPictureClick += new AttachItem.OnPictureClickEventHandler(Item_OnPictureClick);
                    item.OnDownlPictureClick += new AttachItem.OnDownlPictureClickEventHandler(Item_OnDownlPictureClick);
                    item.Show();
                    i++;
                }
                // This becomes 1 when the last column is only partly filled, which adds one column
                // to the width. 5 files in 2 rows give 5/2 + 1 = 3 columns, while 6 files in 3
                // rows give exactly 2.
                int iPanelModulo = this.Attachs.Count % ipanelTotalHeight;
                if (iPanelModulo > 0)
                {
                    iPanelModulo = 1;
                }
                if (this.ShowHeaderPanel)
                {
                    if (this.Attachs.Count < 5)
                    {
                        // Under five files the panel is one column wide and Count cells tall, plus
                        // the header height. For 3 files of height H that is 3·(H+10) plus the
                        // header.
                        panelBase.Size = new Size(iPanelW + 20, iPanelH * this.Attachs.Count + (panelAttachDetails.Height));
                        pBaseSize = new Size(iPanelW + 20, iPanelH * this.Attachs.Count + (panelAttachDetails.Height));
                    }
                    else
                    {
                        panelBase.Size = new Size(iPanelW * ((this.Attachs.Count / ipanelTotalHeight) + iPanelModulo) + 20, ipanelTotalHeight * iPanelH + (panelAttachDetails.Height));
                        pBaseSize = new Size(iPanelW * ((this.Attachs.Count / ipanelTotalHeight) + iPanelModulo) + 20, ipanelTotalHeight * iPanelH + (panelAttachDetails.Height));
                    }
                }
                else
                {
                    if (this.Attachs.Count < 5)
                    {
                        // Without the header, a fixed 10 pixels takes the place of its height.
                        panelBase.Size = new Size(iPanelW + 20, iPanelH * this.Attachs.Count + (10));
                        pBaseSize = new Size(iPanelW + 20, iPanelH * this.Attachs.Count + (10));
                    }
                    else
                    {
                        panelBase.Size = new Size(iPanelW * ((this.Attachs.Count / ipanelTotalHeight) + iPanelModulo) + 20, ipanelTotalHeight * iPanelH + (10));
                        pBaseSize = new Size(iPanelW * ((this.Attachs.Count / ipanelTotalHeight) + iPanelModulo) + 20, ipanelTotalHeight * iPanelH + (10));
                    }
                }
            }
            this.ResizeRedraw = true;
            // The control takes the panel's size, and the same size is returned so the host can
            // size itself around it.
            this.Size = panelBase.Size;
            this.Show();
            return pBaseSize;
        }

        private void Item_OnDownlPictureClick(object sender, AttachItem.OnPictureClickEventArgs e)
        {
            // The dialog suggests the attachment's own file name on the desktop. The content is
            // decoded only after the user confirms.
            xtraSaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
            xtraSaveFileDialog1.FileName = Path.GetFileName(e.AttachName);
            if (xtraSaveFileDialog1.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    // Any failure here is logged and shown as a message, including a null from
                    // GetFileText or text that is not valid base64. OnComplete is raised only
                    // after a successful write.
                    File.WriteAllBytes(xtraSaveFileDialog1.FileName, Convert.FromBase64String(GetFileText(e.ItemPos)));
                    if (OnComplete != null)
                    {
                        OnComplete.Invoke(this, new OnCompleteEventArgs("Work done!"));
                    }
                }
                catch (Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore esportazione file : " + ex.Message);
                    WinControl.DPErrorMessage("Errore esportazione file : " + ex.Message, "Fattura Elettronica Pro");
                }
            }
        }

        Point FormRelativeLocation(Control control, Form form = null)
        {
            // The result is the control's Location converted by PointToScreen. The form argument,
            // whether given or found, does not change it.
            Point controlScrLoc = control.PointToScreen(control.Location);
            Point newLocation = new Point(controlScrLoc.X, controlScrLoc.Y);
            if (form == null)
            {
                     // If it doesn't, find which form it belongs to.
                    form = control.FindForm();
                    return newLocation;
            }
            else return newLocation;
        }

        private void Item_OnPictureClick(object sender, AttachItem.OnPictureClickEventArgs e)
        {
            // The branch depends on the item's type. Office-like and other files are written to
            // disk and opened by the shell, PDFs are streamed to a viewer, and a type with no case
            // does nothing here.
            switch (e.ImageType)
            {
                case Struct.FileType.TYPE_OTHER:
                case Struct.FileType.TYPE_RTF:
                case Struct.FileType.TYPE_DOC:
                case Struct.FileType.TYPE_XLS:
                case Struct.FileType.TYPE_ODF:
                case Struct.FileType.TYPE_ODS: {
                        if (String.IsNullOrEmpty(e.AlgoritmoCompressione))
                        {
                            // Path.GetTempFileName creates an empty .tmp file, and its name takes
                            // the attachment's extension in place of .tmp. For example,
                            // tmp1A2B.tmp for invoice.docx becomes tmp1A2B.docx. With a
                            // compression algorithm such as zip, the extension becomes .zip
                            // instead.
                            tempF = Path.GetTempFileName().Replace(".tmp", Path.GetExtension(e.AttachName));
                        }
                        else
                        {
                            tempF = Path.GetTempFileName().Replace(".tmp", Path.GetExtension(e.AttachName + "." + e.AlgoritmoCompressione));
                        }
                        // A PDF that arrives in this branch is shown from memory in the Windows
                        // viewer with no owner window, and nothing is written to disk for it.
                        if (Path.GetExtension(tempF).ToLower().Equals(".pdf"))
                        {
                            ShowPdfClass.ViewPdfFromStream(ShowPdfClass.ViewerTypeEnum.WindowsViewer, new MemoryStream(Convert.FromBase64String(GetFileText(e.ItemPos))), "", IntPtr.Zero, false, this.SkinName);
                        }
                        else
                        {
                            // When the attachment name has no extension, the path has none either,
                            // so the item's FileType value is appended as the extension.
                            if (!Path.HasExtension(tempF))
                            {
                                tempF = tempF + "." + e.FileType;
                            }
                            // Executable types are refused before anything is written. The break
                            // leaves the switch, so OnComplete is still raised.
                            if (CAttachedFiles.IsExecutable(tempF))
                            {
                                WinControl.DPErrorMessage("Errore apertura allegato : tipo di file non consentito", "Fattura Elettronica Pro");
                                break;
                            }
                            File.WriteAllBytes(tempF, Convert.FromBase64String(GetFileText(e.ItemPos)));
                            ProcessStartInfo startInfo = new ProcessStartInfo();
                            startInfo.FileName = tempF;
                            startInfo.WindowStyle = ProcessWindowStyle.Normal;
                            // The Open verb lets the shell start whatever program is registered
                            // for the extension, with the temp folder as the working directory.
                            startInfo.WorkingDirectory = Path.GetTempPath();
                            startInfo.Verb = "Open";
                            Process Proc = new Process();
                            Proc.StartInfo = startInfo;
                            try
                            {
                                Proc.Start();
                            }
                            catch (Exception ex)
                            {
                                WinControl.DPErrorMessage("Errore apertura allegato : " + ex.Message, "Fattura Elettronica Pro");
                            }
                            // Exited is hooked so that Proc_Exited removes the temporary files
                            // when the opened program ends.
                            Proc.EnableRaisingEvents = true;
                            Proc.Exited += new EventHandler(Proc_Exited);
                        }
                        break;
                    }
                case Struct.FileType.TYPE_PDF:
                    {
                        byte[] pdfBytes = Convert.FromBase64String(GetFileText(e.ItemPos));
                        // With more than one screen, the user picks a monitor in a dialog placed
                        // at the clicked picture's screen position. With a single screen,
                        // useMonitor2 stays false.
                        bool useMonitor2 = false;
                        if (Monitor.AllScreens.Length > 1)
                        {
                            SelectMonitorForm frmSelMonitor = new SelectMonitorForm
                            {
                                StartPosition = FormStartPosition.Manual,
                                Location = FormRelativeLocation(sender as DevExpress.XtraEditors.PictureEdit, null),
                            };
                            frmSelMonitor.ShowDialog();
                            useMonitor2 = frmSelMonitor.UseSecondaryMonitor;
                            frmSelMonitor.Dispose();
                        }
                        XmlReaderClass cfgReader = new XmlReaderClass();
                        bool useWpdfv = false;
                        // UseWindowsPDFViewer in the per-user configuration file chooses the
                        // Windows viewer. When OpenFile does not return 0, the DevExViewer type is
                        // used.
                        if (cfgReader.OpenFile(string.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\siglapp\DPSDashBoard.cfg")) == 0)
                        {
                            useWpdfv = Convert.ToBoolean(cfgReader.GetNodeValue("UseWindowsPDFViewer", String.Empty, String.Empty));
                        }
                        MemoryStream theStream = new MemoryStream(pdfBytes);
                        if (OnBeforeShowAttach != null)
                        {
                            OnBeforeShowAttach.Invoke(this, new OnBeforeShowAttachEventArgs("Before show pdf attach"));
                        }
                        IntPtr fatherFormHnd = IntPtr.Zero;
                        // When ShowControl recorded no handle, the control's grandparent must be a
                        // FlyoutPanel whose ParentForm is a MainForm. If there is no grandparent
                        // or no ParentForm, the viewer gets no owner window.
                        if (this.ParentHandle == 0)
                        {
                            Control ctlFlPanel = (base.Parent.Parent != null) ? ((DevExpress.Utils.FlyoutPanel)base.Parent.Parent) : null;
                            if (ctlFlPanel != null)
                            {
                                fatherFormHnd = ((DevExpress.Utils.FlyoutPanel)ctlFlPanel).ParentForm != null ? ((MainForm)((DevExpress.Utils.FlyoutPanel)ctlFlPanel).ParentForm).Handle : IntPtr.Zero;
                            }
                        }
                        else
                        {
                            fatherFormHnd = new IntPtr(this.ParentHandle);
                        }
                        ShowPdfClass.ViewPdfFromStream((useWpdfv)?ShowPdfClass.ViewerTypeEnum.WindowsViewer:ShowPdfClass.ViewerTypeEnum.DevExViewer, theStream, "", fatherFormHnd, useMonitor2, this.SkinName);
                        theStream.Close();
                        theStream.Dispose();
                        break;
                    }
            }
            // OnComplete is raised after every click handled here, whether the file was opened or
            // refused.
            if (OnComplete != null)
            {
                OnComplete.Invoke(this, new OnCompleteEventArgs("Work done!"));
            }
        }

        private void Proc_Exited(object sender, EventArgs e)
        {
            try
            {
                // tempF holds the path from the latest open. The second delete rebuilds the .tmp
                // name that GetTempFileName created by putting that extension back, so
                // tmp1A2B.docx gives tmp1A2B.tmp. Failures are only logged.
                File.Delete(tempF);
                File.Delete(tempF.Replace(Path.GetExtension(tempF),".tmp"));
            }
            catch(Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file temporaneo " + ex.Message);
            }
        }

        private string GetFileText(int index)
        {
            XmlReaderClass xmlReader = new XmlReaderClass();            
            xmlReader.OpenFile(AllAttachFileText);
            // Nodes are looked up first as Allegati/Attachment. When there are none, the lookup
            // falls back to EmbeddedDocumentBinaryObject under
            // AdditionalDocumentReference/Attachment, matched by local-name() so that any
            // namespace prefix is ignored.
            System.Xml.XmlNodeList nListAttachment = xmlReader.GetNodesValue("Allegati/Attachment");
            if (nListAttachment == null || nListAttachment.Count == 0)
            {
                nListAttachment = xmlReader.GetNodesValue("*[local-name() = 'AdditionalDocumentReference']/*[local-name() = 'Attachment']/*[local-name() = 'EmbeddedDocumentBinaryObject']");
            }
            // Null is returned when neither query finds nodes. Otherwise index is the item's
            // position in Attachs and must be within the node count, because positions map
            // directly to node order in the file.
            if(nListAttachment == null || nListAttachment.Count == 0) { return null; }
            return nListAttachment[index].InnerText.Trim();
        }
    }
}
