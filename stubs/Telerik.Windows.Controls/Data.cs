// Stands in for the data descriptors of Telerik UI for WPF (Telerik.Windows.Data), which the package
// registry does not serve: the grids sort and group by them.
using System.ComponentModel;

namespace Telerik.Windows.Data
{
    public abstract class DescriptorBase
    {
    }

    public class SortDescriptor : DescriptorBase
    {
        public string Member { get; set; }
        public ListSortDirection SortDirection { get; set; }
    }

    public class GroupDescriptor : DescriptorBase
    {
        public string Member { get; set; }
        public ListSortDirection? SortDirection { get; set; }
        public object DisplayContent { get; set; }
    }
}
