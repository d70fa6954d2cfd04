// Stands in for DevExpress (DevExpress.XtraTab): a WinForms TabControl. TabPages lists every page, hidden ones too;
// a page whose PageVisible is false has no tab, and one whose PageEnabled is false cannot be selected.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    /// <summary>
    /// Keeps every XtraTabPage in the control's own collection and mirrors the visible ones, in
    /// order, onto the WinForms tab strip: adding, removing or replacing a page, or changing its
    /// PageVisible, reruns ShowPages. SelectedPageChanged fires only when the selected page differs
    /// from the last one RaiseIfChanged reported. While a rebuild runs, the syncing counter keeps
    /// selection changes from raising the event, since ShowPages raises it once at the end, and
    /// keeps disabled pages from cancelling the rebuild's own selection.
    /// </summary>
    public enum TabHeaderLocation { Top, Bottom, Left, Right }
    public enum TabButtonShowMode { Default, Always, WhenNeeded, Never }

    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page) { PrevPage = prevPage; Page = page; }
        public XtraTabPage PrevPage { get; }
        public XtraTabPage Page { get; }
    }

    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);

    public class XtraTabPage : TabPage
    {
        bool pageVisible = true, pageEnabled = true;

        internal XtraTabControl Owner { get; set; }

        public bool PageVisible
        {
            get { return pageVisible; }
            set { if (pageVisible == value) return; pageVisible = value; Owner?.ShowPages(); }
        }

        public bool PageEnabled
        {
            get { return pageEnabled; }
            set { pageEnabled = value; Enabled = value; }
        }
    }

    public class XtraTabPageCollection : Collection<XtraTabPage>
    {
        readonly XtraTabControl owner;

        internal XtraTabPageCollection(XtraTabControl owner) { this.owner = owner; }

        public void AddRange(XtraTabPage[] pages) { foreach (var p in pages) Add(p); }

        protected override void InsertItem(int index, XtraTabPage item) { base.InsertItem(index, item); item.Owner = owner; owner.ShowPages(); }
        protected override void RemoveItem(int index) { this[index].Owner = null; base.RemoveItem(index); owner.ShowPages(); }
        protected override void SetItem(int index, XtraTabPage item) { base.SetItem(index, item); item.Owner = owner; owner.ShowPages(); }
        protected override void ClearItems() { foreach (var p in this) p.Owner = null; base.ClearItems(); owner.ShowPages(); }
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        XtraTabPage current;
        DefaultBoolean showTabHeader = DefaultBoolean.Default;
        TabHeaderLocation headerLocation;
        int syncing;

        public XtraTabControl()
        {
            TabPages = new XtraTabPageCollection(this);
        }

        public new XtraTabPageCollection TabPages { get; }

        public XtraTabPage SelectedTabPage
        {
            // Mono's TabControl can keep an index past its last tab, where WinForms answers no tab
            get { return SelectedIndex >= 0 && SelectedIndex < base.TabPages.Count ? SelectedTab as XtraTabPage : null; }
            set { if (value != null && value.PageVisible) SelectedTab = value; }
        }

        public int SelectedTabPageIndex
        {
            get { return SelectedTabPage == null ? -1 : TabPages.IndexOf(SelectedTabPage); }
            set { if (value >= 0 && value < TabPages.Count) SelectedTabPage = TabPages[value]; }
        }

        public TabHeaderLocation HeaderLocation
        {
            get { return headerLocation; }
            set { headerLocation = value; Alignment = value == TabHeaderLocation.Bottom ? TabAlignment.Bottom : value == TabHeaderLocation.Left ? TabAlignment.Left : value == TabHeaderLocation.Right ? TabAlignment.Right : TabAlignment.Top; }
        }

        /// <summary>Kept: the WinForms tab strip scrolls by itself.</summary>
        public TabButtonShowMode HeaderButtonsShowMode { get; set; }

        /// <summary>False hides the tab strip (the pages are then chosen in code).</summary>
        public DefaultBoolean ShowTabHeader
        {
            get { return showTabHeader; }
            set
            {
                showTabHeader = value;
                bool hide = value == DefaultBoolean.False;
                Appearance = hide ? TabAppearance.FlatButtons : TabAppearance.Normal;
                SizeMode = hide ? TabSizeMode.Fixed : TabSizeMode.Normal;
                if (hide) ItemSize = new Size(0, 1);
            }
        }

        public event TabPageChangedEventHandler SelectedPageChanged;

        /// <summary>Puts the visible pages, in their order, on the WinForms tab strip.</summary>
        internal void ShowPages()
        {
            var selected = SelectedTab;
            syncing++;
            try
            {
                int at = 0;
                foreach (var page in TabPages)
                {
                    if (!page.PageVisible) { if (base.TabPages.Contains(page)) base.TabPages.Remove(page); continue; }
                    int now = base.TabPages.IndexOf(page);
                    if (now != at) { if (now >= 0) base.TabPages.Remove(page); base.TabPages.Insert(at, page); }
                    at++;
                }
                for (int i = base.TabPages.Count - 1; i >= 0; i--)
                    if (!(base.TabPages[i] is XtraTabPage p) || !TabPages.Contains(p)) base.TabPages.RemoveAt(i);
                if (selected != null && base.TabPages.Contains(selected)) SelectedTab = selected;
                // Mono's TabControl keeps the page it shows by index: after a removal the selected page may stay hidden
                foreach (Control page in base.TabPages) page.Visible = page == SelectedTab;
            }
            finally { syncing--; }
            RaiseIfChanged();
        }

        protected override void OnSelecting(TabControlCancelEventArgs e)
        {
            base.OnSelecting(e);
            if (e.TabPage is XtraTabPage page && !page.PageEnabled && syncing == 0) e.Cancel = true;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (syncing == 0) RaiseIfChanged();
        }

        void RaiseIfChanged()
        {
            var page = SelectedTabPage;
            if (page == current) return;
            var prev = current;
            current = page;
            SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(prev, page));
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
