// Stands in for DevExpress (DevExpress.XtraTreeList options and appearances): the settings the project's files give a
// tree list; those the DataGridView underneath can show are applied to it, the others are kept.
using System;
using DevExpress.Utils;

namespace DevExpress.XtraTreeList
{
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }

    public class TreeListAppearanceCollection
    {
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
    }

    public class TreeListOptionsBehavior
    {
        internal Action Changed;
        bool editable = true, readOnly;
        public bool Editable { get { return editable; } set { editable = value; Changed?.Invoke(); } }
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; Changed?.Invoke(); } }
    }

    public class TreeListOptionsCustomization
    {
        internal Action Changed;
        bool allowColumnMoving = true;
        public bool AllowColumnMoving { get { return allowColumnMoving; } set { allowColumnMoving = value; Changed?.Invoke(); } }
        /// <summary>Kept: a tree list here has no bands.</summary>
        public bool AllowBandMoving { get; set; } = true;
        /// <summary>Kept: a tree list here has no bands.</summary>
        public bool AllowBandResizing { get; set; } = true;
    }

    public class TreeListOptionsSelection
    {
        /// <summary>Kept: the whole focused row is highlighted.</summary>
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        /// <summary>Kept: the grid shows no indicator column.</summary>
        public bool UseIndicatorForSelection { get; set; }
    }

    public class TreeListOptionsView
    {
        internal Action Changed;
        bool showColumns = true, showCheckBoxes;
        public bool ShowColumns { get { return showColumns; } set { showColumns = value; Changed?.Invoke(); } }
        /// <summary>Shows the check box column, whose boxes are the nodes' Checked state.</summary>
        public bool ShowCheckBoxes { get { return showCheckBoxes; } set { showCheckBoxes = value; Changed?.Invoke(); } }
        /// <summary>Kept: the nodes are shown as a flat list.</summary>
        public bool ShowRoot { get; set; } = true;
        /// <summary>Kept: a flat list has no expand buttons.</summary>
        public bool ShowButtons { get; set; } = true;
        /// <summary>Kept: the grid shows no indicator column.</summary>
        public bool ShowIndicator { get; set; } = true;
        /// <summary>Kept: the whole row is selected.</summary>
        public DrawFocusRectStyle FocusRectStyle { get; set; }
    }

    public class TreeListOptionsLayout
    {
        /// <summary>Kept: no saved layout is restored here.</summary>
        public bool AddNewColumns { get; set; } = true;
    }
}
