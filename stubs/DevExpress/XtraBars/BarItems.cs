// Stands in for DevExpress (DevExpress.XtraBars item kinds): buttons are tool strip buttons (a drop-down button opens
// its pop-up menu), check items are checked buttons (one at a time within a GroupIndex), static items are labels, edit
// items host the editor their repository item makes, list and sub items are drop-down buttons, a button group is a small
// tool strip of its own, and a pop-up menu is a context menu strip.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    public class BarButtonItem : BarItem
    {
        BarButtonStyle buttonStyle;
        PopupMenu dropDownControl;
        bool dropDownEnabled = true;

        /// <summary>DropDown, with a DropDownControl, shows the button with an arrow that opens the pop-up menu.</summary>
        public BarButtonStyle ButtonStyle { get { return buttonStyle; } set { buttonStyle = value; Rebuild(); } }
        public PopupMenu DropDownControl { get { return dropDownControl; } set { dropDownControl = value; Rebuild(); } }
        public bool DropDownEnabled { get { return dropDownEnabled; } set { dropDownEnabled = value; Rebuild(); } }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            ToolStripItem part;
            if (link.Owner.InMenu) part = new ToolStripMenuItem();
            else if (buttonStyle == BarButtonStyle.DropDown && dropDownControl != null && dropDownEnabled) part = new ToolStripSplitButton { DropDown = dropDownControl.Menu };
            else part = new ToolStripButton();
            yield return Clickable(part, link);
        }
    }

    public class BarCheckItem : BarItem
    {
        bool isChecked;

        /// <summary>A click turns Checked over, raising CheckedChanged, then raises ItemClick. Checking an item of a
        /// group (GroupIndex not 0) unchecks the check items of the same group linked beside it, and a click on the
        /// checked one leaves it checked.</summary>
        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                Changed();
                if (value && GroupIndex != 0)
                    foreach (var link in Links)
                        foreach (var other in link.Owner)
                            if (other.Item is BarCheckItem item && item != this && item.GroupIndex == GroupIndex) item.Checked = false;
                CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null));
            }
        }

        /// <summary>The group of check items of which one at a time is checked; 0 is none.</summary>
        public int GroupIndex { get; set; }

        public event ItemClickEventHandler CheckedChanged;

        protected override void OnItemClick(BarItemLink link)
        {
            if (!(isChecked && GroupIndex != 0)) Checked = !Checked;
            base.OnItemClick(link);
        }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            yield return Clickable(link.Owner.InMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton(), link);
        }

        protected override void UpdatePart(ToolStripItem part, BarItemLink link)
        {
            base.UpdatePart(part, link);
            if (part is ToolStripButton button) button.Checked = isChecked;
            if (part is ToolStripMenuItem menuItem) menuItem.Checked = isChecked;
        }
    }

    public class BarStaticItem : BarItem
    {
        StringAlignment textAlignment = StringAlignment.Center;

        public StringAlignment TextAlignment { get { return textAlignment; } set { textAlignment = value; Changed(); } }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            yield return Clickable(new ToolStripLabel(), link);
        }

        protected override void UpdatePart(ToolStripItem part, BarItemLink link)
        {
            base.UpdatePart(part, link);
            part.TextAlign = textAlignment == StringAlignment.Near ? ContentAlignment.MiddleLeft : textAlignment == StringAlignment.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleCenter;
        }
    }

    /// <summary>An item that edits a value with the editor its repository item (Edit) makes, captioned when Caption is set.</summary>
    public class BarEditItem : BarItem
    {
        RepositoryItem edit;
        object editValue;
        int editWidth, editHeight, width, syncing;

        public RepositoryItem Edit { get { return edit; } set { edit = value; Rebuild(); } }
        /// <summary>The width of the editor: EditWidth, else Width, else 100.</summary>
        public int EditWidth { get { return editWidth; } set { editWidth = value; Rebuild(); } }
        public int EditHeight { get { return editHeight; } set { editHeight = value; Rebuild(); } }
        public int Width { get { return width; } set { width = value; Rebuild(); } }

        /// <summary>The value every editor of the item shows; what the user types or picks in one of them.</summary>
        public object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                ShowEditValue();
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event EventHandler EditValueChanged;

        void ShowEditValue()
        {
            syncing++;
            try
            {
                foreach (var link in Links)
                    foreach (var part in link.Parts)
                        if (part is ToolStripControlHost host && host.Control is BaseEdit editor) editor.EditValue = editValue;
            }
            finally { syncing--; }
        }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            if (Caption.Length > 0) yield return new ToolStripLabel();
            var editor = edit?.CreateEditor();
            if (editor == null) yield break;
            editor.EditValue = editValue;
            editor.EditValueChanged += (s, e) => { if (syncing == 0) EditValue = editor.EditValue; };
            int w = editWidth > 0 ? editWidth : width > 0 ? width : 100;
            editor.Size = new Size(w, editHeight > 0 ? editHeight : editor.Height);
            yield return new ToolStripControlHost(editor) { AutoSize = false, Size = editor.Size };
        }

        protected override void UpdatePart(ToolStripItem part, BarItemLink link)
        {
            base.UpdatePart(part, link);
            if (part is ToolStripLabel) part.DisplayStyle = ToolStripItemDisplayStyle.Text;
        }
    }

    public class ListItemClickEventArgs : EventArgs
    {
        public ListItemClickEventArgs(int index) { Index = index; }
        /// <summary>The position, in Strings, of the string picked.</summary>
        public int Index { get; }
    }

    public delegate void ListItemClickEventHandler(object sender, ListItemClickEventArgs e);

    /// <summary>A drop-down list of strings; picking one raises ListItemClick with its index.</summary>
    public class BarListItem : BarItem
    {
        public Collection<string> Strings { get; } = new Collection<string>();

        public event ListItemClickEventHandler ListItemClick;

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            var button = link.Owner.InMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            button.DropDownItems.Add(new ToolStripMenuItem());
            button.DropDownOpening += (s, e) =>
            {
                button.DropDownItems.Clear();
                for (int i = 0; i < Strings.Count; i++)
                {
                    int index = i;
                    button.DropDownItems.Add(Strings[i], null, (s2, e2) => ListItemClick?.Invoke(this, new ListItemClickEventArgs(index)));
                }
            };
            yield return button;
        }
    }

    /// <summary>A sub-menu whose links drop down under it.</summary>
    public class BarSubItem : BarItem
    {
        readonly ToolStripDropDownMenu menu = new ToolStripDropDownMenu();

        public BarSubItem() { ItemLinks = new BarItemLinkCollection(menu, true); }

        public BarItemLinkCollection ItemLinks { get; }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            var part = link.Owner.InMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            part.DropDown = menu;
            yield return part;
        }
    }

    /// <summary>Buttons kept side by side: a small tool strip of their own inside the group's.</summary>
    public class BarButtonGroup : BarItem
    {
        readonly ToolStrip strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = true, CanOverflow = false, Padding = Padding.Empty };

        public BarButtonGroup() { ItemLinks = new BarItemLinkCollection(strip, false); }

        public BarItemLinkCollection ItemLinks { get; }

        protected override IEnumerable<ToolStripItem> CreateParts(BarItemLink link)
        {
            yield return new ToolStripControlHost(strip) { AutoSize = true };
        }
    }

    /// <summary>A pop-up menu of links, shown as a drop-down button's menu.</summary>
    public class PopupMenu : Component
    {
        internal readonly ContextMenuStrip Menu = new ContextMenuStrip();

        public PopupMenu() { ItemLinks = new BarItemLinkCollection(Menu, true); }

        public BarItemLinkCollection ItemLinks { get; }
    }
}
