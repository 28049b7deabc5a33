/*
 * Finds GigE Vision cameras through the CFactory object, shows the selected camera's supported and
 * current IP configuration and its current address, mask and gateway read from device registers,
 * and writes new persistent settings back. Control runs in this order: the constructor opens the
 * factory and starts startupTimer; the first tick calls SearchForCameras; its selection of index 0
 * raises cameraComboBox_SelectedIndexChanged, which opens that camera and calls UpdateGUI. Edits
 * to the persistent fields or checkboxes enable Apply, and applyButton_Click writes the registers,
 * saves a user set and rereads everything. mySelectedCamera and the two IPConfiguration fields
 * declared in the designer part are shared by these methods.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Elvimex_FactoryDotNET;
using System.Net;
using System.Net.NetworkInformation;

namespace IPConfig
{
    public partial class IPConfigForm : Form
    {
        // IMPORTANT!
        // This application requires that the Elvimex_FactoryDotNET wrapper class library is available/installed

        private CFactory myFactory = new CFactory();

        #region -------- IP info --------
		/// <summary>
		/// Bit flags that combine, so a raw register value casts straight to this type; for example
		/// 5 means PersistentIP and LLA together, without DHCP.
		/// </summary>
		[Flags]
        public enum IPConfiguration : uint
        {
            [Description("Persistent IP")]
            PersistentIP = 1,
            [Description("DHCP")]
            DHCP = 2,
            [Description("LLA")]
            LLA = 4,
        }
        #endregion

        #region -------- constructor --------
		/// <summary>
		/// InitializeComponent must run first because it creates startupTimer. The camera search is
		/// left to the timer's first tick, which runs on the UI thread after the constructor
		/// returns.
		/// </summary>
		public IPConfigForm()
        {
            InitializeComponent();

            myFactory.Open("");

            myFactory.EnableAutoForceIP = true;

            startupTimer.Enabled = true;
            startupTimer.Start();
        }
        #endregion

        #region -------- private functions --------

        /// <summary>
        /// Rebuilds the combo box in CameraList order, so a combo index equals a CameraList index;
        /// cameraComboBox_SelectedIndexChanged depends on that match.
        /// </summary>
        private void SearchForCameras()
        {
            myFactory.UpdateCameraList(CFactory.EDriverType.e_kRCDR_All);

            cameraComboBox.Items.Clear();

            // The previously opened camera is closed before the reference is dropped.
            if (mySelectedCamera != null)
            {
                mySelectedCamera.Close();
            }
            mySelectedCamera = null;
            if (myFactory.CameraList.Count > 0)
            {
                currentIPSettingsGroupBox.Enabled = true;
                // The persistent group stays disabled until UpdateGUI confirms that the camera
                // supports persistent IP.
                persistentIPSettingsGroupBox.Enabled = false;

                foreach (CCamera cam in myFactory.CameraList)
                {
                    cameraComboBox.Items.Add(cam.ModelName + " (" + cam.MACAddress + ")");
                }
                
                // Clear left SelectedIndex at -1, so setting it to 0 raises SelectedIndexChanged,
                // which opens the first camera and fills the GUI.
                cameraComboBox.SelectedIndex = 0;
            }
            else
            {
                currentIPSettingsGroupBox.Enabled = false;
                persistentIPSettingsGroupBox.Enabled = false;
            }

        }

        /// <summary>
        /// Each register read is guarded on its own, so a failed read leaves that control and field
        /// at their previous values. The same regValue variable is reused for every read.
        /// </summary>
        private void UpdateGUI()
        {
            Cursor myCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            if (mySelectedCamera != null)
            {
                uint regValue = 0;

                IPAddress myAddress;

                // Register 0x0010 is treated as the supported-configuration mask. If this read
                // fails, mySupportedIPConfiguration keeps the value from the previously read
                // camera.
                if (mySelectedCamera.ReadRegister(0x0010, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                {
                    mySupportedIPConfiguration = (IPConfiguration)regValue;

                    // Example: regValue 5 checks the LLA and Persistent boxes and leaves DHCP
                    // unchecked.
                    supportLLACheckBox.Checked = ((mySupportedIPConfiguration & IPConfiguration.LLA) == IPConfiguration.LLA);
                    supportDHCPCheckBox.Checked = ((mySupportedIPConfiguration & IPConfiguration.DHCP) == IPConfiguration.DHCP);
                    supportPersistentCheckBox.Checked = ((mySupportedIPConfiguration & IPConfiguration.PersistentIP) == IPConfiguration.PersistentIP);
                }

                // Register 0x0014 is treated as the current-configuration mask. applyButton_Click
                // writes the new mask to this same register.
                if (mySelectedCamera.ReadRegister(0x0014, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                {
                    myCurrentIPConfiguration = (IPConfiguration)regValue;

                    LLACheckBox.Checked = ((myCurrentIPConfiguration & IPConfiguration.LLA) == IPConfiguration.LLA);
                    DHCPCheckBox.Checked = ((myCurrentIPConfiguration & IPConfiguration.DHCP) == IPConfiguration.DHCP);
                    persistentIPCheckBox.Checked = ((myCurrentIPConfiguration & IPConfiguration.PersistentIP) == IPConfiguration.PersistentIP);
                }

                
                if (mySelectedCamera.ReadRegister(0x0024, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                {

                    // The register holds the first octet in its high byte. For example, 0xC0A80001
                    // is swapped on a little-endian host to 0x0100A8C0, and IPAddress reads that
                    // low byte first, giving 192.168.0.1. The uint cast keeps the value
                    // non-negative when it widens to long.
                    myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);
                    currentIPAddress.Text = myAddress.ToString();
                }
                if (mySelectedCamera.ReadRegister(0x0034, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                {

                    myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);

                    currentSubnetMask.Text = myAddress.ToString();
                }
                if (mySelectedCamera.ReadRegister(0x0044, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                {
                    myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);

                    currentDefaultGateway.Text = myAddress.ToString();
                }

                if ((mySupportedIPConfiguration & IPConfiguration.PersistentIP) == IPConfiguration.PersistentIP)
                {
                    // Registers 0x064C, 0x065C and 0x066C hold the persistent address, mask and
                    // gateway. applyButton_Click writes to the same three addresses.
                    if (mySelectedCamera.ReadRegister(0x064C, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                    {

                        myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);
                        persistentIPAddressControl.Text = myAddress.ToString();
                    }

                    if (mySelectedCamera.ReadRegister(0x065C, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                    {

                        myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);
                        subnetMaskIPAddressControl.Text = myAddress.ToString();
                    }
                    if (mySelectedCamera.ReadRegister(0x066C, ref regValue) == Elvimex_FactoryWrapper.EFactoryError.Success)
                    {

                        myAddress = new IPAddress((UInt32)IPAddress.HostToNetworkOrder((int)regValue) & 0x0FFFFFFFF);
                        defaultGateWayIPAddressControl.Text = myAddress.ToString();
                    }
                    
                    persistentIPSettingsGroupBox.Enabled = true;
                }
                else
                {
                    persistentIPAddressControl.Text = "0.0.0.0";
                    subnetMaskIPAddressControl.Text = "0.0.0.0";
                    defaultGateWayIPAddressControl.Text = "0.0.0.0";

                    persistentIPSettingsGroupBox.Enabled = false;             

                    MessageBox.Show(this, "The selected camera does NOT support persistent IP address!", "ELVIMEX GigE Vision persistent IP configuration tool error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }                
            }
            Cursor = myCursor;
        }

        #endregion

        /// <summary>
        /// Holds the camera that is currently open. SearchForCameras and
        /// cameraComboBox_SelectedIndexChanged close it before replacing it.
        /// </summary>
        private CCamera mySelectedCamera = null;

        private void searchButton_Click(object sender, EventArgs e)
        {
            Cursor myCurrentCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            SearchForCameras();
            Cursor = myCurrentCursor;
        }

        private void IPConfigForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            myFactory.Close();
        }

        /// <summary>
        /// Opens the camera at the combo index. The wait cursor is restored before any error box so
        /// it does not stay on during the dialog.
        /// </summary>
        private void cameraComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {          


            Cursor prev = Cursor;
            Cursor = Cursors.WaitCursor;
            if (mySelectedCamera != null)
            {
                mySelectedCamera.Close();
            }
            mySelectedCamera = myFactory.CameraList[cameraComboBox.SelectedIndex];

            Elvimex_FactoryWrapper.EFactoryError ret;
            ret = mySelectedCamera.Open();

            Cursor = prev;

            if (ret != Elvimex_FactoryWrapper.EFactoryError.Success)
            {
                MessageBox.Show(this, "The selected camera could not be opened!\n" +
                    "Please verify that this is the only tool connected to the camera!",
                    "ELVIMEX GigE Vision persistent IP configuration tool error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else
            {
                UpdateGUI();
            }
            // UpdateGUI sets the checkboxes from code, which raises CheckedChanged and enables
            // Apply. Disabling Apply here means only a later user edit enables it.
            applyButton.Enabled = false;

        }

        /// <summary>
        /// Each address goes through the inverse of UpdateGUI's conversion. For example, octets C0
        /// A8 00 01 are read by ToInt32 as 0x0100A8C0 on a little-endian host, and
        /// HostToNetworkOrder turns that into 0xC0A80001.
        /// </summary>
        private void applyButton_Click(object sender, EventArgs e)
        {
            if (mySelectedCamera != null)
            {
                mySelectedCamera.WriteRegister(0x064C, (UInt32)IPAddress.HostToNetworkOrder(BitConverter.ToInt32(persistentIPAddressControl.GetAddressBytes(), 0)));
                mySelectedCamera.WriteRegister(0x065C, (UInt32)IPAddress.HostToNetworkOrder(BitConverter.ToInt32(subnetMaskIPAddressControl.GetAddressBytes(), 0)));
                mySelectedCamera.WriteRegister(0x066C, (UInt32)IPAddress.HostToNetworkOrder(BitConverter.ToInt32(defaultGateWayIPAddressControl.GetAddressBytes(), 0)));

                // The checkboxes are ORed into one mask; persistent plus LLA gives 5.
                IPConfiguration newIPConfiguration = 0U;
                if (LLACheckBox.Checked)
                {
                    newIPConfiguration |= IPConfiguration.LLA;
                }

                if (DHCPCheckBox.Checked)
                {
                    newIPConfiguration |= IPConfiguration.DHCP;
                }

                if (persistentIPCheckBox.Checked)
                {
                    newIPConfiguration |= IPConfiguration.PersistentIP;
                }

                mySelectedCamera.WriteRegister(0x0014, (UInt32)newIPConfiguration);

                // The registers are already written at this point. The user set is saved only when
                // CurrentUserSetSelector is readable and not "Factory". A null value skips the
                // save without any message.
                object selectedUserSetValue = mySelectedCamera.GetNodeValue("CurrentUserSetSelector");
                if (selectedUserSetValue != null)
                {
                    if (selectedUserSetValue.ToString().Equals("Factory"))
                    {
                        MessageBox.Show(this,
                            "The current UserSet Selector values is Factory so the persistent IP configuration settings cannot be saved correctly!\nPlease select a different UserSet Selector value using the ELVIMEX Control Tool and try again!",
                            "ELVIMEX GigE Vision persistent IP configuration tool error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        // UserSetSelector is pointed at the same set that CurrentUserSetSelector
                        // names, so the UserSetSave command stores into that set. Each node lookup
                        // is null-checked, and a missing node skips the remaining steps.
                        CNode node = mySelectedCamera.GetNode("UserSetSelector");
                        if (node != null)
                        {
                            node.Value = selectedUserSetValue;
                            node = mySelectedCamera.GetNode("UserSetSave");
                            if (node != null)
                            {
                                node.ExecuteCommand();
                            }
                        }
                    }
                }

                // The reread sets the checkboxes again, and the following line disables Apply for
                // the same reason as in cameraComboBox_SelectedIndexChanged.
                UpdateGUI();
            }
            applyButton.Enabled = false;

            // This reboot notice is shown on every click, even when no camera is selected.
            MessageBox.Show(this, "The camera will have to be rebooted in order to use the new persistent IP settings!", "ELVIMEX GigE Vision persistent IP configuration tool info", MessageBoxButtons.OK, MessageBoxIcon.Information);

        }

        /// <summary>
        /// Validated fires after the control loses focus and passes validation. Any of the three
        /// address edits enables Apply.
        /// </summary>
        private void persistentIPAddressControl_Validated(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        private void subnetMaskIPAddressControl_Validated(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        private void defaultGateWayIPAddressControl_Validated(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        /// <summary>
        /// Raised both by user clicks and by UpdateGUI setting Checked, which is why the callers
        /// disable Apply afterwards.
        /// </summary>
        private void persistentIPCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        private void DHCPCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        private void LLACheckBox_CheckedChanged(object sender, EventArgs e)
        {
            applyButton.Enabled = true;
        }

        /// <summary>
        /// Stops itself before searching, so the search runs only on the first tick.
        /// </summary>
        private void startupTimer_Tick(object sender, EventArgs e)
        {
            startupTimer.Enabled = false;
            startupTimer.Stop();

            SearchForCameras();
        }
    }
}
