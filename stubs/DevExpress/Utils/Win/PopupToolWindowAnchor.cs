// Stands in for DevExpress (DevExpress.Utils.Win.PopupToolWindowAnchor): where a flyout panel opens on its owner.
namespace DevExpress.Utils.Win
{
    public enum PopupToolWindowAnchor { Manual, TopLeft, Top, TopRight, Left, Center, Right, BottomLeft, Bottom, BottomRight }
}
