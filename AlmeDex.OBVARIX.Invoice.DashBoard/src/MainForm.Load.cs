/*
 * Builds the main form's starting state on load. It reads the saved skin and language from the
 * configuration table, or writes defaults when none come back. It then uses MenuId to choose the
 * one tab page shown, and it sets which ribbon buttons are visible or enabled from the per-user
 * rights in ConfigData.Diritti and the internal OBVARIX version. Next it calls the tab-change
 * handler itself with an event built for the chosen page, so that page's setup runs before the
 * form appears. Last, it copies the SMTP, IMAP and recipient settings from configuration into the
 * mail objects, and it closes the form if that step throws.
 */
using CsvHelper;
using CsvHelper.Configuration;
using Ionic.Zlib;
using System;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;
using System.Collections.Generic;
using System.Data;
using System.Security.Cryptography.X509Certificates;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        /// <summary>
        /// MenuId must be set before this runs. Values 0 to 8 each select a tab page and a button
        /// layout, and any other value falls back to xTabFirmaFatt with no button changes.
        /// </summary>
        private void MainForm_Load(object sender, EventArgs e)
        {
          // Turns off UseDefaultLookAndFeel before any SkinName is assigned below, so the skin
          // read from configuration is the one this component uses.
          defaultLookAndFeel1.LookAndFeel.UseDefaultLookAndFeel = false;

          // The tab control stays hidden and layout stays suspended while pages and buttons are
          // being set. Both are restored together near the end, once the page handler has run.
          this.tabControlMain.Visible = false;

          this.SuspendLayout();

          // Carico il colore di default  
          List<DBTableObj> retDBTableCfg = dmodule.dbTableCfg.Select("CODICE = " + DataModule.CFGSKINNAME + " OR CODICE = " + DataModule.CFGLANGUAGE, false, null);
          // Both flags are only ever set together, so the defaults below are written only when the
          // query returns null or no rows. If just one of the two rows exists, the loop applies
          // that row, and the other setting keeps whatever value it already had.
          bool SkinNameNotPresent = false;
          bool LanguageNotPresent = false;

          if (retDBTableCfg == null)
          {
            SkinNameNotPresent = true;
            LanguageNotPresent = true;
          }
          else if(retDBTableCfg.Count == 0)
          {
            SkinNameNotPresent = true;
            LanguageNotPresent = true;
          }

          if (SkinNameNotPresent || LanguageNotPresent)
          {
            // The two default rows are written one after the other through the same table object.
            // Each group of SetFieldValue calls fills the fields that the Insert after it writes,
            // so a group must come directly before its own Insert.
            dmodule.dbTableCfg.SetFieldValue("CODICE", DataModule.CFGSKINNAME);
            dmodule.dbTableCfg.SetFieldValue("SDATA", "Office 2013 Dark Gray");
            dmodule.dbTableCfg.SetFieldValue("NDATA", 0);
            dmodule.dbTableCfg.Insert();

            dmodule.dbTableCfg.SetFieldValue("CODICE", DataModule.CFGLANGUAGE);
            dmodule.dbTableCfg.SetFieldValue("SDATA", "Italiano");
            dmodule.dbTableCfg.SetFieldValue("NDATA", 0);
            dmodule.dbTableCfg.Insert();

            // The form gets the same defaults that were just inserted, so the screen matches the
            // stored rows on this first run.
            cbItalian.Checked = true;

            defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
          }
          else
          {
            // Each row is matched by its numeric CODICE against the two configuration codes. SDATA
            // holds either the skin name or the language label.
            foreach (DBTableObj dtb in retDBTableCfg)
            {
              if (Convert.ToInt32(dtb.GetFieldValue("CODICE", false)) == DataModule.CFGSKINNAME)
              {
                defaultLookAndFeel1.LookAndFeel.SkinName = Convert.ToString(dtb.GetFieldValue("SDATA", false)).Trim();
              }

              if (Convert.ToInt32(dtb.GetFieldValue("CODICE", false)) == DataModule.CFGLANGUAGE)
              {
                // The label match ignores case and surrounding spaces. " English " checks cbEng,
                // and any label other than italiano or english checks neither box.
                if (Convert.ToString(dtb.GetFieldValue("SDATA", false)).ToLower().Trim().Equals("italiano"))
                {
                  cbItalian.Checked = true;
                }
                else if (Convert.ToString(dtb.GetFieldValue("SDATA", false)).ToLower().Trim().Equals("english"))
                {
                  cbEng.Checked = true;
                }
              }
            }
          }

          this.Text = WinCaption;

          this.tabControlMain.Dock = DockStyle.Fill;

          // The starting limit is 100 rows. For MenuId 0 to 8 it is replaced below by
          // NumMaxRecordShow from configuration, so 100 stays only on the fallback path.
          barEditMaxNumRecord.EditValue = 100;

          // The filter 1=1 matches every row, so this loads all VAT registers ordered by CODICE.
          regIVAlist = dmodule.dbTableRegIva.Select("1=1 ORDER BY CODICE ASC", false, null);

          // Every path below assigns e1 before it is passed to the page-change handler.
          DevExpress.XtraTab.TabPageChangedEventArgs e1 = null;

          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Dopo la select su regiva");
          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Voce di menu {0}", MenuId));

          // Menus 0 to 4 show the tab page with the same index. Menus 6 to 8 show the page one
          // index lower, so 7 shows page 6. Menu 5 has no page of its own and reuses page 1 under
          // a new title.
          if (MenuId >= 0 && MenuId < 9)
          {
            int e0;

            // Leaves exactly one page visible. For MenuId 5 this loop hides every page, and page 1
            // is turned back on just after it.
            for (int pageIdx = 0; pageIdx < tabControlMain.TabPages.Count; pageIdx++)
            {
              if (MenuId < 5)
              {
                tabControlMain.TabPages[pageIdx].PageVisible = (pageIdx == MenuId);
              }
              else if (MenuId > 5)
              {
                tabControlMain.TabPages[pageIdx].PageVisible = (pageIdx == MenuId - 1);
              }
              else
              {
                tabControlMain.TabPages[pageIdx].PageVisible = false;
              }
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Settaggio pagine visibile/non visibile eseguito");

            if (MenuId == 5)
            {
              tabControlMain.TabPages[1].PageVisible = true;
              tabControlMain.TabPages[1].Text = "Fatture in attesa notifica/non spedite";
            }

            // e0 is the page given as the previous one in the change event built at the end. It is
            // page 0, or page 1 when MenuId is 0, so that the previous page differs from the
            // selected one.
            e0 = (MenuId >= 1) ? 0 : 1;

            if (MenuId == 5)
            {
              tabControlMain.SelectedTabPage = tabControlMain.TabPages[1];
            }
            else if (MenuId < 5)
            {
              tabControlMain.SelectedTabPage = tabControlMain.TabPages[MenuId];
            }
            else
            {
              tabControlMain.SelectedTabPage = tabControlMain.TabPages[MenuId - 1];
            }

            // Replaces the starting value of 100 with the configured row limit for every in-range
            // menu.
            barEditMaxNumRecord.EditValue = MainDllUtl.dataModule.ConfigData.NumMaxRecordShow;

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Verifica numero monitor disponibili");
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Numero schermi disponibili : {0}", Screen.AllScreens.Length));
            // With more than one monitor, both view buttons get the popupVisualizza drop-down.
            // With a single monitor the drop-down is removed, so the buttons always match the
            // current screen count.
            if (Screen.AllScreens.Length > 1)
            {
              barButtonViewFIle.ButtonStyle = BarButtonStyle.DropDown;
              barButtonViewFIle.DropDownControl = popupVisualizza;
              barButtonViewFIle.DropDownEnabled = true;

              btVisualizzaNotifica.ButtonStyle = BarButtonStyle.DropDown;
              btVisualizzaNotifica.DropDownControl = popupVisualizza;
              btVisualizzaNotifica.DropDownEnabled = true;
            }
            else
            {
              barButtonViewFIle.ButtonStyle = BarButtonStyle.Default;
              barButtonViewFIle.DropDownControl = null;
              barButtonViewFIle.DropDownEnabled = false;

              btVisualizzaNotifica.ButtonStyle = BarButtonStyle.Default;
              btVisualizzaNotifica.DropDownControl = null;
              btVisualizzaNotifica.DropDownEnabled = false;
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Settaggio bottoni standard/dropdown eseguito");

            // Each menu branch hides the buttons its page does not use. A right in Diritti is read
            // by position and counts as granted only when it reads "S" in either case.
            if (MenuId == 0)
            {
              ribbonPageGroupDataRicez.Visible = false;
              ribbonPageGroupKindSelection.Visible = false;
              rgSelectType.EditValue = (int)KindOfView.Invoice;

              btSendEmail.Visibility = BarItemVisibility.Never;
              btContabilizza.Visibility = BarItemVisibility.Never;
              btRiceviEmail.Visibility = BarItemVisibility.Never;
              btElaboraNotifica.Visibility = BarItemVisibility.Never;
              btVisualizzaNotifica.Visibility = BarItemVisibility.Never;
              btCheckAsOK.Visibility = BarItemVisibility.Never;
              btContabChangeStatus.Visibility = BarItemVisibility.Never;

              // Rights 9, 10 and 12 control btRevisioneDoc, btRevisionePNIVA and btRiattiva. A
              // missing right hides the button, and a granted right leaves its visibility as it
              // was.
              if (!(dmodule.ConfigData.Diritti[9].ToString().ToUpper().Equals("S")))
              {
                btRevisioneDoc.Visibility = BarItemVisibility.Never;
              }

              if (!(dmodule.ConfigData.Diritti[10].ToString().ToUpper().Equals("S")))
              {
                btRevisionePNIVA.Visibility = BarItemVisibility.Never;
              }

              if (!(dmodule.ConfigData.Diritti[12].ToString().ToUpper().Equals("S")))
              {
                btRiattiva.Visibility = BarItemVisibility.Never;
              }

              btResetSendStatus.Visibility = BarItemVisibility.Never;
              btExportXML.Visibility = BarItemVisibility.Never;

              cbSPPUser.Visibility = BarItemVisibility.Never;

              barCheckItemAutoFatture.Visibility = BarItemVisibility.Never;
              btAssignFRUser.Visibility = BarItemVisibility.Never;
              btCicloPasssivo.Visibility = BarItemVisibility.Never;

              btNsoToOBVARIX.Visibility = BarItemVisibility.Never;
            }
            else if (MenuId == 1 || MenuId == 2 || MenuId == 5 || MenuId == 8)
            {
              ribbonPageGroupDataRicez.Visible = false;
              ribbonPageGroupKindSelection.Visible = false;
              rgSelectType.EditValue = (int)KindOfView.Invoice;

              btCheckXML.Visibility = BarItemVisibility.Never;
              barButtonFirma.Visibility = BarItemVisibility.Never;
              btContabilizza.Visibility = BarItemVisibility.Never;
              btRiceviEmail.Visibility = BarItemVisibility.Never;
              btElaboraNotifica.Visibility = BarItemVisibility.Never;

              if (MenuId == 2)
              {
                btCheckAsOK.Visibility = BarItemVisibility.Never;
              }

              btContabChangeStatus.Visibility = BarItemVisibility.Never;

              if (!(dmodule.ConfigData.Diritti[9].ToString().ToUpper().Equals("S")) || MenuId == 8)
              {
                btRevisioneDoc.Visibility = BarItemVisibility.Never;
              }

              if (!(dmodule.ConfigData.Diritti[10].ToString().ToUpper().Equals("S")))
              {
                btRevisionePNIVA.Visibility = BarItemVisibility.Never;
              }

              if (!(dmodule.ConfigData.Diritti[12].ToString().ToUpper().Equals("S")))
              {
                btRiattiva.Visibility = BarItemVisibility.Never;
              }

              barSoloPA.Visibility = BarItemVisibility.Never;
              btResetSendStatus.Visibility = BarItemVisibility.Never;

              // For menu 5, btResetSendStatus is the only button turned on. The hides that follow
              // repeat some earlier ones, so those buttons stay hidden here even when a right
              // would have allowed them.
              if (MenuId == 5)
              {
                btResetSendStatus.Visibility = BarItemVisibility.Always;
                btSendEmail.Visibility = BarItemVisibility.Never;
                btContabilizza.Visibility = BarItemVisibility.Never;
                btRiceviEmail.Visibility = BarItemVisibility.Never;
                btRevisioneDoc.Visibility = BarItemVisibility.Never;
                btRiattiva.Visibility = BarItemVisibility.Never;
                btRevisionePNIVA.Visibility = BarItemVisibility.Never;
                btCheckAsOK.Visibility = BarItemVisibility.Never;
                btExportXML.Visibility = BarItemVisibility.Never;
                btShowLogImportFE.Visibility = BarItemVisibility.Never;
                btSaveGrid2.Visibility = BarItemVisibility.Never;
                btVisualizzaNotifica.Visibility = BarItemVisibility.Never;
              }
              else
              {
                // Every menu in this group except 5 can export XML.
                btExportXML.Visibility = BarItemVisibility.Always;
              }

              cbSPPUser.Visibility = BarItemVisibility.Never;

              barCheckItemAutoFatture.Visibility = BarItemVisibility.Never;
              btAssignFRUser.Visibility = BarItemVisibility.Never;
              btCicloPasssivo.Visibility = BarItemVisibility.Never;

              btNsoToOBVARIX.Visibility = BarItemVisibility.Never;
            }
            else if(MenuId == 4)
            {
              // Gestione fatture ricevute
              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Menu fatture ricevute, settaggio bottoni visibili/non visibili"); 

              // This is the only menu branch that shows the kind-selection group, and it sets the
              // view to supplier invoices.
              ribbonPageGroupDataRicez.Visible = false;
              ribbonPageGroupKindSelection.Visible = true;
              rgSelectType.EditValue = (int)KindOfView.SupplierInvoice;


              btCheckXML.Visibility = BarItemVisibility.Never;
              barButtonFirma.Visibility = BarItemVisibility.Never;

              btSendEmail.Visibility = BarItemVisibility.Never;


              btRiattiva.Visibility = BarItemVisibility.Never;
              btRevisioneDoc.Visibility = BarItemVisibility.Never;
              btElaboraNotifica.Visibility = BarItemVisibility.Never;
              btCheckAsOK.Visibility = BarItemVisibility.Never;

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo diritti per attivazione/disattivazione bottoni");
              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo diritto REVPNI");
              // In this branch the rights are trimmed before comparison, so " s " still counts as
              // granted.
              if (!(dmodule.ConfigData.Diritti[10].ToString().Trim().ToUpper().Equals("S")))
              {
                btRevisionePNIVA.Visibility = BarItemVisibility.Never;
              }

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Versione interna OBVARIX {0}", dmodule.ConfigData.InternalOBVARIXVer));
              // The passive-cycle button needs an internal OBVARIX version of at least 1 and right
              // 13. On older versions it is hidden whatever the right says.
              if (dmodule.ConfigData.InternalOBVARIXVer >= 1)
              {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo diritto ACXMLCP");
                if (!(dmodule.ConfigData.Diritti[13].ToString().Trim().ToUpper().Equals("S")))
                {
                  btCicloPasssivo.Visibility = BarItemVisibility.Never;
                }
              }
              else
              {
                btCicloPasssivo.Visibility = BarItemVisibility.Never;
              }

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo diritto ACQXML");
              // Right 11 controls btContabilizza.
              if (!(dmodule.ConfigData.Diritti[11].ToString().Trim().ToUpper().Equals("S")))
              {
                btContabilizza.Visibility = BarItemVisibility.Never;
              }

              barSoloPA.Visibility = BarItemVisibility.Never;
              btResetSendStatus.Visibility = BarItemVisibility.Never;
              btExportXML.Visibility = BarItemVisibility.Always;
              btShowLogImportFE.Visibility = BarItemVisibility.Never;

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo diritto BTCHANGESTATUSFR");
              // The status-change button only changes its enabled state here and is never hidden.
              // It is enabled by right 6, or for every user when
              // AbilitaGestioneDirittoCambiaStatoFR is false.
              btContabChangeStatus.Enabled = (dmodule.ConfigData.Diritti[6].ToString().ToUpper().Equals("S")) ||
                                             (dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR == false);

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Controllo visibilità gestione utenti");
              // User assignment is shown only when all four hold: the install is not stand-alone,
              // AbilitaContabilizPerUtente is on, the user is active, and right 6 is granted.
              btAssignFRUser.Visibility = (dmodule.ConfigData.IsStandAlone == false && dmodule.ConfigData.AbilitaContabilizPerUtente &&
                dmodule.ConfigData.IsUserActive && dmodule.ConfigData.Diritti[6].ToString().ToUpper().Equals("S") ? BarItemVisibility.Always : BarItemVisibility.Never);

              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Reperimento utenti");
              // Uses the same three conditions as above but without right 6, so users without that
              // right still see the user filter.
              if (dmodule.ConfigData.IsStandAlone == false && dmodule.ConfigData.AbilitaContabilizPerUtente && dmodule.ConfigData.IsUserActive)
              {
                cbSPPUser.Visibility = BarItemVisibility.Always;

                // The list is cleared before it is filled, so it holds "Tutti" followed by the
                // trimmed code of each user whose STATO is 'S', with nothing left from an earlier
                // fill.
                repositoryItemSPPUser.Items.Clear();
                repositoryItemSPPUser.Items.Add("Tutti");
                CDataCursor curUser = dmodule.dbTableSPPUtenti.Select2("STATO = \'" + "S" + "\'", null, false, null);
                // Reads the current row and then calls MoveNext until Eof. Each pass must move the
                // cursor forward, or the loop would never reach Eof.
                while (!curUser.Eof)
                {
                  repositoryItemSPPUser.Items.Add(curUser.GetCurrentItem().GetFieldValue("CODICE", false).ToString().Trim());
                  curUser.MoveNext();
                }

                // Users holding right 6 start with all users selected. Other users are locked to
                // their own user code with the combo disabled.
                if (dmodule.ConfigData.Diritti[6].ToString().ToUpper().Equals("S"))
                {
                  cbSPPUser.EditValue = "Tutti";
                }
                else
                {
                  cbSPPUser.EditValue = dmodule.ConfigData.User;
                  cbSPPUser.Enabled = false;
                }
              }
              else
              {
                // Without per-user accounting, the user column of the grid is hidden as well as
                // the filter.
                colUserFR.Visible = false;
                cbSPPUser.Visibility = BarItemVisibility.Never;

              }


              // gestione tasto auto-fatture
              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Versione interna OBVARIX {0}", dmodule.ConfigData.InternalOBVARIXVer));
              // The self-invoice toggle appears only from internal OBVARIX version 3.
              if (dmodule.ConfigData.InternalOBVARIXVer >= 3)
              {
                barCheckItemAutoFatture.Visibility = BarItemVisibility.Always;
              }
              else
              {
                barCheckItemAutoFatture.Visibility = BarItemVisibility.Never;
              }

              // btNsoToOBVARIX can appear only on menu 7, set further down.
              btNsoToOBVARIX.Visibility = BarItemVisibility.Never;
              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fine setting pagina fatture ricevute");

            }
            else if (MenuId == 3)
            {
              // Sezionale non valido

              ribbonPageGroupDataRicez.Visible = false;
              // Menu 3 hides almost every action and relabels the status filter caption for
              // notifications.
              ribbonPageGroupKindSelection.Visible = false;
              rgSelectType.EditValue = (int)KindOfView.Invoice;


              btCheckXML.Visibility = BarItemVisibility.Never;
              barButtonFirma.Visibility = BarItemVisibility.Never;

              btSendEmail.Visibility = BarItemVisibility.Never;

              btRiattiva.Visibility = BarItemVisibility.Never;
              btContabilizza.Visibility = BarItemVisibility.Never;
              btRevisioneDoc.Visibility = BarItemVisibility.Never;
              btRevisionePNIVA.Visibility = BarItemVisibility.Never;
              barButtonViewAttach.Visibility = BarItemVisibility.Never;
              btCheckAsOK.Visibility = BarItemVisibility.Never;
              btContabChangeStatus.Visibility = BarItemVisibility.Never;
              lStatus.Caption = "Stato notifiche";

              barSoloPA.Visibility = BarItemVisibility.Never;
              btResetSendStatus.Visibility = BarItemVisibility.Never;

              btShowLogImportFE.Visibility = BarItemVisibility.Never;

              cbSPPUser.Visibility = BarItemVisibility.Never;

              barCheckItemAutoFatture.Visibility = BarItemVisibility.Never;
              btAssignFRUser.Visibility = BarItemVisibility.Never;
              btCicloPasssivo.Visibility = BarItemVisibility.Never;

              btNsoToOBVARIX.Visibility = BarItemVisibility.Never;

            }

            // Menu 7 gets its own block because none of the branches above match it. Menu 6
            // matches neither, so its buttons keep the states they had before Load.
            if (MenuId == 7)
            {
              rgSelectType.EditValue = (int)KindOfView.SupplierInvoice;
              barStaticItem2.Visibility = BarItemVisibility.Never;
              // The VAT register editor and barStaticItem2 are hidden for this menu, along with
              // ribbonPageGroup11.
              barEditRegIva.Visibility = BarItemVisibility.Never;

              ribbonPageGroup11.Visible = false;
              ribbonPageGroupDataRicez.Visible = false;

              btCheckXML.Visibility = BarItemVisibility.Never;
              barButtonFirma.Visibility = BarItemVisibility.Never;
              btContabilizza.Visibility = BarItemVisibility.Never;
              btElaboraNotifica.Visibility = BarItemVisibility.Never;
              btCheckAsOK.Visibility = BarItemVisibility.Never;
              // Right 8 alone decides whether status change is enabled here, unlike menu 4, which
              // uses right 6.
              btContabChangeStatus.Enabled = (dmodule.ConfigData.Diritti[8].ToString().ToUpper().Equals("S")) ? true : false;

              // btRevisioneDoc stays as it was unless the install is stand-alone.
              if (dmodule.ConfigData.IsStandAlone)
              {
                btRevisioneDoc.Visibility = BarItemVisibility.Never;
              }
              btRevisionePNIVA.Visibility = BarItemVisibility.Never;
              btRiattiva.Visibility = BarItemVisibility.Never;

              barSoloPA.Visibility = BarItemVisibility.Never;
              btResetSendStatus.Visibility = BarItemVisibility.Never;

              btSendEmail.Visibility = BarItemVisibility.Never;

              btShowLogImportFE.Visibility = BarItemVisibility.Never;

              cbSPPUser.Visibility = BarItemVisibility.Never;

              barCheckItemAutoFatture.Visibility = BarItemVisibility.Never;
              btAssignFRUser.Visibility = BarItemVisibility.Never;

              btInvoiceDatails.Visibility = BarItemVisibility.Never;
              btCicloPasssivo.Visibility = BarItemVisibility.Never;

              // Shown only when the install is not stand-alone, the internal version is at least
              // 2, and right 14 is granted. Any other combination hides it.
              btNsoToOBVARIX.Visibility = (!dmodule.ConfigData.IsStandAlone && dmodule.ConfigData.InternalOBVARIXVer >= 2)
                ? (dmodule.ConfigData.Diritti[14].ToString().ToUpper().Equals("S") ? BarItemVisibility.Always : BarItemVisibility.Never)
                : BarItemVisibility.Never;
            }

            if (MenuId == 5)
            {
              // The event goes from page e0 to the page selected above. For MenuId 5 that is page
              // 0 to page 1; MenuId 0 gives page 1 to page 0; MenuId 8 gives page 0 to page 7.
              e1 = new DevExpress.XtraTab.TabPageChangedEventArgs(tabControlMain.TabPages[e0], tabControlMain.TabPages[1]);
            }
            else if (MenuId <= 5)
            {
              e1 = new DevExpress.XtraTab.TabPageChangedEventArgs(tabControlMain.TabPages[e0], tabControlMain.TabPages[MenuId]);
            }
            else
            {
              e1 = new DevExpress.XtraTab.TabPageChangedEventArgs(tabControlMain.TabPages[e0], tabControlMain.TabPages[MenuId - 1]);
            }
          }
          else
          {
            // For a MenuId outside 0 to 8, only the selected page and the event are set. Page
            // visibility and buttons keep their prior states, and the row limit stays at 100.
            this.tabControlMain.SelectedTabPage = this.xTabFirmaFatt;
            e1 = new DevExpress.XtraTab.TabPageChangedEventArgs(xTabInviaFatt, xTabFirmaFatt);
          }

          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Prima di page_selected_change");
          // The handler is called directly with the prepared event, so its page setup runs once
          // while layout is still suspended and the tab control is hidden.
          tabControlMain_SelectedPageChanged(tabControlMain, e1);
          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Dopo page_selected_change");

          // This comes after the handler, so a status chosen from the summary is the value
          // cbStatus ends with, even if the handler also set it.
          if (IsStatusSetBySummary)
          {
            cbStatus.EditValue = StatusValueBySummary;
          }

          // Matches the SuspendLayout and the hiding at the start of the method.
          this.tabControlMain.Visible = true;
          this.ResumeLayout();

          // Processes pending window messages so the form can paint before the mail settings are
          // read.
          System.Windows.Forms.Application.DoEvents();
          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Dopo DoEvents");

          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Impostazioni dati smtp/imap da configurazione");
          try
          {
            // SMTP and IMAP both log in with the single account in SrvUser1 and SrvPwd1.
            smtpServer.SmtpServer = dmodule.ConfigData.SmtpSrv1;
            smtpServer.SmtpPort = dmodule.ConfigData.SmtpPort1;
            smtpServer.SmtpUsr = dmodule.ConfigData.SrvUser1;
            smtpServer.SmtpUsrPasswd = dmodule.ConfigData.SrvPwd1;

            imapServer.ImapServer = dmodule.ConfigData.ImapSrv1;
            imapServer.ImapPort = dmodule.ConfigData.ImapPort1;
            imapServer.ImapUsr = dmodule.ConfigData.SrvUser1;
            imapServer.ImapUsrPasswd = dmodule.ConfigData.SrvPwd1;
            // This is an exact, case-sensitive match. Only "S" turns on deleting messages from the
            // server; "s" leaves it off.
            imapServer.DeleteMsgFromServer = dmodule.ConfigData.DelMsg1.Equals("S");

            MailFrom = dmodule.ConfigData.MailFrom1;
            // SdiStdn is the recipient when it is set. A null or empty value falls back to
            // Sdi1Send.
            SendMailTo = dmodule.ConfigData.SdiStdn;
            if (String.IsNullOrEmpty(SendMailTo))
            {
              SendMailTo = dmodule.ConfigData.Sdi1Send;
            }

            // Salvataggio mail inviate in cache
            // NOTA : le impostazioni di salvataggio della history 
            // sono applicate al primo server, configurato nella tabella PARLG
            smtpServer.HistoryActive = dmodule.ConfigData.SaveMailCopy;
            smtpServer.HistorySavePath = dmodule.ConfigData.SaveMailPath;
            // SaveMailAs is cast straight to the history type, so its stored number must be one of
            // that enum's values.
            smtpServer.HistType = (SolraLix.HistoryType)(dmodule.ConfigData.SaveMailAs);
          }
          catch (Exception exc)
          {
            // Any failure in this block shows DBConnectionErrorMsg followed by the exception text,
            // then closes the form.
            WinControl.DPErrorMessage(DBConnectionErrorMsg + exc.Message, WinCaption);
            this.Close();
            System.Windows.Forms.Application.DoEvents();
          }

          // This is still logged when the catch has closed the form, because the catch does not
          // return.
          DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fine Load");
        }
    }
}
