using System.Windows.Forms;
using CatalogueModuleResources = NewCatalogue.Desktop.CatalogueModule.Resources;

namespace NewCatalogue.Desktop.CatalogueModule
{
    partial class SettingsForm
    {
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SettingsTabControl = new System.Windows.Forms.TabControl();
            this.ProxySettingsTab = new System.Windows.Forms.TabPage();
            this.ProxySettingsLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.ProxySettingsMainContentPanel = new System.Windows.Forms.TableLayoutPanel();
            this.ConfigureProxySettingsLabel = new System.Windows.Forms.Label();
            this.ConfigureProxySettingsText = new System.Windows.Forms.Label();
            this.UseProxyServerCheckbox = new System.Windows.Forms.CheckBox();
            this.ProxyServerAddressPanel = new System.Windows.Forms.TableLayoutPanel();
            this.ProxyServerAddressLabel = new System.Windows.Forms.Label();
            this.ProxyServerAddressTextbox = new System.Windows.Forms.TextBox();
            this.AuthenticationRequiredCheckbox = new System.Windows.Forms.CheckBox();
            this.UserNameLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.UserNameLabel = new System.Windows.Forms.Label();
            this.UserNameTextbox = new System.Windows.Forms.TextBox();
            this.UserPassswordLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.UserPasswordLabel = new System.Windows.Forms.Label();
            this.UserPasswordTextbox = new System.Windows.Forms.TextBox();
            this.TestSettingsLinkLabel = new System.Windows.Forms.LinkLabel();
            this.ProxySettingsButtonPanel = new System.Windows.Forms.Panel();
            this.FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.ProxySettingsCancelButton = new System.Windows.Forms.Button();
            this.ProxySettingsOKButton = new System.Windows.Forms.Button();
            this.InterfaceSettingsTab = new System.Windows.Forms.TabPage();
            this.InterfaceSettingsLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.comTransferZeroValuesCheckbox = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.zeroValuesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.vkat500TransferZeroValuesCheckbox = new System.Windows.Forms.CheckBox();
            this.settingsPathLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.vkat500SettingPathButton = new System.Windows.Forms.Button();
            this.vkat500SettingPathTextBox = new System.Windows.Forms.TextBox();
            this.encodingLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.interfaceSettingsEncodingLabel = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.vkat500AnsiRadioButton = new System.Windows.Forms.RadioButton();
            this.vkat500Utf8RadioButton = new System.Windows.Forms.RadioButton();
            this.InterfaceSettingsButtonPanel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.InterfaceSettingsCancelButton = new System.Windows.Forms.Button();
            this.InterfaceSettingsOKButton = new System.Windows.Forms.Button();
            this.vkat500SettingPathFolderBrowser = new System.Windows.Forms.FolderBrowserDialog();
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox = new System.Windows.Forms.CheckBox();
            this.SettingsTabControl.SuspendLayout();
            this.ProxySettingsTab.SuspendLayout();
            this.ProxySettingsLayoutPanel.SuspendLayout();
            this.ProxySettingsMainContentPanel.SuspendLayout();
            this.ProxyServerAddressPanel.SuspendLayout();
            this.UserNameLayoutPanel.SuspendLayout();
            this.UserPassswordLayoutPanel.SuspendLayout();
            this.ProxySettingsButtonPanel.SuspendLayout();
            this.FlowLayoutPanel1.SuspendLayout();
            this.InterfaceSettingsTab.SuspendLayout();
            this.InterfaceSettingsLayoutPanel.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.zeroValuesLayoutPanel.SuspendLayout();
            this.settingsPathLayoutPanel.SuspendLayout();
            this.encodingLayoutPanel.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.InterfaceSettingsButtonPanel.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // SettingsTabControl
            // 
            this.SettingsTabControl.Controls.Add(this.ProxySettingsTab);
            this.SettingsTabControl.Controls.Add(this.InterfaceSettingsTab);
            this.SettingsTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SettingsTabControl.Location = new System.Drawing.Point(0, 0);
            this.SettingsTabControl.Margin = new System.Windows.Forms.Padding(0);
            this.SettingsTabControl.Name = "SettingsTabControl";
            this.SettingsTabControl.SelectedIndex = 0;
            this.SettingsTabControl.Size = new System.Drawing.Size(484, 461);
            this.SettingsTabControl.TabIndex = 0;
            // 
            // ProxySettingsTab
            // 
            this.ProxySettingsTab.Controls.Add(this.ProxySettingsLayoutPanel);
            this.ProxySettingsTab.Location = new System.Drawing.Point(4, 22);
            this.ProxySettingsTab.Margin = new System.Windows.Forms.Padding(0);
            this.ProxySettingsTab.Name = "ProxySettingsTab";
            this.ProxySettingsTab.Size = new System.Drawing.Size(476, 435);
            this.ProxySettingsTab.TabIndex = 0;
            this.ProxySettingsTab.Text = "Proxy settings";
            this.ProxySettingsTab.UseVisualStyleBackColor = true;
            // 
            // ProxySettingsLayoutPanel
            // 
            this.ProxySettingsLayoutPanel.ColumnCount = 1;
            this.ProxySettingsLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.ProxySettingsLayoutPanel.Controls.Add(this.ProxySettingsMainContentPanel, 0, 0);
            this.ProxySettingsLayoutPanel.Controls.Add(this.ProxySettingsButtonPanel, 0, 1);
            this.ProxySettingsLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProxySettingsLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.ProxySettingsLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this.ProxySettingsLayoutPanel.Name = "ProxySettingsLayoutPanel";
            this.ProxySettingsLayoutPanel.RowCount = 2;
            this.ProxySettingsLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.ProxySettingsLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60F));
            this.ProxySettingsLayoutPanel.Size = new System.Drawing.Size(476, 435);
            this.ProxySettingsLayoutPanel.TabIndex = 1;
            // 
            // ProxySettingsMainContentPanel
            // 
            this.ProxySettingsMainContentPanel.AutoSize = true;
            this.ProxySettingsMainContentPanel.ColumnCount = 1;
            this.ProxySettingsMainContentPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.ProxySettingsMainContentPanel.Controls.Add(this.ConfigureProxySettingsLabel, 0, 0);
            this.ProxySettingsMainContentPanel.Controls.Add(this.ConfigureProxySettingsText, 0, 1);
            this.ProxySettingsMainContentPanel.Controls.Add(this.UseProxyServerCheckbox, 0, 2);
            this.ProxySettingsMainContentPanel.Controls.Add(this.ProxyServerAddressPanel, 0, 3);
            this.ProxySettingsMainContentPanel.Controls.Add(this.AuthenticationRequiredCheckbox, 0, 4);
            this.ProxySettingsMainContentPanel.Controls.Add(this.UserNameLayoutPanel, 0, 5);
            this.ProxySettingsMainContentPanel.Controls.Add(this.UserPassswordLayoutPanel, 0, 6);
            this.ProxySettingsMainContentPanel.Controls.Add(this.TestSettingsLinkLabel, 0, 7);
            this.ProxySettingsMainContentPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProxySettingsMainContentPanel.Location = new System.Drawing.Point(0, 0);
            this.ProxySettingsMainContentPanel.Margin = new System.Windows.Forms.Padding(0);
            this.ProxySettingsMainContentPanel.Name = "ProxySettingsMainContentPanel";
            this.ProxySettingsMainContentPanel.Padding = new System.Windows.Forms.Padding(30);
            this.ProxySettingsMainContentPanel.RowCount = 8;
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.ProxySettingsMainContentPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.ProxySettingsMainContentPanel.Size = new System.Drawing.Size(476, 375);
            this.ProxySettingsMainContentPanel.TabIndex = 0;
            // 
            // ConfigureProxySettingsLabel
            // 
            this.ConfigureProxySettingsLabel.AutoSize = true;
            this.ConfigureProxySettingsLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.ConfigureProxySettingsLabel.ForeColor = System.Drawing.Color.Navy;
            this.ConfigureProxySettingsLabel.Location = new System.Drawing.Point(33, 30);
            this.ConfigureProxySettingsLabel.Margin = new System.Windows.Forms.Padding(3, 0, 3, 15);
            this.ConfigureProxySettingsLabel.Name = "ConfigureProxySettingsLabel";
            this.ConfigureProxySettingsLabel.Size = new System.Drawing.Size(183, 20);
            this.ConfigureProxySettingsLabel.TabIndex = 0;
            this.ConfigureProxySettingsLabel.Text = "Configure Proxy Settings";
            // 
            // ConfigureProxySettingsText
            // 
            this.ConfigureProxySettingsText.AutoSize = true;
            this.ConfigureProxySettingsText.Location = new System.Drawing.Point(33, 65);
            this.ConfigureProxySettingsText.Margin = new System.Windows.Forms.Padding(3, 0, 3, 30);
            this.ConfigureProxySettingsText.Name = "ConfigureProxySettingsText";
            this.ConfigureProxySettingsText.Size = new System.Drawing.Size(338, 26);
            this.ConfigureProxySettingsText.TabIndex = 1;
            this.ConfigureProxySettingsText.Text = "If you are using a proxy server, please enable the \"Use Proxy Server\" checkbox" +
    "below and adjust the settings according to tour configuration";
            // 
            // UseProxyServerCheckbox
            // 
            this.UseProxyServerCheckbox.AutoSize = true;
            this.UseProxyServerCheckbox.Location = new System.Drawing.Point(33, 124);
            this.UseProxyServerCheckbox.Name = "UseProxyServerCheckbox";
            this.UseProxyServerCheckbox.Size = new System.Drawing.Size(108, 17);
            this.UseProxyServerCheckbox.TabIndex = 2;
            this.UseProxyServerCheckbox.Text = "Use Proxy Server";
            this.UseProxyServerCheckbox.UseVisualStyleBackColor = true;
            this.UseProxyServerCheckbox.CheckedChanged += new System.EventHandler(this.UseProxyServerCheckbox_CheckedChanged);
            // 
            // ProxyServerAddressPanel
            // 
            this.ProxyServerAddressPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ProxyServerAddressPanel.ColumnCount = 2;
            this.ProxyServerAddressPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.ProxyServerAddressPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.ProxyServerAddressPanel.Controls.Add(this.ProxyServerAddressLabel, 0, 0);
            this.ProxyServerAddressPanel.Controls.Add(this.ProxyServerAddressTextbox, 1, 0);
            this.ProxyServerAddressPanel.Enabled = false;
            this.ProxyServerAddressPanel.Location = new System.Drawing.Point(45, 147);
            this.ProxyServerAddressPanel.Margin = new System.Windows.Forms.Padding(15, 3, 3, 3);
            this.ProxyServerAddressPanel.Name = "ProxyServerAddressPanel";
            this.ProxyServerAddressPanel.RowCount = 1;
            this.ProxyServerAddressPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.ProxyServerAddressPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.ProxyServerAddressPanel.Size = new System.Drawing.Size(398, 24);
            this.ProxyServerAddressPanel.TabIndex = 3;
            // 
            // ProxyServerAddressLabel
            // 
            this.ProxyServerAddressLabel.AutoSize = true;
            this.ProxyServerAddressLabel.Location = new System.Drawing.Point(0, 5);
            this.ProxyServerAddressLabel.Margin = new System.Windows.Forms.Padding(0, 5, 3, 5);
            this.ProxyServerAddressLabel.Name = "ProxyServerAddressLabel";
            this.ProxyServerAddressLabel.Size = new System.Drawing.Size(105, 13);
            this.ProxyServerAddressLabel.TabIndex = 0;
            this.ProxyServerAddressLabel.Text = "ProxyServer Address";
            // 
            // ProxyServerAddressTextbox
            // 
            this.ProxyServerAddressTextbox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProxyServerAddressTextbox.Location = new System.Drawing.Point(169, 3);
            this.ProxyServerAddressTextbox.Margin = new System.Windows.Forms.Padding(10, 3, 3, 3);
            this.ProxyServerAddressTextbox.Name = "ProxyServerAddressTextbox";
            this.ProxyServerAddressTextbox.Size = new System.Drawing.Size(226, 20);
            this.ProxyServerAddressTextbox.TabIndex = 1;
            // 
            // AuthenticationRequiredCheckbox
            // 
            this.AuthenticationRequiredCheckbox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.AuthenticationRequiredCheckbox.AutoSize = true;
            this.AuthenticationRequiredCheckbox.Enabled = false;
            this.AuthenticationRequiredCheckbox.Location = new System.Drawing.Point(45, 177);
            this.AuthenticationRequiredCheckbox.Margin = new System.Windows.Forms.Padding(15, 3, 3, 3);
            this.AuthenticationRequiredCheckbox.Name = "AuthenticationRequiredCheckbox";
            this.AuthenticationRequiredCheckbox.Size = new System.Drawing.Size(398, 24);
            this.AuthenticationRequiredCheckbox.TabIndex = 6;
            this.AuthenticationRequiredCheckbox.Text = "Authentication Required";
            this.AuthenticationRequiredCheckbox.UseVisualStyleBackColor = true;
            this.AuthenticationRequiredCheckbox.CheckedChanged += new System.EventHandler(this.AuthenticationRequiredCheckbox_CheckedChanged);
            // 
            // UserNameLayoutPanel
            // 
            this.UserNameLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.UserNameLayoutPanel.ColumnCount = 2;
            this.UserNameLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.UserNameLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.UserNameLayoutPanel.Controls.Add(this.UserNameLabel, 0, 0);
            this.UserNameLayoutPanel.Controls.Add(this.UserNameTextbox, 1, 0);
            this.UserNameLayoutPanel.Enabled = false;
            this.UserNameLayoutPanel.Location = new System.Drawing.Point(55, 207);
            this.UserNameLayoutPanel.Margin = new System.Windows.Forms.Padding(25, 3, 3, 3);
            this.UserNameLayoutPanel.Name = "UserNameLayoutPanel";
            this.UserNameLayoutPanel.RowCount = 1;
            this.UserNameLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.UserNameLayoutPanel.Size = new System.Drawing.Size(388, 24);
            this.UserNameLayoutPanel.TabIndex = 5;
            // 
            // UserNameLabel
            // 
            this.UserNameLabel.AutoSize = true;
            this.UserNameLabel.Location = new System.Drawing.Point(3, 5);
            this.UserNameLabel.Margin = new System.Windows.Forms.Padding(3, 5, 3, 5);
            this.UserNameLabel.Name = "UserNameLabel";
            this.UserNameLabel.Size = new System.Drawing.Size(55, 13);
            this.UserNameLabel.TabIndex = 0;
            this.UserNameLabel.Text = "Username";
            // 
            // UserNameTextbox
            // 
            this.UserNameTextbox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UserNameTextbox.Location = new System.Drawing.Point(158, 3);
            this.UserNameTextbox.Name = "UserNameTextbox";
            this.UserNameTextbox.Size = new System.Drawing.Size(227, 20);
            this.UserNameTextbox.TabIndex = 1;
            // 
            // UserPassswordLayoutPanel
            // 
            this.UserPassswordLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.UserPassswordLayoutPanel.ColumnCount = 2;
            this.UserPassswordLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.UserPassswordLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.UserPassswordLayoutPanel.Controls.Add(this.UserPasswordLabel, 0, 0);
            this.UserPassswordLayoutPanel.Controls.Add(this.UserPasswordTextbox, 1, 0);
            this.UserPassswordLayoutPanel.Enabled = false;
            this.UserPassswordLayoutPanel.Location = new System.Drawing.Point(55, 237);
            this.UserPassswordLayoutPanel.Margin = new System.Windows.Forms.Padding(25, 3, 3, 3);
            this.UserPassswordLayoutPanel.Name = "UserPassswordLayoutPanel";
            this.UserPassswordLayoutPanel.RowCount = 2;
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.UserPassswordLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.UserPassswordLayoutPanel.Size = new System.Drawing.Size(388, 24);
            this.UserPassswordLayoutPanel.TabIndex = 4;
            // 
            // UserPasswordLabel
            // 
            this.UserPasswordLabel.AutoSize = true;
            this.UserPasswordLabel.Location = new System.Drawing.Point(3, 5);
            this.UserPasswordLabel.Margin = new System.Windows.Forms.Padding(3, 5, 3, 5);
            this.UserPasswordLabel.Name = "UserPasswordLabel";
            this.UserPasswordLabel.Size = new System.Drawing.Size(53, 13);
            this.UserPasswordLabel.TabIndex = 0;
            this.UserPasswordLabel.Text = "Password";
            // 
            // UserPasswordTextbox
            // 
            this.UserPasswordTextbox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UserPasswordTextbox.Location = new System.Drawing.Point(158, 3);
            this.UserPasswordTextbox.Name = "UserPasswordTextbox";
            this.UserPasswordTextbox.Size = new System.Drawing.Size(227, 20);
            this.UserPasswordTextbox.TabIndex = 1;
            this.UserPasswordTextbox.UseSystemPasswordChar = true;
            // 
            // TestSettingsLinkLabel
            // 
            this.TestSettingsLinkLabel.AutoSize = true;
            this.TestSettingsLinkLabel.Location = new System.Drawing.Point(33, 264);
            this.TestSettingsLinkLabel.Name = "TestSettingsLinkLabel";
            this.TestSettingsLinkLabel.Padding = new System.Windows.Forms.Padding(0, 10, 0, 0);
            this.TestSettingsLinkLabel.Size = new System.Drawing.Size(69, 23);
            this.TestSettingsLinkLabel.TabIndex = 5;
            this.TestSettingsLinkLabel.TabStop = true;
            this.TestSettingsLinkLabel.Text = "Test Settings";
            this.TestSettingsLinkLabel.Click += new System.EventHandler(this.TestSettingsLinkLabel_Click);
            // 
            // ProxySettingsButtonPanel
            // 
            this.ProxySettingsButtonPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ProxySettingsButtonPanel.Controls.Add(this.FlowLayoutPanel1);
            this.ProxySettingsButtonPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProxySettingsButtonPanel.Location = new System.Drawing.Point(0, 375);
            this.ProxySettingsButtonPanel.Margin = new System.Windows.Forms.Padding(0);
            this.ProxySettingsButtonPanel.Name = "ProxySettingsButtonPanel";
            this.ProxySettingsButtonPanel.Size = new System.Drawing.Size(476, 60);
            this.ProxySettingsButtonPanel.TabIndex = 1;
            // 
            // FlowLayoutPanel1
            // 
            this.FlowLayoutPanel1.Controls.Add(this.ProxySettingsCancelButton);
            this.FlowLayoutPanel1.Controls.Add(this.ProxySettingsOKButton);
            this.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.FlowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            this.FlowLayoutPanel1.Padding = new System.Windows.Forms.Padding(0, 15, 20, 0);
            this.FlowLayoutPanel1.Size = new System.Drawing.Size(476, 60);
            this.FlowLayoutPanel1.TabIndex = 5;
            // 
            // ProxySettingsCancelButton
            // 
            this.ProxySettingsCancelButton.Location = new System.Drawing.Point(378, 18);
            this.ProxySettingsCancelButton.Name = "ProxySettingsCancelButton";
            this.ProxySettingsCancelButton.Size = new System.Drawing.Size(75, 23);
            this.ProxySettingsCancelButton.TabIndex = 3;
            this.ProxySettingsCancelButton.Text = "Cancel";
            this.ProxySettingsCancelButton.UseVisualStyleBackColor = true;
            this.ProxySettingsCancelButton.Click += new System.EventHandler(this.ProxySettingsCancelButton_Click);
            // 
            // ProxySettingsOKButton
            // 
            this.ProxySettingsOKButton.Location = new System.Drawing.Point(297, 18);
            this.ProxySettingsOKButton.Name = "ProxySettingsOKButton";
            this.ProxySettingsOKButton.Size = new System.Drawing.Size(75, 23);
            this.ProxySettingsOKButton.TabIndex = 4;
            this.ProxySettingsOKButton.Text = "OK";
            this.ProxySettingsOKButton.UseVisualStyleBackColor = true;
            this.ProxySettingsOKButton.Click += new System.EventHandler(this.ProxySettingsOKButton_Click);
            // 
            // InterfaceSettingsTab
            // 
            this.InterfaceSettingsTab.Controls.Add(this.InterfaceSettingsLayoutPanel);
            this.InterfaceSettingsTab.Location = new System.Drawing.Point(4, 22);
            this.InterfaceSettingsTab.Name = "InterfaceSettingsTab";
            this.InterfaceSettingsTab.Size = new System.Drawing.Size(476, 435);
            this.InterfaceSettingsTab.TabIndex = 1;
            this.InterfaceSettingsTab.Text = "Interface Settings";
            this.InterfaceSettingsTab.UseVisualStyleBackColor = true;
            // 
            // InterfaceSettingsLayoutPanel
            // 
            this.InterfaceSettingsLayoutPanel.ColumnCount = 1;
            this.InterfaceSettingsLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.InterfaceSettingsLayoutPanel.Controls.Add(this.groupBox1, 0, 0);
            this.InterfaceSettingsLayoutPanel.Controls.Add(this.groupBox2, 0, 1);
            this.InterfaceSettingsLayoutPanel.Controls.Add(this.InterfaceSettingsButtonPanel, 0, 2);
            this.InterfaceSettingsLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InterfaceSettingsLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.InterfaceSettingsLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this.InterfaceSettingsLayoutPanel.Name = "InterfaceSettingsLayoutPanel";
            this.InterfaceSettingsLayoutPanel.RowCount = 3;
            this.InterfaceSettingsLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.InterfaceSettingsLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.InterfaceSettingsLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60F));
            this.InterfaceSettingsLayoutPanel.Size = new System.Drawing.Size(476, 435);
            this.InterfaceSettingsLayoutPanel.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox);
            this.groupBox1.Controls.Add(this.comTransferZeroValuesCheckbox);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Location = new System.Drawing.Point(5, 5);
            this.groupBox1.Margin = new System.Windows.Forms.Padding(5);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Padding = new System.Windows.Forms.Padding(5);
            this.groupBox1.Size = new System.Drawing.Size(466, 140);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "COM";
            // 
            // comTransferZeroValuesCheckbox
            // 
            this.comTransferZeroValuesCheckbox.AutoSize = true;
            this.comTransferZeroValuesCheckbox.Location = new System.Drawing.Point(10, 25);
            this.comTransferZeroValuesCheckbox.Name = "comTransferZeroValuesCheckbox";
            this.comTransferZeroValuesCheckbox.Size = new System.Drawing.Size(122, 17);
            this.comTransferZeroValuesCheckbox.TabIndex = 0;
            this.comTransferZeroValuesCheckbox.Text = "Transfer zero values";
            this.comTransferZeroValuesCheckbox.UseVisualStyleBackColor = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.tableLayoutPanel2);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox2.Location = new System.Drawing.Point(5, 155);
            this.groupBox2.Margin = new System.Windows.Forms.Padding(5);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(466, 215);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "VCAT500";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 1;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Controls.Add(this.zeroValuesLayoutPanel, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.settingsPathLayoutPanel, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.encodingLayoutPanel, 0, 2);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 3;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.Size = new System.Drawing.Size(460, 196);
            this.tableLayoutPanel2.TabIndex = 7;
            // 
            // zeroValuesLayoutPanel
            // 
            this.zeroValuesLayoutPanel.ColumnCount = 1;
            this.zeroValuesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.zeroValuesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.zeroValuesLayoutPanel.Controls.Add(this.vkat500TransferZeroValuesCheckbox, 0, 0);
            this.zeroValuesLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zeroValuesLayoutPanel.Location = new System.Drawing.Point(3, 3);
            this.zeroValuesLayoutPanel.Name = "zeroValuesLayoutPanel";
            this.zeroValuesLayoutPanel.RowCount = 1;
            this.zeroValuesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.zeroValuesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.zeroValuesLayoutPanel.Size = new System.Drawing.Size(454, 25);
            this.zeroValuesLayoutPanel.TabIndex = 0;
            // 
            // vkat500TransferZeroValuesCheckbox
            // 
            this.vkat500TransferZeroValuesCheckbox.AutoSize = true;
            this.vkat500TransferZeroValuesCheckbox.Location = new System.Drawing.Point(3, 3);
            this.vkat500TransferZeroValuesCheckbox.Name = "vkat500TransferZeroValuesCheckbox";
            this.vkat500TransferZeroValuesCheckbox.Size = new System.Drawing.Size(122, 17);
            this.vkat500TransferZeroValuesCheckbox.TabIndex = 0;
            this.vkat500TransferZeroValuesCheckbox.Text = "Transfer zero values";
            this.vkat500TransferZeroValuesCheckbox.UseVisualStyleBackColor = true;
            // 
            // settingsPathLayoutPanel
            // 
            this.settingsPathLayoutPanel.ColumnCount = 2;
            this.settingsPathLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.settingsPathLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.settingsPathLayoutPanel.Controls.Add(this.vkat500SettingPathButton, 1, 0);
            this.settingsPathLayoutPanel.Controls.Add(this.vkat500SettingPathTextBox, 0, 0);
            this.settingsPathLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.settingsPathLayoutPanel.Location = new System.Drawing.Point(3, 34);
            this.settingsPathLayoutPanel.Name = "settingsPathLayoutPanel";
            this.settingsPathLayoutPanel.RowCount = 1;
            this.settingsPathLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.settingsPathLayoutPanel.Size = new System.Drawing.Size(454, 30);
            this.settingsPathLayoutPanel.TabIndex = 7;
            // 
            // vkat500SettingPathButton
            // 
            this.vkat500SettingPathButton.Location = new System.Drawing.Point(347, 3);
            this.vkat500SettingPathButton.Name = "vkat500SettingPathButton";
            this.vkat500SettingPathButton.Size = new System.Drawing.Size(104, 23);
            this.vkat500SettingPathButton.TabIndex = 1;
            this.vkat500SettingPathButton.Text = "Settings path";
            this.vkat500SettingPathButton.UseVisualStyleBackColor = true;
            this.vkat500SettingPathButton.Click += new System.EventHandler(this.vkat500SettingPathButton_Click);
            // 
            // vkat500SettingPathTextBox
            // 
            this.vkat500SettingPathTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vkat500SettingPathTextBox.Enabled = false;
            this.vkat500SettingPathTextBox.Location = new System.Drawing.Point(0, 4);
            this.vkat500SettingPathTextBox.Margin = new System.Windows.Forms.Padding(0, 4, 0, 3);
            this.vkat500SettingPathTextBox.Name = "vkat500SettingPathTextBox";
            this.vkat500SettingPathTextBox.Size = new System.Drawing.Size(344, 20);
            this.vkat500SettingPathTextBox.TabIndex = 2;
            // 
            // encodingLayoutPanel
            // 
            this.encodingLayoutPanel.ColumnCount = 2;
            this.encodingLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.encodingLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.encodingLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.encodingLayoutPanel.Controls.Add(this.interfaceSettingsEncodingLabel, 0, 0);
            this.encodingLayoutPanel.Controls.Add(this.tableLayoutPanel1, 1, 0);
            this.encodingLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.encodingLayoutPanel.Location = new System.Drawing.Point(3, 70);
            this.encodingLayoutPanel.Name = "encodingLayoutPanel";
            this.encodingLayoutPanel.RowCount = 1;
            this.encodingLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.encodingLayoutPanel.Size = new System.Drawing.Size(454, 123);
            this.encodingLayoutPanel.TabIndex = 6;
            // 
            // interfaceSettingsEncodingLabel
            // 
            this.interfaceSettingsEncodingLabel.AutoSize = true;
            this.interfaceSettingsEncodingLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.interfaceSettingsEncodingLabel.Location = new System.Drawing.Point(3, 8);
            this.interfaceSettingsEncodingLabel.Margin = new System.Windows.Forms.Padding(3, 8, 3, 0);
            this.interfaceSettingsEncodingLabel.Name = "interfaceSettingsEncodingLabel";
            this.interfaceSettingsEncodingLabel.Size = new System.Drawing.Size(52, 115);
            this.interfaceSettingsEncodingLabel.TabIndex = 5;
            this.interfaceSettingsEncodingLabel.Text = "Encoding";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.vkat500AnsiRadioButton, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.vkat500Utf8RadioButton, 0, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(61, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(390, 117);
            this.tableLayoutPanel1.TabIndex = 3;
            // 
            // vkat500AnsiRadioButton
            // 
            this.vkat500AnsiRadioButton.AutoSize = true;
            this.vkat500AnsiRadioButton.Location = new System.Drawing.Point(64, 3);
            this.vkat500AnsiRadioButton.Name = "vkat500AnsiRadioButton";
            this.vkat500AnsiRadioButton.Size = new System.Drawing.Size(50, 17);
            this.vkat500AnsiRadioButton.TabIndex = 4;
            this.vkat500AnsiRadioButton.TabStop = true;
            this.vkat500AnsiRadioButton.Text = "ANSI";
            this.vkat500AnsiRadioButton.UseVisualStyleBackColor = true;
            // 
            // vkat500Utf8RadioButton
            // 
            this.vkat500Utf8RadioButton.AutoSize = true;
            this.vkat500Utf8RadioButton.Location = new System.Drawing.Point(3, 3);
            this.vkat500Utf8RadioButton.Name = "vkat500Utf8RadioButton";
            this.vkat500Utf8RadioButton.Size = new System.Drawing.Size(55, 17);
            this.vkat500Utf8RadioButton.TabIndex = 3;
            this.vkat500Utf8RadioButton.TabStop = true;
            this.vkat500Utf8RadioButton.Text = "UTF-8";
            this.vkat500Utf8RadioButton.UseVisualStyleBackColor = true;
            // 
            // InterfaceSettingsButtonPanel
            // 
            this.InterfaceSettingsButtonPanel.AutoSize = true;
            this.InterfaceSettingsButtonPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.InterfaceSettingsButtonPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.InterfaceSettingsButtonPanel.Controls.Add(this.flowLayoutPanel2);
            this.InterfaceSettingsButtonPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InterfaceSettingsButtonPanel.Location = new System.Drawing.Point(0, 375);
            this.InterfaceSettingsButtonPanel.Margin = new System.Windows.Forms.Padding(0);
            this.InterfaceSettingsButtonPanel.Name = "InterfaceSettingsButtonPanel";
            this.InterfaceSettingsButtonPanel.Size = new System.Drawing.Size(476, 60);
            this.InterfaceSettingsButtonPanel.TabIndex = 2;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.Controls.Add(this.InterfaceSettingsCancelButton);
            this.flowLayoutPanel2.Controls.Add(this.InterfaceSettingsOKButton);
            this.flowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Padding = new System.Windows.Forms.Padding(0, 15, 20, 0);
            this.flowLayoutPanel2.Size = new System.Drawing.Size(476, 60);
            this.flowLayoutPanel2.TabIndex = 5;
            // 
            // InterfaceSettingsCancelButton
            // 
            this.InterfaceSettingsCancelButton.Location = new System.Drawing.Point(378, 18);
            this.InterfaceSettingsCancelButton.Name = "InterfaceSettingsCancelButton";
            this.InterfaceSettingsCancelButton.Size = new System.Drawing.Size(75, 23);
            this.InterfaceSettingsCancelButton.TabIndex = 3;
            this.InterfaceSettingsCancelButton.Text = "Cancel";
            this.InterfaceSettingsCancelButton.UseVisualStyleBackColor = true;
            this.InterfaceSettingsCancelButton.Click += new System.EventHandler(this.InterfaceSettingsCancelButton_Click);
            // 
            // InterfaceSettingsOKButton
            // 
            this.InterfaceSettingsOKButton.Location = new System.Drawing.Point(297, 18);
            this.InterfaceSettingsOKButton.Name = "InterfaceSettingsOKButton";
            this.InterfaceSettingsOKButton.Size = new System.Drawing.Size(75, 23);
            this.InterfaceSettingsOKButton.TabIndex = 4;
            this.InterfaceSettingsOKButton.Text = "OK";
            this.InterfaceSettingsOKButton.UseVisualStyleBackColor = true;
            this.InterfaceSettingsOKButton.Click += new System.EventHandler(this.InterfaceSettingsOKButton_Click);
            // 
            // comAddNumbersToWorkDescriptionsForCartTransferCheckbox
            // 
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.AutoSize = true;
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Location = new System.Drawing.Point(10, 52);
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Name = "comAddNumbersToWorkDescriptionsForCartTransferCheckbox";
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Size = new System.Drawing.Size(254, 17);
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.TabIndex = 1;
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Text = "Add numbers and quantities to work descriptions";
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.UseVisualStyleBackColor = true;
            // 
            // SettingsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(484, 461);
            this.Controls.Add(this.SettingsTabControl);
            this.Name = "SettingsForm";
            this.Text = "Desktop Edition Einstellungen";
            this.SettingsTabControl.ResumeLayout(false);
            this.ProxySettingsTab.ResumeLayout(false);
            this.ProxySettingsLayoutPanel.ResumeLayout(false);
            this.ProxySettingsLayoutPanel.PerformLayout();
            this.ProxySettingsMainContentPanel.ResumeLayout(false);
            this.ProxySettingsMainContentPanel.PerformLayout();
            this.ProxyServerAddressPanel.ResumeLayout(false);
            this.ProxyServerAddressPanel.PerformLayout();
            this.UserNameLayoutPanel.ResumeLayout(false);
            this.UserNameLayoutPanel.PerformLayout();
            this.UserPassswordLayoutPanel.ResumeLayout(false);
            this.UserPassswordLayoutPanel.PerformLayout();
            this.ProxySettingsButtonPanel.ResumeLayout(false);
            this.FlowLayoutPanel1.ResumeLayout(false);
            this.InterfaceSettingsTab.ResumeLayout(false);
            this.InterfaceSettingsLayoutPanel.ResumeLayout(false);
            this.InterfaceSettingsLayoutPanel.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.zeroValuesLayoutPanel.ResumeLayout(false);
            this.zeroValuesLayoutPanel.PerformLayout();
            this.settingsPathLayoutPanel.ResumeLayout(false);
            this.settingsPathLayoutPanel.PerformLayout();
            this.encodingLayoutPanel.ResumeLayout(false);
            this.encodingLayoutPanel.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.InterfaceSettingsButtonPanel.ResumeLayout(false);
            this.flowLayoutPanel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl SettingsTabControl;
        private System.Windows.Forms.TabPage ProxySettingsTab;
        private System.Windows.Forms.TableLayoutPanel ProxySettingsMainContentPanel;
        private System.Windows.Forms.Label ConfigureProxySettingsLabel;
        private System.Windows.Forms.Label ConfigureProxySettingsText;
        private System.Windows.Forms.TableLayoutPanel ProxySettingsLayoutPanel;
        private System.Windows.Forms.Panel ProxySettingsButtonPanel;
        private System.Windows.Forms.CheckBox UseProxyServerCheckbox;
        private System.Windows.Forms.Button ProxySettingsOKButton;
        private System.Windows.Forms.Button ProxySettingsCancelButton;
        private System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
        private System.Windows.Forms.TableLayoutPanel ProxyServerAddressPanel;
        private System.Windows.Forms.Label ProxyServerAddressLabel;
        private System.Windows.Forms.TextBox ProxyServerAddressTextbox;
        private System.Windows.Forms.TableLayoutPanel UserNameLayoutPanel;
        private System.Windows.Forms.Label UserNameLabel;
        private System.Windows.Forms.TextBox UserNameTextbox;
        private System.Windows.Forms.TableLayoutPanel UserPassswordLayoutPanel;
        private System.Windows.Forms.Label UserPasswordLabel;
        private System.Windows.Forms.TextBox UserPasswordTextbox;
        private System.Windows.Forms.CheckBox AuthenticationRequiredCheckbox;
        private System.Windows.Forms.LinkLabel TestSettingsLinkLabel;
        private System.Windows.Forms.TabPage InterfaceSettingsTab;
        private GroupBox groupBox2;
        private GroupBox groupBox1;
        private CheckBox comTransferZeroValuesCheckbox;
        private CheckBox vkat500TransferZeroValuesCheckbox;
        private FolderBrowserDialog vkat500SettingPathFolderBrowser;
        private TextBox vkat500SettingPathTextBox;
        private Button vkat500SettingPathButton;
        private Label interfaceSettingsEncodingLabel;
        private TableLayoutPanel InterfaceSettingsLayoutPanel;
        private Panel InterfaceSettingsButtonPanel;
        private FlowLayoutPanel flowLayoutPanel2;
        private Button InterfaceSettingsCancelButton;
        private Button InterfaceSettingsOKButton;
        private TableLayoutPanel tableLayoutPanel2;
        private TableLayoutPanel zeroValuesLayoutPanel;
        private TableLayoutPanel encodingLayoutPanel;
        private TableLayoutPanel settingsPathLayoutPanel;
        private TableLayoutPanel tableLayoutPanel1;
        private RadioButton vkat500Utf8RadioButton;
        private RadioButton vkat500AnsiRadioButton;
        private CheckBox comAddNumbersToWorkDescriptionsForCartTransferCheckbox;
    }
}
