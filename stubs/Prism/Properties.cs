// Stands in for the XAML namespace mapping of Prism, which the package registry does not serve:
// some views declare Prism's xmlns URIs.
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://prismlibrary.com/", "Prism.Commands")]
[assembly: XmlnsDefinition("http://www.codeplex.com/prism", "Prism.Commands")]
