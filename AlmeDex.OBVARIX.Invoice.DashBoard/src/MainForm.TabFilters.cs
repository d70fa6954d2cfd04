/*
 * Sets up the dashboard's filter bar and two tree-list displays on the main form. Switching tabs
 * rebuilds the status combo for that tab, restores the last saved status unless saving is off, and
 * picks the VAT-register list from MenuId. The search button, the clear button and the settings
 * flyout write into the same filter editors and the shared SearchReturnValue row. The draw
 * handlers turn status codes into icons or a row colour, and put a select-all checkbox on the
 * first column header.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Security.Cryptography.X509Certificates;

using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.Utils;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.ViewInfo;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.Menu;
using DevExpress.XtraTreeList.Nodes.Operations;
using DevExpress.XtraTab;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraPrinting;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraLayout;
using DevExpress.LookAndFeel;
using DevExpress.XtraSpreadsheet.Services;
using DevExpress.Utils.Menu;
using DevExpress.XtraPdfViewer;

using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.Spreadsheet;
using static AlmeDex.OBVARIX.Invoice.DashBoard.CheckBoxDrawing;
 


namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        #region SelectedPageChanged
        private void tabControlMain_SelectedPageChanged(object sender, TabPageChangedEventArgs e)
        {
            // Runs on every tab change: the item list is emptied first so that items from the
            // previous tab never carry over.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG,"Impostazioni valore filtro 'stato fattura'");
            repCbStatus.Items.Clear();
           
            // With no page selected the list stays empty and the VAT-register list is not rebuilt
            // either.
            if (e.Page != null)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "e.Page = " + e.Page.Name);
                // Only the order tab uses the literal "Tutti" as its first item; the other tabs
                // use the localized resource text, and btClearFilter resets to the matching value
                // for each tab.
                if (e.Page.Name.Equals("xtraTabOrdNSO"))
                { 
                    repCbStatus.Items.Add("Tutti");
                }
                else
                {
                    // The resource text holds the two characters backslash-r-backslash-n, and they
                    // are replaced with a real CRLF. A saved value or a reset value must produce
                    // the same string to match this item.
                    repCbStatus.Items.Add(Properties.Resources.ResourceManager.GetString("AllInvoice", cul).Replace("\\r\\n", "\r\n"));
                }

                if (e.Page.Name.Equals("xTabFirmaFatt"))
                {
                    repCbStatus.Items.Add(Properties.Resources.ResourceManager.GetString("CheckedInvoice", cul).Replace("\\r\\n", "\r\n"));
                    repCbStatus.Items.Add(Properties.Resources.ResourceManager.GetString("SignedInvoice", cul).Replace("\\r\\n", "\r\n"));
                    repCbStatus.Items.Add("Solo da esportare");
                    repCbStatus.Items.Add("Solo esportate");
                    repCbStatus.Items.Add("Solo da firmare");

                    // The saved value is used only when it is non-empty and the user has not
                    // turned off saving of the last filter. Otherwise the status falls back to the
                    // tab's default, here the "all" item.
                    if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.Signdashboard)) ||
                        (dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                    {
                        cbStatus.EditValue = Properties.Resources.ResourceManager.GetString("AllInvoice", cul).Replace("\\r\\n", "\r\n"); ;
                    }
                    else
                    {
                        cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.Signdashboard.Trim();
                    }
                }
                else if (e.Page.Name.Equals("xTabInviaFatt") ||
                         e.Page.Name.Equals("xtraTabFattInviareB2G") ||
                         e.Page.Name.Equals("xtraTabAutoFatture"))
                { 
                    // In menu 5 the combo is disabled and keeps only the "all" item. The
                    // saved-value lookup below still runs and can set EditValue.
                    if (MenuId == 5)
                    {
                        cbStatus.Enabled = false;
                    }
                    else
                    {
                        repCbStatus.Items.Add(Properties.Resources.ResourceManager.GetString("SignedInvoice", cul).Replace("\\r\\n", "\r\n"));
                        repCbStatus.Items.Add("Solo inviate");
                        repCbStatus.Items.Add("Solo da inviare");
                        repCbStatus.Items.Add("Solo emesse");
                        repCbStatus.Items.Add("Solo scartate");
                        repCbStatus.Items.Add("Impossibilità recapito");
                        repCbStatus.Items.Add("In attesa di notifica");
                        repCbStatus.Items.Add("Solo errore invio");
                        // The four PA outcome statuses are added only on the B2G tab, after the
                        // shared send statuses and before the export statuses.
                        if (e.Page.Name.Equals("xtraTabFattInviareB2G"))
                        {
                            repCbStatus.Items.Add("Solo accettate PA");
                            repCbStatus.Items.Add("Solo rifiutate PA");
                            repCbStatus.Items.Add("Solo mancata consegna PA");
                            repCbStatus.Items.Add("Solo decorrenza termini PA");
                        }
                        repCbStatus.Items.Add("Solo da esportare");
                        repCbStatus.Items.Add("Solo esportate");
                    }
                    // Leggere il valore puntompsto dalle localsettings.
                    if (e.Page.Name.Equals("xTabInviaFatt"))
                    {
                        // Each of these three tabs keeps its own saved value, so their filters are
                        // restored separately even though they share one item list.
                        if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Bdashboard) ||
                             dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                        {
                            cbStatus.EditValue = Properties.Resources.ResourceManager.GetString("AllInvoice",cul).Replace("\\r\\n", "\r\n");
                        }
                        else
                        {
                            cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Bdashboard.Trim();
                        }
                    }
                    else if (e.Page.Name.Equals("xtraTabAutoFatture"))
                    {
                        if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.FEAutoInvoice) ||
                             dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                        {
                            cbStatus.EditValue = Properties.Resources.ResourceManager.GetString("AllInvoice", cul).Replace("\\r\\n", "\r\n");
                        }
                        else
                        {
                            cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.FEAutoInvoice.Trim();
                        }
                    }
                    else if (e.Page.Name.Equals("xtraTabFattInviareB2G"))
                    { 
                        if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Gdashboard) ||
                             dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                        {
                            cbStatus.EditValue = Properties.Resources.ResourceManager.GetString("AllInvoice", cul).Replace("\\r\\n", "\r\n");
                        }
                        else
                        {
                            cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Gdashboard.Trim();
                        }
                    }
                }
                else if (e.Page.Name.Equals("xtraTabNotifiche"))
                {
                    repCbStatus.Items.Add("Da elaborare");
                    repCbStatus.Items.Add("Elaborate");

                    // Leggere il valore puntompsto dalle localsettings.
                    if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard) ||
                         dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                    {
                        // The notifications tab defaults to the unprocessed items rather than to
                        // an "all" item, since its list has no such entry beyond the first.
                        cbStatus.EditValue = "Da elaborare";
                    }
                    else
                    {
                        cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard.Trim();
                    }
                }
                else if (e.Page.Name.Equals("xtraTabFattRicevute"))
                {
                    repCbStatus.Items.Add("Non contabilizzate");
                    repCbStatus.Items.Add("Contabilizzate");
                    repCbStatus.Items.Add("Da contabilizzare");
                    repCbStatus.Items.Add("Da non contabilizzare");
                    repCbStatus.Items.Add("Non contab. (incluso da non contab.)");
                    // "In attesa di gestione" appears only when the ConfermaDaContabilizzare
                    // option is on, so the default chosen below can only pick that item when it is
                    // in the list.
                    if (dmodule.ConfigData.ConfermaDaContabilizzare)
                        repCbStatus.Items.Add("In attesa di gestione");
                    repCbStatus.Items.Add("Solo da esportare");
                    repCbStatus.Items.Add("Solo esportate");
                    // Leggere il valore puntompsto dalle localsettings.
                    if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.FRdashboard)) ||
                        (dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                    {
                        // With no saved value, the default is "In attesa di gestione" only when
                        // three config flags are set and the seventh character of Diritti is "S"
                        // (checked case-insensitively). In every other case it is "Non
                        // contabilizzate".
                        if (dmodule.ConfigData.ConfermaDaContabilizzare &&
                            dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR &&
                            dmodule.ConfigData.AbilitaContabilizPerUtente &&
                            (dmodule.ConfigData.Diritti[6].ToString().ToUpper().Equals("S")))
                        {
                            cbStatus.EditValue = "In attesa di gestione";
                        }
                        else
                        { 
                            cbStatus.EditValue = "Non contabilizzate";
                        }
                    }
                    else
                    {
                        cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.FRdashboard.Trim();
                    }
                }
                else if (e.Page.Name.Equals("xtraTabOrdNSO"))
                {
                    repCbStatus.Items.Add("In essere");
                    repCbStatus.Items.Add("Da verif. dest.");
                    repCbStatus.Items.Add("Modificati");
                    repCbStatus.Items.Add("Annullati");
                    repCbStatus.Items.Add("Registrati in OBVARIX");

                    // Leggere il valore puntato dalle localsettings.
                    if ((string.IsNullOrEmpty(dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorder)) ||
                        (dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                    {
                        cbStatus.EditValue = "In essere";
                    }
                    else
                    {
                        cbStatus.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorder.Trim();
                    }

                    // A negative NSOorderby means no saved selection type, and the radio group
                    // then falls back to index 0.
                    if ((dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorderby < 0) ||
                        (dmodule.ConfigData.LocalConfigData.NoSaveLastFilter))
                    {
                        rgSelectType.EditValue = 0;
                    }
                    else
                    {
                        rgSelectType.EditValue = dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorderby;
                    }
                }

                // The VAT-register list is rebuilt after the status combo on every tab change:
                // menu 3 passes null, menu 4 passes "A", and every other menu passes "V".
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Prima di selezione registri IVA (V/A)");

                if (MenuId == 3)
                {
                    SetRegIvaFilterList(null);
                }
                else if(MenuId == 4)
                {
                    SetRegIvaFilterList("A");
                }
                else
                {
                    SetRegIvaFilterList("V");
                }
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Termine settaggio filtri");
        }
        #endregion

        #region ButtonClick
        /// <summary>
        /// Builds a lookup dialog over a table chosen by mode, tab and MenuId, then copies the
        /// chosen record's name into edRagSoc and keeps the whole record in SearchReturnValue for
        /// the filter.
        /// </summary>
        private void repositoryItemButtonEdit1_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            SearchInTableForm frmSearch = null;
            // FurtherSearchField is set on the shared table object before each dialog opens, so
            // each branch sets it again. For example, menu 8 limits the customer/supplier table to
            // TIPO = 'F', and the last branch resets it to 'C'.
            if (!dmodule.ConfigData.IsStandAlone)
            {
                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableSearchTestaNso);
                }
                else if (MenuId == 8)
                {
                    dmodule.dbTableCliFo.FurtherSearchField = "TIPO = 'F'";
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableCliFo);
                }
                else if (MenuId == 4)
                {
                    dmodule.dbTableSearchTestaXML.FurtherSearchField = "TIPOREG = 'A'";
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableSearchTestaXML);
                }
                else
                {
                    dmodule.dbTableCliFo.FurtherSearchField = "TIPO = 'C'";
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableCliFo);
                }
            }
            else
            {
                // In stand-alone mode the customer/supplier table is not used: invoice searches go
                // to the XML header table, limited to register 'A' in menu 4 and 'V' otherwise.
                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableSearchTestaNso);
                }
                else
                {
                    dmodule.dbTableSearchTestaXML.FurtherSearchField = (MenuId == 4) ? "TIPOREG = 'A'" : "TIPOREG = 'V'";
                    frmSearch = new SearchInTableForm(defaultLookAndFeel1.LookAndFeel.SkinName, dmodule.dbTableSearchTestaXML);
                }
            }

            // Every branch above assigns frmSearch, so the dialog always exists here. On Cancel
            // the editor and SearchReturnValue are left as they were.
            if (frmSearch.ShowDialog() == DialogResult.OK)
            {
                SearchReturnValue = frmSearch.ReturnObject;
                if (!dmodule.ConfigData.IsStandAlone)
                {
                    // Outside stand-alone mode the fields are cast and trimmed with no null check,
                    // so the fields read here must be present in the returned record.
                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        edRagSoc.EditValue = ((string)(SearchReturnValue["ENDPDESCR"])).Trim();
                    }
                    else
                    {
                        // A non-blank company name wins. Otherwise the name is built as surname,
                        // space, first name, for example "Rossi" and "Anna" give "Rossi Anna".
                        edRagSoc.EditValue = (!string.IsNullOrEmpty(((string)(SearchReturnValue["RAGIONESOC"])).Trim()) ? 
                                              ((string)(SearchReturnValue["RAGIONESOC"])).Trim() :
                                              ((((string)(SearchReturnValue["COGNOME"])).Trim()) + " " + 
                                              ((string)(SearchReturnValue["NOME"])).Trim()));
                    }
                }
                else
                {
                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        // The stand-alone path checks each field for null before trimming and
                        // writes an empty string when the order description is missing or blank.
                        if ((SearchReturnValue["ENDPDESCR"] != null) && !string.IsNullOrEmpty(((string)(SearchReturnValue["ENDPDESCR"])).Trim()))
                        {
                            edRagSoc.EditValue = ((string)(SearchReturnValue["ENDPDESCR"])).Trim();
                        }
                        else
                        {
                            edRagSoc.EditValue = "";
                        }
                    }
                    else
                    {
                        if ((SearchReturnValue["RAGIONESOC"] != null) && !string.IsNullOrEmpty(((string)(SearchReturnValue["RAGIONESOC"])).Trim()))
                        {
                            edRagSoc.EditValue = ((string)(SearchReturnValue["RAGIONESOC"])).Trim();
                        }

                        // In stand-alone mode the name falls back to surname and first name when
                        // the selected record has no company name.
                        if ((SearchReturnValue["RAGIONESOC"] == null) || string.IsNullOrEmpty(((string)(SearchReturnValue["RAGIONESOC"])).Trim()))
                        {
                            edRagSoc.EditValue = (((string)(SearchReturnValue["COGNOME"])).Trim() + " " +
                                                  ((string)(SearchReturnValue["NOME"])).Trim());
                        }
                    }
                }
            }
            // The dialog is disposed whatever the result, after its ReturnObject has been copied
            // into SearchReturnValue.
            frmSearch.Dispose();
            frmSearch = null;
        }

        /// <summary>
        /// Puts every filter editor back to its default and then re-runs the filter at once, so the
        /// grid reflects the cleared state without a second click.
        /// </summary>
        private void btClearFilter_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            edDaData.EditValue = null;
            edAData.EditValue = null;
            edDaDataRicez.EditValue = null;
            edADataRicez.EditValue = null;
            edDaNumero.EditValue = null;
            edANumero.EditValue = null;
            // The default status depends on the tab and matches the first choice that
            // tabControlMain_SelectedPageChanged makes when nothing is saved. The
            // received-invoices tab here always gets "Non contabilizzate", with no rights check.
            if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                cbStatus.EditValue = "Da elaborare";
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                cbStatus.EditValue = "Non contabilizzate";
            }
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                cbStatus.EditValue = "Tutti";
            }
            else
            { 
                cbStatus.EditValue = Properties.Resources.ResourceManager.GetString("AllInvoice", cul).Replace("\\r\\n", "\r\n");
            }
            edRagSoc.EditValue = null;
            // SearchReturnValue is cleared and released so that a later filter does not reuse the
            // record picked by the last search.
            if (SearchReturnValue != null)
            {
                SearchReturnValue.Clear();
                SearchReturnValue = null;
            }
            barEditMaxNumRecord.EditValue=100;
            barEditRegIva.EditValue = null;
            barSoloPA.EditValue = false;

            // Menus 4 and 7 reset the selection type to index 1, and every other menu resets it to
            // 0.
            if ((MenuId == 4) ||
                (MenuId == 7))
                rgSelectType.EditValue = 1;
            else
                rgSelectType.EditValue = 0;    
            
            // The apply handler is called directly with btApplyFilter as the sender and this
            // click's event args.
            btApplyFilter_ItemClick(btApplyFilter, e);
        }
        #endregion

        #region CustomDraw
        /// <summary>
        /// Draws the status columns as icons. Column 1 qualifies in every menu, column 2 qualifies
        /// except in menus 3 and 7, and column 3 qualifies only in menu 2. Other cells keep default
        /// drawing.
        /// </summary>
        private void treeListFirmaFatt_CustomDrawNodeCell(object sender, CustomDrawNodeCellEventArgs e)
        {
            if ((e.Column.AbsoluteIndex == 1)
            ||  ((e.Column.AbsoluteIndex == 2)
            &&   (MenuId != 3) && (MenuId != 7))
            ||  ((e.Column.AbsoluteIndex == 3)
            &&    (MenuId == 2))
            ||  ((e.Column.AbsoluteIndex == 1)
            &&    (MenuId == 7)))
            {
                if (e.CellValue == null)
                    return;
                // A value whose first character code is below 65 ('A') is parsed whole as a
                // number. A letter maps to 10 plus its offset from 'A', so "A" gives 10 and "C"
                // gives 12.
                int StatusNumber = (Convert.ToInt32(e.CellValue.ToString()[0]) < 65) ? Convert.ToInt32(e.CellValue.ToString()) : 
                                                                                       (10 + (Convert.ToInt32(e.CellValue.ToString()[0]) - 65));

                // Status 8 in columns 2 or 3 for menus 1, 2, 5 and 8 gets its text blanked, and
                // TreeList_NodeCellStyle colours that row instead. Status 8 in any other cell
                // falls through to default drawing.
                if (StatusNumber == 8)
                {
                    if (((e.Column.AbsoluteIndex == 2) || (e.Column.AbsoluteIndex == 3))
                    && ((MenuId == 1) ||
                        (MenuId == 2) ||
                        (MenuId == 5) ||
                        (MenuId == 8)))
                    {
                        e.CellText = null;
                    }
                }
                else
                {
                    Color color = e.Appearance.BackColor;
                    Rectangle r = e.Bounds;
                    // The icon rectangle is square: 3 pixels shorter than the cell, 1 pixel down,
                    // and centred horizontally on the image list's width. For example, a
                    // 20-pixel-high cell gives a 17-by-17 box.
                    r.Height -= 3;
                    r.X = r.X + (r.Width - imageList1.ImageSize.Width) / 2;
                    r.Y = r.Y + 1;
                    r.Width = r.Height;
                    Rectangle bounds = e.EditViewInfo.Bounds;
                    Rectangle b = e.EditViewInfo.Bounds;
                    // The editor's view info is recalculated once with a narrower width and then
                    // again with its original bounds, so it ends up laid out for the full cell
                    // with the cell's back colour.
                    bounds.Width = bounds.Width - e.Bounds.Height;
                    e.EditViewInfo.Bounds = bounds;
                    e.EditViewInfo.CalcViewInfo(e.Graphics);
                    e.EditViewInfo.Bounds = b;
                    e.EditViewInfo.CalcViewInfo(e.Graphics);
                    e.EditViewInfo.Appearance.BackColor = color;
                    if (e.CellValue != null)
                    {
                        SolidBrush sb = new SolidBrush(color);
                        // The cell is painted with its back colour first, so the icon is drawn
                        // over a clean background. Handled then stops the default text from being
                        // drawn on top.
                        e.Graphics.FillRectangle(sb, e.Bounds);
                        // Letter statuses shift down by 2 to reach their image index, so "A" (10)
                        // uses image 8 and "B" (11) uses image 9. The numeric status 8 never
                        // reaches this point.
                        if (StatusNumber >= 10)
                            StatusNumber = StatusNumber - 2;
                        e.Graphics.DrawImage(imageList1.Images[StatusNumber], r);
                        e.Handled = true;
                    }
                }
            }
        }

        private void TreeList_NodeCellStyle(object sender, GetCustomNodeCellStyleEventArgs e)
        {
            // Only menus 1, 2, 5 and 8 colour rows, and they are the same menus whose status-8
            // text the custom draw handler blanks. A null column 2 leaves the style unchanged.
            if ((MenuId == 1) ||
                (MenuId == 2) ||
                (MenuId == 5) ||
                (MenuId == 8))
            {
                if (e.Node[2] == null)
                    return;

                // Column 2 is parsed as a number only when its first character is below 'A',
                // as in the custom draw handler. A letter status never equals 8.
                if ((Convert.ToInt32(e.Node[2].ToString()[0]) < 65) && (Convert.ToInt32(e.Node[2].ToString()) == 8))
                {
                    e.Appearance.BackColor = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.LineBgMailNotSent;
                }
            }
        }
        #endregion

        #region Setting
        private void btSettings_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The flyout is moved to the top-left corner before every show, so it always opens in
            // the same place.
            flyoutSettings.Top = 0;
            flyoutSettings.Left = 0;
            flyoutSettings.ShowPopup();
        }

        /// <summary>
        /// SAVE copies the three controls into the local config and persists it. CANCEL only closes
        /// the panel, and any other tag does nothing.
        /// </summary>
        private void flyoutSettings_ButtonClick(object sender, FlyoutPanelButtonClickEventArgs e)
        {
            switch (Convert.ToString(e.Button.Tag))
            {
                case "SAVE":
                    dmodule.ConfigData.LocalConfigData.UserXls = cbStyleSheetKind.SelectedIndex;
                    dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer = cbUseWinPdfReader.Checked;
                    dmodule.ConfigData.LocalConfigData.NoSaveLastFilter = cbNoSaveLastFilter.Checked;
                    // The runtime XSL settings change only when Save returns true. On failure an
                    // error message appears and the panel still closes.
                    if (dmodule.ConfigData.LocalConfigData.Save())
                    {
                        // Index 1 sets AskTypeXsl to 0. From index 2 up, the index minus 2 becomes
                        // DefaultXsl and AskTypeXsl becomes 1, so index 3 gives DefaultXsl 1.
                        // Index 0 leaves both values as they were.
                        if (dmodule.ConfigData.LocalConfigData.UserXls == 1)
                        {
                            dmodule.ConfigData.AskTypeXsl = 0;
                        }
                        else if (dmodule.ConfigData.LocalConfigData.UserXls >= 2)
                        {
                            dmodule.ConfigData.DefaultXsl = dmodule.ConfigData.LocalConfigData.UserXls - 2;
                            dmodule.ConfigData.AskTypeXsl = 1;
                        }
                    }
                    else
                    {
                        WinControl.DPErrorMessage("Errore salvataggio configurazione.", "Fattura Elettronica Pro");
                    }
                    flyoutSettings.HidePopup(true);
                    break;

                case "CANCEL":
                    flyoutSettings.HidePopup(true);
                    break;
            }
        }
        #endregion

        #region CustomDrawColumnHeader
        /// <summary>
        /// Draws the first visible column's header itself, so that it can put a select-all checkbox
        /// in it.
        /// </summary>
        private void treeListFirmaFatt_CustomDrawColumnHeader(object sender, CustomDrawColumnHeaderEventArgs e)
        {
            if (e.Column != null)
            {
               if (e.Column.VisibleIndex == 0)
                {
                    // The 12-by-12 box sits vertically centred, with its right edge on the
                    // header's horizontal midpoint because its left edge is half the width minus
                    // 12.
                    Rectangle r = new Rectangle(e.Bounds.Left + e.Bounds.Width / 2 - 12, e.Bounds.Top + e.Bounds.Height / 2 - 6, 12, 12);
                    
                    ColumnInfo info = (ColumnInfo)e.ObjectArgs;
                    // A caption starting within 30 pixels of the left edge is moved 15 pixels
                    // right before the header is painted.
                    if(info.CaptionRect.Left < 30)
                        info.CaptionRect = new Rectangle(new Point(info.CaptionRect.Left + 15, info.CaptionRect.Top), info.CaptionRect.Size);

                    // The header is painted first and the checkbox second, so the checkbox is
                    // drawn on top. Handled then stops the default painting.
                    e.Painter.DrawObject(info);
                    DrawCheckBox(e.Graphics, checkEditSelectAll, r, IsAllSelected(sender as TreeList));
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Reports whether every node is checked by comparing the checked-node count with
        /// AllNodesCount. An empty tree counts as not all selected, so the header box stays clear.
        /// </summary>
        bool IsAllSelected(TreeList tree)
        {
            if (tree.AllNodesCount == 0)
                return false;
            return tree.GetAllCheckedNodes().Count == tree.AllNodesCount;
        }
        #endregion
    }
}
