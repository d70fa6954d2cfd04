/*
 * A component that holds the parts of one outgoing email: the sender's name and address, the To,
 * Cc and Bcc lists, the subject, a body string with a tag for its type, a read-receipt flag,
 * attachment file paths, extra headers and a MailExtraData record. The properties are plain
 * storage with no checks. SMTPServer.SendMessage reads them to build a fresh MimeMessage at send
 * time, then writes send-outcome fields back into mailExtraData. Clear resets the content so one
 * instance can be reused for the next send. When the component is sited in a designer, Name
 * follows the Site's name.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using MimeKit;

namespace SolraLix
{
    /// <summary>
    ///     Summary description for MailMessage
    /// </summary>
    public class MailMessage : Component
    {
        /// <summary>
        /// data field for naming email obj instance
        /// </summary>
        private string name;
        /// <summary>
        /// The message IMAPServer downloaded; SMTPServer.SendMessage builds a separate MimeMessage
        /// for each send and does not read this one.
        /// </summary>
        public MimeMessage eMailMsg = new MimeMessage();
        /// <summary>
        /// The recipient lists start empty rather than null, so SendMessage can loop over them
        /// directly; assigning null through a setter makes that loop throw, and the send ends with
        /// code 3.
        /// </summary>
        private Collection<eMailAddress> mailTo = new Collection<eMailAddress>();
        private Collection<eMailAddress> mailCc = new Collection<eMailAddress>();
        private Collection<eMailAddress> mailBcc = new Collection<eMailAddress>();
        /// <summary>
        /// SendMessage compares this value case-sensitively against "Text" and "Html", so "html" or
        /// "TEXT" produce no body.
        /// </summary>
        private string bodyType = "Text";
        /// <summary>
        /// When true, SendMessage adds a Disposition-Notification-To header that points at
        /// MailFromAddress.
        /// </summary>
        private bool isReadReceipt = false;
        /// <summary>
        /// Holds file paths, not file contents; SendMessage reads each file from disk only when it
        /// builds the body.
        /// </summary>
        private Collection<string> attachments = new Collection<string>();
        /// <summary>
        /// Each entry is copied by SendMessage as a raw header name/value pair, in list order.
        /// </summary>
        private Collection<eMailExtraHeaders> extraHeaders = new Collection<eMailExtraHeaders>();
        /// <summary>
        /// Receives per-send outcome fields from SMTPServer.SendMessage, such as the message id or
        /// the error text, and is handed to the send event handlers.
        /// </summary>
        private MailExtraData mailextradata = new MailExtraData();

        /// <summary>
        ///     Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        public MailMessage()
        {
            // This call is required by the Component Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Adding to the container makes the container responsible for disposing this component
        /// along with its siblings.
        /// </summary>
        public MailMessage(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);

            InitializeComponent();
        }

        /// <summary>
        /// clear all email and struct delayed
        /// </summary>
        public void Clear()
        {
            // Collections are emptied in place, so any caller still holding a reference to one of
            // them sees it emptied as well; BodyType, IsReadReceipt and Name are not reset.
            Attachments.Clear();
            ExtraHeaders.Clear();
            MailBcc.Clear();
            MailCc.Clear();
            mailExtraData.Clear();
            // Sender, subject and body end up as empty strings, not null, so a later send without
            // new values builds a mailbox with an empty address.
            MailFromAddress = "";
            MailFromName = "";
            MailTo.Clear();
            Subject = "";
            TextBody = "";
        }

        /// <summary>
        ///     name field mask for visual designer
        /// </summary>
        [Browsable(false)]
        public string Name
        {
            get
            {
                // When sited, the Site's name always wins and is copied into the field; the field
                // alone is used only for unsited instances.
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

                // Both the Site and the field are written, so the getter returns the same value
                // whether or not the component is sited.
                name = value;
            }
        }

        [Description("Get or set the name of mail from")]
        [Category("AlmeDex")]
        public string MailFromName { get; set; }

        [Description("Get or set the address of mail from")]
        [Category("AlmeDex")]
        public string MailFromAddress { get; set; }

        [Description("Get or set a name/mail address list for email recipients")]
        [Category("AlmeDex")]
        public Collection<eMailAddress> MailTo
        {
            get
            {
                return mailTo;
            }

            set
            {
                mailTo = value;
            }
        }

        [Description("Get or set a name/mail address list for email cc recipients")]
        [Category("AlmeDex")]
        public Collection<eMailAddress> MailCc
        {
            get
            {
                return mailCc;
            }

            set
            {
                mailCc = value;
            }
        }

        [Description("Get or set a name/mail address list for email bcc recipients")]
        [Category("AlmeDex")]
        public Collection<eMailAddress> MailBcc
        {
            get
            {
                return mailBcc;
            }

            set
            {
                mailBcc = value;
            }
        }

        [Description("Get or set the email subjecct")]
        [Category("AlmeDex")]
        public string Subject { get; set; }

        [Description("Get or set if the email body is text (default) or html")]
        [Category("AlmeDex")]
        public string BodyType
        {
            get
            {
                return bodyType;
            }

            set
            {
                bodyType = value;
            }
        }

        [Description("Get or set if read receipt is set")]
        [Category("AlmeDex")]
        public bool IsReadReceipt
        {
            get
            {
                return isReadReceipt;
            }

            set
            {
                isReadReceipt = value;
            }
        }

        /// <summary>
        /// Holds plain text or HTML; BodyType decides which part of the MIME body it is placed in.
        /// </summary>
        [Description("Get or set the email body")]
        [Category("AlmeDex")]
        public string TextBody { get; set; }

        [Description("Get or set the email attachment list")]
        [Category("AlmeDex")]
        public Collection<string> Attachments
        {
            get
            {
                return attachments;
            }

            set
            {
                attachments = value;
            }
        }

        [Description("Get or set extra headers list for email")]
        [Category("AlmeDex")]
        public Collection<eMailExtraHeaders> ExtraHeaders
        {
            get
            {
                return extraHeaders;
            }

            set
            {
                extraHeaders = value;
            }
        }

        /// <summary>
        /// The same object is returned by reference and passed into the send event arguments, so
        /// handlers and later sends see one shared record.
        /// </summary>
        [Description("Get or set the object with report mail send")]
        [Category("AlmeDex")]
        public MailExtraData mailExtraData
        {
            get
            {
                return mailextradata;
            }

            set
            {
                mailextradata = value;
            }
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the collections hold no unmanaged
            // resources.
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
            this.components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
