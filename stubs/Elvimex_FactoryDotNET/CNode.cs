// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): a feature (node) of
// a simulated node map, as the description file declares it. Integers are boxed Int64 and
// refuse values out of range or off the increment; enumerations give IEnumValue entries.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using EType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType;

namespace Elvimex_FactoryDotNET
{
    /// <summary>
    /// The constructor reads one XML element: its element name gives the node type, and its
    /// attributes give the name, address, access (RO for categories, WO for commands, otherwise RW
    /// by default), selectors and enumeration entries. Values live in map.State. A non-buffer node
    /// with an address reads its 32-bit register, a node with Of packs a selected node's values
    /// into a table, and the rest keep one value per key, which is the name followed by each
    /// selector's current value in brackets. Values pass through ToStored, Write checks limits,
    /// increment, buffer length and entry availability when asked to, and every Write ends in
    /// map.Changed.
    /// </summary>
    public class CNode
    {
        public interface IEnumValue
        {
            string Name { get; }
            string DisplayName { get; }
            string Description { get; }
            long Value { get; }
            bool IsAvailable { get; }
        }

        class EnumEntry : IEnumValue
        {
            public string Name { get; set; }
            public string DisplayName { get; set; }
            public string Description { get; set; }
            public long Value { get; set; }
            public bool IsAvailable { get; set; }
            public override string ToString() { return Name; }
        }

        readonly NodeMap map;
        readonly XElement def;
        readonly EnumEntry[] entries;
        internal readonly List<CNode> Children = new List<CNode>();
        readonly List<string> selectingNodeNames = new List<string>();
        readonly List<CNode> selectedNodes = new List<CNode>();
        readonly uint? address;
        readonly string access;

        internal CNode(NodeMap map, XElement def)
        {
            this.map = map;
            this.def = def;
            switch (def.Name.LocalName)
            {
                case "Category": NodeType = EType.Category; break;
                case "Integer": NodeType = EType.Integer; break;
                case "IntReg": NodeType = EType.IntegerReg; break;
                case "Float": NodeType = EType.Float; break;
                case "Boolean": NodeType = EType.Boolean; break;
                case "String": NodeType = EType.StringReg; break;
                case "Enumeration": NodeType = EType.Enumeration; break;
                case "Command": NodeType = EType.Command; break;
                case "Register": NodeType = EType.BufferReg; break;
                default: NodeType = EType.Undefined; break;
            }
            Name = Attr("Name");
            if (Attr("Address") != null) address = SimWorld.ParseUInt(Attr("Address"));
            access = Attr("Access") ?? (NodeType == EType.Category ? "RO" : NodeType == EType.Command ? "WO" : "RW");
            if (Attr("SelectedBy") != null)
                selectingNodeNames.AddRange(Attr("SelectedBy").Split(',').Select(s => s.Trim()));
            entries = def.Elements("Entry").Select(x => new EnumEntry
            {
                Name = (string)x.Attribute("Name"),
                DisplayName = (string)x.Attribute("DisplayName") ?? (string)x.Attribute("Name"),
                Description = (string)x.Attribute("Description") ?? "",
                Value = SimWorld.ParseLong((string)x.Attribute("Value")),
                IsAvailable = (string)x.Attribute("Available") != "false",
            }).ToArray();
            switch (Attr("Visibility"))
            {
                case "Expert": Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Expert; break;
                case "Guru": Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru; break;
                case "Invisible": Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Invisible; break;
                default: Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner; break;
            }
            Elvimex_FactoryWrapper.EConfRepresentation rep;
            if (Attr("Representation") != null && Enum.TryParse(Attr("Representation"), out rep)) Representation = rep;
            else Representation = (NodeType == EType.Integer || NodeType == EType.IntegerReg || NodeType == EType.Float)
                ? Elvimex_FactoryWrapper.EConfRepresentation.Linear : Elvimex_FactoryWrapper.EConfRepresentation.Undefined;
            Elvimex_FactoryWrapper.EDisplayNotation notation;
            if (Attr("DisplayNotation") != null && Enum.TryParse(Attr("DisplayNotation"), out notation)) DisplayNotation = (int)notation;
            if (Attr("DisplayPrecision") != null) DisplayPrecision = long.Parse(Attr("DisplayPrecision"), CultureInfo.InvariantCulture);
        }

        string Attr(string name)
        {
            XAttribute a = def.Attribute(name);
            return a != null ? a.Value : null;
        }

        // ---- description ----
        public string Name { get; private set; }
        public string DisplayName { get { return Attr("DisplayName") ?? Name; } }
        public string Description { get { return Attr("Description") ?? ""; } }
        public string ToolTip { get { return Attr("ToolTip") ?? Description; } }
        public string NameSpace { get { return Attr("NameSpace") ?? "Standard"; } }
        public Elvimex_FactoryWrapper.EConfVisibility Visibility { get; private set; }
        public string CachingMode { get { return address.HasValue ? "WriteThrough" : "NoCache"; } }
        public bool IsCachable { get { return address.HasValue; } }
        public bool IsStreamable { get { return HoldsValue && access == "RW"; } }
        public bool IsDeprecated { get { return Attr("Deprecated") == "true"; } }
        public long PollingTime { get { return Attr("PollingTime") != null ? long.Parse(Attr("PollingTime"), CultureInfo.InvariantCulture) : -1; } }
        public string EventID { get { return Attr("EventID") ?? ""; } }
        public Elvimex_FactoryWrapper.EConfNodeType NodeType { get; private set; }
        public Elvimex_FactoryWrapper.EConfRepresentation Representation { get; private set; }
        public string Unit { get { return Attr("Unit"); } }
        public string DocuURL { get { return Attr("DocuURL"); } }
        // Held as Integer so that the caller's own notation enum can be assigned to it.
        public int DisplayNotation { get; set; }
        public long DisplayPrecision { get; set; }
        public object Address { get { return address.HasValue ? (object)(ulong)address.Value : null; } }
        public object Length
        {
            get
            {
                if (Attr("Length") != null) return ulong.Parse(Attr("Length"), CultureInfo.InvariantCulture);
                return address.HasValue ? (object)4UL : null;
            }
        }

        // ---- state ----
        public bool IsImplemented { get { return true; } }
        public bool IsAvailable { get { return true; } }
        public bool IsReadable { get { return access != "WO" && NodeType != EType.Category; } }
        public bool IsWritable
        {
            get
            {
                if (access == "RO" || NodeType == EType.Category || !(map.CanWrite || Attr("Host") == "true")) return false;
                return !(Attr("LockedDuringAcquisition") == "true" && map.State.Acquiring);
            }
        }
        public bool IsSelector { get { return selectedNodes.Count > 0; } }
        public List<string> SelectingNodeNames { get { return selectingNodeNames; } }
        public List<CNode> SelectedNodes { get { return selectedNodes; } }

        public Type NodeValueType
        {
            get
            {
                switch (NodeType)
                {
                    case EType.Integer: case EType.IntegerReg: return typeof(long);
                    case EType.Float: return typeof(double);
                    case EType.Boolean: return typeof(bool);
                    case EType.Enumeration: return typeof(IEnumValue);
                    case EType.BufferReg: return typeof(byte[]);
                    default: return typeof(string);
                }
            }
        }

        public IEnumValue[] EnumValues { get { return entries.Cast<IEnumValue>().ToArray(); } }

        public IEnumValue FindEnumValue(string name, bool alsoDisplayName)
        {
            IEnumValue e = entries.FirstOrDefault(x => x.Name == name);
            if (e == null && alsoDisplayName) e = entries.FirstOrDefault(x => x.DisplayName == name);
            return e;
        }

        public object Min { get { return Limit("Min"); } }
        public object Max { get { return Limit("Max"); } }
        public object Inc { get { return Limit("Inc"); } }

        // A limit is a number, or the name of a node whose value it is.
        object Limit(string which)
        {
            string s = Attr(which);
            bool isInt = NodeType == EType.Integer || NodeType == EType.IntegerReg;
            if (!isInt && NodeType != EType.Float) return null;
            if (s == null)
            {
                if (which == "Inc") return isInt ? (object)1L : 0.0;
                // An integer without limits holds a size, count, address or MAC: its range starts at 0.
                if (isInt) return which == "Min" ? 0L : (address.HasValue ? (long)uint.MaxValue
                    : Representation == Elvimex_FactoryWrapper.EConfRepresentation.MACAddress ? 0xFFFFFFFFFFFFL : long.MaxValue);
                return which == "Min" ? double.MinValue : double.MaxValue;
            }
            CNode other = map.Get(s);
            object v = other != null ? other.Value : null;
            if (isInt) return v != null ? Convert.ToInt64(v) : SimWorld.ParseLong(s);
            return v != null ? Convert.ToDouble(v) : double.Parse(s, CultureInfo.InvariantCulture);
        }

        internal bool HoldsValue
        {
            get { return NodeType != EType.Category && NodeType != EType.Command; }
        }

        // ---- values ----
        // Key of the value for the current selector values: "TriggerMode[FrameStart]".
        string Key()
        {
            string key = Name;
            foreach (string s in selectingNodeNames)
            {
                CNode sel = map.Get(s);
                if (sel != null) key += "[" + Convert.ToString(sel.Value, CultureInfo.InvariantCulture) + "]";
            }
            return key;
        }

        internal IEnumerable<string> StoredKeys()
        {
            return map.State.Values.Keys.Where(k => k == Name || k.StartsWith(Name + "[", StringComparison.Ordinal)).ToList()
                .Concat(new[] { Key() }).Distinct();
        }

        // The stored value for a key: the register, the value written, the <Set> start value of
        // the camera, or the default of the description.
        internal object ReadStored(string key)
        {
            if (address.HasValue && NodeType != EType.BufferReg)
            {
                uint r;
                map.State.Registers.TryGetValue(address.Value, out r);
                return ToStored(r);
            }
            if (Attr("Of") != null) return ReadTable();
            object v;
            if (map.State.Values.TryGetValue(key, out v) || map.State.Values.TryGetValue(Name, out v))
                return v is string && NodeValueType != typeof(string) ? ToStored(v) : v;
            if (NodeType == EType.BufferReg)
                return new byte[Length != null ? (int)(ulong)Length : 4];
            return ToStored(Attr("Value") ?? (entries.Length > 0 ? entries[0].Name : NodeType == EType.StringReg ? "" : "0"));
        }

        // Converts a value to the stored form: Int64, Double, Boolean, String, entry value, bytes.
        object ToStored(object v)
        {
            try
            {
                switch (NodeType)
                {
                    case EType.Integer:
                    case EType.IntegerReg:
                        if (v is string) return SimWorld.ParseLong((string)v);
                        if (v is bool) return (bool)v ? 1L : 0L;
                        return System.Convert.ToInt64(v);
                    case EType.Float:
                        return v is string ? double.Parse((string)v, CultureInfo.InvariantCulture) : System.Convert.ToDouble(v);
                    case EType.Boolean:
                        if (v is string)
                        {
                            long n;
                            if (long.TryParse((string)v, out n)) return n != 0;
                            return bool.Parse((string)v);
                        }
                        return System.Convert.ToBoolean(v);
                    case EType.Enumeration:
                        {
                            EnumEntry e = null;
                            if (v is IEnumValue) e = entries.FirstOrDefault(x => x.Value == ((IEnumValue)v).Value);
                            else if (v is string)
                            {
                                long n;
                                e = (EnumEntry)FindEnumValue((string)v, true);
                                if (e == null && long.TryParse((string)v, out n)) e = entries.FirstOrDefault(x => x.Value == n);
                            }
                            else
                            {
                                long n = System.Convert.ToInt64(v);
                                e = entries.FirstOrDefault(x => x.Value == n);
                            }
                            if (e == null) throw Elvimex_FactoryWrapper.NodeError(Name, "'" + v + "' is no entry of the enumeration");
                            return e.Value;
                        }
                    case EType.BufferReg:
                        return (byte[])((byte[])v).Clone();
                    default:
                        return v != null ? v.ToString() : "";
                }
            }
            catch (Elvimex_FactoryWrapper.FactoryErrorException) { throw; }
            catch (Exception ex)
            {
                throw Elvimex_FactoryWrapper.NodeError(Name, "the value '" + v + "' does not fit the node (" + ex.Message + ")");
            }
        }

        // A register that is the whole table of a selected node (Of=, selected by Index=): one
        // 32-bit little-endian word per index value, e.g. LUTValueAll over LUTValue[LUTIndex].
        byte[] ReadTable()
        {
            CNode of = map.Get(Attr("Of")), index = map.Get(Attr("Index"));
            long min = (long)index.Min, max = (long)index.Max;
            byte[] bytes = new byte[(max - min + 1) * 4];
            for (long i = min; i <= max; i++)
                BitConverter.GetBytes((uint)(long)of.ReadStored(of.Name + "[" + i + "]")).CopyTo(bytes, (i - min) * 4);
            return bytes;
        }

        void WriteTable(byte[] bytes)
        {
            CNode of = map.Get(Attr("Of")), index = map.Get(Attr("Index"));
            long min = (long)index.Min, max = (long)of.Max;
            for (int i = 0; i + 4 <= bytes.Length; i += 4)
                if (BitConverter.ToUInt32(bytes, i) > max)
                    throw Elvimex_FactoryWrapper.NodeError(Name, "the value at index " + (min + i / 4) + " is above " + max);
            for (int i = 0; i + 4 <= bytes.Length; i += 4)
                map.State.Values[of.Name + "[" + (min + i / 4) + "]"] = (long)BitConverter.ToUInt32(bytes, i);
        }

        public object Value
        {
            get
            {
                if (!HoldsValue) return null;
                if (!IsReadable) throw Elvimex_FactoryWrapper.NodeError(Name, "the node is not readable");
                object v = ReadStored(Key());
                if (NodeType == EType.Enumeration) return entries.FirstOrDefault(x => x.Value == (long)v);
                if (v is byte[]) return ((byte[])v).Clone();
                return v;
            }
            set
            {
                if (!HoldsValue) throw Elvimex_FactoryWrapper.NodeError(Name, "the node holds no value");
                if (!IsWritable) throw Elvimex_FactoryWrapper.NodeError(Name, "the node is not writable");
                Write(value, true);
            }
        }

        // Stores a value as the device would: checked against the node's limits.
        internal void Write(object value, bool check)
        {
            object v = ToStored(value);
            if (check && v is long && NodeType != EType.Enumeration)
            {
                long n = (long)v, min = (long)Min, max = (long)Max, inc = (long)Inc;
                if (n < min || n > max)
                    throw Elvimex_FactoryWrapper.NodeError(Name, "the value " + n + " is out of the range " + min + ".." + max);
                if (inc > 1 && (n - min) % inc != 0)
                    throw Elvimex_FactoryWrapper.NodeError(Name, "the value " + n + " is not " + min + " plus a multiple of " + inc);
            }
            if (check && v is double)
            {
                double d = (double)v;
                if (d < (double)Min || d > (double)Max)
                    throw Elvimex_FactoryWrapper.NodeError(Name, "the value " + d + " is out of the range " + Min + ".." + Max);
            }
            if (check && v is byte[] && Length != null && ((byte[])v).Length > (int)(ulong)Length)
                throw Elvimex_FactoryWrapper.NodeError(Name, "the buffer is longer than the register");
            if (check && NodeType == EType.Enumeration && !entries.First(x => x.Value == (long)v).IsAvailable)
                throw Elvimex_FactoryWrapper.NodeError(Name, "the entry is not available");
            if (Attr("Of") != null) WriteTable((byte[])v);
            else if (address.HasValue && v is long) map.State.Registers[address.Value] = unchecked((uint)(long)v);
            else map.State.Values[Key()] = v;
            map.Changed(this);
        }

        public void ExecuteCommand()
        {
            if (NodeType != EType.Command) throw Elvimex_FactoryWrapper.NodeError(Name, "the node is not a command");
            if (!IsWritable) throw Elvimex_FactoryWrapper.NodeError(Name, "the command cannot be executed now");
            map.Execute(this);
        }

        public override string ToString() { return Name; }
    }
}
