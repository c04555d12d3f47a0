/*
 * Recognises URLs containing the token desktopApplicationMode and replaces every occurrence of it
 * with the name of the mode given at construction. Replace does not check its input, so a null
 * string throws; call Match first.
 */
namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public class DesktopApplicationModeUrlRule : IUrlRule
    {
        private DesktopApplicationMode _applicationMode;

        public DesktopApplicationModeUrlRule(DesktopApplicationMode applicationMode)
        {
            _applicationMode = applicationMode;
        }

        public bool Match(string input)
        {
            bool result = !string.IsNullOrEmpty(input) && input.Contains("desktopApplicationMode");
            return result;
        }

        public string Replace(string input)
        {
            return input.Replace("desktopApplicationMode", _applicationMode.ToString());
        }
    }
}
