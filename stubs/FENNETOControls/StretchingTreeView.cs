// Stand-in for FENNETOControls.StretchingTreeView (outside control library): a TreeView whose
// items fill the whole width of the tree instead of sizing to their header.
using System.Windows;
using System.Windows.Controls;

namespace FENNETOControls
{
    public class StretchingTreeView : TreeView
    {
        protected override DependencyObject GetContainerForItemOverride() => new StretchingTreeViewItem();
        protected override bool IsItemItsOwnContainerOverride(object item) => item is StretchingTreeViewItem;
    }

    public class StretchingTreeViewItem : TreeViewItem
    {
        public StretchingTreeViewItem()
        {
            HorizontalContentAlignment = HorizontalAlignment.Stretch;
            Loaded += (s, e) =>
            {
                // The standard item template puts the header into the second of three grid columns;
                // let that column take the remaining width.
                if (VisualChildrenCount > 0 && GetVisualChild(0) is Grid grid && grid.ColumnDefinitions.Count == 3)
                    grid.ColumnDefinitions[1].Width = new GridLength(1, GridUnitType.Star);
            };
        }

        protected override DependencyObject GetContainerForItemOverride() => new StretchingTreeViewItem();
        protected override bool IsItemItsOwnContainerOverride(object item) => item is StretchingTreeViewItem;
    }
}
