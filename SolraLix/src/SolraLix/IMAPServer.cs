using AlmeDex.OBVARIX.Rijndael;
using MailKit;
using MailKit.Net.Imap;
using MailKit.Search;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Security.Authentication;
using SOLROTIALogger = AlmeDex.OBVARIX.Logger.DPSLogger;

namespace SolraLix
{
    /// <summary>
    ///     Downloads the messages of an IMAP folder that pass DownlFilter, one OnDownloadMessage
    ///     each; the counterpart of SMTPServer, with the same settings and error handling.
    /// </summary>
    public class IMAPServer : Component
    {
        #region "const - static - events"

        /// <summary>
        /// Carries connect/disconnect/download failures.
        /// </summary>
        public class OnErrorEventArgs : EventArgs
        {
            public string Message { get; }

            public OnErrorEventArgs(string error)
            {
                Message = error;
            }
        }

        /// <summary>
        /// One downloaded message: its uid in ifolder and the message in mailMessage.eMailMsg.
        /// </summary>
        public class OnDownlMessageEventArgs : EventArgs
        {
            public UniqueId Uid { get; }

            public MailMessage mailMessage { get; }

            public OnDownlMessageEventArgs(UniqueId uid, MailMessage mailmessage)
            {
                Uid = uid;
                mailMessage = mailmessage;
            }
        }

        /// <summary>
        /// Raised once a folder has been read; TotalDownloaded counts the messages handed on.
        /// </summary>
        public class OnDownloadCompleteEventArgs : EventArgs
        {
            public int TotalDownloaded { get; }

            public OnDownloadCompleteEventArgs(int total)
            {
                TotalDownloaded = total;
            }
        }

        public delegate void OnErrorEventHandler(object sender, OnErrorEventArgs e);

        public delegate void OnDownloadMessageEventHandler(object sender, OnDownlMessageEventArgs e);

        public delegate void OnDownloadCompleteEventHandler(object sender, OnDownloadCompleteEventArgs e);

        [Category("AlmeDex"), Description("Occurs when the connect/disconnect/download action fail.")]
        public event OnErrorEventHandler OnError;

        [Category("AlmeDex"), Description("Occurs for each email message downloaded.")]
        public event OnDownloadMessageEventHandler OnDownloadMessage;

        [Category("AlmeDex"), Description("Occurs when the download of a folder is complete.")]
        public event OnDownloadCompleteEventHandler OnDownloadComplete;
        #endregion

        /// <summary>
        ///     class for imap service
        /// </summary>
        public ImapClient imapClient = new ImapClient();

        /// <summary>
        /// The folder DownloadMessage reads, open for writing so that handlers can flag messages.
        /// </summary>
        public IMailFolder ifolder;

        private string name;
        private string imapUsrPasswd;

        public IMAPServer()
        {
        }

        public IMAPServer(IContainer container)
        {
            container.Add(this);
        }

        [Browsable(false)]
        public string Name
        {
            get
            {
                if (Site != null)
                {
                    name = Site.Name;
                }
                return name;
            }
            set
            {
                if (Site != null)
                {
                    Site.Name = value;
                }
                name = value;
            }
        }

        [Category("AlmeDex"), Description("Get or set the name/address of the imap server")]
        public string ImapServer { get; set; }

        [Category("AlmeDex"), Description("Get or set the port number on which the server responds")]
        public int ImapPort { get; set; }

        [Category("AlmeDex"), Description("Get or set the name of the user to login to server")]
        public string ImapUsr { get; set; }

        [Category("AlmeDex"), Description("Get or set the password for the user to login to server")]
        public string ImapUsrPasswd
        {
            // Kept encrypted like SMTPServer's password.
            get { return RijndaelAlg.DeCryptData(imapUsrPasswd); }
            set { imapUsrPasswd = RijndaelAlg.EncryptData(value); }
        }

        [Category("AlmeDex"), Description("Get or set the security ssl protocol for connect to server")]
        public SslProtocols SslProtocols { get; set; } = SslProtocols.Tls | SslProtocols.Tls11 | SslProtocols.Tls12;

        [Category("AlmeDex"), Description("Get or set the debug loggin on/off")]
        public bool ActiveDebugLog { get; set; }

        [Category("AlmeDex"), Description("Get or set if the messages are deleted from the server when marked")]
        public bool DeleteMsgFromServer { get; set; }

        [Category("AlmeDex"), Description("Get or set when the downloaded messages are marked")]
        public TimingMarkingOperation MarkingOperation { get; set; }

        /// <summary>
        /// Filters of the next DownloadMessage, in order; Connect empties the list.
        /// </summary>
        [Browsable(false)]
        public List<CDownlFilter> DownlFilter { get; } = new List<CDownlFilter>();

        /// <summary>
        /// Counters of the download; the caller clears them and counts the messages it handles.
        /// </summary>
        [Browsable(false)]
        public IMAPDownlResult ImapDownlResults { get; } = new IMAPDownlResult();

        [Browsable(false)]
        public bool IsConnected
        {
            get { return imapClient != null && imapClient.IsConnected; }
        }

        public virtual void OnErrorEvent(OnErrorEventArgs e)
        {
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.Error, "OnError : " + e.Message);
            OnError?.Invoke(this, e);
        }

        /// <summary>
        ///     Open a connection to imap service
        /// </summary>
        /// <returns>0 on success</returns>
        public int Connect()
        {
            return Connect(ImapServer, ImapPort, ImapUsr, ImapUsrPasswd, SslProtocols, ActiveDebugLog);
        }

        /// <summary>
        /// Open a connection to imap service and log in: 0 on success, else 1 and OnError.
        /// </summary>
        public int Connect(string serverName, int serverPort, string serverUser, string serverUsrPwd, SslProtocols protocol, Boolean IsDebugOn)
        {
            if (string.IsNullOrEmpty(serverName) || serverPort <= 0 || string.IsNullOrEmpty(serverUser) || string.IsNullOrEmpty(serverUsrPwd))
            {
                if (DesignMode)
                {
                    throw new Exception("Dati per la connessione no settati o non validi");
                }
                OnErrorEvent(new OnErrorEventArgs("Dati per la connessione no settati o non validi"));
                return 1;
            }

            DownlFilter.Clear();
            if (imapClient != null)
            {
                if (imapClient.IsConnected)
                {
                    imapClient.Disconnect(true);
                }
                imapClient.Dispose();
            }
            ifolder = null;
            imapClient = IsDebugOn ? new ImapClient(new SOLROTIAProtocolLogger()) : new ImapClient();
            try
            {
                // As in SMTPServer: Ssl2 and Ssl3 are stripped, and nothing left keeps the client's default.
                SslProtocols allowedProtocols = protocol & ~(SslProtocols.Ssl2 | SslProtocols.Ssl3);
                if (allowedProtocols != SslProtocols.None)
                {
                    imapClient.SslProtocols = allowedProtocols;
                }
                imapClient.Connect(serverName, serverPort, MailKit.Security.SecureSocketOptions.Auto);
                imapClient.AuthenticationMechanisms.Remove("XOAUTH2");
                imapClient.Authenticate(serverUser, serverUsrPwd);
            }
            catch (Exception ex)
            {
                if (DesignMode)
                {
                    throw new Exception("Connessione fallita : " + ex.Message);
                }
                OnErrorEvent(new OnErrorEventArgs(ex.Message));
                return 1;
            }
            return IsConnected ? 0 : 1;
        }

        /// <summary>
        ///     close a previously opened connection to imap server: 0 on success, else 1 and OnError.
        /// </summary>
        public int DisConnect()
        {
            if (imapClient == null)
            {
                return 0;
            }
            try
            {
                if (imapClient.IsConnected)
                {
                    imapClient.Disconnect(true);
                }
            }
            catch (Exception ex)
            {
                if (DesignMode)
                {
                    throw new Exception("Disconnessione fallita : " + ex.Message);
                }
                OnErrorEvent(new OnErrorEventArgs("Disonnessione fallita : " + ex.Message));
                return 1;
            }
            return imapClient.IsConnected ? 1 : 0;
        }

        /// <summary>
        /// Reads the messages of a folder ("" or Inbox for the inbox, else a personal folder by
        /// name) that pass DownlFilter: OnDownloadMessage for each, marking by MarkingOperation,
        /// expunge when DeleteMsgFromServer, then OnDownloadComplete. A message that fails counts in
        /// ImapDownlResults.MailDownlFailed and ErrorMailDownl.
        /// </summary>
        /// <returns>0 on success, 1 if not connected, 2 if the folder cannot be read (and OnError)</returns>
        public int DownloadMessage(string folderName)
        {
            if (imapClient == null || !imapClient.IsAuthenticated)
            {
                return 1;
            }
            int total = 0;
            try
            {
                ifolder = string.IsNullOrEmpty(folderName) || folderName.Equals("inbox", StringComparison.OrdinalIgnoreCase) ? imapClient.Inbox
                    : imapClient.GetFolders(imapClient.PersonalNamespaces[0]).FirstOrDefault(f => f.Name.Equals(folderName, StringComparison.OrdinalIgnoreCase) || f.FullName.Equals(folderName, StringComparison.OrdinalIgnoreCase))
                      ?? throw new FolderNotFoundException(folderName);
                ifolder.Open(FolderAccess.ReadWrite);

                SearchQuery query = null;
                foreach (CDownlFilter filter in DownlFilter)
                {
                    SearchQuery item = filter.filterBy == FilterDownlBy.Sender ? SearchQuery.FromContains(filter.filterValue) : SearchQuery.HeaderContains(filter.filterValue, "");
                    query = query == null ? item : filter.Operator == FilterOperator.Or ? query.Or(item) : query.And(item);
                }

                foreach (UniqueId uid in ifolder.Search(query ?? SearchQuery.All))
                {
                    try
                    {
                        MailMessage mail = new MailMessage();
                        mail.eMailMsg = ifolder.GetMessage(uid);
                        total++;
                        OnDownloadMessage?.Invoke(this, new OnDownlMessageEventArgs(uid, mail));
                        if (MarkingOperation == TimingMarkingOperation.AfterDownload)
                        {
                            ifolder.AddFlags(uid, DeleteMsgFromServer ? MessageFlags.Seen | MessageFlags.Deleted : MessageFlags.Seen, true);
                        }
                    }
                    catch (Exception ex)
                    {
                        ImapDownlResults.MailDownlFailed++;
                        ImapDownlResults.ErrorMailDownl.Add("Messaggio " + uid.ToString() + " : " + ex.Message);
                    }
                }
                ifolder.Close(DeleteMsgFromServer);
            }
            catch (Exception ex)
            {
                OnErrorEvent(new OnErrorEventArgs(ex.Message));
                return 2;
            }
            OnDownloadComplete?.Invoke(this, new OnDownloadCompleteEventArgs(total));
            return 0;
        }
    }
}
