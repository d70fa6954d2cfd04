/*
 * A WinForms user control that shows one attachment as an icon, three one-line labels and a
 * description, and raises an event when the icon or the download picture is clicked. Each property
 * setter stores its value and immediately rewrites the matching label or picture, so the display
 * always reflects the last value set. Both click handlers package the current values, plus a
 * position number read from the control's Tag, into the same event-argument type. A host therefore
 * sets Tag and the properties before the user can click.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.WinControls
{
    public partial class AttachItem : UserControl
    {
        private int imageIndex;
        private string fileName = "";
        private string description = "";
        private string algoritmoCompressione = "";
        private string filetype = "";

        public AttachItem()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Captures the item's values at click time, so a handler sees what was shown when the
        /// click happened, even if the properties change afterwards.
        /// </summary>
        public class OnPictureClickEventArgs : EventArgs
        {
            public string AttachName { get; }
            public int ImageType { get; }
            public Int32 ItemPos { get; }
            public string AlgoritmoCompressione { get; }
            public string FileType { get; }

            public OnPictureClickEventArgs(string fname, int imageType, Int32 itemPos, string algoritmoCompressione, string fileType)
            {
                this.AttachName = fname;
                this.ImageType = imageType;
                this.ItemPos = itemPos;
                this.AlgoritmoCompressione = algoritmoCompressione;
                this.FileType = fileType;
            }
        }

        [DefaultValue("")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("Attached File")]
        [Description("Get or set the attached file name")]
        public string FileName {
            get {
                return fileName;
            }
            set {
                fileName = value;
                lFileName.Text = value;
            }
        }

        [DefaultValue("")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("Attached File")]
        [Description("Get or set the attached file description")]
        public string Description {
            get
            {
                return (description);
            }
            set
            {
                description = value;
                // An empty or null value shows a placeholder instead of an empty prefix: "" shows
                // "Descrizione : n.d.", while "urgent" shows "Note : urgent". The getter still
                // returns the raw value.
                lDescription.Text = string.IsNullOrEmpty(value)?"Descrizione : n.d.":"Note : " + value;
            }
        }

        [DefaultValue("")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("Attached File")]
        [Description("Get or set the compression algorithm")]
        public string AlgoritmoCompressione
        {
            get
            {
                return (algoritmoCompressione);
            }
            set
            {
                algoritmoCompressione = value;
                // Same pattern as Description: null or "" shows the "non impostata" placeholder,
                // and any other value is appended after the "Compressione : " prefix.
                lCompressionType.Text = string.IsNullOrEmpty(value) ? "Compressione : non impostata" : "Compressione : " + value;
            }
        }

        [DefaultValue(0)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("Attached File")]
        [Description("Get or set the image index for attached file")]
        public int ImageIndex
        {
            get
            {
                return (imageIndex);
            }
            set
            {
                imageIndex = value;
                // The value indexes the designer's image list, which names seven images at
                // positions 0 to 6. For example, 2 selects the entry keyed "pdf_48.png". An index
                // outside the list makes the image list indexer throw.
                pictureDoc.Image = imageDoc.Images[value];
            }
        }

        [DefaultValue("")]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("Attached File")]
        [Description("Get or set the file type for attached file")]
        public string FileType
        {
            get
            {
                return (filetype);
            }
            set
            {
                filetype = value;
                lFileType.Text = string.IsNullOrEmpty(value) ? "Tipo file : non impostato" : "Tipo file : " + value;
            }
        }

        private void pictureDoc_Click(object sender, EventArgs e)
        {
            if (OnPictureClick != null)
            {
                // Sender is the picture, not this control. Convert.ToInt32 turns a null Tag into 0
                // and a numeric string such as "3" into 3, but throws on a Tag it cannot convert.
                OnPictureClick(pictureDoc, new OnPictureClickEventArgs(FileName, ImageIndex,Convert.ToInt32(this.Tag), algoritmoCompressione, filetype));
            }
        }

        public delegate void OnPictureClickEventHandler(object sender, OnPictureClickEventArgs e);

        [Category("Attached File")]
        [Description("Occurs when image clicked.")]
        public event OnPictureClickEventHandler OnPictureClick;

        [Category("Attached File")]
        [Description("Occurs when download image clicked.")]
        public event OnDownlPictureClickEventHandler OnDownlPictureClick;

        private void pictureEditDownload_Click(object sender, EventArgs e)
        {
            if (OnDownlPictureClick != null)
            {
                // Uses the same argument type as the icon click, so a handler can tell a download
                // from an open only by which event it subscribed to or by the sender.
                OnDownlPictureClick(pictureEditDownload, new OnPictureClickEventArgs(FileName, ImageIndex, Convert.ToInt32(this.Tag), algoritmoCompressione, FileType));
            }

        }

        public delegate void OnDownlPictureClickEventHandler(object sender, OnPictureClickEventArgs e);
    }
}
