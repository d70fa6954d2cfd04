// Stands in for DevExpress (DevExpress.XtraBars.Ribbon): the ribbon is a panel docked at the top of its form, with a
// tool strip of page tabs above the selected page. A page is a row of its groups; a group is a tool strip holding its
// item links (buttons, labels, edit boxes) in one row with its caption beneath. Hidden pages lose their tab, hidden
// groups are not shown. The status bar is a WinForms StatusStrip holding its links; a ribbon form is an XtraForm.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars.Ribbon
{
    [Flags]
    public enum RibbonItemStyles { Default = 0, Large = 1, SmallWithText = 2, SmallWithoutText = 4, All = 7 }
    public enum ShowPageHeadersMode { Default, Show, Hide, ShowOnMultiplePages }
    public enum RibbonQuickAccessToolbarLocation { Default, Above, Below, Hidden }

    /// <summary>The quick access toolbar: not shown here; its settings are kept.</summary>
    public class RibbonQuickAccessToolbar
    {
        public bool ShowCustomizeItem { get; set; } = true;
    }

    public class RibbonPageGroup : Component
    {
        readonly FlowLayoutPanel panel = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, Margin = new Padding(0, 0, 4, 0), Padding = new Padding(0, 0, 4, 0) };
        readonly ToolStrip strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = true, CanOverflow = false, RenderMode = ToolStripRenderMode.System };
        readonly Label caption = new Label { AutoSize = true, ForeColor = SystemColors.GrayText, Anchor = AnchorStyles.None, Margin = new Padding(0, 2, 0, 0) };
        bool visible = true;

        public RibbonPageGroup()
        {
            ItemLinks = new BarItemLinkCollection(strip, false);
            panel.Controls.Add(strip);
            panel.Controls.Add(caption);
            panel.Paint += (s, e) => e.Graphics.DrawLine(SystemPens.ControlDark, panel.Width - 1, 2, panel.Width - 1, panel.Height - 3);
        }

        internal Control Panel { get { return panel; } }

        public BarItemLinkCollection ItemLinks { get; }
        public string Name { get; set; } = "";
        public string Text { get { return caption.Text; } set { caption.Text = value ?? ""; } }
        /// <summary>False takes the group out of its page.</summary>
        public bool Visible { get { return visible; } set { visible = value; panel.Visible = value; } }
        internal bool ShowCaption { set { caption.Visible = value; } }
        /// <summary>Kept: a group here is never collapsed.</summary>
        public bool AllowMinimize { get; set; } = true;
        public bool AllowTextClipping { get; set; } = true;
        /// <summary>Kept: no caption button is drawn.</summary>
        public bool ShowCaptionButton { get; set; } = true;
    }

    public class RibbonPageGroupCollection : Collection<RibbonPageGroup>
    {
        readonly RibbonPage page;
        internal RibbonPageGroupCollection(RibbonPage page) { this.page = page; }

        public void AddRange(RibbonPageGroup[] groups) { foreach (var g in groups) Add(g); }

        protected override void InsertItem(int index, RibbonPageGroup item) { base.InsertItem(index, item); page.GroupsChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); page.GroupsChanged(); }
    }

    public class RibbonPage : Component
    {
        internal readonly FlowLayoutPanel Panel = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true, Visible = false, Padding = new Padding(2) };
        internal readonly ToolStripButton Tab = new ToolStripButton { DisplayStyle = ToolStripItemDisplayStyle.Text };
        bool visible = true;

        public RibbonPage()
        {
            Groups = new RibbonPageGroupCollection(this);
            Tab.Click += (s, e) => { if (Ribbon != null) Ribbon.SelectedPage = this; };
        }

        internal RibbonControl Ribbon { get; set; }

        public RibbonPageGroupCollection Groups { get; }
        public string Name { get; set; } = "";
        public string Text { get { return Tab.Text; } set { Tab.Text = value ?? ""; } }

        /// <summary>False takes the page's tab away (another page is selected if it was this one).</summary>
        public bool Visible { get { return visible; } set { visible = value; Ribbon?.PagesChanged(); } }

        internal void GroupsChanged()
        {
            Panel.Controls.Clear();
            foreach (var group in Groups) Panel.Controls.Add(group.Panel);
        }
    }

    public class RibbonPageCollection : Collection<RibbonPage>
    {
        readonly RibbonControl ribbon;
        internal RibbonPageCollection(RibbonControl ribbon) { this.ribbon = ribbon; }

        public void AddRange(RibbonPage[] pages) { foreach (var p in pages) Add(p); }

        protected override void InsertItem(int index, RibbonPage item) { base.InsertItem(index, item); item.Ribbon = ribbon; ribbon.PagesChanged(); }
        protected override void RemoveItem(int index) { this[index].Ribbon = null; base.RemoveItem(index); ribbon.PagesChanged(); }
    }

    /// <summary>The items a ribbon holds (they show where their links are).</summary>
    public class RibbonBarItems : Collection<BarItem>
    {
        public void AddRange(BarItem[] items) { foreach (var item in items) Add(item); }
    }

    public class RibbonControl : Control, IDXMenuManager, ISupportInitialize
    {
        readonly ToolStrip tabs = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System };
        readonly Panel body = new Panel { Dock = DockStyle.Fill };
        RibbonPage selectedPage;
        ShowPageHeadersMode showPageHeadersMode;
        DefaultBoolean drawGroupCaptions = DefaultBoolean.Default;

        public RibbonControl()
        {
            Pages = new RibbonPageCollection(this);
            Dock = DockStyle.Top;
            Height = 120;
            Controls.Add(body);
            Controls.Add(tabs);
        }

        public RibbonBarItems Items { get; } = new RibbonBarItems();
        public RibbonPageCollection Pages { get; }
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        /// <summary>The item that would collapse the ribbon: listed in Items, linked nowhere.</summary>
        public BarButtonItem ExpandCollapseItem { get; } = new BarButtonItem();
        public RibbonStatusBar StatusBar { get; set; }
        public RibbonQuickAccessToolbar Toolbar { get; } = new RibbonQuickAccessToolbar();
        public int MaxItemId { get; set; }

        /// <summary>Hide takes the page tabs away; ShowOnMultiplePages shows them when more than one page is visible.</summary>
        public ShowPageHeadersMode ShowPageHeadersMode { get { return showPageHeadersMode; } set { showPageHeadersMode = value; PagesChanged(); } }
        /// <summary>False takes the group captions away.</summary>
        public DefaultBoolean DrawGroupCaptions { get { return drawGroupCaptions; } set { drawGroupCaptions = value; foreach (var page in Pages) foreach (var group in page.Groups) group.ShowCaption = value != DefaultBoolean.False; } }

        // Kept: parts of a drawn ribbon that this one does not have.
        public Image ApplicationIcon { get; set; }
        public DefaultBoolean ShowApplicationButton { get; set; }
        public DefaultBoolean ShowDisplayOptionsMenuButton { get; set; }
        public DefaultBoolean ShowPageHeadersInFormCaption { get; set; }
        public bool ShowToolbarCustomizeItem { get; set; } = true;
        public bool ShowQatLocationSelector { get; set; } = true;
        public RibbonQuickAccessToolbarLocation ToolbarLocation { get; set; }
        public bool AutoSizeItems { get; set; }

        /// <summary>The page whose groups are shown (a hidden page cannot be selected).</summary>
        public RibbonPage SelectedPage
        {
            get { return selectedPage; }
            set
            {
                if (value != null && (!value.Visible || !Pages.Contains(value))) return;
                selectedPage = value;
                foreach (var page in Pages)
                {
                    page.Tab.Checked = page == value;
                    page.Panel.Visible = page == value;
                }
            }
        }

        /// <summary>Shows the tabs of the visible pages, in their order, and keeps a visible page selected.</summary>
        internal void PagesChanged()
        {
            tabs.Items.Clear();
            body.Controls.Clear();
            foreach (var page in Pages)
            {
                body.Controls.Add(page.Panel);
                if (page.Visible) tabs.Items.Add(page.Tab);
            }
            int visible = Pages.Count(p => p.Visible);
            tabs.Visible = showPageHeadersMode != ShowPageHeadersMode.Hide && (showPageHeadersMode != ShowPageHeadersMode.ShowOnMultiplePages || visible > 1);
            if (selectedPage == null || !selectedPage.Visible || !Pages.Contains(selectedPage)) selectedPage = Pages.FirstOrDefault(p => p.Visible);
            SelectedPage = selectedPage;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>The status bar under a ribbon form: a StatusStrip that shows its links.</summary>
    public class RibbonStatusBar : StatusStrip
    {
        public RibbonStatusBar()
        {
            ItemLinks = new BarItemLinkCollection(this, false);
            SizingGrip = false;
        }

        public BarItemLinkCollection ItemLinks { get; }
        public RibbonControl Ribbon { get; set; }
    }

    /// <summary>A form with a ribbon and status bar (the ribbon is a control docked at its top).</summary>
    public class RibbonForm : XtraForm
    {
        public RibbonControl Ribbon { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
    }
}
