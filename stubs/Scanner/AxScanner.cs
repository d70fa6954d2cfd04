// Stands in for the scanner ActiveX control (AxSCANNERLib.AxScanner: a TWAIN scanner with a page viewer) that 013
// ScanIns hosts. There is no scanner and no COM here, so this is a plain control with the members ScanMainForm calls:
// its one source scans a blank white A4 sheet at the DPI and pixel type asked, and it shows the active page. Saving is
// real: all pages into one multi-page TIF (LibTiff.NET, with the compression asked) or one PDF (PDFsharp).
// The values of PixelType and TIFCompression are those of ScanIns's DPUtil enums.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BitMiracle.LibTiff.Classic;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace AxSCANNERLib
{
    public class AxScanner : Control, ISupportInitialize
    {
        private readonly List<Bitmap> pages = new List<Bitmap>();
        private int activePage;

        /// <summary>The ActiveX state from the form's resources; nothing here reads it.</summary>
        [Browsable(false)]
        public AxHost.State OcxState { get; set; }
        /// <summary>0 black and white, 1 grey scale, 2 colour.</summary>
        public short PixelType { get; set; }
        /// <summary>0 none, 1 LZW, 2 CCITT3, 3 RLE (CCITT), 4 CCITT4.</summary>
        public short TIFCompression { get; set; }
        public short DPI { get; set; } = 200;
        public short View { get; set; }
        public bool ShowTwainUI { get; set; }
        public bool FeederEnabled { get; set; }
        public bool DuplexEnabled { get; set; }
        public int TotalPage { get { return pages.Count; } }

        /// <summary>After each page scanned.</summary>
        public event EventHandler EndScan;
        /// <summary>After the last page of a Scan call.</summary>
        public event EventHandler EndAllScan;
        public event EventHandler ScanningError;

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>The source chooser: this stand-in is the only source, and it is chosen (1).</summary>
        public int SelectImageSource()
        {
            return 1;
        }

        /// <summary>
        /// Starts a scan and answers 1; the pages arrive afterwards, each with EndScan, then EndAllScan, as a device's
        /// do. The feeder holds one sheet: one page, or its two sides with duplex. A page that cannot be made raises
        /// ScanningError.
        /// </summary>
        public int Scan()
        {
            BeginInvoke((MethodInvoker)delegate
            {
                int sides = FeederEnabled && DuplexEnabled ? 2 : 1;
                for (int i = 0; i < sides; i++)
                {
                    try
                    {
                        pages.Add(BlankPage());
                    }
                    catch (Exception)
                    {
                        ScanningError?.Invoke(this, EventArgs.Empty);
                        return;
                    }
                    activePage = pages.Count;
                    Invalidate();
                    EndScan?.Invoke(this, EventArgs.Empty);
                }
                EndAllScan?.Invoke(this, EventArgs.Empty);
            });
            return 1;
        }

        private Bitmap BlankPage()
        {
            PixelFormat format = PixelType == 0 ? PixelFormat.Format1bppIndexed
                : PixelType == 1 ? PixelFormat.Format8bppIndexed
                : PixelType == 2 ? PixelFormat.Format24bppRgb
                : throw new ArgumentOutOfRangeException(nameof(PixelType));
            // A4, 210 x 297 mm
            Bitmap page = new Bitmap((int)Math.Round(210 / 25.4 * DPI), (int)Math.Round(297 / 25.4 * DPI), format);
            page.SetResolution(DPI, DPI);
            if (format == PixelFormat.Format8bppIndexed)
            {
                ColorPalette grey = page.Palette;
                for (int i = 0; i < 256; i++) grey.Entries[i] = Color.FromArgb(i, i, i);
                page.Palette = grey;
            }
            // all bits set is white in each format (1 bit: entry 1 of the default palette)
            BitmapData data = page.LockBits(new Rectangle(Point.Empty, page.Size), ImageLockMode.WriteOnly, format);
            byte[] white = new byte[data.Stride * page.Height];
            for (int i = 0; i < white.Length; i++) white[i] = 0xFF;
            Marshal.Copy(white, 0, data.Scan0, white.Length);
            page.UnlockBits(data);
            return page;
        }

        public void DeleteAllPages()
        {
            foreach (Bitmap page in pages) page.Dispose();
            pages.Clear();
            activePage = 0;
            Invalidate();
        }

        /// <summary>Pages are numbered from 1.</summary>
        public void SetActivePageNo(int pageNo)
        {
            activePage = pageNo;
        }

        public void Redraw()
        {
            Invalidate();
        }

        public void SetBackgroundColor(uint argb)
        {
            BackColor = Color.FromArgb((int)argb);
        }

        /// <summary>Draws the active page whole, centred in the control.</summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (activePage < 1 || activePage > pages.Count) return;
            Bitmap page = pages[activePage - 1];
            float scale = Math.Min((float)Width / page.Width, (float)Height / page.Height);
            int w = (int)(page.Width * scale), h = (int)(page.Height * scale);
            e.Graphics.DrawImage(page, (Width - w) / 2, (Height - h) / 2, w, h);
            e.Graphics.DrawRectangle(Pens.Gray, (Width - w) / 2, (Height - h) / 2, w - 1, h - 1);
        }

        /// <summary>Writes every page into one TIF with TIFCompression (the callers ask for all pages in one file, multiPage
        /// true, in the standard page view); false when there is no page.</summary>
        public bool SaveAllPage2TIF(string fileName, bool multiPage, short pageView)
        {
            if (pages.Count == 0) return false;
            Compression compression = TIFCompression == 1 ? Compression.LZW
                : TIFCompression == 2 ? Compression.CCITTFAX3
                : TIFCompression == 3 ? Compression.CCITTRLE
                : TIFCompression == 4 ? Compression.CCITTFAX4
                : Compression.NONE;
            // the CCITT schemes code black and white only: other pages are thresholded to it
            bool bilevel = compression == Compression.CCITTFAX3 || compression == Compression.CCITTRLE || compression == Compression.CCITTFAX4;
            using (Tiff tif = Tiff.Open(fileName, "w"))
            {
                if (tif == null) throw new IOException("Cannot write " + fileName);
                for (int p = 0; p < pages.Count; p++)
                {
                    Bitmap page = pages[p];
                    int bits = bilevel || page.PixelFormat == PixelFormat.Format1bppIndexed ? 1 : 8;
                    int samples = bits == 8 && page.PixelFormat == PixelFormat.Format24bppRgb ? 3 : 1;
                    tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
                    tif.SetField(TiffTag.PAGENUMBER, p, pages.Count);
                    tif.SetField(TiffTag.IMAGEWIDTH, page.Width);
                    tif.SetField(TiffTag.IMAGELENGTH, page.Height);
                    tif.SetField(TiffTag.BITSPERSAMPLE, bits);
                    tif.SetField(TiffTag.SAMPLESPERPIXEL, samples);
                    tif.SetField(TiffTag.PHOTOMETRIC, samples == 3 ? Photometric.RGB : Photometric.MINISBLACK);
                    tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
                    tif.SetField(TiffTag.COMPRESSION, compression);
                    tif.SetField(TiffTag.ROWSPERSTRIP, page.Height);
                    tif.SetField(TiffTag.XRESOLUTION, page.HorizontalResolution);
                    tif.SetField(TiffTag.YRESOLUTION, page.VerticalResolution);
                    tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                    BitmapData data = page.LockBits(new Rectangle(Point.Empty, page.Size), ImageLockMode.ReadOnly, page.PixelFormat);
                    byte[] row = new byte[data.Stride];
                    byte[] line = new byte[(page.Width * bits * samples + 7) / 8];
                    for (int y = 0; y < page.Height; y++)
                    {
                        Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, row.Length);
                        if (page.PixelFormat == PixelFormat.Format1bppIndexed || (bits == 8 && samples == 1))
                            Array.Copy(row, line, line.Length);
                        else if (bits == 8)
                            for (int x = 0; x < page.Width; x++)
                            { // BGR to RGB
                                line[3 * x] = row[3 * x + 2]; line[3 * x + 1] = row[3 * x + 1]; line[3 * x + 2] = row[3 * x];
                            }
                        else
                        {
                            int step = page.PixelFormat == PixelFormat.Format24bppRgb ? 3 : 1;
                            Array.Clear(line, 0, line.Length);
                            for (int x = 0; x < page.Width; x++)
                            {
                                int level = step == 3 ? (row[3 * x] + row[3 * x + 1] + row[3 * x + 2]) / 3 : row[x];
                                if (level >= 128) line[x / 8] |= (byte)(0x80 >> (x % 8));
                            }
                        }
                        tif.WriteScanline(line, y);
                    }
                    page.UnlockBits(data);
                    tif.WriteDirectory();
                }
            }
            return true;
        }

        /// <summary>Writes every page into one PDF, a PDF page each, sized by its DPI (multiPage and pageView as for TIF);
        /// false when there is no page.</summary>
        public bool SaveAllPage2PDF(string fileName, bool multiPage, short pageView)
        {
            if (pages.Count == 0) return false;
            using (PdfDocument doc = new PdfDocument())
            {
                foreach (Bitmap page in pages)
                {
                    PdfPage pdfPage = doc.AddPage();
                    pdfPage.Width = XUnit.FromPoint(page.Width * 72.0 / page.HorizontalResolution);
                    pdfPage.Height = XUnit.FromPoint(page.Height * 72.0 / page.VerticalResolution);
                    // PDFsharp reads RGB images: the page goes in as a 24-bit PNG
                    using (Bitmap rgb = new Bitmap(page.Width, page.Height, PixelFormat.Format24bppRgb))
                    using (MemoryStream png = new MemoryStream())
                    {
                        using (Graphics g = Graphics.FromImage(rgb)) g.DrawImage(page, 0, 0, page.Width, page.Height);
                        rgb.Save(png, ImageFormat.Png);
                        png.Position = 0;
                        using (XGraphics gfx = XGraphics.FromPdfPage(pdfPage))
                            gfx.DrawImage(XImage.FromStream(png), 0, 0, pdfPage.Width.Point, pdfPage.Height.Point);
                    }
                }
                doc.Save(fileName);
            }
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) DeleteAllPages();
            base.Dispose(disposing);
        }
    }
}
