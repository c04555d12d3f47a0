using System.Windows.Forms;

namespace NewCatalogue.Desktop.CatalogueModule
{
    /// <summary>
    /// Main form variant that keeps its catalogue view alive across user closes, so it can be shown
    /// again.
    /// </summary>
    public class COMMainForm : Form
    {
        public COMMainForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns the designer-created view, which exists once the constructor has run.
        /// </summary>
        public NewCatalogueView GetNewCatalogueView()
        {
            return newCatalogueView;
        }

        /// <summary>
        /// Closing by the user is cancelled and the form only hidden, so the view and its browser
        /// survive; disposal, application exit and Windows shutdown end it.
        /// </summary>
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (e.CloseReason == CloseReason.UserClosing)
            {
                Hide();
                e.Cancel = true;
            }
            base.OnFormClosing(e);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DesktopMainForm));
            this.newCatalogueView = new NewCatalogueView();
            this.SuspendLayout();
            // 
            // newCatalogueView
            // 
            this.newCatalogueView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.newCatalogueView.Location = new System.Drawing.Point(0, 0);
            this.newCatalogueView.Name = "newCatalogueView";
            this.newCatalogueView.Size = new System.Drawing.Size(986, 456);
            this.newCatalogueView.TabIndex = 0;
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(986, 456);
            this.Controls.Add(this.newCatalogueView);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "DesktopMainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.ResumeLayout(false);
        }
        #endregion

        private NewCatalogueView newCatalogueView;

        #endregion
    }
}
