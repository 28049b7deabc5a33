/*
 * Runs xUnit tests against a live IPConfigForm and checks the form's controls against the cameras'
 * registers. Each test constructs its own form, shows it and waits until the camera list fills.
 * The tests then reach private fields and event handlers through reflection. Any action that may
 * open a modal dialog runs under a timer that closes the dialog and records its text. Parallel
 * runs are turned off because the dialog timer scans every open form in the process, and because a
 * camera held open by one test cannot be opened by another.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Elvimex_FactoryDotNET;
using IPAddressControlLib;
using IPConfig;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace IPConfig.Tests
{
    // Drives IPConfigForm as Program starts it: the form is shown, its startup timer searches,
    // and the tests use its controls' handlers and read the registers back from the simulated
    // cameras.
    public class IPConfigFormTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance of the test class for each test, so every test starts with
        /// a fresh form and an empty dialog list.
        /// </summary>
        private readonly IPConfigForm form = new IPConfigForm();
        private readonly List<string> dialogs = new List<string>();

        public IPConfigFormTests()
        {
            // The form is shown inside Answer so that a dialog raised by the first selection is
            // closed instead of blocking the constructor. Pump then waits up to 10 s for the
            // startup search to fill the combo box.
            Answer(() =>
            {
                form.Show();
                Pump(() => Combo.Items.Count > 0);
            });
        }

        public void Dispose()
        {
            // A test may already have closed the form, so Close is skipped once it is disposed.
            if (!form.IsDisposed) form.Close();
            form.Dispose();
        }

        private ComboBox Combo => Field<ComboBox>("cameraComboBox");
        private CCamera Camera => Field<CCamera>("mySelectedCamera");
        private IPAddressControl Control(string name) => Field<IPAddressControl>(name);

        /// <summary>
        /// The field is looked up by its exact private name. GetField returns null for an unknown
        /// name, so a misspelled name fails with a NullReferenceException.
        /// </summary>
        private T Field<T>(string name) =>
            (T)typeof(IPConfigForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);

        /// <summary>
        /// The form is passed as sender together with EventArgs.Empty, which matches the (object,
        /// EventArgs) signature of a WinForms handler.
        /// </summary>
        private void Call(string handler) =>
            typeof(IPConfigForm).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(form, new object[] { form, EventArgs.Empty });

        /// <summary>
        /// Polls on the test thread; DoEvents lets the form's timers and messages run. The wait
        /// gives up after 10 s, so a condition that never holds ends in the caller's failing
        /// asserts rather than a hang.
        /// </summary>
        private static void Pump(Func<bool> done)
        {
            DateTime until = DateTime.Now.AddSeconds(10);
            while (!done() && DateTime.Now < until)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        // Runs the action while a timer closes every modal dialog it opens, noting its text.
        private List<string> Answer(Action action)
        {
            // Only dialogs added after this index are returned to the caller.
            int before = dialogs.Count;
            // A WinForms timer ticks on the UI thread, and the message loop of a modal dialog
            // keeps dispatching it, so the tick can close that dialog.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // The modal forms are copied with ToList because closing a form changes
                // Application.OpenForms during the loop.
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    // The dialog's private string fields are joined after its title, so message
                    // text can be matched without reading its controls.
                    dialogs.Add(f.Text + ": " + string.Join(" ", f.GetType()
                        .GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
                        .Where(fi => fi.FieldType == typeof(string)).Select(fi => (string)fi.GetValue(f))));
                    f.Close();
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
            return dialogs.Skip(before).ToList();
        }

        private uint Register(uint address)
        {
            uint value = 0;
            // The read must succeed; otherwise the test fails instead of comparing against the
            // initial 0.
            Assert.Equal(Elvimex_FactoryWrapper.EFactoryError.Success, Camera.ReadRegister(address, ref value));
            return value;
        }

        // Selects the first camera for which the condition holds; the dialogs it shows are returned.
        private List<string> Select(Func<CCamera, bool> condition)
        {
            for (int i = 0; i < Combo.Items.Count; i++)
            {
                List<string> shown = Answer(() => Combo.SelectedIndex = i);
                // Camera is read after the selection, so the condition tests the camera the form
                // opened for index i.
                if (Camera != null && condition(Camera)) return shown;
            }
            throw new InvalidOperationException("no simulated camera fits");
        }

        private bool SupportsPersistentIP(CCamera camera) => (Register(0x0010) & 1) == 1;

        /// <summary>
        /// A missing node gives null here, which counts as not Factory.
        /// </summary>
        private bool FactoryUserSet(CCamera camera) => "Factory".Equals(camera.GetNodeValue("CurrentUserSetSelector")?.ToString());

        [Fact]
        public void StartupSearchListsEveryCameraByModelAndMAC()
        {
            // A separate factory builds the expected list independently of the form, in the form's
            // "Model (MAC)" format.
            var factory = new CFactory();
            factory.Open("");
            factory.UpdateCameraList(CFactory.EDriverType.e_kRCDR_All);
            var expected = factory.CameraList.Select(c => c.ModelName + " (" + c.MACAddress + ")").ToList();
            factory.Close();

            // At least two cameras are needed because other tests select or take index 1.
            Assert.True(expected.Count >= 2);
            Assert.Equal(expected, Combo.Items.Cast<string>().ToList());
            Assert.Equal(0, Combo.SelectedIndex);
        }

        [Fact]
        public void SelectingACameraShowsItsRegisters()
        {
            Assert.Empty(Select(SupportsPersistentIP));

            Assert.Equal(Dotted(Register(0x0024)), Control("currentIPAddress").Text);
            Assert.Equal(Dotted(Register(0x0034)), Control("currentSubnetMask").Text);
            Assert.Equal(Dotted(Register(0x064C)), Control("persistentIPAddressControl").Text);
            Assert.Equal(Dotted(Register(0x066C)), Control("defaultGateWayIPAddressControl").Text);
            Assert.True(Field<GroupBox>("persistentIPSettingsGroupBox").Enabled);
            Assert.False(Field<Button>("applyButton").Enabled);
        }

        [Fact]
        public void ACameraWithoutPersistentIPShowsTheErrorAndZeroes()
        {
            List<string> shown = Select(c => !SupportsPersistentIP(c));

            Assert.Contains(shown, d => d.Contains("does NOT support persistent IP"));
            Assert.Equal("0.0.0.0", Control("persistentIPAddressControl").Text);
            Assert.False(Field<GroupBox>("persistentIPSettingsGroupBox").Enabled);
        }

        [Fact]
        public void ApplyWritesThePersistentSettingsAndSavesTheUserSet()
        {
            Select(c => SupportsPersistentIP(c) && !FactoryUserSet(c));
            Control("persistentIPAddressControl").Text = "10.20.30.40";
            Control("subnetMaskIPAddressControl").Text = "255.255.0.0";
            Control("defaultGateWayIPAddressControl").Text = "10.20.0.1";
            Field<CheckBox>("DHCPCheckBox").Checked = false;
            Field<CheckBox>("persistentIPCheckBox").Checked = true;

            List<string> shown = Answer(() => Call("applyButton_Click"));

            Assert.Equal(0x0A141E28u, Register(0x064C));
            Assert.Equal(0xFFFF0000u, Register(0x065C));
            Assert.Equal(0x0A140001u, Register(0x066C));
            // With DHCP cleared and persistent IP checked, the low two bits of 0x0014 must read 1.
            Assert.Equal(1u, Register(0x0014) & 3u);
            Assert.DoesNotContain(shown, d => d.Contains("Factory"));
            Assert.Contains(shown, d => d.Contains("rebooted"));

            // The saved user set brings the persistent address back after it is changed.
            Camera.WriteRegister(0x064C, 0);
            // Reloading the user set must restore the address that Apply saved, which proves that
            // the save happened.
            Camera.GetNode("UserSetLoad").ExecuteCommand();
            Assert.Equal(0x0A141E28u, Register(0x064C));
        }

        [Fact]
        public void ApplyWithTheFactoryUserSetIsRefused()
        {
            Select(c => SupportsPersistentIP(c) && FactoryUserSet(c));

            List<string> shown = Answer(() => Call("applyButton_Click"));

            Assert.Contains(shown, d => d.Contains("current UserSet Selector values is Factory"));
        }

        [Fact]
        public void SearchingAgainClosesAndReopensTheSelectedCamera()
        {
            int count = Combo.Items.Count;

            List<string> shown = Answer(() => Call("searchButton_Click"));

            Assert.DoesNotContain(shown, d => d.Contains("could not be opened"));
            Assert.Equal(count, Combo.Items.Count);
            Assert.Equal(0, Combo.SelectedIndex);
        }

        [Fact]
        public void ACameraOpenedByAnotherToolCannotBeSelected()
        {
            var other = new CFactory();
            other.Open("");
            other.UpdateCameraList(CFactory.EDriverType.e_kRCDR_All);
            // Camera 1 is opened from a second factory first, so the form's own open of it fails.
            CCamera taken = other.CameraList[1];
            Assert.Equal(Elvimex_FactoryWrapper.EFactoryError.Success, taken.Open());
            try
            {
                List<string> shown = Answer(() => Combo.SelectedIndex = 1);
                Assert.Contains(shown, d => d.Contains("could not be opened"));
            }
            finally
            {
                // The camera and factory are released even when the assert fails, so later tests
                // can open them.
                taken.Close();
                other.Close();
            }
        }

        [Fact]
        public void ClosingTheToolClosesTheFactoryAndFreesTheCamera()
        {
            // The camera is captured before Close because Camera reads the form's field.
            CCamera held = Camera;
            Assert.True(held.IsOpen);

            form.Close();

            Assert.False(held.IsOpen);
            var other = new CFactory();
            other.Open("");
            other.UpdateCameraList(CFactory.EDriverType.e_kRCDR_All);
            try
            {
                // A successful open from a new factory shows the form released camera 0.
                Assert.Equal(Elvimex_FactoryWrapper.EFactoryError.Success, other.CameraList[0].Open());
            }
            finally
            {
                other.Close();
            }
        }

        private static string Dotted(uint register) =>
            new System.Net.IPAddress(new[] { (byte)(register >> 24), (byte)(register >> 16), (byte)(register >> 8), (byte)register }).ToString();
    }
}
