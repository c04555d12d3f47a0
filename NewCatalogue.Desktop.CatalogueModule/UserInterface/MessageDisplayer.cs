using NewCatalogue.Desktop.CatalogueModule.Properties;

namespace NewCatalogue.Desktop.CatalogueModule.UserInterface
{
    using System.Windows.Forms;

    /// <summary>
    ///     A class which shows predefined MessageBoxes
    /// </summary>
    public class MessageDisplayer
    {
        /// <summary>
        ///     Displays a message which indicates that there is a problem
        ///     with the network, which prevents from logging in
        /// </summary>
        public void DisplayInternetConnectionProblemMessage()
        {
            MessageBox.Show(Properties.Resources.InternetConnectionError);
        }
    }
}
