// Stands in for DevExpress (DevExpress.XtraBars bar items and links): a bar item is shown, once per link, as WinForms
// tool strip items in the tool strip of the ribbon page group, pop-up menu or status bar that links it. Its caption,
// image, Enabled and Visibility are kept on every one of them (an item whose Visibility is Never or OnlyInCustomizing is
// not shown at all), and a click raises ItemClick with the link clicked.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarButtonStyle { Default, DropDown, Check, CheckDropDown }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }

    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarItemImageOptions
    {
        internal Action Changed;
        Image image, largeImage;
        public Image Image { get { return image; } set { image = value; Changed?.Invoke(); } }
        /// <summary>The image a large ribbon button shows (Image when none is set).</summary>
        public Image LargeImage { get { return largeImage; } set { largeImage = value; Changed?.Invoke(); } }
    }

    /// <summary>One place where a bar item is shown: the tool strip items made for it there.</summary>
    public class BarItemLink
    {
        internal BarItemLink(BarItem item, BarItemLinkCollection owner)
        {
            Item = item;
            Owner = owner;
        }

        public BarItem Item { get; }
        internal BarItemLinkCollection Owner { get; }
        internal readonly List<ToolStripItem> Parts = new List<ToolStripItem>();
    }

    /// <summary>The links of a ribbon page group, pop-up menu, status bar or sub-menu, shown in its tool strip.</summary>
    public class BarItemLinkCollection : ReadOnlyCollection<BarItemLink>
    {
        internal BarItemLinkCollection(ToolStrip strip, bool inMenu) : base(new List<BarItemLink>())
        {
            Strip = strip;
            InMenu = inMenu;
        }

        internal ToolStrip Strip { get; }
        /// <summary>True for a drop-down menu, whose items are menu items.</summary>
        internal bool InMenu { get; }

        public BarItemLink Add(BarItem item) { return Add(item, false); }

        public BarItemLink Add(BarItem item, bool beginGroup)
        {
            var link = new BarItemLink(item, this);
            Items.Add(link);
            item.AddLink(link);
            if (beginGroup && Strip.Items.Count > 0) Strip.Items.Add(new ToolStripSeparator());
            foreach (var part in item.MakeParts(link)) Strip.Items.Add(part);
            item.ShowSettings(link);
            return link;
        }

        /// <summary>Sizes a free-standing tool strip (a group's row) to hold its shown items, whose height Mono's own
        /// sizing leaves out.</summary>
        internal void Fit()
        {
            if (Strip.Dock != DockStyle.None || InMenu) return;
            int width = 0, height = 0;
            foreach (ToolStripItem part in Strip.Items)
            {
                if (!part.Available) continue;
                var size = part.GetPreferredSize(Size.Empty);
                width += size.Width + part.Margin.Horizontal;
                height = Math.Max(height, size.Height + part.Margin.Vertical);
            }
            Strip.AutoSize = false;
            Strip.Size = new Size(width + Strip.Padding.Horizontal + 4, height + Strip.Padding.Vertical + 2);
        }

        /// <summary>Adds a link; the key tips are kept by no one here.</summary>
        public BarItemLink Add(BarItem item, bool beginGroup, string keyTip, string dropDownKeyTip, bool assignKeyTip) { return Add(item, beginGroup); }
    }

    public abstract class BarItem : Component
    {
        readonly List<BarItemLink> links = new List<BarItemLink>();
        string caption = "";
        bool enabled = true;
        BarItemVisibility visibility;
        RibbonItemStyles ribbonStyle;

        protected BarItem()
        {
            Links = new ReadOnlyCollection<BarItemLink>(links);
            ImageOptions.Changed = Changed;
        }

        public string Name { get; set; } = "";
        public int Id { get; set; }
        public object Tag { get; set; }
        public string Caption { get { return caption; } set { caption = value ?? ""; Changed(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Changed(); } }
        /// <summary>Never and OnlyInCustomizing hide the item wherever it is linked.</summary>
        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; Changed(); } }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public Image Glyph { get { return ImageOptions.Image; } set { ImageOptions.Image = value; } }
        public Image LargeGlyph { get { return ImageOptions.LargeImage; } set { ImageOptions.LargeImage = value; } }
        /// <summary>Large shows the image above the caption.</summary>
        public RibbonItemStyles RibbonStyle { get { return ribbonStyle; } set { ribbonStyle = value; Changed(); } }
        /// <summary>The places where the item is shown, in the order they were linked.</summary>
        public ReadOnlyCollection<BarItemLink> Links { get; }

        public event ItemClickEventHandler ItemClick;

        protected virtual void OnItemClick(BarItemLink link) { ItemClick?.Invoke(this, new ItemClickEventArgs(this, link)); }

        internal void AddLink(BarItemLink link) { links.Add(link); }

        /// <summary>The tool strip items that show the item at a link (ShowSettings puts its settings on them once they
        /// are in their tool strip, which sizes them).</summary>
        internal IEnumerable<ToolStripItem> MakeParts(BarItemLink link)
        {
            link.Parts.Clear();
            link.Parts.AddRange(CreateParts(link));
            return link.Parts;
        }

        internal void ShowSettings(BarItemLink link)
        {
            foreach (var part in link.Parts) UpdatePart(part, link);
            link.Owner.Fit();
        }

        protected abstract IEnumerable<ToolStripItem> CreateParts(BarItemLink link);

        /// <summary>Shows the item's settings on one of its tool strip items.</summary>
        protected virtual void UpdatePart(ToolStripItem part, BarItemLink link)
        {
            part.Enabled = enabled;
            part.Available = visibility == BarItemVisibility.Always || visibility == BarItemVisibility.OnlyInRuntime;
            if (part is ToolStripControlHost || part is ToolStripSeparator) return;
            part.Text = caption;
            bool large = (ribbonStyle & RibbonItemStyles.Large) != 0 && !link.Owner.InMenu;
            part.Image = large ? ImageOptions.LargeImage ?? ImageOptions.Image : ImageOptions.Image ?? ImageOptions.LargeImage;
            part.ImageScaling = large ? ToolStripItemImageScaling.None : ToolStripItemImageScaling.SizeToFit;
            part.TextImageRelation = large ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText;
            part.DisplayStyle = part.Image == null ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.ImageAndText;
        }

        /// <summary>Shows a changed setting wherever the item is linked.</summary>
        protected void Changed() { foreach (var link in links) ShowSettings(link); }

        /// <summary>Makes the item's tool strip items again, in their places (after a change of their kind).</summary>
        protected void Rebuild()
        {
            foreach (var link in links)
            {
                var items = link.Owner.Strip.Items;
                int at = link.Parts.Count > 0 ? items.IndexOf(link.Parts[0]) : -1;
                foreach (var part in link.Parts) items.Remove(part);
                if (at < 0) at = items.Count;
                foreach (var part in MakeParts(link)) items.Insert(at++, part);
                ShowSettings(link);
            }
        }

        /// <summary>Wires a tool strip item's click to the item's ItemClick.</summary>
        protected ToolStripItem Clickable(ToolStripItem part, BarItemLink link)
        {
            if (part is ToolStripSplitButton split) split.ButtonClick += (s, e) => OnItemClick(link);
            else part.Click += (s, e) => OnItemClick(link);
            return part;
        }
    }
}
