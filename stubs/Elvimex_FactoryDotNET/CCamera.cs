// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): a simulated camera
// of the description file: identity, open/close with access modes, registers, node map, events.
// The image side (acquisition, display, recording) and the scripts are in the other CCamera files.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Elvimex_FactoryDotNET
{
    public partial class CCamera : ITaggedObject
    {
        public delegate void ConnectionStatusHandler(CCamera camera, Elvimex_FactoryWrapper.EDeviceConnectionType status);
        public delegate void GEVEventHandler(CCamera camera, long eventID, string eventName);
        public delegate void NodeEventHandler(CCamera camera, CNode node);
        public delegate void ViewWindowEventHandler(CCamera camera, int eventCode, IntPtr windowHandle);

        public event ConnectionStatusHandler NewConnectionStatusDelegate;
        public event GEVEventHandler GEVEventDelegate;
        public event NodeEventHandler NodeEventDelegate;
        public event ViewWindowEventHandler ViewWindowEventDelegate;

        internal readonly SimItem Item;
        NodeMap map;                       // this connection's view of the camera's features
        readonly CInterfaceLayer parentInterface;

        internal CCamera(SimItem item, CInterfaceLayer itf, CFactory.EDriverType driverType)
        {
            Item = item;
            parentInterface = itf;
            DriverType = driverType;
            m_ParentLocalDevice = new CLocalDevice(item, itf, this);
        }

        // ---- identity ----
        [Category("Camera information")] public string ModelName { get { return Item.Attr("Model"); } }
        [Category("Camera information")] public string MACAddress { get { return Item.Attr("MAC"); } }
        [Category("Camera information")] public string Manufacturer { get { return Item.Attr("Manufacturer"); } }
        [Category("Camera information")] public string Name { get { return m_ParentLocalDevice.Name; } }
        [Category("Camera information")] public string CameraID
        {
            get { return "TL=" + parentInterface.ParentTransportLayer.Name + "::INT=" + parentInterface.Name + "::DEV=" + Name; }
        }
        // The user-defined name held by the camera (DeviceUserID).
        [Category("Camera information")] public string UserName
        {
            get
            {
                object v;
                CNode n = Item.State.SharedMap.Get("DeviceUserID");
                v = n != null ? n.Value : null;
                return v != null ? v.ToString() : "";
            }
        }
        [Category("Camera information")] public string DisplayName
        {
            get { return (UserName != "" ? UserName : ModelName) + " (" + MACAddress + ")"; }
        }
        [Category("Camera configuration information (from XML-file)")] public string ConfigVendorName { get { return Item.Attr("ConfigVendorName", "ELVIMEX"); } }
        [Category("Camera information")] public CFactory.EDriverType DriverType { get; private set; }

        // ---- state ----
        [Category("Camera")] public bool IsOpen { get; private set; }
        [Category("Camera")] public bool IsReadOnly { get; set; }
        [Category("Camera")] public bool IsGeneric { get { return Item.Attr("Generic") == "true"; } }
        [Category("Camera")] public uint NumOfDataStreams { get { return uint.Parse(Item.Attr("DataStreams", "1")); } }
        [Category("Camera")] public Elvimex_FactoryWrapper.EDeviceConnectionType ConnectionStatus
        {
            get { return IsOpen ? Elvimex_FactoryWrapper.EDeviceConnectionType.Ok : Elvimex_FactoryWrapper.EDeviceConnectionType.Device_Disconnected; }
        }
        // A colour camera: its current pixel format is a Bayer one.
        [Category("Camera")] public bool IsBayerCamera
        {
            get
            {
                CNode pf = Item.State.SharedMap.Get("PixelFormat");
                return pf != null && pf.Value.ToString().StartsWith("Bayer", StringComparison.Ordinal);
            }
        }
        // Set by the acquisition side.
        [Category("Camera")] public bool IsAcquisitionRunning { get; internal set; }
        [Category("Camera")] public bool IsLastFrameAvailable { get; internal set; }
        [Category("Asynchronous Image Recording")] public bool IsAsyncImageRecordingRunning { get; internal set; }
        [Category("Asynchronous Image Recording")] public int TotalAsyncImagesRecordedCount { get; internal set; }
        [Category("Camera")] public ulong TimeStamp { get; internal set; }
        [Category("Camera")] public ulong TimeStampPTP { get; internal set; }
        [Category("Camera")] public ulong TickFrequency { get; internal set; }
        [Category("Camera")] public double FramesPerSecond { get; internal set; }
        [Category("Camera")] public double FramesDisplayedPerSecond { get; internal set; }

        // ---- handles / links ----
        [Browsable(false)] public IntPtr ItemHandle { get { return IsOpen ? map.Handle : IntPtr.Zero; } }
        [Browsable(false)] public IntPtr CameraHandle { get { return ItemHandle; } }
        [Browsable(false)] public IntPtr IFHandle { get { return parentInterface.ItemHandle; } }
        [Browsable(false)] public IntPtr LocalDevice { get; set; }
        [Browsable(false)] public IntPtr WindowHandle { get; internal set; }
        [Browsable(false)] public CLocalDevice m_ParentLocalDevice;
        [Browsable(false)] public object Tag { get; set; }

        // ---- open / close ----
        public Elvimex_FactoryWrapper.EFactoryError Open()
        {
            return Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Control, 0);
        }

        // Control access is refused (BusyOrLocked) while any connection holds it, this one too;
        // Monitor access only reads.
        public Elvimex_FactoryWrapper.EFactoryError Open(Elvimex_FactoryWrapper.EDeviceAccessFlags access, uint timeout)
        {
            bool control = access == Elvimex_FactoryWrapper.EDeviceAccessFlags.Control || access == Elvimex_FactoryWrapper.EDeviceAccessFlags.DEVICE_ACCESS_EXCLUSIVE;
            if (control && Item.State.ControlOwner != null)
            {
                Elvimex_FactoryWrapper.Log("WARN", "Camera " + DisplayName + " is already opened for control", DisplayName);
                return Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked;
            }
            if (IsOpen) return Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked;
            if (control) Item.State.ControlOwner = this;
            map = new NodeMap(Item.State, () => IsOpen && Item.State.ControlOwner == this);
            map.CommandExecuted += OnCommandExecuted;
            NodeMap.NodeChanged += OnNodeChanged;
            IsOpen = true;
            IsReadOnly = !control;
            Elvimex_FactoryWrapper.Log("INFO", "Camera " + DisplayName + " opened for " + (control ? "control" : "monitoring"), DisplayName);
            if (NewConnectionStatusDelegate != null) NewConnectionStatusDelegate(this, ConnectionStatus);
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        partial void OnClosing();

        public Elvimex_FactoryWrapper.EFactoryError Close()
        {
            if (!IsOpen) return Elvimex_FactoryWrapper.EFactoryError.Success;
            OnClosing();
            if (Item.State.ControlOwner == this) Item.State.ControlOwner = null;
            NodeMap.NodeChanged -= OnNodeChanged;
            map.CommandExecuted -= OnCommandExecuted;
            IsOpen = false;
            Elvimex_FactoryWrapper.Log("INFO", "Camera " + DisplayName + " closed", DisplayName);
            if (NewConnectionStatusDelegate != null) NewConnectionStatusDelegate(this, ConnectionStatus);
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        void OnNodeChanged(SimState state, string name)
        {
            if (state == Item.State && NodeEventDelegate != null) NodeEventDelegate(this, map.Get(name));
        }

        // A command with an enabled GigE Vision event (EventSelector/EventNotification) raises it.
        void OnCommandExecuted(CNode command)
        {
            CNode selector = map.Get("EventSelector"), notification = map.Get("EventNotification");
            if (selector == null || notification == null || GEVEventDelegate == null) return;
            CNode.IEnumValue entry = selector.FindEnumValue(command.Name, false);
            if (entry == null) return;
            object on = notification.ReadStored(notification.Name + "[" + entry.Name + "]");
            if ((long)on == notification.FindEnumValue("On", false).Value) GEVEventDelegate(this, entry.Value, entry.Name);
        }

        internal void RaiseViewWindowEvent(int eventCode, IntPtr windowHandle)
        {
            if (ViewWindowEventDelegate != null) ViewWindowEventDelegate(this, eventCode, windowHandle);
        }

        // ---- registers ----
        const uint FactoryUnlockKey = 0x4400165;

        public Elvimex_FactoryWrapper.EFactoryError ReadRegister(long address, ref uint value)
        {
            if (!IsOpen) return Elvimex_FactoryWrapper.EFactoryError.Invalid_Handle;
            uint v;
            if (!Item.State.Registers.TryGetValue((uint)address, out v)) return Elvimex_FactoryWrapper.EFactoryError.Invalid_Address;
            value = v;
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        public Elvimex_FactoryWrapper.EFactoryError WriteRegister(long address, uint value)
        {
            if (!IsOpen) return Elvimex_FactoryWrapper.EFactoryError.Invalid_Handle;
            if (Item.State.ControlOwner != this) return Elvimex_FactoryWrapper.EFactoryError.Access_Denied;
            if (!Item.State.Registers.ContainsKey((uint)address)) return Elvimex_FactoryWrapper.EFactoryError.Invalid_Address;
            // 0xF000 saves the current settings as the factory settings, once 0xF004 holds the key.
            if (address == 0xF000)
            {
                uint key;
                Item.State.Registers.TryGetValue(0xF004, out key);
                if (key != FactoryUnlockKey) return Elvimex_FactoryWrapper.EFactoryError.Access_Denied;
                Item.State.UserSets["Factory"] = Item.State.SharedMap.Snapshot();
            }
            Item.State.Registers[(uint)address] = value;
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        // ---- nodes (only while the connection is open) ----
        public CNode GetNode(string name)
        {
            return IsOpen ? map.Get(name) : null;
        }

        public object GetNodeValue(string name)
        {
            CNode n = GetNode(name);
            return n != null && n.IsReadable ? n.Value : null;
        }

        public List<CNode> GetSubFeatures(string category)
        {
            return IsOpen ? map.GetSubFeatures(category) : new List<CNode>();
        }
    }
}
