/*
 * Builds the legend in three steps. The constructor chooses one or more header-and-entries groups
 * for the mode. Each AddGroup call places its controls at the running offset nextY and then moves
 * nextY past them. Once all groups are added, the form height is set from the final nextY. DrawLed
 * paints each status flag as a small bitmap, and the Load handler places the dialog relative to
 * its owner. Because the client size is read from nextY, every AddGroup call must come before that
 * line.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// The status-colour legend as a dialog (MainForm, when ConfigData.NotUseFlyOutPopUp is set): for the dashboard
    /// mode menuId it lists the same groups, colours and texts as MainForm's legend flyout shows for that mode's tab.
    /// It opens at the top (top) of the owner's grid panel, centred on its width (width).
    /// </summary>
    public class FormLegendacs : XtraForm
    {
        /// <summary>
        /// Gray and any unlisted value are drawn as silver. SendError is never drawn as a flag;
        /// AddGroup shows it as a coloured sample label instead.
        /// </summary>
        private enum Led { Gray, Yellow, Red, Green, Purple, PurpleGreen, Black, Blue, BlueX, SendError }

        /// <summary>
        /// Two columns of this width make the 460-pixel client width. An entry in the second column
        /// starts at x = 230.
        /// </summary>
        private const int ColumnWidth = 230;
        /// <summary>
        /// Vertical distance between two entry rows of one group.
        /// </summary>
        private const int RowHeight = 31;

        private readonly int panelWidth;
        private readonly int panelTop;
        /// <summary>
        /// Top of the next group inside panelLegend. AddGroup reads it and moves it down; the
        /// constructor then uses it for the form height.
        /// </summary>
        private int nextY = 11;

        private IContainer components;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private PanelControl panelLegend;
        private PanelControl panelControl1;
        private SimpleButton btClose;

        public FormLegendacs(int menuId, int width, int top)
        {
            // Set before InitializeComponent, so the controls created there already use this
            // default font.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();
            panelWidth = width;
            panelTop = top;

            // When the data module is not loaded, varHub is false and the legend shows the non-Var
            // Hub texts.
            bool varHub = MainDllUtl.dataModule != null && MainDllUtl.dataModule.ConfigData.UseVARHUB;
            string purple = varHub ? "In consegna a Var Hub" : "Attesa notifica";
            string sendError = "Errore in fase di invio";

            // The modes map onto the tabs as MainForm_Load shows them: 0 signing, 1 and 5 sending (B2B), 2 sending
            // (PA), 3 notifications, 4 received, 6 summary, 7 NSO orders, 8 self-invoices; any other mode selects the
            // signing tab.
            switch (menuId)
            {
                // Modes 1, 5 and 8 share the B2B sending legend. With Var Hub on, it adds the
                // purple-green flag for "presa in consegna".
                case 1:
                case 5:
                case 8:
                    AddSigningGroup();
                    if (varHub)
                        AddGroup("Inviata", Led.Gray, "Non inviata", Led.Green, "Consegnata a dest.", Led.Yellow, "Non consegnata a dest.",
                            Led.Purple, purple, Led.Red, "Scartata da SdI", Led.PurpleGreen, "Presa in consegna Var Hub", Led.SendError, sendError);
                    else
                        AddGroup("Inviata", Led.Gray, "Non inviata", Led.Green, "Consegnata a dest.", Led.Yellow, "Non consegnata a dest.",
                            Led.Purple, purple, Led.Red, "Scartata da SdI", Led.SendError, sendError);
                    break;
                // The PA sending legend has two groups after the signing one: SdI transmission,
                // then the PA outcome.
                case 2:
                    AddSigningGroup();
                    if (varHub)
                        AddGroup("Inviata", Led.Gray, "Non inviata", Led.Red, "Scartata da SdI", Led.Yellow, "Temp. mancata consegna",
                            Led.Purple, purple, Led.Green, "Accettata da SdI", Led.PurpleGreen, "Presa in consegna Var Hub",
                            Led.Black, "Trasmessa, imp.recapito", Led.SendError, sendError);
                    else
                        AddGroup("Inviata", Led.Gray, "Non inviata", Led.Red, "Scartata da SdI", Led.Yellow, "Temp. mancata consegna",
                            Led.Purple, purple, Led.Green, "Accettata da SdI", Led.Black, "Trasmessa, imp.recapito", Led.SendError, sendError);
                    AddGroup("Esito PA", Led.Gray, "Non inv./Att. notifica", Led.Blue, "Decorrenza termini",
                        Led.Green, "Accettata da PA", Led.Red, "Scartata da PA");
                    break;
                case 3:
                    AddGroup("Elaborata", Led.Gray, "Nessuna operazione", Led.Green, "Elaborata con successo", Led.Red, "Elaborata con errori");
                    break;
                case 4:
                    AddGroup("Da contabilizzare", Led.Gray, "Da confermare", Led.Green, "Da contabilizzare", Led.Red, "Da non contabilizzare");
                    AddGroup("Contabilizzata", Led.Gray, "Nessuna operazione", Led.Green, "Contabilizzata");
                    break;
                // A header with no entries still uses space: nextY grows by 20 + 0 + 8 = 28.
                case 6:
                    AddGroup("Legenda non disponibile per il riepilogo.");
                    break;
                case 7:
                    AddGroup("Stato ordini", Led.Gray, "Da confermare", Led.Red, "Verificare destinatario", Led.Green, "In essere",
                        Led.Yellow, "Modificato", Led.Blue, "Registrato in OBVARIX", Led.Black, "Annullato", Led.BlueX, "Ordine di annullamento");
                    break;
                // The default legend shows the validation group above the signing group.
                default:
                    AddGroup("Validata", Led.Gray, "Nessuna operazione", Led.Red, "Validazione con errori",
                        Led.Yellow, "Valid. con avvertimenti", Led.Green, "Validata con successo");
                    AddSigningGroup();
                    break;
            }
            // The height is the stacked groups plus the 32-pixel button strip. For example, mode 3
            // gives 11 + (20 + 2*31 + 8) = 101, so the client area is 460 × 133.
            this.ClientSize = new Size(2 * ColumnWidth, nextY + panelControl1.Height);
        }

        private void AddSigningGroup()
        {
            AddGroup("Firmata", Led.Gray, "Nessuna operazione", Led.Red, "Firma fallita (errori)",
                Led.Yellow, "Firma fallita (avvertim.)", Led.Green, "Firmata con successo");
        }

        /// <summary>A bold header, then the entries (pairs of colour and text) two to a row.</summary>
        private void AddGroup(string header, params object[] entries)
        {
            // The header takes 20 pixels of nextY. Its width of 2*230 - 22 = 438 leaves an
            // 11-pixel margin on each side.
            LabelControl title = new LabelControl();
            title.Text = header;
            title.Font = new Font(this.Font, FontStyle.Bold);
            title.Location = new Point(11, nextY);
            title.Size = new Size(2 * ColumnWidth - 22, 18);
            panelLegend.Controls.Add(title);
            nextY += 20;

            // Entries come as (Led, text) pairs, so the array length is twice the count. An
            // unpaired last value is ignored, and a value of the wrong type throws on the casts
            // below.
            int count = entries.Length / 2;
            for (int i = 0; i < count; i++)
            {
                Led led = (Led)entries[2 * i];
                string text = (string)entries[2 * i + 1];
                // Even indexes go in the left column and odd ones in the right. For example, entry
                // 3 goes to x = 230, y = nextY + 31.
                int x = (i % 2 == 0) ? 11 : ColumnWidth;
                int y = nextY + (i / 2) * RowHeight;
                if (led == Led.SendError)
                {
                    // Not a flag: the row colour of an invoice whose sending failed.
                    Label sample = new Label();
                    sample.Text = text;
                    // Uses the same background colour that marks an unsent invoice row, so the
                    // sample matches the grid.
                    sample.BackColor = InvoiceStatus.LineBgMailNotSent;
                    sample.BorderStyle = BorderStyle.FixedSingle;
                    sample.TextAlign = ContentAlignment.MiddleLeft;
                    sample.Location = new Point(x, y);
                    sample.Size = new Size(150, 20);
                    panelLegend.Controls.Add(sample);
                    continue;
                }
                PictureBox picture = new PictureBox();
                picture.Image = DrawLed(led);
                picture.Location = new Point(x, y);
                picture.Size = new Size(18, 18);
                panelLegend.Controls.Add(picture);
                LabelControl label = new LabelControl();
                label.Text = text;
                // The text sits 28 pixels right of the 18-pixel flag and 3 pixels lower, to line
                // up with the disc's centre.
                label.Location = new Point(x + 28, y + 3);
                label.Size = new Size(ColumnWidth - 40, 16);
                panelLegend.Controls.Add(label);
            }
            // Moves nextY by the rows used, rounded up, plus an 8-pixel gap. For example, seven
            // entries take (7+1)/2 = 4 rows: 4*31 + 8 = 132.
            nextY += ((count + 1) / 2) * RowHeight + 8;
        }

        /// <summary>The status flag: a coloured disc; purple-green carries a green tick, blue-X a white cross.</summary>
        private static Image DrawLed(Led led)
        {
            Color color;
            // The two purple flags share a colour, as do the two blue ones; the marks drawn after
            // the disc tell them apart.
            switch (led)
            {
                case Led.Yellow: color = Color.Gold; break;
                case Led.Red: color = Color.Red; break;
                case Led.Green: color = Color.LimeGreen; break;
                case Led.Purple:
                case Led.PurpleGreen: color = Color.MediumPurple; break;
                case Led.Black: color = Color.Black; break;
                case Led.Blue:
                case Led.BlueX: color = Color.DodgerBlue; break;
                default: color = Color.Silver; break;
            }
            Bitmap bitmap = new Bitmap(18, 18);
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                g.SmoothingMode = SmoothingMode.AntiAlias;
                using (Brush brush = new SolidBrush(color))
                    g.FillEllipse(brush, 2, 2, 13, 13);
                g.DrawEllipse(Pens.DimGray, 2, 2, 13, 13);
                if (led == Led.PurpleGreen)
                {
                    using (Pen pen = new Pen(Color.LimeGreen, 2.5F))
                        g.DrawLines(pen, new[] { new Point(5, 9), new Point(8, 12), new Point(15, 4) });
                }
                else if (led == Led.BlueX)
                {
                    using (Pen pen = new Pen(Color.White, 2F))
                    {
                        g.DrawLine(pen, 6, 6, 11, 11);
                        g.DrawLine(pen, 11, 6, 6, 11);
                    }
                }
            }
            return bitmap;
        }

        private void FormLegendacs_Load(object sender, EventArgs e)
        {
            // Without an owner there is no panel to align to, so the form is centred on screen.
            if (this.Owner == null)
                this.CenterToScreen();
            else
                this.Location = this.Owner.PointToScreen(new Point(Math.Max(0, (panelWidth - this.Width) / 2), Math.Max(0, panelTop)));
        }

        private void btClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            // components holds defaultLookAndFeel1; the panels and button are released by
            // base.Dispose through the Controls collection.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.panelLegend = new DevExpress.XtraEditors.PanelControl();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btClose = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelLegend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelLegend
            // 
            this.panelLegend.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelLegend.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelLegend.Location = new System.Drawing.Point(0, 0);
            this.panelLegend.Name = "panelLegend";
            this.panelLegend.Size = new System.Drawing.Size(460, 208);
            this.panelLegend.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btClose);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 208);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(460, 32);
            this.panelControl1.TabIndex = 1;
            // 
            // btClose
            // 
            this.btClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btClose.Dock = System.Windows.Forms.DockStyle.Right;
            this.btClose.Location = new System.Drawing.Point(370, 0);
            this.btClose.Name = "btClose";
            this.btClose.Size = new System.Drawing.Size(90, 32);
            this.btClose.TabIndex = 0;
            this.btClose.Text = "Chiudi";
            this.btClose.Click += new System.EventHandler(this.btClose_Click);
            // 
            // FormLegendacs
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btClose;
            this.ClientSize = new System.Drawing.Size(460, 240);
            this.Controls.Add(this.panelLegend);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FormLegendacs";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Fattura Elettronica Pro - Legenda";
            this.Load += new System.EventHandler(this.FormLegendacs_Load);
            ((System.ComponentModel.ISupportInitialize)(this.panelLegend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
