// Stands in for the XAML namespace mapping of Telerik UI for WPF, which the package registry does not
// serve: the views declare http://schemas.telerik.com/2008/xaml/presentation for the controls below.
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")]
[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.Primitives")]
[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Data")]
[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation/ribbonview", "Telerik.Windows.Controls")]
