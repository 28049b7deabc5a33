// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the simulated
// transport layers, interfaces, devices and cameras, loaded once per process from the
// description file SimulatedCameras.xml beside this DLL, with their live state and handles.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Elvimex_FactoryDotNET
{
    // Handles are small numbers standing for objects of this stand-in.
    internal static class SimHandles
    {
        static readonly Dictionary<long, object> map = new Dictionary<long, object>();
        static long next = 0x1000;

        public static IntPtr Add(object o)
        {
            lock (map) { next += 0x10; map[next] = o; return new IntPtr(next); }
        }

        public static T Get<T>(IntPtr h) where T : class
        {
            lock (map) { object o; return map.TryGetValue(h.ToInt64(), out o) ? o as T : null; }
        }
    }

    // The live state of one simulated item (transport layer, interface, device or camera).
    internal class SimState
    {
        public readonly Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.Ordinal);
        public readonly Dictionary<uint, uint> Registers = new Dictionary<uint, uint>();
        public readonly Dictionary<string, KeyValuePair<Dictionary<string, object>, Dictionary<uint, uint>>> UserSets =
            new Dictionary<string, KeyValuePair<Dictionary<string, object>, Dictionary<uint, uint>>>();
        public XElement Features;          // root <Category> of the item's node map
        public object ControlOwner;        // who holds control access (a CCamera), if any
        public object DeviceOwner;         // who opened the GenTL device for control, if any
        public bool Acquiring;
        public IntPtr NodeMapHandle;       // handle of the shared node map of this item
        public NodeMap SharedMap;
        public SimItem Item;               // the item this state belongs to
    }

    // One element of the description file: a transport layer, interface, device (camera) .
    internal class SimItem
    {
        public string Kind;                // TransportLayer, Interface, Camera
        public XElement Element;
        public SimItem Parent;
        public readonly List<SimItem> Children = new List<SimItem>();
        public readonly SimState State = new SimState();
        public SimState LocalState;        // for a camera: its GenTL device (local device) state

        public string Attr(string name, string dflt = "")
        {
            XAttribute a = Element.Attribute(name);
            return a != null ? a.Value : dflt;
        }
    }

    internal static class SimWorld
    {
        static List<SimItem> transportLayers;
        static readonly Dictionary<string, XElement> templates = new Dictionary<string, XElement>();

        public static string DescriptionFile
        {
            get { return Path.Combine(Path.GetDirectoryName(typeof(SimWorld).Assembly.Location), "SimulatedCameras.xml"); }
        }

        public static List<SimItem> TransportLayers
        {
            get
            {
                lock (templates)
                {
                    if (transportLayers == null) Load();
                    return transportLayers;
                }
            }
        }

        public static IEnumerable<SimItem> Cameras
        {
            get { return TransportLayers.SelectMany(t => t.Children).SelectMany(i => i.Children); }
        }

        static void Load()
        {
            XElement root = XDocument.Load(DescriptionFile).Root;
            foreach (XElement t in root.Elements("Template")) templates[(string)t.Attribute("Name")] = t;
            transportLayers = new List<SimItem>();
            foreach (XElement tl in root.Elements("TransportLayer"))
            {
                SimItem tlItem = Make("TransportLayer", tl, null);
                transportLayers.Add(tlItem);
                foreach (XElement itf in tl.Elements("Interface"))
                {
                    SimItem ifItem = Make("Interface", itf, tlItem);
                    foreach (XElement cam in itf.Elements("Camera"))
                    {
                        SimItem camItem = Make("Camera", cam, ifItem);
                        camItem.LocalState = new SimState { Item = camItem };
                        camItem.LocalState.Features = Resolve(new XElement("Category", new XAttribute("Name", "Root"),
                            new XElement("Include", new XAttribute("Template", camItem.Attr("LocalDevice", "GEVLocalDevice")))));
                        Seed(camItem.LocalState, null);
                    }
                }
            }
        }

        static SimItem Make(string kind, XElement e, SimItem parent)
        {
            SimItem item = new SimItem { Kind = kind, Element = e, Parent = parent };
            item.State.Item = item;
            if (parent != null) parent.Children.Add(item);
            string tpl = item.Attr("Template", null);
            XElement own = e.Element("Features");
            XElement features = new XElement("Category", new XAttribute("Name", "Root"));
            if (tpl != null) features.Add(new XElement("Include", new XAttribute("Template", tpl)));
            if (own != null) features.Add(own.Elements());
            item.State.Features = Resolve(features);
            Seed(item.State, e);
            return item;
        }

        // Replaces every <Include Template="..."/> with the children of that template.
        static XElement Resolve(XElement e)
        {
            XElement copy = new XElement(e.Name, e.Attributes());
            foreach (XElement c in e.Elements())
            {
                if (c.Name.LocalName == "Include")
                {
                    XElement t = templates[(string)c.Attribute("Template")];
                    foreach (XElement tc in Resolve(t).Elements()) copy.Add(tc);
                }
                else copy.Add(Resolve(c));
            }
            return copy;
        }

        // Start values: the item's <Bootstrap> registers and <Set> values; the factory user set.
        static void Seed(SimState st, XElement e)
        {
            foreach (XElement r in st.Features.Descendants("Bootstrap"))
                st.Registers[ParseUInt((string)r.Attribute("Address"))] = ParseUInt((string)r.Attribute("Value"));
            if (e != null)
            {
                foreach (XElement r in e.Elements("Bootstrap"))
                    st.Registers[ParseUInt((string)r.Attribute("Address"))] = ParseUInt((string)r.Attribute("Value"));
                foreach (XElement s in e.Elements("Set"))
                    st.Values[(string)s.Attribute("Feature")] = (string)s.Attribute("Value");
            }
            st.SharedMap = new NodeMap(st, null);
            st.NodeMapHandle = st.SharedMap.Handle;
            st.UserSets["Factory"] = st.SharedMap.Snapshot();
        }

        public static uint ParseUInt(string s)
        {
            s = s.Trim();
            if (s.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                return uint.Parse(s.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return uint.Parse(s, CultureInfo.InvariantCulture);
        }

        public static long ParseLong(string s)
        {
            s = s.Trim();
            if (s.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                return long.Parse(s.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return long.Parse(s, CultureInfo.InvariantCulture);
        }
    }
}
