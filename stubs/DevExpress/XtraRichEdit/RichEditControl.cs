// Stands in for DevExpress (DevExpress.XtraRichEdit.RichEditControl): a WinForms RichTextBox. HTML given to HtmlText is
// shown as its text (paragraphs, rows and line breaks become new lines, table cells are parted by tabs, entities are
// decoded); it is not laid out, and there are no rulers (their settings are kept). SaveDocumentAs writes the HTML that
// was given, RTF or plain text, by the extension chosen; ShowPrintPreview shows the WinForms print preview of the text.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace DevExpress.XtraRichEdit
{
    public enum RichEditRulerVisibility { Auto, Visible, Hidden }

    public class RulerOptions
    {
        public RichEditRulerVisibility Visibility { get; set; }
    }

    public class AutoCorrectOptions
    {
        public bool ReplaceTextAsYouType { get; set; }
    }

    public class ClipboardFormatOptions
    {
        public bool AllowHtml { get; set; }
    }

    public class RichEditControlOptions
    {
        public AutoCorrectOptions AutoCorrect { get; } = new AutoCorrectOptions();
        public ClipboardFormatOptions ClipboardFormats { get; } = new ClipboardFormatOptions();
        public RulerOptions HorizontalRuler { get; } = new RulerOptions();
        public RulerOptions VerticalRuler { get; } = new RulerOptions();
    }

    public class RichEditControl : RichTextBox
    {
        string htmlText;

        public RichEditControlOptions Options { get; } = new RichEditControlOptions();

        /// <summary>The HTML last loaded; the control shows its text.</summary>
        public string HtmlText
        {
            get { return htmlText; }
            set { Text = HtmlToText(value); htmlText = value; }
        }

        static string HtmlToText(string html)
        {
            if (string.IsNullOrEmpty(html)) return "";
            const RegexOptions options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
            string text = Regex.Replace(html, @"<(head|style|script)\b.*?</\1\s*>", "", options);
            text = Regex.Replace(text, @"\s+", " ");
            text = Regex.Replace(text, @"<br\s*/?>|</(p|div|tr|li|table|h[1-6])\s*>", "\n", options);
            text = Regex.Replace(text, @"</t[dh]\s*>", "\t", options);
            text = WebUtility.HtmlDecode(Regex.Replace(text, @"<[^>]*>", ""));
            text = Regex.Replace(text, @"[ \t]*\n[ ]*", "\n");
            return Regex.Replace(text, @"\n{3,}", "\n\n").Trim();
        }

        /// <summary>Asks for a file name and writes the document there: the HTML loaded (.html), RTF (.rtf) or plain text.</summary>
        public void SaveDocumentAs(IWin32Window parent)
        {
            using (var dialog = new SaveFileDialog { Filter = "Pagina HTML (*.html)|*.html|Documento RTF (*.rtf)|*.rtf|Testo (*.txt)|*.txt" })
            {
                if (dialog.ShowDialog(parent) != DialogResult.OK) return;
                string extension = Path.GetExtension(dialog.FileName).ToLowerInvariant();
                if (extension == ".html" || extension == ".htm")
                    File.WriteAllText(dialog.FileName, htmlText ?? WebUtility.HtmlEncode(Text));
                else
                    SaveFile(dialog.FileName, extension == ".rtf" ? RichTextBoxStreamType.RichText : RichTextBoxStreamType.PlainText);
            }
        }

        /// <summary>The WinForms print preview of the text, in the control's font, over as many pages as it takes.</summary>
        public void ShowPrintPreview()
        {
            int printed = 0;
            using (var document = new PrintDocument { DocumentName = FindForm()?.Text ?? Name })
            using (var preview = new PrintPreviewDialog { Document = document })
            {
                document.BeginPrint += (s, e) => printed = 0;
                document.PrintPage += (s, e) =>
                {
                    string rest = Text.Substring(printed);
                    e.Graphics.MeasureString(rest, Font, e.MarginBounds.Size, StringFormat.GenericDefault, out int chars, out int lines);
                    e.Graphics.DrawString(rest.Substring(0, chars), Font, Brushes.Black, e.MarginBounds, StringFormat.GenericDefault);
                    printed += Math.Max(chars, 1);
                    e.HasMorePages = printed < Text.Length;
                };
                preview.ShowDialog(FindForm());
            }
        }
    }
}
