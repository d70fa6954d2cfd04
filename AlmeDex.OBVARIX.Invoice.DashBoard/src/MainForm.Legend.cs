/*
 * Fills and lays out the status-flag legend that the ribbon's legend button opens for the main
 * form's selected tab page. When the configuration flag NotUseFlyOutPopUp is set, a separate modal
 * form receives the menu id and the panel's width and top instead. Otherwise one shared flyout
 * popup holds three groups of picture-and-label pairs whose text, position and visibility are
 * rewritten for each tab. The button handler closes an open popup, calls ShowLegendFlags to make
 * the resettable controls visible, sets the popup height, rewrites the texts, places the flags in
 * two columns split at half the popup width, hides the flags the tab does not use and reopens the
 * popup. Control state carries over between clicks, so the reset has to run before any hiding.
 */
#region Using directives

using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Point = System.Drawing.Point;

#endregion

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Gestisce il form principale di Invoice DashBoard
    /// </summary>
public partial class MainForm : RibbonForm
{
    /// <summary>
    /// Opens the status-flag legend for the selected tab, either as a modal dialog or as the flyout
    /// popup. The popup branch reuses one fixed set of labels and pictures, three groups of up to
    /// eight flags each, and every tab branch resets their text, position and visibility (ShowLegendFlags, then
    /// hiding what the tab does not use).
    /// </summary>
    private void btLegenda_ItemClick(object sender, ItemClickEventArgs e)
    {
        // The configuration check picks the presentation. With NotUseFlyOutPopUp true, the flyout
        // controls below are neither laid out nor shown, and the whole legend is left to
        // FormLegendacs.
        if (dmodule.ConfigData.NotUseFlyOutPopUp)
        {
            // The dialog receives the current MenuId and the width and top of panelControl1, so
            // its contents and placement come from those values and not from the selected tab page
            // that the popup branch tests.
            var f = new FormLegendacs(MenuId, panelControl1.Width, panelControl1.Top);
            // ShowDialog blocks until the user closes the dialog, with this form as owner.
            f.ShowDialog(this);
            // A form shown with ShowDialog is only hidden when it closes, not disposed, so it is
            // disposed here explicitly; a new instance is built on each click.
            f.Dispose();

            // Returning here leaves the flyout popup untouched in the dialog mode.
            return;
        }

        // Both heights are set to -1 here, before the two log lines below read them, so those
        // lines record the values read back after this assignment.
        LogicalScreenHeight = -1;
        PhysicalScreenHeight = -1;

        // Writes the DPI values, the two heights, the font size of labelGray and the current popup
        // size to the application's logger at debug level; it does not change the layout.
        DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "Legenda: dpiX = " + dpiX.ToString() + " - dpiY = " +
            dpiY.ToString() + " - LogicalScreenHeight = " + LogicalScreenHeight.ToString() +
            " - PhysicalScreenHeight = " + PhysicalScreenHeight.ToString() + " - labelGray.Font.Size = " +
            labelGray.Font.Size.ToString() + " - flyoutLegend size = " + flyoutLegend.Width.ToString() +
            "x" + flyoutLegend.Height.ToString());

        // Writes the same figures to the trace listeners, split over several lines with
        // Environment.NewLine.
        Trace.WriteLine("Legenda: dpiX = " + dpiX.ToString() + " - dpiY = " + dpiY.ToString() +
            Environment.NewLine + "LogicalScreenHeight = " + LogicalScreenHeight.ToString() + " - PhysicalScreenHeight = " +
            PhysicalScreenHeight.ToString() + Environment.NewLine + "labelGray.Font.Size = " +
            labelGray.Font.Size.ToString() + Environment.NewLine + "flyoutLegend size = " + flyoutLegend.Width.ToString() +
            "x" + flyoutLegend.Height.ToString());

        // Every coordinate and height below is multiplied by k and rounded with Math.Round, whose
        // default sends halves to the even neighbour. With k at 1 every value stays as written.
        // With k at 1.5 the x of 11 would give 16.5 and round to 16, while 29 would give 43.5 and
        // round to 44.
        float k = (float)1;
        // incrLegend is added to the second-column x only in the first group of the signature tab
        // branch; at 0 it moves nothing.
        int incrLegend = 0;
        // halfWidth is the left edge of the second column in every group, read once from the
        // current popup width with integer division. A width of 381 gives 190, so a second-column
        // picture sits at x 190 and its label at 190 + 29 = 219.
        int halfWidth = flyoutLegend.Width / 2;
        // An open popup is closed first, so the texts, positions and visibility below change while
        // it is hidden, and ShowPopup at the end opens it again with the new layout.
        if (flyoutLegend.IsPopupOpen)
            flyoutLegend.HidePopup();

        // Only the tab page selected at click time is tested. If none of the compared pages is
        // selected, no branch runs, the controls keep the layout of the previous click and the
        // popup is still shown at the end.
        if (tabControlMain.SelectedTabPage == this.xTabFirmaFatt)
        {
            // ShowLegendFlags runs first in each branch because it sets Visible to true on the
            // resettable flags; called after the hiding below, it would undo it.
            ShowLegendFlags();
            // The popup height is set per tab to fit the rows in use. It is 210 here for two
            // groups of two rows, against 270, 350, 185, 120 and 170 in the other branches.
            flyoutLegend.Height = (int)Math.Round(210 * k, 0);
            flyoutLegend.Refresh();
            DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "flyoutLegend size = " + flyoutLegend.Width.ToString() +
                "x" + flyoutLegend.Height.ToString());
            Trace.WriteLine("flyoutLegend size = " + flyoutLegend.Width.ToString() + "x" + flyoutLegend.Height.ToString());

            // The first group here uses five of its flags: gray and yellow in the left column, red
            // and green in the right one. Blue, blueX, purple, black and edSendError are hidden
            // below.
            labelFlag1.Text = "Validata";
            labelGray.Text = "Nessuna operazione";
            labelYellow.Text = "Valid. con avvertimenti";
            labelRed.Text = "Validazione con errori";
            labelGreen.Text = "Validata con successo";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            // The first group's heading is at y 29 and its rows are at y 49 and 80, 31 apart. Each
            // label sits 4 or 5 pixels lower than its picture and 28 pixels to its right in the
            // left column (11 to 39).
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            pictureYellow.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelYellow.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureRed.Location = new Point((int)Math.Round(((int)(halfWidth) + incrLegend) * k, 0), (int)Math.Round(49 * k, 0));
            // In the right column the label is offset by 29 from halfWidth instead of 28. With
            // halfWidth 250 and incrLegend 0, the red picture is at x 250 and its label at 279.
            labelRed.Location = new Point((int)Math.Round(((int)(halfWidth) + 29 + incrLegend) * k, 0), (int)Math.Round(53 * k, 0));
            pictureGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + incrLegend) * k, 0), (int)Math.Round(80 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + 29 + incrLegend) * k, 0), (int)Math.Round(85 * k, 0));

            // third column
            pictureBlue.Visible = false;
            labelBlue.Visible = false;
            pictureBlueX.Visible = false;
            labelBlueX.Visible = false;
            picturePurple.Visible = false;
            labelPurple.Visible = false;
            pictureBlack.Visible = false;
            labelBlack.Visible = false;
            // edSendError was made visible by ShowLegendFlags along with the flags, so it has to
            // be hidden here like them.
            edSendError.Visible = false;

            // second group
            labelFlag2.Text = "Firmata";
            labelGray2.Text = "Nessuna operazione";
            labelYellow2.Text = "Firma fallita (avvertim.)";
            labelRed2.Text = "Firma fallita (errori)";
            labelGreen2.Text = "Firmata con successo";

            // first column
            labelFlag2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(120 * k, 0));
            // The second group places its heading at y 120 and its rows at y 143 and 174, which is
            // 91 and 94 pixels below the matching positions of the first group.
            pictureGray2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(143 * k, 0));
            // Traces the size of pictureGray2 and, two lines below, of labelGray2 after they are
            // placed; these lines only write to the trace output.
            Trace.WriteLine("pictureGray2 size = " + pictureGray2.Width.ToString() + "x" + pictureGray2.Height.ToString());
            labelGray2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(147 * k, 0));
            Trace.WriteLine("labelGray2 size = " + labelGray2.Width.ToString() + "x" + labelGray2.Height.ToString());
            pictureYellow2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(174 * k, 0));
            labelYellow2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(179 * k, 0));

            // second column
            pictureRed2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(143 * k, 0));
            // These second-column x values leave out incrLegend, unlike the first group's, so
            // changing incrLegend would move only the first group.
            labelRed2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(147 * k, 0));
            pictureGreen2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(174 * k, 0));
            labelGreen2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(179 * k, 0));

            // third column
            pictureBlue2.Visible = false;
            labelBlue2.Visible = false;
            picturePurple2.Visible = false;
            labelPurple2.Visible = false;
            picturePurpleGreen2.Visible = false;
            labelPurpleGreen2.Visible = false;
            pictureBlack2.Visible = false;
            labelBlack2.Visible = false;
            edSendError2.Visible = false;


            // The third group is hidden entirely for this tab, heading and edSendError3 included,
            // which leaves the popup to the first two groups.
            labelFlag3.Visible = false;
            labelGray3.Visible = false;
            pictureGray3.Visible = false;
            labelYellow3.Visible = false;
            pictureYellow3.Visible = false;
            labelRed3.Visible = false;
            pictureRed3.Visible = false;
            labelGreen3.Visible = false;
            pictureGreen3.Visible = false;
            pictureBlue3.Visible = false;
            labelBlue3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        else if (tabControlMain.SelectedTabPage == this.xTabInviaFatt ||
            tabControlMain.SelectedTabPage == this.xtraTabAutoFatture)
        {
            // xTabInviaFatt and xtraTabAutoFatture share this branch and get the same legend: the
            // first group shows signature states and the second shows sending and delivery states.
            ShowLegendFlags();
            // Height 270 leaves room for a third row in the second group and for edSendError2 at y
            // 236 when UseVARHUB is on.
            flyoutLegend.Height = (int)Math.Round(270 * k, 0);
            flyoutLegend.Refresh();
            // The first group carries the texts that the second group had in the signature branch,
            // at the first group's positions.
            labelFlag1.Text = "Firmata";
            labelGray.Text = "Nessuna operazione";
            labelYellow.Text = "Firma fallita (avvertim.)";
            labelRed.Text = "Firma fallita (errori)";
            labelGreen.Text = "Firmata con successo";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            pictureYellow.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelYellow.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureRed.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(49 * k, 0));
            labelRed.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(53 * k, 0));
            pictureGreen.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(80 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(85 * k, 0));

            // third column
            pictureBlue.Visible = false;
            labelBlue.Visible = false;
            pictureBlueX.Visible = false;
            labelBlueX.Visible = false;
            picturePurple.Visible = false;
            labelPurple.Visible = false;
            pictureBlack.Visible = false;
            labelBlack.Visible = false;
            edSendError.Visible = false;

            // second group
            labelFlag2.Text = "Inviata";
            labelGray2.Text = "Non inviata";
            labelYellow2.Text = "Non consegnata a dest.";
            labelRed2.Text = "Scartata da SdI";
            labelGreen2.Text = "Consegnata a dest.";
            // With UseVARHUB on, the purple flag gets a different text and the purple-green flag
            // is visible. With it off, the purple-green label is hidden again right after
            // ShowLegendFlags showed it.
            labelPurple2.Text = dmodule.ConfigData.UseVARHUB ? "In consegna a Var Hub" : "Attesa notifica";
            labelPurpleGreen2.Text = "Presa in consegna Var Hub";
            labelPurpleGreen2.Visible = dmodule.ConfigData.UseVARHUB ? true : false;

            // first column
            labelFlag2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(120 * k, 0));
            // The second group here has three rows per column. Gray, yellow and red are on the
            // left at y 143, 174 and 205, and green, purple and purple-green are on the right.
            pictureGray2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(143 * k, 0));
            labelGray2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(147 * k, 0));
            pictureYellow2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(174 * k, 0));
            labelYellow2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(179 * k, 0));
            pictureRed2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(205 * k, 0));
            labelRed2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(210 * k, 0));

            // second column
            pictureGreen2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(143 * k, 0));
            labelGreen2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(147 * k, 0));
            picturePurple2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(174 * k, 0));
            labelPurple2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(179 * k, 0));
            picturePurpleGreen2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(205 * k, 0));
            // The purple-green picture takes its visibility from UseVARHUB, as its label did at
            // the text step above, so both appear or vanish together.
            picturePurpleGreen2.Visible = dmodule.ConfigData.UseVARHUB ? true : false;
            labelPurpleGreen2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(211 * k, 0));

            // third column
            pictureBlue2.Visible = false;
            labelBlue2.Visible = false;
            pictureBlack2.Visible = false;
            labelBlack2.Visible = false;
            // edSendError2 stays visible here. It goes to y 236, below the purple-green row, when
            // UseVARHUB is on, and into the freed y 205 slot of the right column when it is off.
            edSendError2.Location = dmodule.ConfigData.UseVARHUB ?
                new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(236 * k, 0)) :
                new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(205 * k, 0));

            // As in the signature branch, the third group is hidden entirely for these two tabs.
            labelFlag3.Visible = false;
            labelGray3.Visible = false;
            pictureGray3.Visible = false;
            labelYellow3.Visible = false;
            pictureYellow3.Visible = false;
            labelRed3.Visible = false;
            pictureRed3.Visible = false;
            labelGreen3.Visible = false;
            pictureGreen3.Visible = false;
            pictureBlue3.Visible = false;
            labelBlue3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        else if (tabControlMain.SelectedTabPage == this.xtraTabFattInviareB2G)
        {
            // This tab's legend uses all three groups, so its popup is the tallest, at 350.
            ShowLegendFlags();
            flyoutLegend.Height = (int)Math.Round(350 * k, 0);
            flyoutLegend.Refresh();
            labelFlag1.Text = "Firmata";
            labelGray.Text = "Nessuna operazione";
            labelYellow.Text = "Firma fallita (avvertim.)";
            labelRed.Text = "Firma fallita (errori)";
            labelGreen.Text = "Firmata con successo";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            pictureYellow.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelYellow.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureRed.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(49 * k, 0));
            labelRed.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(53 * k, 0));
            pictureGreen.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(80 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(85 * k, 0));

            // third column
            pictureBlue.Visible = false;
            labelBlue.Visible = false;
            pictureBlueX.Visible = false;
            labelBlueX.Visible = false;
            picturePurple.Visible = false;
            labelPurple.Visible = false;
            pictureBlack.Visible = false;
            labelBlack.Visible = false;
            edSendError.Visible = false;

            // second group
            labelFlag2.Text = "Inviata";
            // Gray, purple, red and purple-green take the same texts as in the sending branch,
            // green takes its own text, yellow and black are also used, and blue is hidden. The
            // second group therefore shows five flags, or six with UseVARHUB.
            labelGray2.Text = "Non inviata";
            labelPurple2.Text = dmodule.ConfigData.UseVARHUB ? "In consegna a Var Hub" : "Attesa notifica";
            labelRed2.Text = "Scartata da SdI";
            labelGreen2.Text = "Accettata da SdI";
            labelPurpleGreen2.Text = "Presa in consegna Var Hub";
            labelPurpleGreen2.Visible = dmodule.ConfigData.UseVARHUB ? true : false;
            labelYellow2.Text = "Temp. mancata consegna";
            labelBlack2.Text = "Trasmessa, imp.recapito";
            // The blue pair is hidden before placement here, while the other branches hide unused
            // flags after placing the used ones; once ShowLegendFlags has run, the order makes no
            // difference.
            labelBlue2.Visible = false;
            pictureBlue2.Visible = false;

            // first column
            labelFlag2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(120 * k, 0));
            pictureGray2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(143 * k, 0));
            labelGray2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(147 * k, 0));
            pictureYellow2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(174 * k, 0));
            labelYellow2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(179 * k, 0));
            // Unlike the sending branch, green moves to the left column at y 205 and red to the
            // right column at y 143, so the left column holds gray, yellow and green.
            pictureGreen2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(205 * k, 0));
            labelGreen2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(211 * k, 0));

            // second column
            pictureRed2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(143 * k, 0));
            labelRed2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(147 * k, 0));
            picturePurple2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(174 * k, 0));
            labelPurple2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(179 * k, 0));
            picturePurpleGreen2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(205 * k, 0));
            picturePurpleGreen2.Visible = dmodule.ConfigData.UseVARHUB ? true : false;
            labelPurpleGreen2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(211 * k, 0));

            // third column
            pictureBlack2.Location = dmodule.ConfigData.UseVARHUB ?
                new Point((int)Math.Round(11 * k, 0), (int)Math.Round(236 * k, 0)) :
                new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(205 * k, 0));
            // Black goes to the left column at y 236 when UseVARHUB is on, because the
            // purple-green flag holds the right column's y 205 slot; with it off, black takes that
            // slot. The label follows the picture: 39 and 241, or halfWidth + 29 and 211.
            labelBlack2.Location = dmodule.ConfigData.UseVARHUB ?
                new Point((int)Math.Round(39 * k, 0), (int)Math.Round(241 * k, 0)) :
                new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(211 * k, 0));
            // edSendError2 is placed at the right column's y 236 here in both UseVARHUB cases.
            edSendError2.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(236 * k, 0));

            // Of the branches shown, only this one uses the third group. It shows four flags in a
            // two-by-two grid under a heading at y 265.
            labelFlag3.Text = "Esito PA";
            labelGray3.Text = "Non inv./Att. notifica";
            labelRed3.Text = "Scartata da PA";
            labelGreen3.Text = "Accettata da PA";
            labelBlue3.Text = "Decorrenza termini";

            labelFlag3.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(265 * k, 0));
            // The grid rows are at y 284 and 314: gray and blue on top, green and red below, with
            // green on the left and red on the right. Yellow, purple, black and edSendError3 are
            // hidden afterwards.
            pictureGray3.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(284 * k, 0));
            labelGray3.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(289 * k, 0));
            pictureRed3.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(314 * k, 0));
            labelRed3.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(319 * k, 0));
            pictureGreen3.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(314 * k, 0));
            labelGreen3.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(319 * k, 0));
            pictureBlue3.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(284 * k, 0));
            labelBlue3.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(289 * k, 0));


            pictureYellow3.Visible = false;
            labelYellow3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        else if (tabControlMain.SelectedTabPage == this.xtraTabFattRicevute)
        {
            ShowLegendFlags();
            // Height 185 fits two groups: the first with gray and green on one row and red below,
            // the second with a single row of gray and green.
            flyoutLegend.Height = (int)Math.Round(185 * k, 0);
            flyoutLegend.Refresh();
            labelFlag1.Text = "Da contabilizzare";
            labelGray.Text = "Da confermare";
            labelRed.Text = "Da non contabilizzare";
            labelGreen.Text = "Da contabilizzare";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            // Green takes the right half of the first row at halfWidth, and red takes the left
            // column's second row at y 80, so three first-group flags form an L shape.
            pictureGreen.Location = new Point((int)Math.Round(((int)(halfWidth)) * k, 0), (int)Math.Round(49 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(53 * k, 0));
            pictureRed.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelRed.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureYellow.Visible = false;
            labelYellow.Visible = false;
            pictureBlue.Visible = false;
            labelBlue.Visible = false;
            picturePurple.Visible = false;
            labelPurple.Visible = false;
            pictureBlack.Visible = false;
            labelBlack.Visible = false;
            edSendError.Visible = false;

            // third column
            pictureBlueX.Visible = false;
            labelBlueX.Visible = false;

            // second group
            labelFlag2.Text = "Contabilizzata";
            labelGray2.Text = "Nessuna operazione";
            labelGreen2.Text = "Contabilizzata";

            // first column
            labelFlag2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(120 * k, 0));
            // The second group keeps only gray and green, on one row at y 143. The rest of it,
            // including the purple-green pair and edSendError2, is hidden below.
            pictureGray2.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(143 * k, 0));
            labelGray2.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(147 * k, 0));
            pictureGreen2.Location = new Point((int)Math.Round(((int)(halfWidth)) * k, 0), (int)Math.Round(143 * k, 0));
            labelGreen2.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(147 * k, 0));

            // second column
            pictureRed2.Visible = false;
            labelRed2.Visible = false;
            pictureYellow2.Visible = false;
            labelYellow2.Visible = false;
            pictureBlue2.Visible = false;
            labelBlue2.Visible = false;
            picturePurple2.Visible = false;
            labelPurple2.Visible = false;
            pictureBlack2.Visible = false;
            picturePurpleGreen2.Visible = false;
            labelPurpleGreen2.Visible = false;
            labelBlack2.Visible = false;
            edSendError2.Visible = false;


            // The third group is hidden entirely for this tab as well.
            labelFlag3.Visible = false;
            labelGray3.Visible = false;
            pictureGray3.Visible = false;
            labelYellow3.Visible = false;
            pictureYellow3.Visible = false;
            labelRed3.Visible = false;
            pictureRed3.Visible = false;
            labelGreen3.Visible = false;
            pictureGreen3.Visible = false;
            pictureBlue3.Visible = false;
            labelBlue3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        else if (tabControlMain.SelectedTabPage == this.xtraTabNotifiche)
        {
            ShowLegendFlags();
            // Height 120 fits the first group alone: gray and red in the left column at y 49 and
            // 80, and green on the right at y 49.
            flyoutLegend.Height = (int)Math.Round(120 * k, 0);
            flyoutLegend.Refresh();
            labelFlag1.Text = "Elaborata";
            labelGray.Text = "Nessuna operazione";
            labelRed.Text = "Eleborata con errori";
            labelGreen.Text = "Elaborata con successo";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            pictureRed.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelRed.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureGreen.Location = new Point((int)Math.Round(((int)(halfWidth)) * k, 0), (int)Math.Round(49 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(53 * k, 0));
            pictureYellow.Visible = false;
            labelYellow.Visible = false;
            pictureBlue.Visible = false;
            labelBlue.Visible = false;
            picturePurple.Visible = false;
            labelPurple.Visible = false;

            // third column
            pictureBlack.Visible = false;
            labelBlack.Visible = false;
            edSendError.Visible = false;
            pictureBlueX.Visible = false;
            labelBlueX.Visible = false;

            // The second and third groups, headings included, are hidden entirely for this tab.
            labelFlag2.Visible = false;
            pictureGray2.Visible = false;
            labelGray2.Visible = false;
            pictureGreen2.Visible = false;
            labelGreen2.Visible = false;
            pictureRed2.Visible = false;
            labelRed2.Visible = false;
            pictureYellow2.Visible = false;
            labelYellow2.Visible = false;
            pictureBlue2.Visible = false;
            labelBlue2.Visible = false;
            picturePurple2.Visible = false;
            labelPurple2.Visible = false;
            picturePurpleGreen2.Visible = false;
            labelPurpleGreen2.Visible = false;
            pictureBlack2.Visible = false;
            labelBlack2.Visible = false;
            edSendError2.Visible = false;
            labelFlag3.Visible = false;
            pictureGray3.Visible = false;
            labelGray3.Visible = false;
            pictureYellow3.Visible = false;
            labelYellow3.Visible = false;
            pictureRed3.Visible = false;
            labelRed3.Visible = false;
            pictureGreen3.Visible = false;
            labelGreen3.Visible = false;
            pictureBlue3.Visible = false;
            labelBlue3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        else if (tabControlMain.SelectedTabPage == this.xtraTabOrdNSO)
        {
            ShowLegendFlags();
            // Height 170 fits a first group of four rows holding seven flags, with nothing from
            // the other groups.
            flyoutLegend.Height = (int)Math.Round(170 * k, 0);
            flyoutLegend.Refresh();
            labelFlag1.Text = "Stato ordini";
            labelGray.Text = "Da confermare";
            labelYellow.Text = "Modificato";
            labelRed.Text = "Verificare destinatario";
            labelGreen.Text = "In essere";
            // No other branch writes the texts of labelBlack, labelBlue and labelBlueX, and every
            // other branch hides these three labels.
            labelBlack.Text = "Annullato";
            labelBlue.Text = "Registrato in OBVARIX";
            labelBlueX.Text = "Ordine di annullamento";

            // first column
            labelFlag1.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(29 * k, 0));
            // The grid has two columns and four rows at y 49, 80, 111 and 142. The pairs are gray
            // and red, then green and yellow, then blue and black, with blueX alone on the left of
            // the last row.
            pictureGray.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(49 * k, 0));
            labelGray.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(53 * k, 0));
            pictureRed.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(49 * k, 0));
            labelRed.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(53 * k, 0));
            pictureGreen.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(80 * k, 0));
            labelGreen.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(85 * k, 0));

            // second column
            pictureYellow.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round(80 * k, 0));
            labelYellow.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round(85 * k, 0));
            // (142 - 31) gives 111, one 31-pixel row step above the blueX row at 142, and (149 -
            // 32) gives the label's 117; with k at 1 they stay as computed.
            pictureBlue.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round((142 - 31) * k, 0));
            labelBlue.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round((149 - 32) * k, 0));
            pictureBlack.Location = new Point((int)Math.Round((halfWidth) * k, 0), (int)Math.Round((142 - 31) * k, 0));
            labelBlack.Location = new Point((int)Math.Round(((int)(halfWidth) + 29) * k, 0), (int)Math.Round((149 - 32) * k, 0));
            
            // blueX sits on the last row at y 142 with its label at 149, and nothing is placed
            // beside it in the right column.
            pictureBlueX.Location = new Point((int)Math.Round(11 * k, 0), (int)Math.Round(142 * k, 0));
            labelBlueX.Location = new Point((int)Math.Round(39 * k, 0), (int)Math.Round(149 * k, 0));

            // third column
            picturePurple.Visible = false;
            labelPurple.Visible = false;
            edSendError.Visible = false;



            // Only the first group is used here, so both other groups, their headings,
            // edSendError2 and edSendError3 are hidden.
            labelFlag2.Visible = false;
            pictureGray2.Visible = false;
            labelGray2.Visible = false;
            pictureGreen2.Visible = false;
            labelGreen2.Visible = false;
            pictureRed2.Visible = false;
            labelRed2.Visible = false;
            pictureYellow2.Visible = false;
            labelYellow2.Visible = false;
            pictureBlue2.Visible = false;
            labelBlue2.Visible = false;
            picturePurple2.Visible = false;
            labelPurple2.Visible = false;
            picturePurpleGreen2.Visible = false;
            labelPurpleGreen2.Visible = false;
            pictureBlack2.Visible = false;
            labelBlack2.Visible = false;
            edSendError2.Visible = false;
            labelFlag3.Visible = false;
            pictureGray3.Visible = false;
            labelGray3.Visible = false;
            pictureYellow3.Visible = false;
            labelYellow3.Visible = false;
            pictureRed3.Visible = false;
            labelRed3.Visible = false;
            pictureGreen3.Visible = false;
            labelGreen3.Visible = false;
            pictureBlue3.Visible = false;
            labelBlue3.Visible = false;
            picturePurple3.Visible = false;
            labelPurple3.Visible = false;
            pictureBlack3.Visible = false;
            labelBlack3.Visible = false;
            edSendError3.Visible = false;
        }
        // The popup opens with the layout the matching branch set up, or with the previous click's
        // layout when no branch matched.
        flyoutLegend.ShowPopup();
    }

    /// <summary>
    /// Shows every flag of the legend popup again. Each tab branch of btLegenda_ItemClick starts with it and then
    /// hides the flags it has no use for, so a flag hidden for the previous tab does not stay hidden.
    /// </summary>
    private void ShowLegendFlags()
    {
        // The array is built anew on each call. labelFlag1 and the first group's gray, red and
        // green pictures and labels are not in it, and no branch of btLegenda_ItemClick hides
        // them, so they stay visible for every tab.
        foreach (Control legendItem in new Control[] {
            pictureYellow, labelYellow, pictureBlue, labelBlue, pictureBlueX, labelBlueX, picturePurple, labelPurple,
            pictureBlack, labelBlack, edSendError, labelFlag2, pictureGray2, labelGray2, pictureYellow2,
            labelYellow2, pictureRed2, labelRed2, pictureGreen2, labelGreen2, pictureBlue2, labelBlue2,
            picturePurple2, labelPurple2, picturePurpleGreen2, labelPurpleGreen2, pictureBlack2, labelBlack2,
            edSendError2, labelFlag3, labelGray3, pictureGray3, labelYellow3, pictureYellow3, labelRed3, pictureRed3,
            labelGreen3, pictureGreen3, pictureBlue3, labelBlue3, picturePurple3, labelPurple3, pictureBlack3,
            labelBlack3, edSendError3
        })
            legendItem.Visible = true;
    }
}
}
