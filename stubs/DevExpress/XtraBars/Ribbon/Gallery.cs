// Stands in for DevExpress (DevExpress.XtraBars.Ribbon galleries and the gallery bar items): a gallery's groups and
// items are shown as a drop-down button's menu, one section per visible group; before it opens, InitDropDownGallery lets
// a handler fill the pop-up gallery, and picking an item raises ItemClick (and the bar item's GalleryItemClick).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars.Ribbon
{
    public class GalleryItem
    {
        public string Caption { get; set; } = "";
        public string Hint { get; set; }
        public Image Image { get; set; }
        public Image HoverImage { get; set; }

        internal GalleryItem Copy() { return (GalleryItem)MemberwiseClone(); }
    }

    public class GalleryItemCollection : Collection<GalleryItem>
    {
    }

    public class GalleryItemGroup
    {
        public string Caption { get; set; } = "";
        public bool Visible { get; set; } = true;
        public GalleryItemCollection Items { get; } = new GalleryItemCollection();
    }

    public class GalleryItemGroupCollection : Collection<GalleryItemGroup>
    {
        public void AddRange(GalleryItemGroup[] groups) { foreach (var group in groups) Add(group); }
    }

    public class GalleryAppearance
    {
        public AppearanceObject ItemCaption { get; } = new AppearanceObject();
    }

    public class GalleryItemClickEventArgs : EventArgs
    {
        public GalleryItemClickEventArgs(GalleryItem item) { Item = item; }
        public GalleryItem Item { get; }
    }

    public delegate void GalleryItemClickEventHandler(object sender, GalleryItemClickEventArgs e);

    public class InplaceGalleryEventArgs : EventArgs
    {
        public InplaceGalleryEventArgs(RibbonGallery popupGallery) { PopupGallery = popupGallery; }
        /// <summary>The gallery the drop-down shows; empty until a handler fills it (then the bar item's own shows).</summary>
        public RibbonGallery PopupGallery { get; }
    }

    public delegate void InplaceGalleryEventHandler(object sender, InplaceGalleryEventArgs e);

    /// <summary>Groups of items; the sizes and flags that shape a drawn gallery are kept.</summary>
    public class RibbonGallery
    {
        public GalleryItemGroupCollection Groups { get; } = new GalleryItemGroupCollection();
        public GalleryAppearance Appearance { get; } = new GalleryAppearance();
        public int ColumnCount { get; set; }
        public Size ImageSize { get; set; }
        public bool DrawImageBackground { get; set; } = true;
        public bool FixedHoverImageSize { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool ShowItemText { get; set; }
        public bool ShowGroupCaption { get; set; }
        public bool AllowHoverImages { get; set; }

        public event InplaceGalleryEventHandler InitDropDownGallery;
        public event GalleryItemClickEventHandler ItemClick;

        /// <summary>Takes copies of another gallery's groups and items.</summary>
        public void CreateFrom(RibbonGallery source)
        {
            Groups.Clear();
            foreach (var group in source.Groups)
            {
                var copy = new GalleryItemGroup { Caption = group.Caption, Visible = group.Visible };
                foreach (var item in group.Items) copy.Items.Add(item.Copy());
                Groups.Add(copy);
            }
        }

        internal void RaiseInitDropDownGallery(object sender, InplaceGalleryEventArgs e) { InitDropDownGallery?.Invoke(sender, e); }
        internal void RaiseItemClick(object sender, GalleryItemClickEventArgs e) { ItemClick?.Invoke(sender, e); }
    }
}

namespace DevExpress.XtraBars
{
    /// <summary>A gallery shown in a ribbon as a drop-down button listing its items.</summary>
    public class RibbonGalleryBarItem : BarItem
    {
        public RibbonGallery Gallery { get; } = new RibbonGallery();

        public event GalleryItemClickEventHandler GalleryItemClick;

        /// <summary>Kept for the callers that fill the gallery between the two: the menu is made each time it opens.</summary>
        public void BeginUpdate() { }
        public void EndUpdate() { }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            var button = link.Owner.InMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            button.DropDownItems.Add(new ToolStripMenuItem());
            button.DropDownOpening += (s, e) => FillMenu(button);
            yield return button;
        }

        void FillMenu(ToolStripDropDownItem button)
        {
            var popup = new RibbonGallery();
            Gallery.RaiseInitDropDownGallery(Gallery, new InplaceGalleryEventArgs(popup));
            var shown = popup.Groups.Count > 0 ? popup : Gallery;
            button.DropDownItems.Clear();
            foreach (var group in shown.Groups)
            {
                if (!group.Visible || group.Items.Count == 0) continue;
                if (button.DropDownItems.Count > 0) button.DropDownItems.Add(new ToolStripSeparator());
                button.DropDownItems.Add(new ToolStripLabel(group.Caption) { Font = new Font(button.Font, FontStyle.Bold) });
                foreach (var item in group.Items)
                {
                    var picked = item;
                    button.DropDownItems.Add(new ToolStripMenuItem(item.Caption, item.Image, (s, e) =>
                    {
                        var args = new GalleryItemClickEventArgs(picked);
                        Gallery.RaiseItemClick(Gallery, args);
                        GalleryItemClick?.Invoke(this, args);
                    }) { ToolTipText = item.Hint });
                }
            }
        }
    }

    /// <summary>The gallery of skins; the skin manager here holds none (there is no skin engine), so it lists none.</summary>
    public class SkinRibbonGalleryBarItem : RibbonGalleryBarItem
    {
    }
}
