// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the GenTL layers of
// the simulated system (transport layer -> interface -> device -> camera) and node access by handle.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;

namespace Elvimex_FactoryDotNET
{
    /// <summary>
    /// Wraps the simulated items as transport layer, interface and local device layers: a
    /// CTransportLayer builds one CInterfaceLayer per child item, while an interface's Devices list
    /// starts empty. Names and handles come from the item's attributes and state, and CNodeHandler
    /// resolves a handle to its NodeMap through SimHandles, giving null or an empty list for an
    /// unknown handle. CLocalDevice holds host-side connection settings. It saves its writable
    /// value-type properties, except ItemHandle, to an XML file named after the device and loads
    /// them back by reflection. CloseDevice clears the device owner only when this camera's view
    /// holds it.
    /// </summary>
    public interface ITaggedObject
    {
        string Name { get; }
        IntPtr ItemHandle { get; }
        object Tag { get; set; }
    }

    public class CTransportLayer : ITaggedObject
    {
        internal readonly SimItem Item;
        readonly List<CInterfaceLayer> interfaces = new List<CInterfaceLayer>();

        internal CTransportLayer(SimItem item)
        {
            Item = item;
            foreach (SimItem i in item.Children) interfaces.Add(new CInterfaceLayer(i, this));
        }

        public string Name { get { return Item.Attr("Name"); } }
        public string DisplayName { get { return Item.Attr("DisplayName", Name); } }
        public IntPtr ItemHandle { get { return Item.State.NodeMapHandle; } }
        public object Tag { get; set; }
        public List<CInterfaceLayer> Interfaces { get { return interfaces; } }
    }

    public class CInterfaceLayer : ITaggedObject
    {
        internal readonly SimItem Item;
        readonly List<CLocalDevice> devices = new List<CLocalDevice>();

        internal CInterfaceLayer(SimItem item, CTransportLayer parent)
        {
            Item = item;
            ParentTransportLayer = parent;
        }

        internal NodeMap Map { get { return Item.State.SharedMap; } }
        public string Name { get { return Item.Attr("Name"); } }
        public string DisplayName { get { return Item.Attr("DisplayName", Name); } }
        public IntPtr ItemHandle { get { return Item.State.NodeMapHandle; } }
        public object Tag { get; set; }
        public CTransportLayer ParentTransportLayer { get; private set; }
        // The devices found on this interface by the last camera search.
        public List<CLocalDevice> Devices { get { return devices; } }
    }

    // The GenTL device module of a camera, with the host-side settings of its connection.
    public class CLocalDevice : ITaggedObject
    {
        internal readonly SimItem Item;

        internal CLocalDevice(SimItem item, CInterfaceLayer parent, CCamera camera)
        {
            Item = item;
            ParentInterface = parent;
            RemoteCamera = camera;
            ItemHandle = item.LocalState.NodeMapHandle;
            MulticastIPAddress = 0xEF000001;
            AcquisitionBufferCount = 4;
            EnablePacketResend = true;
            ReadWriteAckTimeout = 200;
            ReadWriteRetryTimeout = 1000;
            GevControlTimeout = 1000;
            GevControlRetryCount = 3;
        }

        public string Name { get { return Item.Attr("DeviceID", Item.Attr("Model") + "_" + Item.Attr("MAC")); } }
        public IntPtr ItemHandle { get; set; }
        public object Tag { get; set; }
        public CCamera RemoteCamera { get; private set; }
        public CInterfaceLayer ParentInterface { get; private set; }

        public long ManifestEntrySelector { get; set; }
        public bool EnableMulticasting { get; set; }
        public long MulticastIPAddress { get; set; }
        public long AcquisitionBufferCount { get; set; }
        public bool EnablePacketResend { get; set; }
        public bool PassCorruptFrames { get; set; }
        public long ReadWriteAckTimeout { get; set; }
        public long ReadWriteRetryTimeout { get; set; }
        public long GevControlTimeout { get; set; }
        public long GevControlRetryCount { get; set; }
        public bool EnableWireSharkMode { get; set; }

        // Live counter of the device's node map.
        public long NumberOfResendsRequested
        {
            get
            {
                CNode n = CNodeHandler.GetNode(ItemHandle, "NumberOfResendsRequested");
                return n != null ? (long)n.Value : 0;
            }
        }

        // The settings file of this device in the SDK data folder (ELVIMEX_SDK_DATA).
        string SettingsFile
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Elvimex");
                string name = Name;
                foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
                return Path.Combine(Path.Combine(dir, "LocalDevices"), name + ".xml");
            }
        }

        public void SaveSettings()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile));
            XElement e = new XElement("LocalDevice");
            foreach (var p in GetType().GetProperties())
                if (p.CanWrite && p.PropertyType.IsValueType && p.Name != "ItemHandle")
                    e.Add(new XElement(p.Name, p.GetValue(this, null)));
            e.Save(SettingsFile);
        }

        // Loads the settings saved before; a device never saved keeps its defaults.
        public void LoadSettings()
        {
            if (!File.Exists(SettingsFile)) return;
            foreach (XElement x in XElement.Load(SettingsFile).Elements())
            {
                var p = GetType().GetProperty(x.Name.LocalName);
                if (p != null && p.CanWrite)
                    p.SetValue(this, Convert.ChangeType(x.Value, p.PropertyType, System.Globalization.CultureInfo.InvariantCulture), null);
            }
        }

        // Releases the GenTL device this camera's connection opened.
        internal void CloseDevice()
        {
            NodeMap view = SimHandles.Get<NodeMap>(RemoteCamera.LocalDevice);
            if (view != null && Item.LocalState.DeviceOwner == view) Item.LocalState.DeviceOwner = null;
            RemoteCamera.LocalDevice = IntPtr.Zero;
        }
    }

    public class CNodeHandler
    {
        public static CNode GetNode(IntPtr itemHandle, string name)
        {
            NodeMap map = SimHandles.Get<NodeMap>(itemHandle);
            return map != null ? map.Get(name) : null;
        }

        public static List<CNode> GetSubFeatures(IntPtr itemHandle, string category)
        {
            NodeMap map = SimHandles.Get<NodeMap>(itemHandle);
            return map != null ? map.GetSubFeatures(category) : new List<CNode>();
        }
    }

    // Node maps are built by the layers and cameras; kept as a type for the callers' imports.
    public class CNodeMapFactory
    {
    }
}

namespace Elvimex_FactoryDotNET.Types
{
    // Kept so that the callers' import of this namespace resolves.
    public class TypesNamespace
    {
    }
}
