// Stands in for DevExpress (DevExpress.XtraPdfViewer.PdfViewer): there is no PDF renderer here, so the viewer draws no
// page. It shows what it can honestly show of the document, its file name and its page count (read with PDFsharp), and a
// button that opens the file in the system's viewer; Print hands the file to the system's "print" verb (under Mono the
// system's viewer opens it, to print from there). A document loaded from a stream is kept in a temporary file.
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using PdfSharp.Pdf.IO;

namespace DevExpress.XtraPdfViewer
{
    public class PdfViewer : UserControl
    {
        readonly Label info = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        readonly Button open = new Button { Dock = DockStyle.Bottom, Height = 32, Text = "Apri con il visualizzatore del sistema", Visible = false };
        string path, temporary;

        public PdfViewer()
        {
            Controls.Add(info);
            Controls.Add(open);
            open.Click += (s, e) => Shell("open");
        }

        /// <summary>The pages of the document loaded (0 when none is).</summary>
        public int PageCount { get; private set; }

        /// <summary>Loads a PDF file: reads its page count; a file that is no PDF throws and leaves the viewer as it was.</summary>
        public void LoadDocument(string fileName)
        {
            Load(fileName, Path.GetFileName(fileName));
        }

        public void LoadDocument(Stream stream)
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pdf");
            using (var copy = File.Create(file))
                stream.CopyTo(copy);
            try { Load(file, "Documento PDF"); }
            catch { File.Delete(file); throw; }
            temporary = file;
        }

        void Load(string fileName, string title)
        {
            int pages;
            using (var document = PdfReader.Open(fileName, PdfDocumentOpenMode.Import))
                pages = document.PageCount;
            CloseDocument();
            path = fileName;
            PageCount = pages;
            info.Text = title + Environment.NewLine + Environment.NewLine + pages + (pages == 1 ? " pagina" : " pagine");
            open.Visible = true;
        }

        public void CloseDocument()
        {
            if (temporary != null)
            {
                try { File.Delete(temporary); } catch (IOException) { }
                temporary = null;
            }
            path = null;
            PageCount = 0;
            info.Text = "";
            open.Visible = false;
        }

        public void Print() { Shell("print"); }

        void Shell(string verb)
        {
            if (path != null)
                Process.Start(new ProcessStartInfo(path) { Verb = verb, UseShellExecute = true });
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) CloseDocument();
            base.Dispose(disposing);
        }
    }
}
