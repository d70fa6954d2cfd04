/*
 * Handles several ribbon-form tasks: sizing the columns of whichever tree list the selected tab
 * shows, filling the PEC mail settings popup from the database, saving the chosen interface
 * language, and filling the VAT-register combo box. Column sizing reads
 * tabControlMain.SelectedTabPage twice: first to pick the tree list, then to pick that tab's
 * column layout, so both checks must stay in step when a tab is added. Each column after the first
 * gets a fixed share of the list's usable width. The PEC handler and the language handler both go
 * through the same dmodule data module, one reading the PEC table and the other writing the config
 * table.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Net.Mail;
using DevExpress.XtraTreeList;
using DevExpress.XtraBars;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using Microsoft.Win32;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        /// <summary>
        /// Sets column widths for the tree list on the selected tab as percentages of its visible
        /// width. Column indexes are positional, so each layout depends on the column order defined
        /// for that list.
        /// </summary>
        private void AdjustColumnsFirmaFatt()
        {
            // Stays null for any tab not listed below, and the method then returns without
            // touching any list.
            TreeList oTreeList = null;
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
                oTreeList = treeListFirmaFatt;
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
                oTreeList = treeListInvioFE;
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                oTreeList = treeListFattInvioPA;
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                oTreeList = treeListFattRicevute;
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                oTreeList = treeListNotifiche;
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                oTreeList = treeListOrdNSO;
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                oTreeList = treeListAutoFatture;
            // the summary page has no list
            if (oTreeList == null)
                return;

            // Widths are taken from the client area minus a vertical scroll bar, so the columns
            // still fit when the scroll bar appears. For example, a client width of 1017 with a
            // 17-pixel scroll bar gives 1000, and a 6% share then becomes 60 pixels.
            int iCtlWidth = oTreeList.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth;

            //field sel
            oTreeList.Columns[0].OptionsColumn.FixedWidth = true;
            // The first column is marked fixed and set to 16 pixels before any layout below is
            // applied, so every tab keeps the same narrow first column.
            oTreeList.Columns[0].Width = 16;

            // Notification layout covers columns 1 to 11, and their shares add up to 98% of the
            // usable width.
            if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                //campo ids
                //campo faid
                //campo Dir
                //campo TIPODOC
                oTreeList.Columns[1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.16));
                //campo Status"
                oTreeList.Columns[4].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));
                //campo Tag"
                oTreeList.Columns[5].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));
                //campo Errore"
                oTreeList.Columns[6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.09));
                //campo Anno"
                oTreeList.Columns[7].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06)); ;
                //campo Numero"
                oTreeList.Columns[8].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));
                //campo Revisione"
                oTreeList.Columns[9].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.05));
                //campo Invio"
                oTreeList.Columns[10].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.2));
                //campo Data_Ric"
                oTreeList.Columns[11].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));

                return;
            }

            // Three tabs share one layout. On the two tabs other than the B2G one, columns 1 to 10
            // take shares that add up to exactly 100%.
            if (tabControlMain.SelectedTabPage == xTabInviaFatt
                || tabControlMain.SelectedTabPage == xtraTabFattInviareB2G
                || tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {

                oTreeList.Columns[1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));

                // The index i marks the last column already sized. The B2G tab inserts one extra
                // 6% column at index 4, which moves every later share one column to the right
                // (columns 5 to 11 instead of 4 to 10).
                int i = 3;
                if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                    oTreeList.Columns[++i].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));

                oTreeList.Columns[i + 1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));
                oTreeList.Columns[i + 2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[i + 3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                // This is the widest column of the layout: with a usable width of 1000 it gets 310
                // pixels.
                oTreeList.Columns[i + 4].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.31));
                oTreeList.Columns[i + 5].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.1));
                oTreeList.Columns[i + 6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.15));
                oTreeList.Columns[i + 7].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));

                return;
            }

            // The signing tab sizes columns 1 to 8 and leaves about 14% of the width unassigned.
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                oTreeList.Columns[1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[4].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));
                oTreeList.Columns[5].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[7].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.38));
                oTreeList.Columns[8].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.1));

                return;
            }

            // Received-invoice layout. Column 6 and the last columns depend on whether the
            // configuration is not standalone and has per-user accounting enabled.
            if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {

                oTreeList.Columns[1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));
                oTreeList.Columns[2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));
                oTreeList.Columns[3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[4].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.1));
                oTreeList.Columns[5].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.04));
                // When per-user accounting applies, column 6 gets 29% instead of 27%.
                if (!dmodule.ConfigData.IsStandAlone && dmodule.ConfigData.AbilitaContabilizPerUtente)
                    oTreeList.Columns[6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.29));
                else
                    oTreeList.Columns[6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.27));
                oTreeList.Columns[7].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));
                oTreeList.Columns[8].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[9].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.05));
                oTreeList.Columns[10].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                oTreeList.Columns[11].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                // The same condition decides the tail of the list: columns 12 and 13 are sized
                // only when per-user accounting applies; otherwise only column 12 is sized, at 8%.
                if (!dmodule.ConfigData.IsStandAlone && dmodule.ConfigData.AbilitaContabilizPerUtente)
                {
                    oTreeList.Columns[12].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.05));
                    oTreeList.Columns[13].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));
                }
                else
                {
                    oTreeList.Columns[12].Width = 0;
                    oTreeList.Columns[12].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));
                }

                return;
            }

            // Order layout. Shares are applied to columns 1 to 12 by index, and there is no return
            // because this is the last case.
            if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                oTreeList.Columns[1].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.04));//CAMPO Original Order Number
                oTreeList.Columns[2].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.03));//campo OriginalOrderNumber1
                oTreeList.Columns[3].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));//campo ATTINB desc
                oTreeList.Columns[4].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));//campo Status"
                oTreeList.Columns[5].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.06));//campo Causale
                oTreeList.Columns[6].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));//campo Autoincrement
                oTreeList.Columns[7].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));//campo Data changed
                oTreeList.Columns[8].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.12));//campo status data
                oTreeList.Columns[9].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.18));//campo Used
                oTreeList.Columns[10].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.08));//campo Anno
                oTreeList.Columns[11].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));//campo Numero"
                oTreeList.Columns[12].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.07));//campo Revisione
                oTreeList.Columns[12].Width = Convert.ToInt32(Math.Round(iCtlWidth * 0.04));//campo IncrementID
            }
        }
        #region ConfigPEC

        /// <summary>
        /// Opens the PEC configuration popup, pre-filled with the settings for two mailboxes and
        /// the SDI addresses.
        /// </summary>
        private void barBTconfigPEC_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Every editor is reset first, so with no stored row the popup shows empty fields,
            // IMAP port 993 and SMTP port 465 rather than values left over from an earlier
            // opening.
            edImap1.Text = "";
            edImapPort1.Value = 993;
            edSmtp1.Text = "";
            edSmtpPort1.Value = 465;
            edMailUser1.Text = "";
            edMailPwd1.Text = "";
            cbDelMsgSrv1.Checked = false;
            edImap2.Text = "";
            edImapPort2.Value = 993;
            edSmtp2.Text = "";
            edSmtpPort2.Value = 465;
            edMailUser2.Text = "";
            edMailPwd2.Text = "";
            cbDelMsgSrv2.Checked = false;
            edSDIPec1Invio.Text = "";
            edSDIPecStd.Text = "";

            // Only the row the cursor is on after the select is read, and any further rows are
            // ignored.
            CDataCursor oCursor = dmodule.dbTablePECCfg.Select2(null, null, true, null);
            // An empty result skips loading and leaves the defaults set above.
            if (!oCursor.Eof)
            {
                edImap1.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("IMAPSRV1")).Trim();
                edImapPort1.Value = Convert.ToUInt32(oCursor.GetCurrentItem().GetFieldValue("IMAPPORT1"));

                edSmtp1.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SMTPSRV1")).Trim();
                edSmtpPort1.Value = Convert.ToUInt32(oCursor.GetCurrentItem().GetFieldValue("SMTPPORT1"));

                edMailUser1.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SRVUSER1")).Trim();
                edMailPwd1.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SRVPWD1")).Trim();
                // The box is checked only when the trimmed stored value is exactly "S"; any other
                // value, including a lowercase "s", leaves it unchecked.
                cbDelMsgSrv1.Checked = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("DELMSG1")).Trim().Equals("S") ? true : false;

                edImap2.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("IMAPSRV2")).Trim();
                edImapPort2.Value = Convert.ToUInt32(oCursor.GetCurrentItem().GetFieldValue("IMAPPORT2"));

                edSmtp2.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SMTPSRV2")).Trim();
                edSmtpPort2.Value = Convert.ToUInt32(oCursor.GetCurrentItem().GetFieldValue("SMTPPORT2"));

                edMailUser2.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SRVUSER2")).Trim();
                edMailPwd2.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SRVPWD2")).Trim();
                cbDelMsgSrv2.Checked = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("DELMSG2")).Trim().Equals("S") ? true : false;

                edSDIPec1Invio.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SDI1SEND")).Trim();

                edSDIPecStd.Text = Convert.ToString(oCursor.GetCurrentItem().GetFieldValue("SDISTDN")).Trim();
            }

            // The panel size is set before ShowPopup so the popup opens at 415 by 355.
            panelCfgPEC.Width = 415;
            panelCfgPEC.Height = 355;
            panelCfgPEC.ShowPopup();

        }
        #endregion
        /// <summary>
        /// Stores the selected language in the configuration table and then applies it to the
        /// interface.
        /// </summary>
        private void cbEng_CheckedChanged(object sender, ItemClickEventArgs e)
        {
            // Clearing all field values first means only SDATA is set when the update below runs.
            dmodule.dbTableCfg.ClearAllFieldsValue();

            // Italian is checked first, so it wins if both options are checked. If neither is
            // checked, no SDATA value is set before the update.
            if (cbItalian.Checked)
                dmodule.dbTableCfg.SetFieldValue("SDATA", "Italiano");
            else if (cbEng.Checked)
                dmodule.dbTableCfg.SetFieldValue("SDATA", "English");

            // Writes to the configuration row whose CODICE matches DataModule.CFGLANGUAGE.
            dmodule.dbTableCfg.Update("CODICE = " + DataModule.CFGLANGUAGE, null);

            // Runs only after the new value has been written.
            switch_language();
        }

        #region RegIVA
        /// <summary>
        /// Rebuilds the cbRegIva items from regIVAlist, either keeping only the entries whose TIPO
        /// matches tipo or, when tipo is null, keeping every entry.
        /// </summary>
        private void SetRegIvaFilterList(string tipo)
        {
            // The list is always cleared first, so repeated calls replace the items rather than
            // add to them.
            cbRegIva.Items.Clear();

            // A null regIVAlist leaves the combo box empty.
            if (regIVAlist != null)
            {
                foreach (DBTableObj item in regIVAlist)
                {
                    // Entries are shown as trimmed CODICE, " - ", and trimmed DESCRIZ; for
                    // example, CODICE "V1 " and DESCRIZ "Sales" become "V1 - Sales".
                    if (tipo != null)
                    {
                        // The match is an exact, case-sensitive comparison against the trimmed
                        // TIPO, and tipo itself is not trimmed.
                        if (item.GetFieldValue("TIPO").ToString().Trim().Equals(tipo))
                            cbRegIva.Items.Add(item.GetFieldValue("CODICE").ToString().Trim() + " - " + item.GetFieldValue("DESCRIZ").ToString().Trim());

                    }
                    else
                        cbRegIva.Items.Add(item.GetFieldValue("CODICE").ToString().Trim() + " - " + item.GetFieldValue("DESCRIZ").ToString().Trim());
                }
            }
        }


        #endregion
    }
}
