using System.Drawing;
using System.Windows.Forms;

namespace NewCatalogue.Desktop.CatalogueModule.SplashScreen
{
    /// <summary>
    /// Plain splash screen shown while the catalogue loads.
    /// </summary>
    public class frmSplash : Form
    {
        public frmSplash()
        {
            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            TopMost = true;
            BackColor = Color.White;
            Size = new Size(360, 120);
            Controls.Add(new Label
            {
                Dock = DockStyle.Fill,
                TextAlign = ContentAlignment.MiddleCenter,
                Font = new Font(Font.FontFamily, 12f),
                Text = Properties.Settings.Default.GetApplicationCaption() + "\n\nLoading the catalogue ..."
            });
        }
    }
}
