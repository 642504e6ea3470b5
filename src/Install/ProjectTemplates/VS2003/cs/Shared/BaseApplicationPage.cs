using System.Web.UI;

namespace ProjectNamespace
{
    /// <summary>
    /// The base page of the application's pages: what is added here (Customize > Code
    /// Customization Wizard) serves every page.
    /// </summary>
    public class BaseApplicationPage : Page
    {
    }
}
