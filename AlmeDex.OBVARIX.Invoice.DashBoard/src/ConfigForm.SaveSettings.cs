/*
 * Handles the OK button of the configuration form. It first validates the fields of the selected
 * transmission channel (PEC mail, Var Hub or generic hub), then writes the settings to the
 * database inside one transaction, and after a commit copies them into dmodule.ConfigData. A
 * failed check shows a message and returns before any transaction is opened. The PEC configuration
 * row is written only for the PEC channel, while the general configuration table is always
 * written: each keyed record is inserted when missing and updated otherwise. Both tables share the
 * transaction opened on the PEC table's connection, so a failure anywhere rolls back everything
 * and leaves the form open, and success shows a confirmation and closes the form.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;

using DevExpress.Office.Utils;
using DevExpress.Pdf.Native;
using DevExpress.XtraEditors;
using DevExpress.XtraPrinting;

using Ionic.Zip;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class ConfigForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// rgChannelType.SelectedIndex selects the channel: 0 for PEC, 1 for Var Hub and 2 for
        /// generic hub, matching the flags stored later for CFGENABLEVARHUB (index 1) and
        /// CFGUSEGENERICHUB (index 2). Every validation branch returns early with an error message,
        /// so the database is touched only after all checks for the chosen channel have passed.
        /// </summary>
        private void btOK_Click(object sender, EventArgs e)
        {
            // Error collects the outcome of every database step. It decides between commit and
            // rollback and whether the form closes.
            Boolean Error = false;
            // strErr is reused: the hub branches put the name of the invalid path in it, and the
            // PEC save gets the output of ValidateDataTable in it.
            String strErr = "";
            CDataCursor myCursor = null;
            // Starts as the stored standard SdI address and changes below only when the user
            // confirms a changed address or when nothing was stored before. An unconfirmed edit is
            // therefore not saved, while the rest of the settings are.
            String newSdiStandard = OldSdiStandardSend;
            // Stays null until all validation has passed, so any return before the transaction is
            // opened leaves nothing to roll back.
            System.Data.IDbTransaction dbTrans = null;
            
            // PEC checks run in this order: email save folder, sender change, SdI address change,
            // SdI domain, then conservation folders. The first failure returns.
            if (rgChannelType.SelectedIndex == 0)//da controllo bottone se attivo channelType PEC
            {                
                // Only index 0 of rgSaveAs requires a valid folder for saved emails; other choices
                // skip this check.
                if (rgSaveAs.SelectedIndex == 0)
                {
                    if (!CheckValidPath(btPathEml.Text.Trim()))
                    {
                        WinControls.WinControl.DPErrorMessage("Il percorso inserito per il salvataggio delle email non è valido.", "Fattura Elettronica Pro");
                        return;
                    }
                }

                // The sender-change prompt appears only when a sender was stored before; a first
                // configuration saves the typed address without asking.
                if (!string.IsNullOrEmpty(OldSenderEmail))
                {
                    if (!((edMailAddrPrincipale.Text.Trim().ToLower().Equals(OldSenderEmail.Trim().ToLower()))))
                    {
                        // Declining puts the old address back into the field, and that is what
                        // gets saved. Accepting updates OldSenderEmail at once, even if a later
                        // check returns before anything is saved.
                        if (WinControl.DPAskMessage("L'indirizzo email del mittente è stato modificato." + Environment.NewLine +
                                                    "Indirizzo originale  : " + OldSenderEmail + Environment.NewLine +
                                                    "Indirizzo modificato : " + edMailAddrPrincipale.Text + Environment.NewLine +
                                                    "Nel caso si proceda alla modifica dell'indirizzo del mittente, il successivo invio di fatture sarà considerato come primo invio." +
                                                    " Verificare le impostazioni dell'indirizzo SdI per primo invio come descritto nel manuale. Procedere con le modifiche apportate?", "Fattura Elettronica Pro") != DialogResult.Yes)
                            edMailAddrPrincipale.Text = OldSenderEmail;
                        else
                            OldSenderEmail = edMailAddrPrincipale.Text;
                    }
                }

                // Three cases. If both values are filled and differ, the user is asked to confirm.
                // If nothing was stored, the field is taken as is, even when empty. If the field
                // is empty but a value is stored, neither branch runs, so the stored value is kept
                // and the field cannot clear it.
                if (!string.IsNullOrEmpty(edSDIPecStd.Text) && !string.IsNullOrEmpty(OldSdiStandardSend))
                {
                    if ((!(edSDIPecStd.Text.Trim().ToLower().Equals(OldSdiStandardSend.Trim().ToLower()))) && (WinControl.DPAskMessage("L'indirizzo per invio standard a SdI è stato modificato." + Environment.NewLine +
                                                   "Indirizzo originale  : " + OldSdiStandardSend + Environment.NewLine +
                                                   "Indirizzo modificato : " + edSDIPecStd.Text + Environment.NewLine +
                                                   "Procedere con le modifiche apportate?", "Fattura Elettronica Pro") == DialogResult.Yes))
                        newSdiStandard = edSDIPecStd.Text;
                }
                else if (string.IsNullOrEmpty(OldSdiStandardSend))
                    newSdiStandard = edSDIPecStd.Text;

                // Only one address is checked against the domain: the standard one when filled,
                // otherwise the first-send one. With both filled, the first-send address is not
                // checked here.
                String sdiAddress = (!string.IsNullOrEmpty(edSDIPecStd.Text))?(edSDIPecStd.Text):(edSDIPec1Invio.Text);
                
                if (!string.IsNullOrEmpty(sdiAddress))
                {
                    if (sdiAddress.Contains("@"))
                    {
                        if (!sdiAddress.Substring(sdiAddress.IndexOf('@') + 1, sdiAddress.Length - sdiAddress.IndexOf('@') - 1).ToLower().Equals("pec.fatturapa.it"))
                        {
                            if (WinControl.DPAskMessage("L'indirizzo per " + (!string.IsNullOrEmpty(edSDIPecStd.Text) ? "invio standard a SdI " : "primo invio a SdI ") + "non appartiene al dominio standard pec.fatturapa.it. Procedere comunque con il salvataggio dei dati?",
                                                       "Fattura Elettronica Pro") != DialogResult.Yes)
                                return;
                        }
                    }
                    else
                    {
                        // A non-empty address with no '@' is rejected outright; an empty address
                        // skips the whole check.
                        WinControl.DPErrorMessage("Indirizzo email " + sdiAddress + " non valido.", "Fattura Elettronica Pro");
                        return;
                    }
                }

                // The three conservation folders are checked in turn, each only if the previous
                // one produced no error, so only the first problem found is reported.
                string strErrInValidPCons = "";
                // Empty folders are allowed and skip both the validity and the distinctness
                // checks. Validity uses the trimmed text, but distinctness compares the raw Text
                // with a case-sensitive string.Compare, so "C:\A" and "c:\a" count as distinct
                // here.
                if (!string.IsNullOrEmpty(edConsSostOUTdir.Text))
                {
                    if (!CheckValidPath(edConsSostOUTdir.Text.Trim()))
                        strErrInValidPCons = "Percorso di deposito documenti conservazione non valido";
                    else if ((string.Compare(edConsSostOUTdir.Text, edConsSostRiceVHdir.Text) == 0) || (string.Compare(edConsSostOUTdir.Text, edConsSostESITOdir.Text) == 0))
                        strErrInValidPCons = "Le cartelle impostate in configurazione della conservazione devono essere distinte";
                }

                // Distinctness is checked again from each folder's side, so any pair of equal
                // non-empty folders is caught by the first filled folder of the pair.
                if (string.IsNullOrEmpty(strErrInValidPCons) && !string.IsNullOrEmpty(edConsSostRiceVHdir.Text))
                {
                    if (!CheckValidPath(edConsSostRiceVHdir.Text.Trim()))
                        strErrInValidPCons = "Percorso di deposito documenti conservazione non valido";
                    else if ((string.Compare(edConsSostOUTdir.Text, edConsSostRiceVHdir.Text) == 0) || (string.Compare(edConsSostRiceVHdir.Text, edConsSostESITOdir.Text) == 0))
                        strErrInValidPCons = "Le cartelle impostate in configurazione della conservazione devono essere distinte";
                }


                if (string.IsNullOrEmpty(strErrInValidPCons) && !string.IsNullOrEmpty(edConsSostESITOdir.Text))
                {
                    if (!CheckValidPath(edConsSostESITOdir.Text.Trim()))
                        strErrInValidPCons = "Percorso di deposito documenti conservazione non valido";
                    else if ((string.Compare(edConsSostESITOdir.Text, edConsSostRiceVHdir.Text) == 0) || (string.Compare(edConsSostOUTdir.Text, edConsSostESITOdir.Text) == 0))
                        strErrInValidPCons = "Le cartelle impostate in configurazione della conservazione devono essere distinte";
                }

                if (!string.IsNullOrEmpty(strErrInValidPCons))
                {
                    WinControl.DPErrorMessage(strErrInValidPCons, "Fattura Elettronica Pro");
                    return;
                }
            }
            else if (rgChannelType.SelectedIndex == 2)//da controllo bottone se rgChannelType è in generic HUB
            {
                // strErr is overwritten by each failing check, so when both paths are invalid the
                // message names the received-invoice path.
                strErr = "";
                if (!CheckValidPath(btFEpathHUB.Text.Trim()))
                    strErr = "le fatture emesse";

                if (!CheckValidPath(btFRNotifHUB.Text.Trim()))
                    strErr = "le fatture ricevute/notifiche SdI";

                if (!string.IsNullOrEmpty(strErr))
                {
                    // The message text also tells the user that paths longer than 250 characters
                    // are rejected.
                    WinControl.DPErrorMessage("Il percorso inserito come deposito per " + strErr + " non è valido od è composto da più di 250 caratteri (massimo gestito 250 caratteri).", "Fattura Elettronica Pro");
                    return;
                }

                // Unlike the conservation folders, this comparison is trimmed and case-insensitive
                // (third argument true).
                if (String.Compare(btFEpathHUB.Text.Trim(), btFRNotifHUB.Text.Trim(), true) == 0)
                {
                    WinControl.DPErrorMessage("I percorsi per le fatture emesse e per le fatture ricevute/notifiche devono essere diversi!", "Fattura Elettronica Pro");
                    return;
                }
            }
            else if (rgChannelType.SelectedIndex==1)//da controllo bottone se rgChannelType è in var HUB
            {
                // The same last-failure-wins pattern runs over three paths. If all three are
                // invalid, the message names the received invoices/notifications path.
                strErr = "";
                if (!CheckValidPath(btPathFEVarHub.Text.Trim()))
                    strErr = "per le fatture emesse";

                if (!CheckValidPath(btPathNotifVARHUB.Text.Trim()))
                    strErr = "per le notifiche ricevute da Var Hub";

                if (!CheckValidPath(btPathFRnotifVARHUB.Text.Trim()))
                    strErr = "per le fatture ricevute/notifiche SdI";

                if (!string.IsNullOrEmpty(strErr))
                {
                    WinControl.DPErrorMessage("Il percorso inserito come deposito " + strErr + " non è valido od è composto da più di 250 caratteri (massimo gestito 250 caratteri).", "Fattura Elettronica Pro");
                    return;
                }

                // Only the issued and received paths must differ; the Var Hub notification path is
                // not compared with either.
                if (String.Compare(btPathFEVarHub.Text.Trim(), btPathFRnotifVARHUB.Text.Trim(), true) == 0)
                {
                    WinControl.DPErrorMessage("I percorsi per le fatture emesse e per le fatture ricevute/notifiche devono essere diversi!", "Fattura Elettronica Pro");
                    return;
                }

                // The service host must be filled; its port is not checked here.
                if (string.IsNullOrEmpty(edIPServiceVARHUB.Text))
                {
                    WinControl.DPErrorMessage("L'indirizzo Ip/Nome host del servizio di gestione pacchetti Var Hub non è stato configurato.", "Fattura Elettronica Pro");
                    return;
                }
            }

            // One transaction, opened on the PEC table's connection, is passed to both the PEC
            // table and the general configuration table, so the two tables commit or roll back
            // together.
            dbTrans = dmodule.dbTablePECCfg.dbConnection.StartTransaction();

            // The PEC row is written only for the PEC channel; for the hub channels its stored
            // values are left unchanged.
            if (rgChannelType.SelectedIndex == 0)
            {
                dmodule.dbTablePECCfg.SetFieldValue("IMAPSRV1", edImap1.Text);
                dmodule.dbTablePECCfg.SetFieldValue("IMAPPORT1", edImapPort1.Value);
                dmodule.dbTablePECCfg.SetFieldValue("SMTPSRV1", edSmtp1.Text);
                dmodule.dbTablePECCfg.SetFieldValue("SMTPPORT1", edSmtpPort1.Value);
                dmodule.dbTablePECCfg.SetFieldValue("SRVUSER1", edMailUser1.Text);
                dmodule.dbTablePECCfg.SetFieldValue("SRVPWD1", edMailPwd1.Text);
                dmodule.dbTablePECCfg.SetFieldValue("EMAILUSR1", edMailAddrPrincipale.Text);
                dmodule.dbTablePECCfg.SetFieldValue("DELMSG1", (cbDelMsgSrv1.Checked) ? "S" : "N");
                // With no folder selected, the IMAP download folder falls back to "INBOX", and the
                // protocol below falls back to "SSL2" the same way. The same defaults are repeated
                // when ConfigData is refreshed after the commit, so both places must change
                // together.
                if (cbEMailPathDownl.SelectedIndex >= 0)
                    dmodule.dbTablePECCfg.SetFieldValue("MAILFOLDER1", cbEMailPathDownl.Properties.Items[cbEMailPathDownl.SelectedIndex].ToString());
                else
                    dmodule.dbTablePECCfg.SetFieldValue("MAILFOLDER1", "INBOX");
                if (cbProtocol.SelectedIndex >= 0)
                    dmodule.dbTablePECCfg.SetFieldValue("PROTOCOLSRV1", cbProtocol.Properties.Items[cbProtocol.SelectedIndex].ToString());
                else
                    dmodule.dbTablePECCfg.SetFieldValue("PROTOCOLSRV1", "SSL2");

                // The second mailbox has no folder or protocol setting of its own here.
                dmodule.dbTablePECCfg.SetFieldValue("IMAPSRV2", edImap2.Text);
                dmodule.dbTablePECCfg.SetFieldValue("IMAPPORT2", edImapPort2.Value);
                dmodule.dbTablePECCfg.SetFieldValue("SMTPSRV2", edSmtp2.Text);
                dmodule.dbTablePECCfg.SetFieldValue("SMTPPORT2", edSmtpPort2.Value);
                dmodule.dbTablePECCfg.SetFieldValue("SRVUSER2", edMailUser2.Text);
                dmodule.dbTablePECCfg.SetFieldValue("SRVPWD2", edMailPwd2.Text);
                dmodule.dbTablePECCfg.SetFieldValue("EMAILUSR2", edMailAddrSecordaria.Text);
                dmodule.dbTablePECCfg.SetFieldValue("DELMSG2", (cbDelMsgSrv2.Checked) ? "S" : "N");                
                dmodule.dbTablePECCfg.SetFieldValue("SDI1SEND", edSDIPec1Invio.Text);
                // Writes the confirmed address held in newSdiStandard rather than the field text.
                dmodule.dbTablePECCfg.SetFieldValue("SDISTDN", newSdiStandard);

                dmodule.dbTablePECCfg.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                // Records who saved and when; the date is an eight-digit year-month-day string.
                dmodule.dbTablePECCfg.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                // Fills strErr with the name of the field group that failed validation. An empty
                // result means the row may be written.
                dmodule.dbTablePECCfg.ValidateDataTable(ref strErr);

                if (!string.IsNullOrEmpty(strErr))
                {
                    // On validation failure nothing is written, and the else branch at the end
                    // rolls back and shows a second, generic message.
                    Error = true;

                    if (!string.IsNullOrEmpty(strErr))
                        WinControls.WinControl.DPErrorMessage("Dati per " + strErr + " non settati o non validi", "Fattura Elettronica Pro");
                }
                else
                {                    
                    // The cursor reads the PEC configuration inside the same transaction; the
                    // table is treated as holding a single row.
                    myCursor = dmodule.dbTablePECCfg.Select2(null, null, true, dbTrans);
                    try
                    {
                        // No row (Eof) means a new row is inserted; otherwise the first row
                        // returned is updated by its IDN. A non-zero return from Insert or Update
                        // means failure and sets Error.
                        Error = (myCursor.Eof) ? (dmodule.dbTablePECCfg.Insert(dbTrans) != 0) : (dmodule.dbTablePECCfg.Update("IDN = " + myCursor.GetCurrentItem().GetFieldValue("IDN", false), dbTrans) != 0);
                    }
                    catch (Exception ex)
                    {
                        Error = true;

                        WinControls.WinControl.DPErrorMessage("Errore salvataggio dati configurazione PEC : " + ex.Message, "Fattura Elettronica Pro");

                        // After this rollback Error is true, so the outer else also rolls back and
                        // shows its generic message, and the user sees two errors.
                        dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref dbTrans);
                    }
                }
            }
            else
                Error = false;

            if (!Error)
            {
                // An exception anywhere in the general save, including the commit, is caught below
                // and rolled back.
                try
                {
                    // Reloads the cursor from the general configuration table. Each existence
                    // check below searches its retList for a record code.
                    myCursor = dmodule.dbTableCfg.Select2(null, null, true, dbTrans);

                    // Records written with UpdateRecord alone, without an existence check, are
                    // expected to exist already. UpdateRecord takes Error by reference, and the
                    // commit below relies on its value after all the calls.
                    UpdateRecord(DataModule.CFGXSLREQTYPE, "NDATA", rgStyleSheet.SelectedIndex, ref Error, dbTrans);
                    UpdateRecord(DataModule.CFGXSLDEFAULT, "NDATA", cbStyleSheetKind.SelectedIndex, ref Error, dbTrans);
                    UpdateRecord(DataModule.CFGSAVEMAILCOPY, "NDATA", (cbSaveMail.Checked) ? 1 : 0, ref Error, dbTrans);
                    UpdateRecord(DataModule.CFGSAVEMAILAS, "NDATA", rgSaveAs.SelectedIndex, ref Error, dbTrans);
                    UpdateRecord(DataModule.CFGSAVEMAILPATH, "SDATA", btPathEml.Text.Trim(), ref Error, dbTrans);

                    UpdateRecord(DataModule.CFGSENDB2BNOSIGN, "NDATA", (cbSendNoSignInvoice.Checked) ? 1 : 0, ref Error, dbTrans);

                    UpdateRecord(DataModule.CFGZIPMULTIPLEINVOCES, "NDATA", (cbZipInvioce.Checked) ? 1 : 0, ref Error, dbTrans);

                    // Stored as 1 only for index 1. Index 2 sets CFGUSEGENERICHUB further down, so
                    // at most one of the two flags is 1.
                    UpdateRecord(DataModule.CFGENABLEVARHUB, "NDATA", (rgChannelType.SelectedIndex == 1) ? 1 : 0, ref Error, dbTrans);
                    // From here each setting follows one pattern: if the code is missing from
                    // retList the record is inserted with InsertCfgRec, otherwise the existing
                    // record is updated. A non-zero return from InsertCfgRec marks the whole save
                    // as failed.
                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBDOWNLPATH, myCursor.retList)))
                    {
                        // For text settings the value goes in the second argument with 0.0 as the
                        // number, matching the SDATA update in the else branch.
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBDOWNLPATH, edVARHUBDownlPath.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBDOWNLPATH, "SDATA", edVARHUBDownlPath.Text, ref Error, dbTrans);
                                        
                    // The settings of every channel are saved whichever channel is selected, so
                    // hub paths that were not validated above are still written as typed.
                    if(!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBFEFOLDER, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBFEFOLDER, btPathFEVarHub.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBFEFOLDER, "SDATA", btPathFEVarHub.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBNOTIFFOLDER, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBNOTIFFOLDER, btPathNotifVARHUB.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBNOTIFFOLDER, "SDATA", btPathNotifVARHUB.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBFRFOLDER, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBFRFOLDER, btPathFRnotifVARHUB.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBFRFOLDER, "SDATA", btPathFRnotifVARHUB.Text, ref Error, dbTrans);

                    if(!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBSIGN, myCursor.retList)))
                    {
                        // For numeric settings the second argument is a description label and the
                        // value is the third, matching the NDATA update in the else branch.
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBSIGN, "Abilita firma Var Hub", ((cbVarHubSign.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBSIGN, "NDATA", ((cbVarHubSign.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBSRVIP, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBSRVIP, edIPServiceVARHUB.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBSRVIP, "SDATA", edIPServiceVARHUB.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBSRVPORT, myCursor.retList)))
                    {
                        // The port spinner value is converted to an integer before storing; the
                        // same conversion feeds ConfigData after the commit.
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBSRVPORT, "Porta servizio dedicato integrazione Var Hub", (Convert.ToInt32(edPortaServizioVARHUB.Value)), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBSRVPORT, "NDATA", (Convert.ToInt32(edPortaServizioVARHUB.Value)), ref Error, dbTrans);

                    //aggiornamento parametri di configurazione per Hub generico
                    UpdateRecord(DataModule.CFGUSEGENERICHUB, "NDATA", (rgChannelType.SelectedIndex == 2)?1:0, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGPATHFEGENERICHUB, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGPATHFEGENERICHUB, btFEpathHUB.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGPATHFEGENERICHUB, "SDATA", btFEpathHUB.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGPATHFRGENERICHUB, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGPATHFRGENERICHUB, btFRNotifHUB.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGPATHFRGENERICHUB, "SDATA", btFRNotifHUB.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGGENERICHUBSIGN, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGGENERICHUBSIGN, "Abilita firma HUB generico", ((cbGenericHUBSign.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGGENERICHUBSIGN, "NDATA", ((cbGenericHUBSign.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGGENHUBMAXSIZEXML, myCursor.retList)))
                    {
                        // The maximum XML size is stored as a double here and read back into
                        // ConfigData as an integer.
                        if (dmodule.InsertCfgRec(DataModule.CFGGENHUBMAXSIZEXML, "Dimensione max. XML (FE) per HUB generico", (double)(edGenHUBMaxXMLSize.Value), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGGENHUBMAXSIZEXML, "NDATA", (double)(edGenHUBMaxXMLSize.Value), ref Error, dbTrans);
                    //fine aggiornamento parametri di configurazione per Hub generico

                    //controlli per Report allegati fatture e Number max records selezionabili nei cruscotti
                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGREPORTALREADYEXPORTED, myCursor.retList)))
                    {
                        // This flag is kept as "S"/"N" text in SDATA, not as 1/0 in NDATA like the
                        // other check boxes.
                        if (dmodule.InsertCfgRec(DataModule.CFGREPORTALREADYEXPORTED, ((cbReportAlreadyExported.Checked) ? "S" : "N"), 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGREPORTALREADYEXPORTED, "SDATA", ((cbReportAlreadyExported.Checked) ? "S" : "N"), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGMAXRECORDSHOW, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGMAXRECORDSHOW, "Numero max record nei cruscotti", (double)(edNumMaxReordView.Value), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGMAXRECORDSHOW, "NDATA", (double)(edNumMaxReordView.Value), ref Error, dbTrans);
                    //fine controlli per Report allegati fatture

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBSENDIMMEDIATELY, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBSENDIMMEDIATELY, "Attiva invio automatico fatture emesse VAR HUB", ((cbSendToVHub.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBSENDIMMEDIATELY, "NDATA", ((cbSendToVHub.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGGENERICHUBSENDIMMEDIATELY, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGGENERICHUBSENDIMMEDIATELY, "Attiva invio automatico fatture emesse HUB Generico", ((cbSendToHub.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGGENERICHUBSENDIMMEDIATELY, "NDATA", ((cbSendToHub.Checked) ? 1 : 0), ref Error, dbTrans);
                                        
                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGENABLEPROCESSESNOTIF, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGENABLEPROCESSESNOTIF, "Attiva elaborazione automatica delle notifiche", ((cbAbilitaElabNotif.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGENABLEPROCESSESNOTIF, "NDATA", ((cbAbilitaElabNotif.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGENABLECONFIRMCONTAB, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGENABLECONFIRMCONTAB, "Attiva conferma da contabilizzare per ft. pas.", ((cbConfermaCont.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGENABLECONFIRMCONTAB, "NDATA", ((cbConfermaCont.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGENABLECHANGESTATUSINVOICE, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGENABLECHANGESTATUSINVOICE, "Abilita gestione bottone 'cambia stato da contab.' per utente", 
                            ((cbAbilitaCambiaStatoPerUtente.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGENABLECHANGESTATUSINVOICE, "NDATA", ((cbAbilitaCambiaStatoPerUtente.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGENABLEFILTERINVOICEFORUSER, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGENABLEFILTERINVOICEFORUSER, "Abilita gestione filtro per utente fatture da contab.", 
                            ((cbContabPerUtente.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGENABLEFILTERINVOICEFORUSER, "NDATA", ((cbContabPerUtente.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGSPLITSUMMARYFE, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGSPLITSUMMARYFE, "Suddividere il sommario, grafico FE, in B2B/B2C e B2G", ((cbSplitFESummary.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGSPLITSUMMARYFE, "NDATA", ((cbSplitFESummary.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGEXPORTDOCTYPE, myCursor.retList)))
                    {
                        // With no selection, a new record gets 2. The update branch passes
                        // SelectedIndex as it is, which is -1 when nothing is selected.
                        if (rgTipoDocExport.SelectedIndex >= 0)
                        {
                            if (dmodule.InsertCfgRec(DataModule.CFGEXPORTDOCTYPE, "Metodologia di esportazione documenti", rgTipoDocExport.SelectedIndex, dbTrans) != 0)
                                Error = true;
                        }
                        else
                            if (dmodule.InsertCfgRec(DataModule.CFGEXPORTDOCTYPE, "Metodologia di esportazione documenti", 2, dbTrans) != 0)
                                Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGEXPORTDOCTYPE, "NDATA", rgTipoDocExport.SelectedIndex, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBCONSESOSTBACKUP, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTBACKUP, "Abilita backup pacchetti inviati in cons. sost.",
                            ((cbConsSostBackup.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBCONSESOSTBACKUP, "NDATA", ((cbConsSostBackup.Checked) ? 1 : 0), ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBCONSESOSTOUTPATH, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTOUTPATH, edConsSostOUTdir.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBCONSESOSTOUTPATH, "SDATA", edConsSostOUTdir.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBCONSESOSTHDIRPATH, myCursor.retList)))
                    {
                        // The HDIR record holds the outcome (ESITO) folder, and the VDIR record
                        // below holds the folder received from Var Hub. Keep this mapping when
                        // changing either one.
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTHDIRPATH, edConsSostESITOdir.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBCONSESOSTHDIRPATH, "SDATA", edConsSostESITOdir.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGVARHUBCONSESOSTVDIRPATH, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGVARHUBCONSESOSTVDIRPATH, edConsSostRiceVHdir.Text, 0.0, dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGVARHUBCONSESOSTVDIRPATH, "SDATA", edConsSostRiceVHdir.Text, ref Error, dbTrans);

                    if (!dmodule.dbTableCfg_CheckRecInTable(dmodule.dbTableCfg,
                        new DBTableObj.CheckRecInTableEventArgs("CODICE", DataModule.CFGFORCESELECTCS, myCursor.retList)))
                    {
                        if (dmodule.InsertCfgRec(DataModule.CFGFORCESELECTCS, "Forza case sensiteve search in select",
                            ((cbSelectCSForced.Checked) ? 1 : 0), dbTrans) != 0)
                            Error = true;
                    }
                    else
                        UpdateRecord(DataModule.CFGFORCESELECTCS, "NDATA", ((cbSelectCSForced.Checked) ? 1 : 0), ref Error, dbTrans);

                    // A single failure among the calls above rolls back the general and PEC
                    // changes together.
                    if (!Error)
                    {
                        // ConfigData is refreshed only after the commit, so the in-memory settings
                        // never hold values that were rolled back.
                        dmodule.dbTablePECCfg.dbConnection.DoCommit(ref dbTrans);

                        // The mail values are copied from the form for every channel, even when
                        // the PEC row was not written because a hub channel is selected.
                        dmodule.ConfigData.ImapSrv1 = edImap1.Text;
                        dmodule.ConfigData.SmtpSrv1 = edSmtp1.Text;
                        dmodule.ConfigData.ImapPort1 = Convert.ToInt32(edImapPort1.Value);
                        dmodule.ConfigData.SmtpPort1 = Convert.ToInt32(edSmtpPort1.Value);                      
                        dmodule.ConfigData.SrvUser1 = edMailUser1.Text;
                        dmodule.ConfigData.SrvPwd1 = edMailPwd1.Text;
                        dmodule.ConfigData.DelMsg1 = cbDelMsgSrv1.Checked ? "S" : "N";
                        dmodule.ConfigData.MailFrom1 = edMailAddrPrincipale.Text;

                        dmodule.ConfigData.ImapSrv2 = edImap2.Text;
                        dmodule.ConfigData.SmtpSrv2 = edSmtp2.Text;
                        dmodule.ConfigData.ImapPort2 = Convert.ToInt32(edImapPort2.Value);
                        dmodule.ConfigData.SmtpPort2 = Convert.ToInt32(edSmtpPort2.Value);
                        dmodule.ConfigData.SrvUser2 = edMailUser2.Text;
                        dmodule.ConfigData.SrvPwd2 = edMailPwd2.Text;
                        dmodule.ConfigData.DelMsg2 = cbDelMsgSrv2.Checked ? "S" : "N";
                        dmodule.ConfigData.MailFrom2 = edMailAddrSecordaria.Text;

                        // Same fallbacks as in the PEC save, so the in-memory values match what
                        // was written.
                        dmodule.ConfigData.ProtocolSrv1 = (cbProtocol.SelectedIndex >= 0) ? cbProtocol.Properties.Items[cbProtocol.SelectedIndex].ToString() : "SSL2";
                        dmodule.ConfigData.Imap1FolderName = (cbEMailPathDownl.SelectedIndex >= 0) ? cbEMailPathDownl.Properties.Items[cbEMailPathDownl.SelectedIndex].ToString() : "INBOX";
                        dmodule.ConfigData.Sdi1Send = edSDIPec1Invio.Text;
                        dmodule.ConfigData.SdiStdn = newSdiStandard;
                        dmodule.ConfigData.DefaultXsl = cbStyleSheetKind.SelectedIndex;
                        dmodule.ConfigData.AskTypeXsl = rgStyleSheet.SelectedIndex;
                        dmodule.ConfigData.NumMaxRecordShow = Convert.ToInt32(edNumMaxReordView.Value);
                        dmodule.ConfigData.EnableProcessesNotif = cbAbilitaElabNotif.Checked;
                        dmodule.ConfigData.ConfermaDaContabilizzare = cbConfermaCont.Checked;
                        dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR = cbAbilitaCambiaStatoPerUtente.Checked;
                        dmodule.ConfigData.AbilitaContabilizPerUtente = cbContabPerUtente.Checked;
                        dmodule.ConfigData.SummarySplitFE1Chart = cbSplitFESummary.Checked;
                        dmodule.ConfigData.DocumentExportType = rgTipoDocExport.SelectedIndex;
                        dmodule.ConfigData.ReportAlreadyExported = cbReportAlreadyExported.Checked;
                        dmodule.ConfigData.SaveMailCopy = cbSaveMail.Checked;
                        dmodule.ConfigData.SaveMailAs = rgSaveAs.SelectedIndex;
                        dmodule.ConfigData.SaveMailPath = btPathEml.Text.Trim();
                        dmodule.ConfigData.SendB2BnoSign = cbSendNoSignInvoice.Checked;

                        dmodule.ConfigData.ZipMultipleInvoice = cbZipInvioce.Checked;

                        // Derived from the channel index as in the stored flags; both false means
                        // PEC.
                        dmodule.ConfigData.UseVARHUB = (rgChannelType.SelectedIndex == 1);
                        dmodule.ConfigData.VARHUBSign = cbVarHubSign.Checked;
                        dmodule.ConfigData.VARHUBDowlnPath = edVARHUBDownlPath.Text;
                        dmodule.ConfigData.VARHUBFePath = btPathFEVarHub.Text;
                        dmodule.ConfigData.VARHUBFrNotifSdiPath = btPathFRnotifVARHUB.Text;
                        dmodule.ConfigData.VARHUBSelfNotifPath = btPathNotifVARHUB.Text;
                        dmodule.ConfigData.VARHUBSrvDedicato = edIPServiceVARHUB.Text;
                        dmodule.ConfigData.VARHUBSrvPort = Convert.ToInt32(edPortaServizioVARHUB.Value);
                        // Kept as 1/0 integers, unlike the boolean flags around them.
                        dmodule.ConfigData.VARHUBSendImmediately = (cbSendToVHub.Checked) ? 1 : 0;

                        dmodule.ConfigData.UseGenericHUB = (rgChannelType.SelectedIndex == 2);
                        dmodule.ConfigData.GenericHUBSign = cbGenericHUBSign.Checked;
                        dmodule.ConfigData.GenericHUBFePath = btFEpathHUB.Text;
                        dmodule.ConfigData.GenericHUBFrNotifPath = btFRNotifHUB.Text;
                        dmodule.ConfigData.GenericHUBMaxXMLSize = Convert.ToInt32(edGenHUBMaxXMLSize.Value);
                        dmodule.ConfigData.GenericHUBSendImmediately = (cbSendToHub.Checked) ? 1 : 0;

                        dmodule.ConfigData.VARHUBConseSostBackUp = cbConsSostBackup.Checked;
                        dmodule.ConfigData.VARHUBConseSostOUTPath = edConsSostOUTdir.Text;
                        dmodule.ConfigData.VARHUBConseSostVDIRPath = edConsSostRiceVHdir.Text;
                        dmodule.ConfigData.VARHUBConseSostHDIRPath = edConsSostESITOdir.Text;
                        dmodule.ConfigData.ForcedCSinSelect = cbSelectCSForced.Checked;
                    }
                    else
                    {
                        // A failed step that threw no exception lands here: rollback, then a
                        // generic message, and the form stays open.
                        dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref dbTrans);
                        WinControls.WinControl.DPErrorMessage("Errore salvataggio dati configurazione generale", "Fattura Elettronica Pro");
                    }
                }
                catch (Exception ex)
                {
                    Error = true;

                    WinControls.WinControl.DPErrorMessage("Errore salvataggio dati configurazione generale : " + ex.Message, "Fattura Elettronica Pro");

                    dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref dbTrans);
                }

                // Success closes the form. Any failure leaves it open with the entered values so
                // the user can correct them.
                if (!Error)
                {
                    // Shown only after both tables were committed.
                    WinControls.WinControl.DPMessage("Dati salvati con successo", "Fattura Elettronica Pro");
                    this.Close();                    
                }
            }
            else
            {
                // Reached when the PEC validation or write failed; the general settings were never
                // touched.
                dmodule.dbTablePECCfg.dbConnection.DoRollBack(ref dbTrans);

                WinControls.WinControl.DPErrorMessage("Errore salvataggio dati configurazione PEC", "Fattura Elettronica Pro");
            }
        }
    }
}
