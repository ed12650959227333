// Stand-in for the WPF Toolkit, which no registry serves: it maps the toolkit's XML namespace onto
// the framework's own DatePicker, which does the work.
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.microsoft.com/wpf/2008/toolkit", "Microsoft.Windows.Controls")]

namespace Microsoft.Windows.Controls
{
    public class DatePicker : System.Windows.Controls.DatePicker
    {
    }
}
