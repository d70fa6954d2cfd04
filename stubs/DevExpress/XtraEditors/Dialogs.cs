// Stands in for DevExpress (DevExpress.XtraEditors open/save/folder dialogs): each hands on to the WinForms dialog of
// its kind, and ShowDialog returns the user's answer.
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    public abstract class XtraFileDialog<T> : Component where T : FileDialog, new()
    {
        protected T Dialog = new T();

        protected XtraFileDialog() { }
        protected XtraFileDialog(IContainer container) { container?.Add(this); }

        public string FileName { get { return Dialog.FileName; } set { Dialog.FileName = value ?? ""; } }
        public string Filter { get { return Dialog.Filter; } set { Dialog.Filter = value; } }
        public int FilterIndex { get { return Dialog.FilterIndex; } set { Dialog.FilterIndex = value; } }
        public string InitialDirectory { get { return Dialog.InitialDirectory; } set { Dialog.InitialDirectory = value; } }
        public string Title { get { return Dialog.Title; } set { Dialog.Title = value; } }
        public bool AddExtension { get { return Dialog.AddExtension; } set { Dialog.AddExtension = value; } }
        public bool CheckFileExists { get { return Dialog.CheckFileExists; } set { Dialog.CheckFileExists = value; } }
        public bool CheckPathExists { get { return Dialog.CheckPathExists; } set { Dialog.CheckPathExists = value; } }
        public bool ValidateNames { get { return Dialog.ValidateNames; } set { Dialog.ValidateNames = value; } }
        /// <summary>Kept; the WinForms dialog uses its own icon.</summary>
        public bool UseParentFormIcon { get; set; }

        public void Reset() { Dialog.Reset(); }
        /// <summary>
        /// This shows the system WinForms dialog, whereas the DevExpress XtraOpenFileDialog and
        /// XtraSaveFileDialog can show a skinned dialog of their own.
        /// </summary>
        public DialogResult ShowDialog() { return Dialog.ShowDialog(); }
        public DialogResult ShowDialog(IWin32Window owner) { return Dialog.ShowDialog(owner); }

        protected override void Dispose(bool disposing) { if (disposing) Dialog.Dispose(); base.Dispose(disposing); }
    }

    public class XtraOpenFileDialog : XtraFileDialog<OpenFileDialog>
    {
        public XtraOpenFileDialog() { }
        public XtraOpenFileDialog(IContainer container) : base(container) { }

        public bool Multiselect { get { return Dialog.Multiselect; } set { Dialog.Multiselect = value; } }
        /// <summary>Kept; the WinForms dialog takes no dropped files.</summary>
        public bool AllowDragDrop { get; set; }
    }

    public class XtraSaveFileDialog : XtraFileDialog<SaveFileDialog>
    {
        public XtraSaveFileDialog() { }
        public XtraSaveFileDialog(IContainer container) : base(container) { }
    }

    public class XtraFolderBrowserDialog : Component
    {
        readonly FolderBrowserDialog dialog = new FolderBrowserDialog();

        public XtraFolderBrowserDialog() { }
        public XtraFolderBrowserDialog(IContainer container) { container?.Add(this); }

        public string SelectedPath { get { return dialog.SelectedPath; } set { dialog.SelectedPath = value; } }
        /// <summary>Kept; the WinForms dialog uses its own icon.</summary>
        public bool UseParentFormIcon { get; set; }

        /// <summary>
        /// This shows the system WinForms folder dialog rather than the skinned one that DevExpress
        /// can show.
        /// </summary>
        public DialogResult ShowDialog() { return dialog.ShowDialog(); }
        public DialogResult ShowDialog(IWin32Window owner) { return dialog.ShowDialog(owner); }

        protected override void Dispose(bool disposing) { if (disposing) dialog.Dispose(); base.Dispose(disposing); }
    }
}
