// Stands in for DevExpress (DevExpress.XtraEditors.PictureEdit): a WinForms PictureBox; EditValue is an Image or the
// bytes of one.
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class PictureEdit : BaseEdit
    {
        readonly PictureBox picture = new PictureBox();

        public PictureEdit()
        {
            Host(picture);
        }

        public new RepositoryItemPictureEdit Properties { get { return (RepositoryItemPictureEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemPictureEdit(); }

        public Image Image
        {
            get { return picture.Image; }
            set { EditValue = value; }
        }

        protected override void OnPropertiesChanged()
        {
            switch (Properties.SizeMode)
            {
                // Every stretch kind fills both ways in this stub, though DevExpress stretches
                // StretchHorizontal and StretchVertical along one axis only. Squeeze below also
                // enlarges small pictures, which DevExpress shows at their own size.
                case PictureSizeMode.Stretch: case PictureSizeMode.StretchHorizontal: case PictureSizeMode.StretchVertical: picture.SizeMode = PictureBoxSizeMode.StretchImage; break;
                case PictureSizeMode.Zoom: picture.SizeMode = PictureBoxSizeMode.Zoom; break;
                case PictureSizeMode.Squeeze: picture.SizeMode = PictureBoxSizeMode.Zoom; break;
                default: picture.SizeMode = PictureBoxSizeMode.Normal; break;
            }
            picture.BorderStyle = Properties.BorderStyle == BorderStyles.NoBorder ? BorderStyle.None : BorderStyle.FixedSingle;
            base.OnPropertiesChanged();
        }

        public event System.EventHandler ImageChanged;

        protected override void ShowValue(object value)
        {
            var old = picture.Image;
            if (value is byte[] bytes && bytes.Length > 0) picture.Image = Image.FromStream(new MemoryStream(bytes));
            else picture.Image = value as Image;
            if (picture.Image != old) ImageChanged?.Invoke(this, System.EventArgs.Empty);
        }
    }
}
