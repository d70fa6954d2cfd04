using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using AlmeDex.OBVARIX.Database;


namespace AlmeDex.OBVARIX.DashBoard.Common
{	
	public partial class DataModule : UserControl
	{
    /// <summary>
    /// The written value 00054 is a decimal integer literal equal to 54. In C# leading zeros do not
    /// make an octal number.
    /// </summary>
    public static int ExpectedDBRel = 00054;                            // DBRel attesa

    /// <summary>
    /// The keys are numeric, like the other CFG values in this class. Each bool is a per-step flag
    /// that starts as false.
    /// </summary>
    public static Dictionary<int, bool> UPDDBRELBEFORESTEP = new Dictionary<int, bool>()
        {
            { 10016 , false },
            { 11000 , false }
        };

    public static int SRVTIMER = 10;

    public static int CFGXSL1 = 50;
    public static int CFGXSL2 = 60;
    public static int CFGXSL3 = 61;
    public static int CFGXSL4 = 62;

    public static int CFGXSLREQTYPE = 69;
    public static int CFGXSLDEFAULT = 70;

    public static int CFGSKINNAME = 100;
    public static int CFGLANGUAGE = 101;

    public static int CFGMAXRECORDSHOW = 102;
    public static int CFGMAXPRINTINGDPI = 103;

    public static int CFGFORCESELECTCS = 130;

    public static int CFGSAVEMAILCOPY = 150;
    public static int CFGSAVEMAILAS = 151;
    public static int CFGSAVEMAILPATH = 152;

    public static int CFGSENDB2BNOSIGN = 160;
    public static int CFGENABLEPROCESSESNOTIF = 161;
    public static int CFGENABLECONFIRMCONTAB = 162;
    public static int CFGENABLECHANGESTATUSINVOICE = 163;
    public static int CFGENABLEFILTERINVOICEFORUSER = 164;
    public static int CFGZIPMULTIPLEINVOCES = 165;

    public static int CFGSPLITSUMMARYFE = 170;

    public static int CFGREPORTALREADYEXPORTED = 180;
    public static int CFGEXPORTDOCTYPE = 181;

    public static int CFGENABLEVARHUB = 200;                           //TRUE se il client può usare VARHUB
    public static int CFGVARHUBFEFOLDER = 201;                         //Directory di destinazione VARHUB delle FE
    public static int CFGVARHUBNOTIFFOLDER = 202;                      //Directory di destinazione VARHUB delle NOTIFICHE (da ITSSOFTWARE)
    public static int CFGVARHUBFRFOLDER = 203;                      //Directory di destinazione VARHUB delle NOTIFICHE (da ITSSOFTWARE)
    public static int CFGVARHUBDOWNLPATH = 204;
    public static int CFGVARHUBSRVIP = 206;
    public static int CFGVARHUBSRVPORT = 207;

    public static int CFGVARHUBSIGN = 210;                             //TRUE se i file VARHUB devono essere firmati
    public static int CFGVARHUBSENDIMMEDIATELY = 211;                  //1 se i file VARHUB devono essere inviati ad ogni generazione
    public static int CFGVARHUBCONSESOSTBACKUP = 216;
    public static int CFGVARHUBCONSESOSTOUTPATH = 217;
    public static int CFGVARHUBCONSESOSTVDIRPATH = 218;
    public static int CFGVARHUBCONSESOSTHDIRPATH = 219;

    public static int CFGUSEGENERICHUB = 220;                          //TRUE se il client può usare GENERICHUB
    public static int CFGPATHFEGENERICHUB = 221;                       //Directory di destinazione GENERICHUB delle FE
    public static int CFGPATHFRGENERICHUB = 222;                       //Directory di destinazione GENERICHUB delle NOTIFICHE (da ITSSOFTWARE)
    public static int CFGGENHUBMAXSIZEXML = 226;

    public static int CFGGENERICHUBSIGN = 230;
    public static int CFGGENERICHUBSENDIMMEDIATELY = 231;

    public static int CFGNSOENABLECHECKSTATUS = 510;                   //TRUE se il client può abilitare l'aggiornamento dei NSO

    public static int CFGNSOENABLEVARHUB = 500;                        //TRUE se il client può usare VARHUB Order
    public static int CFGNSOENABLEUSEVARHUBFRDATA = 501;               //TRUE se il client può usare i dati del VARHUB Order
    public static int CFGNSOVARHUBDWNLFOLDER = 502;                    //Directory di destinazione VARHUB Order
    public static int CFGNSOVARHUBSRVIP = 503;
    public static int CFGNSOVARHUBSRVPORT = 504;

    public static int CFGNSOENABLEGENERICHUB = 520;                    //TRUE se il client può usare GENERICHUB Order
    public static int CFGNSOENABLEUSEHUBFRDATA = 521;                  //TRUE se il client può usare i dati del GENERICHUB Order
    public static int CFGNSOPATHGENERICHUB = 522;                      //Directory di destinazione VARHUB Order

    public static int CFGNSOSENDERDOMAIN = 301;

    /// <summary>
    /// This key is much higher than the 100 to 500 range used by the display and hub options. It
    /// must stay distinct from every other key, because all of these numbers address the same kind
    /// of stored option.
    /// </summary>
    public static int CFGNOTUSEFLYOUTWIN = 90010;                 // TRUE se le Uril devono essere visualizzate con un nuovo flyoutwindows 

    /// <summary>
    /// DBRELEASE and DBRELBEFORESTEP sit at the top of the key range, apart from the ordinary
    /// options. A new option must not reuse 99998 or 99999.
    /// </summary>
    public static int DBRELEASE = 99999;
    public static int DBRELBEFORESTEP = 99998;

    /// <summary>
    /// Keys 10001 to 10005 form a consecutive group, so a new key in this group should not collide
    /// with 10016 or 11000, which UPDDBRELBEFORESTEP uses.
    /// </summary>
    public static int CFGNUMERTESTA = 10001;
    public static int CFGNUMERRIGA = 10002;
    public static int CFGNUMERATTACH = 10003;
    public static int CFGNUMERNOTIF = 10004;

    public static int CFGNUMERCONSERV = 10005;

    /// <summary>
    /// SPPSERIALSTART and SPPSERIALEND bound a block of keys from 15001 to 15999, which is 999
    /// slots. No other key may be placed inside this range.
    /// </summary>
    public static int SPPSERIALSTART = 15001;
    public static int SPPSERIALEND = 15999;

    /// <summary>
    /// Key for the standalone company code. IsStandAlone is described as true when the standalone
    /// fields are set.
    /// </summary>
    public static int STNDALNCODDITTA = 80900;
    public static int STNDALNRAGSOC = 80901;
    public static int STNDALNIDFISC = 80902;

    public partial class CConfigData
    {
      public CLocalConfigData LocalConfigData;

      public string ODBCComuni = "";                // ODBC DATABASE ENGINE (comuni listrowsrif)
      public string ODBCDitta = "";                 // ODBC DATABASE ENGINE (ditta)
      public string Serial = "";                    // numero di serie del prodotto
      public string CodDitta = "";                  // codice ditta
      public string CodEsc = "";                    // codice dell'esercizio contabile selezionato
      public string IdFisc = "";                    // partita iva dell'azienda
      public string CodFisc = "";                   // codice fiscale dell'azienda
      public string User = "OBVARIX";                 // nome dell'utente
      public string Key = "";                       // chiave di validità del prodotto esatto, richiesto in fase di accesso al modulo
      public string Diritti = "";
      public string RagSociale = "";

      public string SkinName = "";
      public string UiLanguage = "";

      public string ImapSrv1 = "";                  // port mail server imap1
      public string SmtpSrv1 = "";                  // port mail server smtp1
      /// <summary>
      /// Default ports per server: IMAP 143 and SMTP 465. Stored settings may override them.
      /// </summary>
      public int ImapPort1 = 143;                   // porta tcp per email
      public int SmtpPort1 = 465;                   // porta tcp per email
      public string SrvUser1 = "";                  // utente del server email 1
      public string SrvPwd1 = "";                   // password di autenticazione al server
      /// <summary>
      /// DelMsg1 is a string flag that starts as "N", not a bool. Code reading it must compare
      /// against the stored text.
      /// </summary>
      public string DelMsg1 = "N";                  // TRUE: le mail vengono cancellate una volta lette
      public string MailFrom1 = "";                 // indirizzo di provenienza del 1° server di email

      public string ImapSrv2 = "";                  // port mail server imap1
      public string SmtpSrv2 = "";                  // port mail server smtp1
      public int ImapPort2 = 143;                   // porta tcp per email
      public int SmtpPort2 = 465;                   // porta tcp per email
      public string SrvUser2 = "";                  // utente del server email 1
      public string SrvPwd2 = "";                   // password di autenticazione al server
      public string DelMsg2 = "N";                  // TRUE: le mail vengono cancellate una volta lette
      public string MailFrom2 = "";                 // indirizzo di provenienza del 1° server di email

      /// <summary>
      /// Protocol setting given as text, with a default of "SSL2".
      /// </summary>
      public string ProtocolSrv1 = "SSL2";           // protocollo imap del server email

      public string Imap1FolderName = "Inbox";        // imap folder dove estrarre le mail

      public string Sdi1Send = "";                  //sdi da cui inviare le email
      public string SdiStdn = "";                  //sdi standalone

      public string XslAssoSoftware;                // percorso file xsl per visualizzazione invio AssoSoftware
      public string XslAdE;               // percorso file xsl per visualizzazione invio AdE
      public string XslAdEPA;               // percorso file xsl per visualizzazione invio AdE PA
      public string XslVarHub;                 // percorso file xsl per trasmissione ordini VARHUB
      public string XslCustom;                 // percorso file xsl Custom
      public string XslOrdNSO;                     // percorso file xsl per trasmissione ordini NSO
      /// <summary>
      /// DefaultXsl starts at 0, which by the listed codes disables XSL handling until the stored
      /// option CFGXSLDEFAULT sets another value.
      /// </summary>
      public int DefaultXsl;                        // 0=Disabilita gestione XSL  1=Usa xsl di default  2=Usa xsl dal server di fatturazione elettronica
      /// <summary>
      /// AskTypeXsl starts at 1, so the user is asked which XSL to use unless the stored option
      /// CFGXSLREQTYPE changes it.
      /// </summary>
      public int AskTypeXsl;                        // 0=Don't Ask Xsl  1=Ask Xsl

      public string XsdAdE;                  // percorso file xsd per controlli della FatturaPA
      public string XsdSigCore;

      public string SaveMailPath = "";              // Percorso per il salvataggio dei file (export XML)
      public int NumMaxRecordShow;                 // numero massimo di record da visualizzare in griglia
      public bool EnableProcessesNotif;            // se TRUE le notifiche OBVARIX sotto albero Tutte le fatture abilita se false la solo operator facility
      public bool ConfermaDaContabilizzare;        // se TRUE abilita la conferma di spostamenti di check previa conferma fattura corrente
      public bool AbilitaGestioneDirittoCambiaStatoFR;     // se TRUE abilita il cambio di stato delle fatture Ricevute in maniera autonoma
      public bool AbilitaContabilizPerUtente;        //se TRUE consente di vedere le fatture elettroniche solo da chi è abilitato ad usarle
      public bool SummarySplitFE1Chart;            // se TRUE abilita il riepilogo FE elaborate in diversa visualizzazione (anno/mese/tipologie)
      public int DocumentExportType;                // 0=Invio Documento Indefinito  1=Invio Documento FatturaPA  2=Invio Documento Ordine 3=Invio Documento NotificaEsito 4=Invio Documento NotificaEsito Negativa
      public int MaxPrintingDPI;                    // Massima impostazione DPI in stampa
      public bool SaveMailCopy;                    // se TRUE viene effettuata copia dei file delle mail in Mail folder
      public int SaveMailAs;                        // 0 = Solo mail Datapower - 1 = Tutte le mail - 2 = Solo mail FR
      public bool SendB2BnoSign;                   // se TRUE il B2B lo compone il client
      public bool ZipMultipleInvoice;              // se TRUE i file B2B vengono compressi in formato ZIP
      public bool NSOuseFRaccountData;             // se TRUE vengono utilizzati i dati di account delle FR
      public bool ReportAlreadyExported;          //se TRUE vengono riportate le fatture già esportate nel report fatture in un elenco separato, ma non cliccabile
      public bool IsStandAlone;                   //se i campi della standalone non sono nulli
      public bool ForcedCSinSelect;

      public bool UseVARHUB;                       //se TRUE Utilizzo VARHUB
      public string VARHUBDowlnPath = "";           //VARHUB Path di ricezione dati in arrivo dal server
      public string VARHUBFePath = "";              //VARHUB Path di invio verso il server
      public string VARHUBFrNotifSdiPath = "";      //VARHUB Path di invio verso il server notifiche e FR
      public string VARHUBSelfNotifPath = "";       //VARHUB Path di ricezione autonoma notifiche e FR
      public string VARHUBSrvDedicato = "";         //Server dedicato per VARHUB
      /// <summary>
      /// Port 9229 is the default for both the invoice server and the order server,
      /// NSOVARHUBSrvPort.
      /// </summary>
      public int VARHUBSrvPort = 9229;              //Porta Server dedicato per VARHUB
      public bool VARHUBSign;                      //TRUE se i file VARHUB devono essere firmati
      public int VARHUBSendImmediately;            //1 se i file VARHUB devono essere inviati ad ogni generazione
      public bool VARHUBConseSostBackUp;           //se TRUE esegue il backup del file di conservazione sostitutiva
      public string VARHUBConseSostOUTPath = "";    //Path di conservazione sostitutiva verso il VA Repository
      public string VARHUBConseSostVDIRPath = "";   //Path di conservazione sostitutiva verso il socio VA Repository
      public string VARHUBConseSostHDIRPath = "";
      public bool NSOEnableToElaborate;            //se TRUE visualizzo la sinistra aggiuntiva per il controllo di stato degli NSO inviati a VARHUB
      /// <summary>
      /// Defaults to true, so orders reuse the hub connection set up for received invoices until
      /// this is turned off.
      /// </summary>
      public bool NSOVARHUBuseFRcfg = true;        //se TRUE utilizzo i parametri di collegamento VARHUB configurato per FR
      public string NSOVARHUBdownlPath = "";        //Path di ricezione dati in arrivo dal server
      public string NSOVARHUBSrvDedicato = "";      //Server dedicato per VARHUB ORDER...
      public int NSOVARHUBSrvPort = 9229;           //Porta del server dedicato per VARHUB ORDER..
      public bool NSOUseVarHub;                    //se TRUE utilizzo la sezione ordini per VARHUB

      public bool UseGenericHUB;                    //se TRUE Utilizzo Generic HUB
      public string GenericHUBFePath = "";          //GenericHUB Path di invio Fatture Elettroniche verso l'hub
      public string GenericHUBFrNotifPath = "";     //GenericHUB Path di invio notifiche e FR verso l'hub
      /// <summary>
      /// Default of 5120 for the largest internal XML size allowed when the digital signature is
      /// replaced. The unit is not fixed here.
      /// </summary>
      public int GenericHUBMaxXMLSize = 5120;       //Dimensioni massime xml interni nella sostituzione FirmaDigitale

      public bool GenericHUBSign;                  //TRUE se i file GenericHUB devono essere firmati
      public int GenericHUBSendImmediately;         //1 se i file GenericHUB devono essere inviati ad ogni generazione

      public bool NSOUseGenericHUB;                //se TRUE utilizzo la sezione ordini per Generic HUB

      /// <summary>
      /// Defaults to true, so orders use the standard mail connection and the NSO mail fields below
      /// only matter when this is false.
      /// </summary>
      public bool NSOuseImapFRCfg = true;          //se TRUE utilizzo il collegamento mail standard
      public string NSOImapSrv = "";               //port mail server imap per Ordini
      public int NSOImapPort = 143;                //porta tcp per email  ORDINI
      public string NSOSrvUser = "";               //utente del server email  ORDINI
      public string NSOSrvPwd = "";                //password di autenticazione al server
      public string NSOMailFrom = "";              //indirizzo di provenienza del 1° server di email
      public string NSODelMsg = "N";               //TRUE: le mail vengono cancellate una volta lette
      public string NSOProtocolSrv = "SSL2";           //protocollo imap del server email
      public string NSOImapFolderName = "Inbox";        //imap folder dove estrarre le mail
      public string NSOSenderDomain = "";               //dominio di invio dei documenti

      public bool NSOGenericHUBuseFRcfg = true;        //se TRUE utilizzo i parametri di collegamento VARHUB configurato per FR
      public string NSOGenericHUBdownlPath = "";        //Path di ricezione dati in arrivo dal server

      /// <summary>
      /// True if at least one of the two hubs is enabled. Both may be on at the same time, and this
      /// method does not choose between them.
      /// </summary>
      public bool UseHUB()                   //ritorna TRUE se il client utilizzo un HUB
      {
        return (UseGenericHUB || UseVARHUB);
      }

      /// <summary>
      /// Returns true when either hub asks for immediate sending. Only the exact value 1 counts;
      /// any other number, including 0 or 2, means the files are not sent each time they are
      /// generated.
      /// </summary>
      public bool SendImmediatelyToHUB()     //ritorna TRUE se il client ha scelto di inviare subito al HUB
      {
        return (VARHUBSendImmediately == 1 || GenericHUBSendImmediately == 1);
      }

      public bool IsUserActive;                    // se TRUE abilita l'utilizzo all'utente corrente
      public int InternalOBVARIXVer;                //versione interna dell'applicativo OBVARIX
      public bool NotUseFlyOutPopUp;              // Utilizzo la procedura senza flyout - direttamente i pop-up finestra

      /* CONFIGURAZIONE AMBIENTE */
      public DBConnType ConnType;                  // tipo di connessione ai database del prodotto

      /// <summary>
      /// Builds the defaults and then loads this user's saved local filters. The stylesheet and
      /// schema paths all point to the machine-wide application data folder under SubDataFolder, so
      /// every user on the machine shares them, while the filters come from the per-user roaming
      /// folder.
      /// </summary>
      public CConfigData()
        {
          DefaultXsl = 0;
          AskTypeXsl  = 1;
          // Each path is CommonApplicationData + "\\" + SubDataFolder + "\\" + file name. With
          // file name "FatturaPA.xsl" the result ends in
          // "AlmeDexOBVARIX\DPDashBoard\FatturaPA.xsl". These are only defaults; nothing here
          // checks that the files exist.
          XslAssoSoftware = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLASSOSOFTWARE;
          XslAdE = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLAdE;
          XslAdEPA = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLAdEPA;
          XsdAdE = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSDAdE;
          XsdSigCore = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSDSIGCORE;
          XslVarHub = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLVARHUB;
          XslCustom = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLCUSTOM;
          XslOrdNSO = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + SubDataFolder + "\\" + XSLORDNSO;

          LocalConfigData = new CLocalConfigData();
          // The constructor's result is replaced by whatever Deserializza returns, so the instance
          // made on the line above only serves as the object to call it on. Every later line
          // dereferences LocalConfigData and LocalFilter, so the object returned here must not be
          // null.
          LocalConfigData = LocalConfigData.Deserializza(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\siglapp\\DPSDashBoard.cfg");
          // After deserialization, any of these filter strings can still be null, for example when
          // the saved file was written before a field existed. The checks below turn each null
          // into an empty string, so callers can compare or concatenate without null tests.
          LocalConfigData.LocalFilter.CheckNullLocalFilter();

          if (LocalConfigData.LocalFilter.Signdashboard == null) { LocalConfigData.LocalFilter.Signdashboard = ""; }
          if (LocalConfigData.LocalFilter.FEB2Bdashboard == null) { LocalConfigData.LocalFilter.FEB2Bdashboard = ""; }
          if (LocalConfigData.LocalFilter.FEB2Gdashboard == null) { LocalConfigData.LocalFilter.FEB2Gdashboard = ""; }
          if (LocalConfigData.LocalFilter.FRdashboard == null) { LocalConfigData.LocalFilter.FRdashboard = ""; }
          if (LocalConfigData.LocalFilter.Notedashboard == null) { LocalConfigData.LocalFilter.Notedashboard = ""; }
          if (LocalConfigData.LocalFilter.NSOorder == null) { LocalConfigData.LocalFilter.NSOorder = ""; }
          // A negative NSOorderby is brought back to 0, so callers can treat the value as a
          // non-negative index or selector. Zero and positive values are kept as they were saved.
          if (LocalConfigData.LocalFilter.NSOorderby < 0) { LocalConfigData.LocalFilter.NSOorderby = 0; }

        }
      }

    /// <summary>
    /// This is a relative folder that the constructor joins under CommonApplicationData. It already
    /// contains an inner backslash, so the constructor adds only one separator on each side. It is
    /// static and read while every CConfigData is built, so a new value changes the defaults of
    /// later instances only.
    /// </summary>
    public static string SubDataFolder = "AlmeDexOBVARIX\\DPDashBoard";

    public static string XSLASSOSOFTWARE = "FoglioStileAssoSoftware.xsl";
    public static string XSLAdEPA = "FatturaPA.xsl";
    public static string XSLAdE = "Fatturaordinaria.xsl";
    public static string XSLVARHUB = "FoglioStileSemplificato.xsl";
    public static string XSLCUSTOM = "FoglioStileCustom.xsl";

    public static string XSDAdE = "SchemaFatturaPA.xsd";
    public static string XSLORDNSO = "NSOStylesheet.xsl";
    public static string XSDSIGCORE = "xmldsig-core-schema.xsd";

}

}
