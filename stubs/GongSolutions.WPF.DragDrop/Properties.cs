// Stands in for the XAML namespace mapping of GongSolutions.WPF.DragDrop, which the package registry
// does not serve.
using System.Windows.Markup;

[assembly: XmlnsDefinition("urn:gong-wpf-dragdrop", "GongSolutions.Wpf.DragDrop")]
[assembly: XmlnsDefinition("http://www.gongsolutions.com/wpf/dragdrop", "GongSolutions.Wpf.DragDrop")]
