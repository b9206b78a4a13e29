// Stand-in for the outside control library ASSWControls: only the members the program calls,
// built on WPF's own controls, which do the work.
using System.Windows.Controls;

namespace ASSWControls
{
    /// <summary>An entry of a pick list: key and display name.</summary>
    public class ListItem
    {
        public object IDKey { get; set; }
        public string Name { get; set; }
        public override string ToString() { return Name; }
    }

    /// <summary>A text box for numbers.</summary>
    public class NumberBox : TextBox { }
}

namespace ASStudioWPF
{
    /// <summary>The data grid of the library; SortMemberPath sorts its rows by that member.</summary>
    public class ASSDataGrid : DataGrid
    {
        public string SortMemberPath { get; set; }

        protected override void OnItemsSourceChanged(System.Collections.IEnumerable oldValue, System.Collections.IEnumerable newValue)
        {
            base.OnItemsSourceChanged(oldValue, newValue);
            if (!string.IsNullOrEmpty(SortMemberPath) && newValue != null)
                Items.SortDescriptions.Add(new System.ComponentModel.SortDescription(SortMemberPath, System.ComponentModel.ListSortDirection.Ascending));
        }
    }

    /// <summary>A button bound to a command.</summary>
    public class ASSCommandButton : Button { }
}
