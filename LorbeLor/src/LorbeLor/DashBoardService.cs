/*
 * Runs as a Windows service whose timer, on each tick, reloads two XML settings files: the company
 * list and the per-company database versions. It then starts two worker threads that share that
 * list. Each worker claims companies one at a time under a lock and connects through the native
 * library. For each claimed company it imports the invoice XML files found in the company folder,
 * adding attachments named in a side-car index file. Each result is logged, and rejected files go
 * to a subfolder. The timer stays stopped until both workers have finished, and then the updated
 * version settings are written back. OnStop signals the workers through a shared event.
 */
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.SyriRex;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration.Install;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Timers;
using System.Xml;

namespace LorbeLor
{
    public class DashBoardService : ServiceBase
    {

        /// <summary>
        /// Its interval comes from the settings file in minutes and is converted to milliseconds.
        /// </summary>
        private System.Timers.Timer theTimer;
        /// <summary>
        /// Holds the workers of the current tick so that both the tick handler and OnStop can join
        /// them.
        /// </summary>
        private List<Thread> listThread;
        /// <summary>
        /// Set by a "-d" start argument. When true, every message also goes to the general log
        /// file, not only the errors.
        /// </summary>
        private bool IsDebug;
        /// <summary>
        /// When true, WriteLog also echoes each line to the console. OnStart sets it to false.
        /// </summary>
        private bool ActivateConsoleLogger;
        private ServiceCfg serviceCfg;
        private ServiceCfgDB serviceCfgDB;

        /// <summary>
        /// OnStop sets this event, and each worker tests it before claiming the next company.
        /// </summary>
        protected ManualResetEvent m_shutdownEvent = null;
        /// <summary>
        /// The time a worker waits on the shutdown event before each company, so every company
        /// costs up to 10 seconds even without a stop request.
        /// </summary>
        protected TimeSpan m_delay;

        /// <summary>
        /// Both workers walk the same company list, so this count only adds parallel companies. It
        /// does not split the list.
        /// </summary>
        private const int MAXNUMOFTHREAD = 2;

        private System.ComponentModel.IContainer components;

        public DashBoardService()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Win32 imports for INI reading, console allocation, file opening and redirection of
        /// standard handles.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Unicode)]
        private static extern int GetPrivateProfileString(string Section,
                                                          string Key, string Default,
                                                          StringBuilder RetVal,
                                                          int Size,
                                                          string FilePath);

        [System.Runtime.InteropServices.DllImport("kernel32.dll",
           EntryPoint = "AllocConsole")]
        private static extern bool AllocConsole();

        [System.Runtime.InteropServices.DllImport("kernel32.dll",
               SetLastError = true,
               EntryPoint = "CreateFile")]
        private static extern nint CreateFile(
               string lpFileName,
               [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)] DesiredAccess dwDesiredAccess,
               [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)] FileShare dwShareMode,
               uint lpSecurityAttributes,
               [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)] FileMode dwCreationDisposition,
               [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)] FileAttributes dwFlagsAndAttributes,
               uint hTemplateFile);

        /// <summary>
        /// Values match the Win32 GENERIC_READ, GENERIC_WRITE, GENERIC_EXECUTE and GENERIC_ALL
        /// access rights.
        /// </summary>
        [Flags]
        private enum DesiredAccess : uint
        {
            GenericRead = 0x80000000,
            GenericWrite = 0x40000000,
            GenericExecute = 0x20000000,
            GenericAll = 0x10000000
        }

        /// <summary>
        /// Values match the Win32 STD_INPUT_HANDLE, STD_OUTPUT_HANDLE and STD_ERROR_HANDLE
        /// identifiers.
        /// </summary>
        private enum StdHandle : int
        {
            Input = -10,
            Output = -11,
            Error = -12
        }

        [System.Runtime.InteropServices.DllImport("kernel32.dll",
                       SetLastError = true, EntryPoint = "SetStdHandle")]
        private static extern bool SetStdHandle(
              StdHandle nStdHandle,
              nint hHandle);

        //
        // Summary:
        //     When implemented in a derived class, executes when a Start command is sent
        //     to the service by the Service Control Manager (SCM) or when the operating system
        //     starts (for a service that starts automatically). Specifies actions to take
        //     when the service starts.
        //
        // Parameters:
        //   args:
        //     Data passed by the start command.
        protected override void OnStart(string[] args)
        {
            // The flags are reset first, so only the arguments of this start decide them. The
            // match is case-insensitive, so "-D" also works.
            IsDebug = false;
            ActivateConsoleLogger = false;
            if (args.Length > 0)
            {
                foreach (string s in args)
                {
                    if (s.ToLower().Equals("-d"))
                    {
                        IsDebug = true;
                    }
                }
            }

            // Ten seconds, used by DoWork as the wait before each company.
            m_delay = new TimeSpan(0, 0, 0, 10, 0);

            EventLog.WriteEntry("Avvio servizio AlmeDex OBVARIX Invoice Dash Board.");


            WriteLog("Avvio servizio", Thread.CurrentThread.ManagedThreadId);
            // The data folder is created before anything is logged to it or read from it.
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath))
            {
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath);
            }
            m_shutdownEvent = new ManualResetEvent(false);
            theTimer = new System.Timers.Timer();
            theTimer.Elapsed += new System.Timers.ElapsedEventHandler(TheTimer_Elapsed);
            listThread = new List<Thread>();

            // If the versions file is missing, an empty object is kept, so workers always have a
            // version store to update.
            serviceCfgDB = new ServiceCfgDB();
            if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXml2Name))
            {
                serviceCfgDB = serviceCfgDB.Deserialize(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXml2Name);
            }

            serviceCfg = new ServiceCfg();
            // Deserialize returns null on a missing or unreadable file. The null branch below then
            // falls back to the default interval.
            serviceCfg = serviceCfg.Deserialize(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXmlName);
            if (serviceCfg != null)
            {
                try
                {
                    // Minutes become milliseconds, so the default of 30 gives 1,800,000. A value
                    // of 0 or below makes the Interval setter throw, and the catch then uses 30
                    // minutes.
                    theTimer.Interval = serviceCfg.TimerInterval * 60000;
                }
                catch (Exception)
                {
                    theTimer.Interval = 1800000;
                }
            }
            else
            {
                theTimer.Interval = 1800000;
            }
            // Logs the interval back in minutes, e.g. 1,800,000 / 60000 = 30.
            WriteLog("Intervallo timer = " + (theTimer.Interval / 60000).ToString(), Thread.CurrentThread.ManagedThreadId);
            WriteLog("Avvio timer", Thread.CurrentThread.ManagedThreadId);
            try
            {
                theTimer.Start();
            }
            catch (Exception ex)
            {
                EventLog.WriteEntry("Timer start : errore in fase di esecuzione : " + ex.Message);
                WriteLog("Errore in fase di avvio timer : " + ex.Message, Thread.CurrentThread.ManagedThreadId, "", true);
            }
        }


        /// <summary>
        /// Both files are read again on every tick, so edits to them take effect without a restart.
        /// When the company file cannot be read, the timer is not stopped and the tick is only
        /// logged as an error.
        /// </summary>
        private void TheTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                if (serviceCfg == null)
                {
                    // A null object from an earlier failed read is replaced only so that
                    // Deserialize can be called on it. The method returns a fresh object either
                    // way.
                    serviceCfg = new ServiceCfg();
                }
                if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXml2Name))
                {
                    serviceCfgDB = serviceCfgDB.Deserialize(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXml2Name);
                }

                serviceCfg = serviceCfg.Deserialize(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXmlName);
                if (serviceCfg != null)
                {
                    WriteLog("Timer stop", 0);
                    // The timer is stopped while the workers run so that a long batch cannot
                    // overlap the next tick. It is started again at the end of this branch, or by
                    // the catch below when an exception comes first.
                    theTimer.Stop();
                    WriteLog("Timer stopped", 0);
                    // Flags from a previous run are cleared so that every company can be claimed
                    // again in this tick.
                    foreach (CompanyItem ci in serviceCfg.CompanyItems)
                    {
                        WriteLog("Set processing off - item : " + ci.ID.ToString(), 0);
                        ci.SetOnProcessing(false);
                    }
                    WriteLog("Before thread start", 0);
                    for (Int32 i = 0; i < MAXNUMOFTHREAD; i++)
                    {
                        Thread thr;
                        thr = new Thread(new ThreadStart(DoWork));
                        // As background threads, workers do not keep the process alive if the
                        // service host ends.
                        thr.IsBackground = true;
                        listThread.Add(thr);
                        try
                        {
                            thr.Start();
                            WriteLog("Thread started id : " + thr.ManagedThreadId.ToString(), thr.ManagedThreadId);
                        }
                        catch (Exception ex)
                        {
                            WriteLog("*** Thread started FAILED **** id : " + thr.ManagedThreadId.ToString() + " - " + ex.Message, thr.ManagedThreadId);
                        }
                    }
                    // This blocks the tick until every worker has walked the whole list. That is
                    // why the timer was stopped above.
                    for (Int32 i = 0; i < MAXNUMOFTHREAD; i++)
                    {
                        listThread[i].Join();
                        WriteLog("Wait thread state = " + listThread[i].ThreadState.ToString(), listThread[i].ManagedThreadId);
                    }
                    // Clearing the list lets the next tick add its workers at indexes 0 and 1
                    // again.
                    listThread.Clear();

                    // Version entries that workers added or changed are persisted only when at
                    // least one exists. An empty store leaves the file as it is.
                    if (serviceCfgDB.CompanyItemsDB.Count > 0)
                    {
                        serviceCfgDB.Serialize(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcCfgXml2Name);
                    }
                    WriteLog("Timer restart", 0);
                    theTimer.Start();
                }
                else
                {
                    EventLog.WriteEntry("Timer elapsed : impossibile leggere il file di configurazione.");
                    WriteLog("Impossibile leggere il file di configurazione.", Thread.CurrentThread.ManagedThreadId, "", true);
                }
            }
            catch (Exception ex)
            {
                EventLog.WriteEntry("Timer elapsed : errore in fase di esecuzione : " + ex.Message);
                WriteLog("Errore in fase di esecuzione timer : " + ex.Message, Thread.CurrentThread.ManagedThreadId, "", true);
                // Restarts the timer, since the exception may have come after the Stop call above.
                theTimer.Start();
            }
        }

        /// <summary>
        /// The worker body started twice per tick. It walks every company in the shared list and
        /// skips any company that the other worker already claimed. For each claimed company it
        /// connects, updates the stored database version, imports every matching XML file and logs
        /// each result. A company stays claimed until the next tick resets the flags, including
        /// when its connection or folder read fails.
        /// </summary>
        public void DoWork()
        {
            string dataEmissioneFattura = "";
            string numeroFattura = "";
            string idHub = "";
            string statoFattura = "";
            string tipoDocumento = "";
            string progressivo = "";
            string numeroRegistrazione = "";
            string regIVA = "";
            string extKey = "";
            Int32 verDB = -1;
            Int32 n = 0;


            WriteLog("DoWork enter", Thread.CurrentThread.ManagedThreadId);

            foreach (CompanyItem ci in serviceCfg.CompanyItems)
            {
                // WaitOne returns true only when OnStop has set the event. Otherwise it returns
                // false after the full delay, and the worker goes on to claim the company.
                if (m_shutdownEvent.WaitOne(m_delay, true))
                {
                    break;
                }
                // The test and the claim are one step, so that two workers cannot both take a company.
                lock (ci)
                {
                    if (ci.GetIsProcessing())
                    {
                        continue; //già in elaborazione
                    }

                    ci.SetOnProcessing(true);
                }

                //accedo al database
                string paramTest = "<PARAM><CONTYPE>odbc</CONTYPE><STRCOM></STRCOM><STRDIT>" + System.Security.SecurityElement.Escape(ci.ConnStr) + "</STRDIT ><SER></SER><CODDIT></CODDIT><ESER></ESER><USER>SPPSVC</USER><IDFIS></IDFIS><KEY1></KEY1><KEY2></KEY2><KEY3></KEY3><FLAGS></FLAGS></PARAM>";

                // The version stored in the versions file for this company. The code below treats
                // -1 as meaning no entry exists yet.
                verDB = serviceCfgDB.FindElement(ci.ID);
                WriteLog("VerDB (CfgDB) = " + verDB.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());

                // The second argument is true when the stored version is behind the expected
                // release. A return value of 0 is treated as success, and any other value skips
                // the company.
                n = MainDllUtl.iLibraryInit(paramTest, verDB < AlmeDex.OBVARIX.DashBoard.Common.DataModule.ExpectedDBRel, false, true); // !!! UNICODE !!!
                if (n == 0)
                {
                    WriteLog("Connected", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                    //verifica versione database
                    try
                    {
                        WriteLog("VerDB (CfgDB) = " + verDB.ToString() + " expected = " + AlmeDex.OBVARIX.DashBoard.Common.DataModule.ExpectedDBRel.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                        // On a successful connection the stored version is raised to the expected
                        // release: a new entry is added when none exists, and an existing one is
                        // updated. The file is written by the tick handler after both workers
                        // finish.
                        if (verDB < AlmeDex.OBVARIX.DashBoard.Common.DataModule.ExpectedDBRel)
                        {
                            if (verDB == -1)
                            {
                                WriteLog("Before insert dbver", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                                serviceCfgDB.CompanyItemsDB.Add(new CompanyItemDB(ci.ID, AlmeDex.OBVARIX.DashBoard.Common.DataModule.ExpectedDBRel));
                                WriteLog("After insert dbver", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            }
                            else
                            {
                                WriteLog("Before update", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                                if (serviceCfgDB == null)
                                {
                                    WriteLog("serviceCfgDB = NULL", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                                }
                                if (serviceCfgDB.CompanyItemsDB == null)
                                {
                                    WriteLog("serviceCfgDB.CompanyItemsDB = NULL", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                                }
                                serviceCfgDB.SetDbVerById(ci.ID, AlmeDex.OBVARIX.DashBoard.Common.DataModule.ExpectedDBRel);
                                WriteLog("After update dbrel", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        // A failed version update is only logged, and the files are still
                        // imported.
                        WriteLog("Update dbver (" + ci.ID.ToString() + ") failed : " + ex.Message, Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                    }
                    //controllo esiten i file con estensione .xml
                    WriteLog("DoWork processing item " + ci.ID.ToString() + ",path = " + ci.FilePath, Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                    string[] files;
                    try
                    {
                        // Only the top folder is searched. An index file such as "a.xml.index" has
                        // the extension ".index", so the "*.xml" pattern does not return it.
                        files = Directory.GetFiles(ci.FilePath, "*.xml", SearchOption.TopDirectoryOnly);
                    }
                    catch (Exception ex)
                    {
                        // A missing or unreachable folder skips the company for this tick.
                        WriteLog("DoWork error reading folder " + ci.FilePath + " : " + ex.Message, Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                        continue;
                    }
                    WriteLog("DoWork find " + files.Count().ToString() + " files", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                    foreach (string file in files)
                    {
                        // A file is accepted when its name matches any of the three patterns. A
                        // rejected name is logged with code -10 and left in place, so it is seen
                        // again on the next tick.
                        if (!AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fattura.Match(Path.GetFileName(file)).Success &&
                            !AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf.Match(Path.GetFileName(file)).Success &&
                            !AlmeDex.OBVARIX.DashBoard.Common.Utility.regex_fatt_cf2.Match(Path.GetFileName(file)).Success)
                        {
                            //Nome non valido
                            WriteLog("DoWork non-compliant file name (" + Path.GetFileName(file) + ")", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                            paramTest = "<PARAM><IDCOMPANY>" + ci.ID.ToString() + "</IDCOMPANY><NOMEXML>" + Path.GetFileName(file) + "</NOMEXML><RETCODE>-10</RETCODE><EMSG>Nome del file non conforme.</EMSG></PARAM>";
                            MainDllUtl.iFEImportSvcLog(paramTest);
                            continue;
                        }

                        WriteLog("DoWork processing file " + Path.GetFileName(file), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                        // Each file starts with no index data, so one without an index file is not
                        // imported with the previous file's.
                        tipoDocumento = idHub = dataEmissioneFattura = numeroFattura = numeroRegistrazione = progressivo = regIVA = statoFattura = extKey = "";
                        // The index file is the invoice's full name with ".index" appended, e.g.
                        // "a.xml" pairs with "a.xml.index".
                        if (File.Exists(file + ".index"))
                        {
                            WriteLog("DoWork find " + file + ".index file", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            var idx = new AlmeDex.OBVARIX.Utilities.CXmlIndexFileBase();
                            idx = idx.DeserializzaBase(file + ".index");
                            if (idx != null)
                            {
                                tipoDocumento = idx.DocumentType;
                                idHub = idx.IdHub;
                                dataEmissioneFattura = idx.InvoiceDate;
                                numeroFattura = idx.InvoiceNumber;
                                numeroRegistrazione = idx.NumTesDoc;
                                progressivo = idx.NumMovCo;
                                regIVA = idx.RegIVA;
                                // A missing status defaults to eight zeros. When the first six
                                // characters are not all zeros, they are replaced and the last two
                                // are kept: "12345678" becomes "00000078". Both Substring calls
                                // need at least eight characters.
                                statoFattura = string.IsNullOrEmpty(idx.StatoFat) ? "00000000" : idx.StatoFat;
                                if (!statoFattura.Substring(0, 6).Equals("000000"))
                                { //correzione 3 fatture errate 1/9/2022
                                    statoFattura = "000000" + statoFattura.Substring(6, 2);
                                }
                                extKey = idx.ExtKey;
                                if (!string.IsNullOrEmpty(idx.AttachName))
                                {
                                    // The attachment name is resolved against the invoice's
                                    // folder. A name that leads outside that folder yields null
                                    // and is not attached.
                                    string attachPath = ResolveAttachmentPath(file, idx.AttachName);
                                    if (attachPath != null && File.Exists(attachPath))
                                    {
                                        var doc = new XmlDocument();
                                        // With no resolver, the invoice XML is loaded without
                                        // fetching external DTDs or entities.
                                        doc.XmlResolver = null;
                                        try
                                        {
                                            doc.Load(file);
                                            XmlNodeList fatturaBodyNodeList = doc.GetElementsByTagName("FatturaElettronicaBody");
                                            // The attachment is added only when the invoice has
                                            // exactly one body element. A file with several bodies
                                            // is only logged.
                                            if (fatturaBodyNodeList.Count == 1)
                                            {
                                                XmlElement attachNode = doc.CreateElement("Allegati");
                                                XmlElement attachNode2 = doc.CreateElement("NomeAttachment");
                                                attachNode2.InnerText = Path.GetFileName(idx.AttachName);
                                                attachNode.AppendChild(attachNode2);
                                                XmlElement attachNode3 = doc.CreateElement("FormatoAttachment");
                                                // The format is the extension without its dot, e.g.
                                                // "doc.pdf" gives "pdf". A name with no extension
                                                // makes Substring(1) throw, which the catch logs
                                                // before anything is saved.
                                                attachNode3.InnerText = Path.GetFileName(Path.GetExtension(idx.AttachName).Substring(1));
                                                attachNode.AppendChild(attachNode3);
                                                XmlElement attachNode4 = doc.CreateElement("DescrizioneAttachment");
                                                attachNode4.InnerText = Path.GetFileName(idx.AttachDescr);
                                                attachNode.AppendChild(attachNode4);
                                                XmlElement attachNode5 = doc.CreateElement("Attachment");
                                                byte[] myByteArray = File.ReadAllBytes(attachPath);
                                                // The attachment's bytes are embedded as Base64 text
                                                // inside the new element.
                                                attachNode5.InnerText = System.Convert.ToBase64String(myByteArray);
                                                attachNode.AppendChild(attachNode5);
                                                fatturaBodyNodeList[0].AppendChild(attachNode);
                                                // The invoice is rewritten in place, so the
                                                // attachment is part of the file passed to the
                                                // import below.
                                                doc.Save(file);
                                            }
                                            else
                                            {
                                                WriteLog("Error attaching file " + idx.AttachName + " : elemento FatturaElettonicaBody non trovato.", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            WriteLog("Error attaching file " + idx.AttachName + " : " + ex.Message, Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                                        }
                                    }
                                }
                                // The index object is disposed only after all its fields have been
                                // copied or used.
                                idx.Dispose();
                            }
                        }
                        else
                        {
                            WriteLog("DoWork not find " + file + ".index file", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                        }


                        // Values from the index file, or empty strings when there is none, are
                        // joined into the parameter string for the import call. TIPO is always
                        // "V".
                        paramTest = "<PARAM>" + "<FILE>" + file + "</FILE><TNUM>" + numeroRegistrazione +
                        "</TNUM><NUM>" + progressivo + "</NUM>" +
                        "<REG>" + regIVA + "</REG>" +
                        "<TIPO>V</TIPO>" +
                        "<STATUS>" + statoFattura + "</STATUS>" +
                        "<DTRIC></DTRIC><INUM>" + numeroFattura + "</INUM><IDATE>" + dataEmissioneFattura + "</IDATE><ITYPE>" + tipoDocumento + "</ITYPE><IDHUB>" + idHub + "</IDHUB><EXTKEY>" + extKey + "</EXTKEY></PARAM>";
                        Int32 ret = MainDllUtl.iSetInvoiceToDB(paramTest); // !!! UNICODE !!!

                        // The name logged to the import log drops one extension, or two for
                        // ".p7m": "a.xml" and "a.xml.p7m" both give "a".
                        string filenameProcessed = Path.GetExtension(file).ToLower().Equals(".p7m") ? Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(file)) : Path.GetFileNameWithoutExtension(file);
                        // Only a return value of 0 counts as success. Every other code, including
                        // the warning code 1, logs the error and moves the file to "rejected".
                        if (ret == 0)
                        {
                            // The unlock call runs only when the index file supplied a movement
                            // number.
                            if (!string.IsNullOrEmpty(progressivo))
                            {
                                //Sblocco PNTesChiaviDett
                                paramTest = "<PARAM><NMOVCO>" + progressivo + "</NMOVCO><NOMEXML>" + Path.GetFileName(file) + "</NOMEXML></PARAM>";
                                MainDllUtl.LockSPPFE(paramTest);
                            }

                            paramTest = "<PARAM><IDCOMPANY>" + ci.ID.ToString() + "</IDCOMPANY><NOMEXML>" + filenameProcessed + "</NOMEXML><RETCODE>0</RETCODE><EMSG></EMSG></PARAM>";
                            WriteLog("DoWork insert into FESvcLog : param = " + paramTest, Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            WriteLog("DoWork file " + Path.GetFileName(file) + " importato correttamente. IDcustomer = " + ci.ID.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            MainDllUtl.iFEImportSvcLog(paramTest);
                        }
                        else
                        {
                            string datoRet = "Errore generico.";
                            // Known codes become readable messages for the import log. Any other
                            // code keeps "Errore generico.".
                            switch (ret)
                            {
                                case -1101:
                                    datoRet = "Stringa xml dei parametri vuota (errore di programmazione)";
                                    break;
                                case -1100:
                                    datoRet = "Errore in lettura della stringa xml dei parametri (errore di programmazione)";
                                    break;
                                case 1:
                                    datoRet = "WARNING : cancellazione del file xml (dopo inserimento riuscito) fallito";
                                    break;
                                case -1:
                                    datoRet = "Nome file xml vuoto (empty string)";
                                    break;
                                case -2:
                                    datoRet = "Errore lettura file xml";
                                    break;
                                case -3:
                                    datoRet = "Errore inserimento record nel database (eseguita rollback)";
                                    break;
                                case -4:
                                    datoRet = "Errore nome file xml duplicato (già presente nell'elenco delle fatture importate)";
                                    break;
                                case -5:
                                    datoRet = "File non acquisito per mancanza partita iva/codice fiscale del cessionario/committente";
                                    break;
                                default:
                                    break;
                            }

                            paramTest = "<PARAM><IDCOMPANY>" + ci.ID.ToString() + "</IDCOMPANY><NOMEXML>" + filenameProcessed + "</NOMEXML><RETCODE>" + ret.ToString() + "</RETCODE><EMSG>" + datoRet + "</EMSG></PARAM>";
                            WriteLog("DoWork Errore importazione file " + Path.GetFileName(file) + " : " + datoRet + " IDcustomer = " + ci.ID.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                            MainDllUtl.iFEImportSvcLog(paramTest);

                            //spostamento file
                            if (!Directory.Exists(Path.GetDirectoryName(file) + "\\rejected"))
                            {
                                Directory.CreateDirectory(Path.GetDirectoryName(file) + "\\rejected");
                            }
                            try
                            {
                                // An older file with the same name is deleted first, because
                                // File.Move throws when the destination exists.
                                if (File.Exists(Path.GetDirectoryName(file) + "\\rejected\\" + Path.GetFileName(file)))
                                {
                                    File.Delete(Path.GetDirectoryName(file) + "\\rejected\\" + Path.GetFileName(file));
                                }
                                File.Move(file, Path.GetDirectoryName(file) + "\\rejected\\" + Path.GetFileName(file));
                                WriteLog("DoWork File " + Path.GetFileName(file) + " spostato nella cartella Rejected. IDcustomer = " + ci.ID.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                            }
                            catch (Exception ex)
                            {
                                WriteLog("DoWork Errore spostamento file " + Path.GetFileName(file) + " : " + ex.Message + " IDcustomer = " + ci.ID.ToString(), Thread.CurrentThread.ManagedThreadId, ci.ID.ToString(), true);
                            }
                        }
                    }
                }
                else
                {
                    // A failed connection skips all of the company's files for this tick and is
                    // recorded in both the service log and the event log.
                    WriteLog("DoWork processing item " + ci.ID.ToString() + " error LibraryInit = " + n.ToString() + ". Operation interrupted with error", Thread.CurrentThread.ManagedThreadId, ci.ID.ToString());
                    EventLog.WriteEntry("Errore Inizializzazione database (LibratyInit) : " + n.ToString() + Environment.NewLine + "Operazione interrotta con errore.");
                }
            }
            WriteLog("DoWork exit", Thread.CurrentThread.ManagedThreadId);
        }

        /// <summary>
        /// Returns the full path of an attachment only if it lies inside the invoice's folder, and
        /// null otherwise or on any path error. With the invoice at C:\in\a.xml, "doc.pdf" gives
        /// C:\in\doc.pdf, while "..\x.pdf" gives C:\x.pdf, which fails the prefix test and returns
        /// null. The trailing separator keeps C:\in2\... from passing as a child of C:\in.
        /// </summary>
        private static string ResolveAttachmentPath(string invoiceFile, string attachName)
        {
            try
            {
                string baseDir = Path.GetFullPath(Path.GetDirectoryName(invoiceFile));
                if (!baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    baseDir += Path.DirectorySeparatorChar;
                }
                string fullPath = Path.GetFullPath(Path.Combine(baseDir, attachName));
                return fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) ? fullPath : null;
            }
            catch (Exception)
            {
                return null;
            }
        }

        private void DbConnComuni_OnError(object sender, AlmeDex.OBVARIX.Database.DBConnection.OnErrorEventArgs e)
        {
            // Messages longer than 1000 characters are cut to their first 1000 before logging.
            string msg = e.Message.Length >= 1000 ? e.Message.Substring(0, 1000) : e.Message;
            WriteLog("Errore connessione : " + msg, Thread.CurrentThread.ManagedThreadId, "", true);
        }

        private void DbTableDitte_OnError(object sender, AlmeDex.OBVARIX.Database.DBTableObj.OnErrorEventArgs e)
        {
            // The same as above, but the cut is at 1010 characters.
            string msg = e.Message.Length >= 1010 ? e.Message.Substring(0, 1010) : e.Message;
            WriteLog("Errore sql : " + msg, Thread.CurrentThread.ManagedThreadId, "", true);
        }

        private void DbConnSrv_OnError(object sender, AlmeDex.OBVARIX.Database.DBConnection.OnErrorEventArgs e)
        {
            EventLog.WriteEntry("Errore oggetto connessione : " + Environment.NewLine + e.Message);
        }

        /// <summary>
        /// Every call opens the log file, appends one line and closes it again, so no handle is
        /// held between calls. With -d, each message goes to the general log file. Errors are also
        /// appended to the error file even without -d. Any failure, such as another thread holding
        /// the file, is swallowed, so logging never stops the caller but that line is lost.
        /// </summary>
        private void WriteLog(string msg, Int32 threadId, string idn = "", bool isError = false)
        {
            if (string.IsNullOrEmpty(msg))
            {
                // An empty or null message writes nothing.
                return;
            }
            try
            {
                string dataLog = System.DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff");
                // Placeholder {3} is the company id and {2} the message, giving the layout "[time]
                // Thread id (company) : message".
                string sRet = string.Format("[{0}] Thread {1} ({3}) : {2}", dataLog, threadId, msg, idn);
                if (ActivateConsoleLogger)
                {
                    Console.WriteLine(sRet);
                }
                //log service log
                StreamWriter sw = null;
                if (IsDebug)
                {
                    sw = new System.IO.StreamWriter(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcLogFileName, true);
                    sw.WriteLine(sRet);
                }
                if (isError)
                {
                    if (sw != null)
                    {
                        sw.Flush();
                        sw.Close();
                        sw.Dispose();
                        sw = null;
                    }
                    //se messaggio di errore aggiugo su file di err
                    sw = new System.IO.StreamWriter(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcSubPath + "\\" + AlmeDex.OBVARIX.DashBoard.Common.Utility.SvcErrFileName, true);
                    sw.WriteLine(sRet);
                }
                if (sw != null)
                {
                    sw.Flush();
                    sw.Close();
                    sw.Dispose();
                    sw = null;
                }
            }
            catch (Exception)
            {

            }
        }

        //
        // Summary:
        //     When implemented in a derived class, executes when a Stop command is sent to
        //     the service by the Service Control Manager (SCM). Specifies actions to take
        //     when a service stops running.
        protected override void OnStop()
        {
            // Setting the event makes each worker stop before claiming its next company. A worker
            // in the middle of a company finishes that company's files first.
            m_shutdownEvent.Set();
            if (listThread != null)
            {
                foreach (Thread t in listThread)
                {
                    // Waits up to 10 seconds per worker, so a stop can take about 20 seconds
                    // before returning even if the workers are still running.
                    t.Join(10000);
                }
                listThread.Clear();
            }
            base.OnStop();
        }

        //
        // Summary:
        //     Clean up any resources being used.
        //
        // Parameters:
        //   disposing:
        //     true to release both managed and unmanaged resources; false to release only
        //     unmanaged resources.
        protected override void Dispose(bool disposing)
        {
            // Releases designer components only on an explicit dispose, and the base class is
            // always disposed as well.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.ServiceName = "LorbeLor";
        }

    }

    static class Program
    {
        static void Main(string[] args)
        {
            // Hands the service instance to the Service Control Manager, which calls OnStart and
            // OnStop.
            System.ServiceProcess.ServiceBase.Run(new DashBoardService());
        }
    }

}
