using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Elvimex_FactoryDotNET;
using System.Net.NetworkInformation;
using System.Threading;

namespace IPConfig
{
    partial class IPConfigForm
    {
        #region -------- Internal variables --------

        private IPConfiguration mySupportedIPConfiguration = 0U;
        private IPConfiguration myCurrentIPConfiguration = 0U;
        #endregion

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region -------- private functions --------

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(IPConfigForm));
            this.cameraComboBox = new System.Windows.Forms.ComboBox();
            this.searchButton = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.persistentIPSettingsGroupBox = new System.Windows.Forms.GroupBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.persistentIPCheckBox = new System.Windows.Forms.CheckBox();
            this.DHCPCheckBox = new System.Windows.Forms.CheckBox();
            this.LLACheckBox = new System.Windows.Forms.CheckBox();
            this.defaultGateWayIPAddressControl = new IPAddressControlLib.IPAddressControl();
            this.subnetMaskIPAddressControl = new IPAddressControlLib.IPAddressControl();
            this.persistentIPAddressControl = new IPAddressControlLib.IPAddressControl();
            this.applyButton = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.currentIPSettingsGroupBox = new System.Windows.Forms.GroupBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.supportPersistentCheckBox = new System.Windows.Forms.CheckBox();
            this.supportDHCPCheckBox = new System.Windows.Forms.CheckBox();
            this.supportLLACheckBox = new System.Windows.Forms.CheckBox();
            this.currentDefaultGateway = new IPAddressControlLib.IPAddressControl();
            this.currentSubnetMask = new IPAddressControlLib.IPAddressControl();
            this.currentIPAddress = new IPAddressControlLib.IPAddressControl();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.startupTimer = new System.Windows.Forms.Timer(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox1.SuspendLayout();
            this.persistentIPSettingsGroupBox.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.currentIPSettingsGroupBox.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.SuspendLayout();
            // 
            // cameraComboBox
            // 
            this.cameraComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cameraComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cameraComboBox.FormattingEnabled = true;
            this.cameraComboBox.Location = new System.Drawing.Point(9, 19);
            this.cameraComboBox.Name = "cameraComboBox";
            this.cameraComboBox.Size = new System.Drawing.Size(380, 21);
            this.cameraComboBox.TabIndex = 2;
            this.toolTip1.SetToolTip(this.cameraComboBox, "Select camera from the list of detected GigE Vision cameras");
            this.cameraComboBox.SelectedIndexChanged += new System.EventHandler(this.cameraComboBox_SelectedIndexChanged);
            // 
            // searchButton
            // 
            this.searchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.searchButton.Location = new System.Drawing.Point(395, 18);
            this.searchButton.Name = "searchButton";
            this.searchButton.Size = new System.Drawing.Size(25, 23);
            this.searchButton.TabIndex = 3;
            this.searchButton.Text = "...";
            this.toolTip1.SetToolTip(this.searchButton, "Search for cameras");
            this.searchButton.UseVisualStyleBackColor = true;
            this.searchButton.Click += new System.EventHandler(this.searchButton_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.cameraComboBox);
            this.groupBox1.Controls.Add(this.searchButton);
            this.groupBox1.Location = new System.Drawing.Point(12, 8);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(425, 52);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Select camera from list";
            this.toolTip1.SetToolTip(this.groupBox1, "Select camera from the list of detected GigE Vision cameras");
            // 
            // persistentIPSettingsGroupBox
            // 
            this.persistentIPSettingsGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.persistentIPSettingsGroupBox.Controls.Add(this.groupBox2);
            this.persistentIPSettingsGroupBox.Controls.Add(this.defaultGateWayIPAddressControl);
            this.persistentIPSettingsGroupBox.Controls.Add(this.subnetMaskIPAddressControl);
            this.persistentIPSettingsGroupBox.Controls.Add(this.persistentIPAddressControl);
            this.persistentIPSettingsGroupBox.Controls.Add(this.applyButton);
            this.persistentIPSettingsGroupBox.Controls.Add(this.label3);
            this.persistentIPSettingsGroupBox.Controls.Add(this.label2);
            this.persistentIPSettingsGroupBox.Controls.Add(this.label1);
            this.persistentIPSettingsGroupBox.Enabled = false;
            this.persistentIPSettingsGroupBox.Location = new System.Drawing.Point(12, 172);
            this.persistentIPSettingsGroupBox.Name = "persistentIPSettingsGroupBox";
            this.persistentIPSettingsGroupBox.Size = new System.Drawing.Size(424, 100);
            this.persistentIPSettingsGroupBox.TabIndex = 15;
            this.persistentIPSettingsGroupBox.TabStop = false;
            this.persistentIPSettingsGroupBox.Text = "Persistent IP settings";
            this.toolTip1.SetToolTip(this.persistentIPSettingsGroupBox, "Persistent IP address settings");
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.persistentIPCheckBox);
            this.groupBox2.Controls.Add(this.DHCPCheckBox);
            this.groupBox2.Controls.Add(this.LLACheckBox);
            this.groupBox2.Location = new System.Drawing.Point(239, 14);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(114, 78);
            this.groupBox2.TabIndex = 22;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Current IP config";
            this.toolTip1.SetToolTip(this.groupBox2, "Current IP configuration");
            // 
            // persistentIPCheckBox
            // 
            this.persistentIPCheckBox.AutoSize = true;
            this.persistentIPCheckBox.Location = new System.Drawing.Point(6, 15);
            this.persistentIPCheckBox.Name = "persistentIPCheckBox";
            this.persistentIPCheckBox.Size = new System.Drawing.Size(106, 17);
            this.persistentIPCheckBox.TabIndex = 23;
            this.persistentIPCheckBox.Text = "Use persistent IP";
            this.toolTip1.SetToolTip(this.persistentIPCheckBox, "Enable the use of persistent IP address during next reboot");
            this.persistentIPCheckBox.UseVisualStyleBackColor = true;
            this.persistentIPCheckBox.CheckedChanged += new System.EventHandler(this.persistentIPCheckBox_CheckedChanged);
            // 
            // DHCPCheckBox
            // 
            this.DHCPCheckBox.AutoSize = true;
            this.DHCPCheckBox.Location = new System.Drawing.Point(6, 34);
            this.DHCPCheckBox.Name = "DHCPCheckBox";
            this.DHCPCheckBox.Size = new System.Drawing.Size(78, 17);
            this.DHCPCheckBox.TabIndex = 24;
            this.DHCPCheckBox.Text = "Use DHCP";
            this.toolTip1.SetToolTip(this.DHCPCheckBox, "Enable the use of DHCP  during next reboot");
            this.DHCPCheckBox.UseVisualStyleBackColor = true;
            this.DHCPCheckBox.CheckedChanged += new System.EventHandler(this.DHCPCheckBox_CheckedChanged);
            // 
            // LLACheckBox
            // 
            this.LLACheckBox.AutoSize = true;
            this.LLACheckBox.Enabled = false;
            this.LLACheckBox.Location = new System.Drawing.Point(6, 53);
            this.LLACheckBox.Name = "LLACheckBox";
            this.LLACheckBox.Size = new System.Drawing.Size(67, 17);
            this.LLACheckBox.TabIndex = 25;
            this.LLACheckBox.Text = "Use LLA";
            this.toolTip1.SetToolTip(this.LLACheckBox, "LLA is always enabled!");
            this.LLACheckBox.UseVisualStyleBackColor = true;
            this.LLACheckBox.CheckedChanged += new System.EventHandler(this.LLACheckBox_CheckedChanged);
            // 
            // defaultGateWayIPAddressControl
            // 
            this.defaultGateWayIPAddressControl.AutoSize = true;
            this.defaultGateWayIPAddressControl.BackColor = System.Drawing.SystemColors.Window;
            this.defaultGateWayIPAddressControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.defaultGateWayIPAddressControl.Location = new System.Drawing.Point(97, 71);
            this.defaultGateWayIPAddressControl.MinimumSize = new System.Drawing.Size(136, 20);
            this.defaultGateWayIPAddressControl.Name = "defaultGateWayIPAddressControl";
            this.defaultGateWayIPAddressControl.ReadOnly = false;
            this.defaultGateWayIPAddressControl.Size = new System.Drawing.Size(136, 20);
            this.defaultGateWayIPAddressControl.TabIndex = 21;
            this.toolTip1.SetToolTip(this.defaultGateWayIPAddressControl, "Persistent default gateway");
            this.defaultGateWayIPAddressControl.Validated += new System.EventHandler(this.defaultGateWayIPAddressControl_Validated);
            // 
            // subnetMaskIPAddressControl
            // 
            this.subnetMaskIPAddressControl.AutoSize = true;
            this.subnetMaskIPAddressControl.BackColor = System.Drawing.SystemColors.Window;
            this.subnetMaskIPAddressControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.subnetMaskIPAddressControl.Location = new System.Drawing.Point(97, 45);
            this.subnetMaskIPAddressControl.MinimumSize = new System.Drawing.Size(136, 20);
            this.subnetMaskIPAddressControl.Name = "subnetMaskIPAddressControl";
            this.subnetMaskIPAddressControl.ReadOnly = false;
            this.subnetMaskIPAddressControl.Size = new System.Drawing.Size(136, 20);
            this.subnetMaskIPAddressControl.TabIndex = 19;
            this.toolTip1.SetToolTip(this.subnetMaskIPAddressControl, "Persistent subnet mask");
            this.subnetMaskIPAddressControl.Validated += new System.EventHandler(this.subnetMaskIPAddressControl_Validated);
            // 
            // persistentIPAddressControl
            // 
            this.persistentIPAddressControl.AutoSize = true;
            this.persistentIPAddressControl.BackColor = System.Drawing.SystemColors.Window;
            this.persistentIPAddressControl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.persistentIPAddressControl.Location = new System.Drawing.Point(97, 19);
            this.persistentIPAddressControl.MinimumSize = new System.Drawing.Size(136, 20);
            this.persistentIPAddressControl.Name = "persistentIPAddressControl";
            this.persistentIPAddressControl.ReadOnly = false;
            this.persistentIPAddressControl.Size = new System.Drawing.Size(136, 20);
            this.persistentIPAddressControl.TabIndex = 17;
            this.toolTip1.SetToolTip(this.persistentIPAddressControl, "Persistent IP address");
            this.persistentIPAddressControl.Validated += new System.EventHandler(this.persistentIPAddressControl_Validated);
            // 
            // applyButton
            // 
            this.applyButton.Enabled = false;
            this.applyButton.Location = new System.Drawing.Point(359, 19);
            this.applyButton.Name = "applyButton";
            this.applyButton.Size = new System.Drawing.Size(59, 72);
            this.applyButton.TabIndex = 26;
            this.applyButton.Text = "Apply";
            this.toolTip1.SetToolTip(this.applyButton, "Push Apply button to set the selected persistent IP settings to the camera");
            this.applyButton.UseVisualStyleBackColor = true;
            this.applyButton.Click += new System.EventHandler(this.applyButton_Click);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(7, 74);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(84, 13);
            this.label3.TabIndex = 20;
            this.label3.Text = "Default gateway";
            this.toolTip1.SetToolTip(this.label3, "Persistent default gateway");
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(7, 48);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(69, 13);
            this.label2.TabIndex = 18;
            this.label2.Text = "Subnet mask";
            this.toolTip1.SetToolTip(this.label2, "Persistent subnet mask");
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(7, 22);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(57, 13);
            this.label1.TabIndex = 16;
            this.label1.Text = "IP address";
            this.toolTip1.SetToolTip(this.label1, "Persistent IP address");
            // 
            // currentIPSettingsGroupBox
            // 
            this.currentIPSettingsGroupBox.Controls.Add(this.groupBox3);
            this.currentIPSettingsGroupBox.Controls.Add(this.currentDefaultGateway);
            this.currentIPSettingsGroupBox.Controls.Add(this.currentSubnetMask);
            this.currentIPSettingsGroupBox.Controls.Add(this.currentIPAddress);
            this.currentIPSettingsGroupBox.Controls.Add(this.label4);
            this.currentIPSettingsGroupBox.Controls.Add(this.label5);
            this.currentIPSettingsGroupBox.Controls.Add(this.label6);
            this.currentIPSettingsGroupBox.Enabled = false;
            this.currentIPSettingsGroupBox.Location = new System.Drawing.Point(12, 67);
            this.currentIPSettingsGroupBox.Name = "currentIPSettingsGroupBox";
            this.currentIPSettingsGroupBox.Size = new System.Drawing.Size(425, 99);
            this.currentIPSettingsGroupBox.TabIndex = 4;
            this.currentIPSettingsGroupBox.TabStop = false;
            this.currentIPSettingsGroupBox.Text = "Current IP settings";
            this.toolTip1.SetToolTip(this.currentIPSettingsGroupBox, "Current IP configuration read from the selected camera");
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.supportPersistentCheckBox);
            this.groupBox3.Controls.Add(this.supportDHCPCheckBox);
            this.groupBox3.Controls.Add(this.supportLLACheckBox);
            this.groupBox3.Location = new System.Drawing.Point(239, 14);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(179, 78);
            this.groupBox3.TabIndex = 11;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Supported IP configuration ";
            this.toolTip1.SetToolTip(this.groupBox3, "Supported IP configuration for the selected camera");
            // 
            // supportPersistentCheckBox
            // 
            this.supportPersistentCheckBox.AutoSize = true;
            this.supportPersistentCheckBox.Enabled = false;
            this.supportPersistentCheckBox.Location = new System.Drawing.Point(6, 15);
            this.supportPersistentCheckBox.Name = "supportPersistentCheckBox";
            this.supportPersistentCheckBox.Size = new System.Drawing.Size(135, 17);
            this.supportPersistentCheckBox.TabIndex = 12;
            this.supportPersistentCheckBox.Text = "Persistent IP supported";
            this.toolTip1.SetToolTip(this.supportPersistentCheckBox, "Persistent IP supported");
            this.supportPersistentCheckBox.UseVisualStyleBackColor = true;
            // 
            // supportDHCPCheckBox
            // 
            this.supportDHCPCheckBox.AutoSize = true;
            this.supportDHCPCheckBox.Enabled = false;
            this.supportDHCPCheckBox.Location = new System.Drawing.Point(6, 34);
            this.supportDHCPCheckBox.Name = "supportDHCPCheckBox";
            this.supportDHCPCheckBox.Size = new System.Drawing.Size(106, 17);
            this.supportDHCPCheckBox.TabIndex = 13;
            this.supportDHCPCheckBox.Text = "DHCP supported";
            this.toolTip1.SetToolTip(this.supportDHCPCheckBox, "DHCP supported");
            this.supportDHCPCheckBox.UseVisualStyleBackColor = true;
            // 
            // supportLLACheckBox
            // 
            this.supportLLACheckBox.AutoSize = true;
            this.supportLLACheckBox.Enabled = false;
            this.supportLLACheckBox.Location = new System.Drawing.Point(6, 53);
            this.supportLLACheckBox.Name = "supportLLACheckBox";
            this.supportLLACheckBox.Size = new System.Drawing.Size(95, 17);
            this.supportLLACheckBox.TabIndex = 14;
            this.supportLLACheckBox.Text = "LLA supported";
            this.toolTip1.SetToolTip(this.supportLLACheckBox, "LLA supported");
            this.supportLLACheckBox.UseVisualStyleBackColor = true;
            // 
            // currentDefaultGateway
            // 
            this.currentDefaultGateway.AutoSize = true;
            this.currentDefaultGateway.BackColor = System.Drawing.SystemColors.Window;
            this.currentDefaultGateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.currentDefaultGateway.Enabled = false;
            this.currentDefaultGateway.Location = new System.Drawing.Point(97, 71);
            this.currentDefaultGateway.MinimumSize = new System.Drawing.Size(136, 20);
            this.currentDefaultGateway.Name = "currentDefaultGateway";
            this.currentDefaultGateway.ReadOnly = false;
            this.currentDefaultGateway.Size = new System.Drawing.Size(136, 20);
            this.currentDefaultGateway.TabIndex = 10;
            this.toolTip1.SetToolTip(this.currentDefaultGateway, "Default gateway");
            // 
            // currentSubnetMask
            // 
            this.currentSubnetMask.AutoSize = true;
            this.currentSubnetMask.BackColor = System.Drawing.SystemColors.Window;
            this.currentSubnetMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.currentSubnetMask.Enabled = false;
            this.currentSubnetMask.Location = new System.Drawing.Point(97, 45);
            this.currentSubnetMask.MinimumSize = new System.Drawing.Size(136, 20);
            this.currentSubnetMask.Name = "currentSubnetMask";
            this.currentSubnetMask.ReadOnly = false;
            this.currentSubnetMask.Size = new System.Drawing.Size(136, 20);
            this.currentSubnetMask.TabIndex = 8;
            this.toolTip1.SetToolTip(this.currentSubnetMask, "Subnet mask");
            // 
            // currentIPAddress
            // 
            this.currentIPAddress.AutoSize = true;
            this.currentIPAddress.BackColor = System.Drawing.SystemColors.Window;
            this.currentIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.currentIPAddress.Enabled = false;
            this.currentIPAddress.Location = new System.Drawing.Point(97, 19);
            this.currentIPAddress.MinimumSize = new System.Drawing.Size(136, 20);
            this.currentIPAddress.Name = "currentIPAddress";
            this.currentIPAddress.ReadOnly = false;
            this.currentIPAddress.Size = new System.Drawing.Size(136, 20);
            this.currentIPAddress.TabIndex = 6;
            this.toolTip1.SetToolTip(this.currentIPAddress, "IP address");
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(7, 74);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(84, 13);
            this.label4.TabIndex = 9;
            this.label4.Text = "Default gateway";
            this.toolTip1.SetToolTip(this.label4, "Default gateway");
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(7, 48);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(69, 13);
            this.label5.TabIndex = 7;
            this.label5.Text = "Subnet mask";
            this.toolTip1.SetToolTip(this.label5, "Subnet mask");
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(7, 22);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(57, 13);
            this.label6.TabIndex = 5;
            this.label6.Text = "IP address";
            this.toolTip1.SetToolTip(this.label6, "IP address");
            // 
            // startupTimer
            // 
            this.startupTimer.Tick += new System.EventHandler(this.startupTimer_Tick);
            // 
            // IPConfigForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(448, 282);
            this.Controls.Add(this.currentIPSettingsGroupBox);
            this.Controls.Add(this.persistentIPSettingsGroupBox);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "IPConfigForm";
            this.Text = "ELVIMEX GigE Vision persistent IP configuration tool";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.IPConfigForm_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.persistentIPSettingsGroupBox.ResumeLayout(false);
            this.persistentIPSettingsGroupBox.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.currentIPSettingsGroupBox.ResumeLayout(false);
            this.currentIPSettingsGroupBox.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private ComboBox cameraComboBox;
        private Button searchButton;
        private GroupBox groupBox1;
        private GroupBox persistentIPSettingsGroupBox;
        private Label label3;
        private Label label2;
        private Label label1;
        private Button applyButton;
        private CheckBox LLACheckBox;
        private CheckBox persistentIPCheckBox;
        private CheckBox DHCPCheckBox;
        private IPAddressControlLib.IPAddressControl persistentIPAddressControl;
        private IPAddressControlLib.IPAddressControl defaultGateWayIPAddressControl;
        private IPAddressControlLib.IPAddressControl subnetMaskIPAddressControl;
        private GroupBox groupBox2;
        private GroupBox currentIPSettingsGroupBox;
        private IPAddressControlLib.IPAddressControl currentDefaultGateway;
        private IPAddressControlLib.IPAddressControl currentSubnetMask;
        private IPAddressControlLib.IPAddressControl currentIPAddress;
        private Label label4;
        private Label label5;
        private Label label6;
        private GroupBox groupBox3;
        private CheckBox supportPersistentCheckBox;
        private CheckBox supportDHCPCheckBox;
        private CheckBox supportLLACheckBox;
        private System.Windows.Forms.Timer startupTimer;
        private ToolTip toolTip1;
    }
}
