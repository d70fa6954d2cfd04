/*
 * Sends the contents of a MailMessage over SMTP with MailKit and reports each outcome through
 * integer return codes and events instead of exceptions; in design mode it throws instead. The
 * usual order is Connect, then SendMessage one or more times, then DisConnect; SendMessage needs
 * an open connection. Each send builds a new MimeMessage from the Message property, can serialise
 * it to .eml bytes for history, records the outcome in Message.mailExtraData, and raises
 * OnSendComplete or OnSendError. At construction, an INI file under common application data
 * decides whether protocol logging is on and whether it goes to a console. The password is stored
 * only in encrypted form and is decrypted on each read.
 */
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Rijndael;
using MailKit;
using MailKit.Net.Smtp;
using MimeKit;
using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Authentication;
using System.Text;
using static AlmeDex.OBVARIX.Logger.DPSLogger;
using SOLROTIALogger = AlmeDex.OBVARIX.Logger.DPSLogger;

namespace SolraLix
{
    /// <summary>
    ///     Summary description for SMTPServer.
    /// </summary>
    public class SMTPServer : Component
    {
        #region "const - static - events" /// *** FIELDS => CONST/STATIC/EVENTS ***

        /// <summary>
        /// Carries the text of a connect or disconnect failure, or of the missing-settings check in
        /// Connect.
        /// </summary>
        public class OnErrorEventArgs : EventArgs
        {
            public string Message { get; }

            public OnErrorEventArgs(string error)
            {
                this.Message = error;
            }
        }

        /// <summary>
        /// Hands subscribers the sent message as .eml bytes (empty when history is off), the name
        /// to save it under, the history type and the shared extra-data record.
        /// </summary>
        public class OnSendCompleteEventArgs : EventArgs
        {
            public string Message { get; }

            public string FileName { get; }

            public byte[] EmlFile { get; }

            public HistoryType SaveType { get; }

            public MailExtraData mailExtraData { get; }

            public OnSendCompleteEventArgs(string msg, string fname, byte[] eml, HistoryType saveType, MailExtraData mailextradata)
            {
                Message = msg;
                FileName = fname;
                EmlFile = eml;
                SaveType = saveType;
                mailExtraData = mailextradata;
            }
        }

        /// <summary>
        /// Carries the exception message of a failed send together with the extra-data record that
        /// SendMessage has already updated.
        /// </summary>
        public class OnSendErrorEventArgs : EventArgs
        {
            public string Message { get; }
            public MailExtraData mailExtraData { get; }

            public OnSendErrorEventArgs(string msg, MailExtraData mailextradata)
            {
                Message = msg;
                mailExtraData = mailextradata;
            }
        }

        public delegate void OnErrorEventHandler(object sender, OnErrorEventArgs e);

        public delegate void OnSendCompleteEventHandler(object sender, OnSendCompleteEventArgs e);

        public delegate void OnSendErrorEventHandler(object sender, OnSendErrorEventArgs e);

        /// <summary>
        ///     Error occuring on connect/disconnect.
        /// </summary>
        [Category("AlmeDex"), Description("Occurs when the connect/disconnect action fail.")]
        public event OnErrorEventHandler OnError;

        /// <summary>
        ///     Email send correctly.
        /// </summary>
        [Category("AlmeDex"), Description("Occurs when the email message is sent correctly.")]
        public event OnSendCompleteEventHandler OnSendComplete;

        /// <summary>
        ///     Error occuring on sending email.
        /// </summary>
        [Category("AlmeDex"), Description("Occurs when an error is generated sending email.")]
        public event OnSendErrorEventHandler OnSendError;

        /// <summary>
        /// Base name of the log file, used only when this component has to initialise the logger
        /// itself.
        /// </summary>
        private static string LogFileName = "DPSsmtp";
        private static string LogActivatorFName = "SolraLix.ini";
        /// <summary>
        /// Constructors create this directory if it is missing.
        /// </summary>
        private static string LogFilePath = Path.GetTempPath();

        /// <summary>
        /// Win32 INI reader; CheckLogActive uses it to read the ACTIVATE_SMTP switch.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Unicode, SetLastError = false, ExactSpelling = false)]
        private static extern int GetPrivateProfileString(string Section, string Key, string Default, StringBuilder RetVal,
            int Size, string FilePath);

        /// <summary>
        /// Gives the process a new console for console protocol logging; it fails when the process
        /// already has one.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern bool AllocConsole();

        /// <summary>
        /// Used only to open "CONOUT$", the active console's output buffer, so it can become
        /// standard output.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        static extern IntPtr CreateFile(
                    string lpFileName,
                    [MarshalAs(UnmanagedType.U4)]DesiredAccess dwDesiredAccess,
                    [MarshalAs(UnmanagedType.U4)]FileShare dwShareMode,
                    uint lpSecurityAttributes,
                    [MarshalAs(UnmanagedType.U4)]FileMode dwCreationDisposition,
                    [MarshalAs(UnmanagedType.U4)]FileAttributes dwFlagsAndAttributes,
                    uint hTemplateFile);

        [DllImport("kernel32.dll", SetLastError = true)]
        static extern bool SetStdHandle(StdHandle nStdHandle, IntPtr hHandle);

        /// <summary>
        /// Win32 generic access rights, passed to CreateFile as a single 32-bit value.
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
        /// Win32 standard device identifiers for SetStdHandle; Output is the one used.
        /// </summary>
        private enum StdHandle : int
        {
            Input = -10,
            Output = -11,
            Error = -12
        }
        #endregion

        /// <summary>
        /// The protocol logger given to the SmtpClient when debug logging is on; each Connect
        /// creates a new one.
        /// </summary>
        private SOLROTIAProtocolLogger smtpLogger;
        /// <summary>
        /// Set by CheckLogActive when the INI value is "c", and read by Connect to choose console
        /// output.
        /// </summary>
        private bool ActivateConsoleLogger;
        /// <summary>
        ///     class for smtp service
        /// </summary>
        public SmtpClient smtpClient = new SmtpClient();

        /// <summary>
        /// Path of the log file in use, worked out by CheckLogActive depending on whether the
        /// shared logger was already attached.
        /// </summary>
        private string protloggername = "";

        /// <summary>
        /// data field for naming email obj instance
        /// </summary>
        private string name;
        /// <summary>
        /// Holds only the RijndaelAlg-encrypted form of the password.
        /// </summary>
        private string smtpUsrPasswd;
        /// <summary>
        /// data field for smtp server ssl protocol
        /// </summary>
        private SslProtocols sslProtocols = SslProtocols.Tls | SslProtocols.Tls11 | SslProtocols.Tls12;
        /// <summary>
        /// pattern for email to send
        /// </summary>
        private MailMessage message = new MailMessage();
        /// <summary>
        /// save path for email backup
        /// </summary>
        private string historySavePath = Path.GetTempPath();
        /// <summary>
        /// Backing field for ActiveDebugLog; its setter can call CheckLogActive, so plain writes
        /// inside this class go through the property.
        /// </summary>
        private bool activeDebugLog;
        /// <summary>
        /// Written by the IsConnected setter, while the IsConnected getter reads the live client
        /// state instead.
        /// </summary>
        private bool isConnected;

        /// <summary>
        ///     Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// The order matters: the log directory must exist and the console flag must be reset
        /// before CheckLogActive may set them from the INI file.
        /// </summary>
        public SMTPServer()
        {
            // This call is required by the Component Designer.
            InitializeComponent();
            if (!Directory.Exists(LogFilePath)) Directory.CreateDirectory(LogFilePath);
            ActivateConsoleLogger = false;
            CheckLogActive();
        }

        public SMTPServer(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);

            InitializeComponent();
            if (!Directory.Exists(LogFilePath)) Directory.CreateDirectory(LogFilePath);
            ActivateConsoleLogger = false;
            CheckLogActive();
        }

        /// <summary>
        /// Reads the INI switch only while logging is off, so an explicit true set earlier is never
        /// overridden. Values (any case): "y" or "s" turn on file logging, "c" turns on logging to
        /// the console, anything else or no file leaves logging off. For example, ACTIVATE_SMTP=C
        /// gives ActiveDebugLog true and ActivateConsoleLogger true.
        /// </summary>
        void CheckLogActive()
        {
            if (!ActiveDebugLog)
            {
                if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + SOLROTIALogger.IniFileSubPath + SOLROTIALogger.IniFileName))
                {
                    // The capacity matches the Size argument of 255, so a longer INI value is cut
                    // short and then matches none of the switches.
                    StringBuilder RetVal = new StringBuilder(255);
                    GetPrivateProfileString(SOLROTIALogger.LoggerIniName, "ACTIVATE_SMTP", "", RetVal, 255, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + SOLROTIALogger.IniFileSubPath + SOLROTIALogger.IniFileName);
                    // Falls back to the "SOLRALIX" section when the logger's own section has no
                    // ACTIVATE_SMTP key.
                    if (RetVal.Length == 0)
                    {
                        GetPrivateProfileString("SOLRALIX", "ACTIVATE_SMTP", "", RetVal, 255, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + SOLROTIALogger.IniFileSubPath + SOLROTIALogger.IniFileName);
                    }
                    if (RetVal.ToString().ToLower().Equals("y") || RetVal.ToString().ToLower().Equals("s"))
                    {
                        // Going through the property is safe here: the setter calls back into this
                        // method only when the value is false.
                        ActiveDebugLog = true;
                        ActivateConsoleLogger = false;
                    }
                    else if (RetVal.ToString().ToLower().Equals("c"))
                    {
                        ActiveDebugLog = true;
                        ActivateConsoleLogger = true;
                    }
                    // Emptied so the buffer keeps no value after the check.
                    RetVal.Clear();
                }
                if (ActiveDebugLog)
                {
                    // A non-zero result from AttachToLogger makes this component initialise the
                    // logger itself under the "SOLRALIX" name.
                    if (SOLROTIALogger.AttachToLogger() != 0)
                    {
                        // The own log file sits under common application data, next to the INI
                        // file, named after LogFileName.
                        protloggername = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + SOLROTIALogger.IniFileSubPath + LogFileName + ".log";
                        if (ActiveDebugLog) SOLROTIALogger.LoggerInit(SOLROTIALogger.LoggerType.File, "SOLRALIX", "${longdate} | ${callsite:className=true:includeNamespace=false:skipFrames=1} | ${callsite-filename:includeSourcePath=false:skipFrames=1}:${callsite-linenumber:skipFrames=1} | ${level:uppercase=true} | ${message}", "");
                    }
                    else
                    {
                        // When the logger was already attached, the path instead follows the
                        // shared logger's INI name.
                        protloggername = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + SOLROTIALogger.IniFileSubPath + SOLROTIALogger.LoggerIniName + ".log";
                    }
                }
            }
        }


        /// <summary>
        ///     name field mask for visual designer
        /// </summary>
        [Browsable(false)]
        public string Name
        {
            get
            {
                if (Site != null)
                {
                    this.name = Site.Name;
                }

                return this.name;
            }
            set
            {
                if (Site != null)
                {
                    Site.Name = value;
                }

                this.name = value;
            }
        }

        [Category("AlmeDex"), Description("Get or set the name/address of the smtp server")]
        public string SmtpServer { get; set; }

        [Category("AlmeDex"), Description("Get or set the port number on which the server responds")]
        public int SmtpPort { get; set; }

        [Category("AlmeDex"), Description("Get or set the name of the user to login to server")]
        public string SmtpUsr { get; set; }

        /// <summary>
        /// The setter encrypts immediately and each read decrypts again; Connect() gets the plain
        /// password through this getter.
        /// </summary>
        [Category("AlmeDex"), Description("Get or set the password for the user to login to server")]
        public string SmtpUsrPasswd
        {
            get
            {
                return RijndaelAlg.DeCryptData(smtpUsrPasswd);
            }
            set
            {
                smtpUsrPasswd = RijndaelAlg.EncryptData(value);
            }
        }

        /// <summary>
        /// Defaults to Tls, Tls11 and Tls12; Connect strips Ssl2 and Ssl3 from whatever is set here
        /// before use.
        /// </summary>
        [Category("AlmeDex"), Description("Get or set the security ssl protocol for connect to server")]
        public SslProtocols SslProtocols
        {
            get
            {
                return sslProtocols;
            }

            set
            {
                sslProtocols = value;
            }
        }

        /// <summary>
        /// data field for activating debug logging to file or console
        /// </summary>
        [Category("AlmeDex"), Description("Get or set the debug loggin on/off")]
        public bool ActiveDebugLog
        {
            get
            {
                return activeDebugLog;
            }
            set
            {
                activeDebugLog = value;
                // Turning logging off re-reads the INI, so an INI value of y, s or c switches it
                // straight back on.
                if (!activeDebugLog) CheckLogActive();
            }
        }

        /// <summary>
        /// property for knowing connection status
        /// </summary>
        [Category("AlmeDex"), Description("Get or set connection on/off")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue(false)]
        public bool IsConnected
        {
            // Reports the live state of the current client, so it also turns false after the
            // server drops the session.
            get
            {
                if (smtpClient == null)
                {
                    return false;
                }
                return smtpClient.IsConnected;
            }
            // Assigning true runs Connect and false runs DisConnect, with all their events and
            // error codes, so a designer or serializer setting this property opens or closes a
            // real connection.
            set
            {
                if (value)
                {
                    isConnected = (Connect() == 0);
                }
                else
                {
                    isConnected = (DisConnect() != 0);
                }
            }
        }

        /// <summary>
        /// data fielf for email instance
        /// </summary>
        [Category("AlmeDex"), Description("Get or set email message")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public MailMessage Message
        {
            // Read by SendMessage at each send, so a new message can be assigned between sends on
            // the same connection.
            get
            {
                return message;
            }

            set
            {
                message = value;
            }
        }

        /// <summary>
        /// When true, SendMessage serialises the sent message into .eml bytes for the
        /// OnSendComplete handlers; when false, they get an empty array.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("HistoryData"), Description("Get or set history active")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue(false)]
        public bool HistoryActive { get; set; }

        /// <summary>
        /// Not used by the sending code itself; it is only passed through to OnSendComplete.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("HistoryData"), Description("Get or set history type")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue(HistoryType.File)]
        public HistoryType HistType { get; set; }

        /// <summary>
        /// data field for eml ema il file save (in file)
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("HistoryData"), Description("Get or set the path for saving emails")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public string HistorySavePath
        {
            get
            {
                return historySavePath;
            }

            set
            {
                historySavePath = value;
            }
        }

        /// <summary>
        /// SendMessage overwrites this with the first attachment's name whenever attachments exist,
        /// and the value then stays for later sends; if it is empty, a timestamp name is used.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("HistoryData"), Description("Get or set the name for saving email")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue("")]
        public string HistoryName { get; set; }
        #region "public method routine"

        /// <summary>
        ///     Called when an error type event occurs.
        /// </summary>
        public virtual void OnErrorEvent(OnErrorEventArgs e)
        {
            // The error is logged before any handler runs, so it is recorded even when nobody
            // subscribes.
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.Error, "OnError : " + e.Message);
            if (OnError != null)
            {
                OnError(this, e);
            }
        }
        /// <summary>
        ///     Called when an send error event occurs.
        /// </summary>
        public virtual void OnSendErrorEvent(OnSendErrorEventArgs e)
        {
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.Error, "OnSendError : " + e.Message);
            if (OnSendError != null)
            {
                OnSendError(this, e);
            }
        }

        /// <summary>
        ///     Called when an send complete event occurs.
        /// </summary>
        public virtual void OnSendCompleteEvent(OnSendCompleteEventArgs e)
        {
            // Success is logged at Trace level, while both error paths log at Error.
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.Trace, "OnSendComplete : " + e.Message);
            if (OnSendComplete != null)
            {
                OnSendComplete(this, e);
            }
        }

        /// <summary>
        ///     Open a connection to smtp service
        /// </summary>
        /// <returns>0 on success</returns>
        public int Connect()
        {
            // Uses the stored settings with the decrypted password and the current ActiveDebugLog
            // value.
            return Connect(this.SmtpServer, this.SmtpPort, this.SmtpUsr, this.SmtpUsrPasswd, SslProtocols, ActiveDebugLog);
        }

        /// <summary>
        /// Open a connection to smtp service
        /// </summary>
        /// <param name="serverName">address/name of smtp server</param>
        /// <param name="serverPort">number of port of smtp server</param>
        /// <param name="serverUser">username of server for login</param>
        /// <param name="serverUsrPwd">password of server for login</param>
        /// <param name="protocol">ssl protocol version</param>
        /// <param name="IsDebugOn">on/off</param>
        /// <returns></returns>
        public int Connect(string serverName, int serverPort, string serverUser, string serverUsrPwd, SslProtocols protocol, Boolean IsDebugOn)
        {
            // All four settings are required; for example, port 0 or an empty user returns 1 after
            // raising OnError, and throws instead in design mode.
            if (string.IsNullOrEmpty(serverName) ||
                serverPort <= 0 ||
                string.IsNullOrEmpty(serverUser) ||
                string.IsNullOrEmpty(serverUsrPwd))
            {
                if (DesignMode)
                {
                    throw new Exception("Dati per la connessione no settati o non validi");
                }

                this.OnErrorEvent(new OnErrorEventArgs("Dati per la connessione no settati o non validi"));
                return 1;
            }

            // Any earlier client is disconnected and disposed before a new one is created, so each
            // Connect starts a fresh session and drops the previous protocol logger.
            if (smtpClient != null)
            {
                if (smtpClient.IsConnected)
                {
                    smtpClient.Disconnect(true);
                }
                smtpClient.Dispose();
                smtpClient = null;
            }
            // Debug logging decides whether the new client is built with a protocol logger.
            if (!IsDebugOn)
            {
                smtpClient = new SmtpClient();
            }
            else
            {
                if (ActivateConsoleLogger)
                {
                    bool haveConsole = AllocConsole();
                    if (haveConsole)
                    {
                        // "CONOUT$" opens the console's output buffer directly, which works even
                        // when standard output was redirected at startup.
                        IntPtr stdHandle = CreateFile("CONOUT$", DesiredAccess.GenericRead | DesiredAccess.GenericWrite,
                                                    FileShare.ReadWrite, 0, FileMode.Open, FileAttributes.Normal, 0);
                        // -1 is the Win32 invalid-handle value returned when the open fails.
                        if (stdHandle == new IntPtr(-1))
                        {
                            smtpLogger = new SOLROTIAProtocolLogger();
                        }
                        else if (!SetStdHandle(StdHandle.Output, stdHandle))
                            smtpLogger = new SOLROTIAProtocolLogger();
                        else
                        {
                            // AutoFlush makes each protocol line appear on the console at once
                            // instead of staying in the buffer.
                            Console.SetOut(new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true });
                        }
                    }
                    smtpLogger = new SOLROTIAProtocolLogger(Console.OpenStandardOutput());
                }
                else
                {
                    smtpLogger = new SOLROTIAProtocolLogger();
                }
                smtpClient = new SmtpClient(smtpLogger);
            }
            try
            {
                // Ssl2 and Ssl3 are masked out. For example, Ssl3|Tls12 becomes Tls12; if only
                // Ssl2 and Ssl3 were given, the result is None and the client keeps its own
                // default.
                SslProtocols allowedProtocols = protocol & ~(SslProtocols.Ssl2 | SslProtocols.Ssl3);
                if (allowedProtocols != SslProtocols.None)
                {
                    smtpClient.SslProtocols = allowedProtocols;
                }
                // With Auto, MailKit uses implicit TLS on port 465 and otherwise STARTTLS when the
                // server offers it, falling back to an unencrypted connection if it does not.
                smtpClient.Connect(serverName, serverPort, MailKit.Security.SecureSocketOptions.Auto);
                // Removing XOAUTH2 stops MailKit from trying an OAuth2 token mechanism with what
                // is a plain password, so a user/password mechanism is chosen.
                smtpClient.AuthenticationMechanisms.Remove("XOAUTH2");
                smtpClient.Authenticate(serverUser, serverUsrPwd);
            }
            catch (Exception ex)
            {
                if (DesignMode)
                {
                    throw new Exception("Connessione fallita : " + ex.Message);
                }

                this.OnErrorEvent(new OnErrorEventArgs(ex.Message));
                return 1;
            }
            // Returns 0 only when the client is still connected after authentication.
            if (!smtpClient.IsConnected) return 1; else return 0;
        }

        /// <summary>
        ///     close a previously opened connection to smtp server.
        /// </summary>
        /// <returns></returns>
        public int DisConnect()
        {
            // With no client there is nothing to close, which counts as success.
            if (smtpClient == null)
            {
                return 0;
            }

            try
            {
                if (smtpClient.IsConnected)
                {
                    // Passing true sends QUIT so the server closes the session cleanly.
                    smtpClient.Disconnect(true);
                }
            }
            catch (Exception ex)
            {
                if (DesignMode)
                {
                    throw new Exception("Disconnessione fallita : " + ex.Message);
                }

                this.OnErrorEvent(new OnErrorEventArgs("Disonnessione fallita : " + ex.Message));
                return 1;
            }
            // Returns 1 if the client still reports a connection after the disconnect attempt.
            if (smtpClient.IsConnected) return 1; else return 0;
        }

        /// <summary>
        ///     send an email using a previous open connection
        /// </summary>
        /// <returns>0 on success or 1 if connection is not opened or 2 if message obj is not setted or 3 if email sending returns errors</returns>
        public int SendMessage(MailExtraData.CallerAppl callerAppl = MailExtraData.CallerAppl.FEP)
        {
            // Create and send a new message
            try
            {
                // Return codes: 1 for no connection, 2 for no message, 0 on success; any exception
                // in the steps below, including a null client here, ends in the catch with 3.
                if (!smtpClient.IsConnected)
                {
                    return 1;
                }

                if (Message == null)
                {
                    return 2;
                }

                // A new MimeMessage is built for each send from the Message properties, so nothing
                // carries over between sends on the MIME side.
                MimeMessage eMail = new MimeMessage();

                eMail.From.Add(new MailboxAddress(Message.MailFromName, Message.MailFromAddress));
                // Replies go to the same name and address as the sender.
                eMail.ReplyTo.Add(new MailboxAddress(Message.MailFromName, Message.MailFromAddress));

                foreach (eMailAddress mto in Message.MailTo)
                {
                    eMail.To.Add(new MailboxAddress(mto.DisplayName, mto.Address));
                }

                foreach (eMailAddress mcc in Message.MailCc)
                {
                    eMail.Cc.Add(new MailboxAddress(mcc.DisplayName, mcc.Address));
                }

                foreach (eMailAddress mbcc in Message.MailBcc)
                {
                    eMail.Bcc.Add(new MailboxAddress(mbcc.DisplayName, mbcc.Address));
                }

                foreach (eMailExtraHeaders xh in Message.ExtraHeaders)
                {
                    eMail.Headers.Add(xh.XName, xh.Value);
                }

                if (Message.IsReadReceipt)
                {
                    // Requests a read receipt addressed to the sender.
                    eMail.Headers.Add(HeaderId.DispositionNotificationTo, Message.MailFromAddress);
                }

                eMail.Subject = Message.Subject;

                BodyBuilder bodyBuilder = null;

                // The comparison is exact; any value other than "Text" or "Html" leaves
                // bodyBuilder null, so the next use throws and the send ends with code 3.
                if (Message.BodyType.Equals("Text"))
                {
                    bodyBuilder = new BodyBuilder
                    {
                        TextBody = Message.TextBody
                    };
                }
                else if (Message.BodyType.Equals("Html"))
                {
                    bodyBuilder = new BodyBuilder
                    {
                        HtmlBody = Message.TextBody
                    };
                }

                // BodyBuilder reads each file from disk; a missing file throws and the send ends
                // with code 3. The attachment is named after the file, so a path written with
                // backslashes (as the callers write them) takes this system's separator first.
                foreach (string strAttc in Message.Attachments)
                {
                    bodyBuilder.Attachments.Add(strAttc.Replace('\\', Path.DirectorySeparatorChar));
                }

                // Builds the body from the text or HTML part plus the attachments: a single part
                // when there is nothing to attach, a multipart body otherwise.
                eMail.Body = bodyBuilder.ToMessageBody();

                if (Message.Attachments.Count > 0)
                {
                    // The first attachment names the history file; for example, "C:\out\inv42.pdf"
                    // gives "inv42.eml".
                    HistoryName = Path.GetFileNameWithoutExtension(Message.Attachments[0].Replace('\\', Path.DirectorySeparatorChar)) + ".eml";
                }

                // Send runs before any history or extra-data work, so a failed send skips both and
                // goes straight to the catch.
                smtpClient.Send(eMail);

                // A fallback name is built from the Stopwatch tick count, such as "123456789.eml",
                // when no name is set.
                string histname = (string.IsNullOrEmpty(HistoryName)) ? System.Diagnostics.Stopwatch.GetTimestamp().ToString() + ".eml" : HistoryName;

                // Handlers always get a non-null array, empty when history is off.
                byte[] emlfile = new byte[0];

                if (HistoryActive)
                {
                    Stream streambuffer = new MemoryStream();
                    eMail.WriteTo(streambuffer);
                    using (BinaryReader br = new BinaryReader(streambuffer))
                    {
                        // WriteTo leaves the stream positioned at its end, so the position is
                        // reset before reading it back.
                        br.BaseStream.Position = 0;
                        emlfile = br.ReadBytes((int)streambuffer.Length);
                    }
                }

                // Caller values other than SOLROTIAComm and FEP leave mailExtraData unchanged.
                if (callerAppl == MailExtraData.CallerAppl.SOLROTIAComm)
                {
                    // A SOLROTIAComm send is marked as done and keyed by the MIME Message-Id.
                    message.mailExtraData.SetValue(MailExtraData.MailData.IsPiggy, true);
                    message.mailExtraData.SetValue(MailExtraData.MailData.PiggyID, eMail.MessageId);
                }
                else if (callerAppl == MailExtraData.CallerAppl.FEP)
                {
                    // A FEP send (the default caller) is marked as done and keyed by the MIME
                    // Message-Id.
                    message.mailExtraData.SetValue(MailExtraData.MailData.IsFEP, true);
                    message.mailExtraData.SetValue(MailExtraData.MailData.FEPID, eMail.MessageId);
                }

                // Raised only after the message was sent and the extra data was updated, so
                // handlers see the final state.
                this.OnSendCompleteEvent(new OnSendCompleteEventArgs("Invio email eseguito con successo", histname, emlfile, HistType, message.mailExtraData));

                return 0;
            }
            catch (Exception ex)
            {
                // Each failure type ends here, from bad recipients and missing attachments to
                // server rejections.
                if (callerAppl == MailExtraData.CallerAppl.SOLROTIAComm)
                {
                    message.mailExtraData.SetValue(MailExtraData.MailData.IsPiggy, false);
                    // Counts failed SOLROTIAComm sends; for example, a stored 2 becomes 3.
                    message.mailExtraData.SetValue(MailExtraData.MailData.PiggyCount, message.mailExtraData.GetValueAsInt(MailExtraData.MailData.PiggyCount) + 1);
                    message.mailExtraData.SetValue(MailExtraData.MailData.IsFEP, ex.Message);
                }
                else if (callerAppl == MailExtraData.CallerAppl.FEP)
                {
                    // A FEP failure is marked as not sent, and the error text is stored at the
                    // Errore index.
                    message.mailExtraData.SetValue(MailExtraData.MailData.IsFEP, false);
                    message.mailExtraData.SetValue((int)MailExtraData.FEPIdx.Errore, ex.Message);
                }

                // Handlers get the same shared extra-data record that was just updated.
                OnSendErrorEvent(new OnSendErrorEventArgs(ex.Message, message.mailExtraData));

                return 3;
            }
        }

        #endregion

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
        }
        #endregion
    }
}
