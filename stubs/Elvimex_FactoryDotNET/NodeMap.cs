// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): a GenICam-like node
// map built from a simulated item's features in the description file, with the effects of
// its commands (user sets, acquisition start/stop, software trigger, action commands).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Elvimex_FactoryDotNET
{
    // One view of an item's features. Values live in the item's SimState, so every view (a
    // control and a monitor connection, say) sees the same device; the view decides whether
    // it may write.
    internal class NodeMap
    {
        public readonly SimState State;
        readonly Func<bool> canWrite;
        public readonly IntPtr Handle;
        public readonly Dictionary<string, CNode> Nodes = new Dictionary<string, CNode>(StringComparer.Ordinal);
        public readonly CNode Root;

        // Raised (for every view of the item) after a value was written or a command ran.
        public static event Action<SimState, string> NodeChanged;
        // Raised after a command ran, with the node of this view.
        public event Action<CNode> CommandExecuted;
        // Raised for a camera's item when a GigE Vision action command reached it, with the action
        // (ActionSelector value) it fired.
        public static event Action<SimState, long> ActionReceived;

        public NodeMap(SimState state, Func<bool> canWrite)
        {
            State = state;
            this.canWrite = canWrite;
            Root = Build(state.Features);
            foreach (CNode n in Nodes.Values)
                foreach (string s in n.SelectingNodeNames)
                {
                    CNode sel = Get(s);
                    if (sel != null) sel.SelectedNodes.Add(n);
                }
            Handle = SimHandles.Add(this);
        }

        CNode Build(XElement e)
        {
            CNode n = new CNode(this, e);
            Nodes[n.Name] = n;
            if (n.NodeType == Elvimex_FactoryWrapper.EConfNodeType.Category)
                foreach (XElement c in e.Elements())
                    if (c.Name.LocalName != "Bootstrap" && c.Name.LocalName != "Entry")
                        n.Children.Add(Build(c));
            return n;
        }

        public bool CanWrite { get { return canWrite == null || canWrite(); } }

        public CNode Get(string name)
        {
            CNode n;
            return name != null && Nodes.TryGetValue(name, out n) ? n : null;
        }

        public List<CNode> GetSubFeatures(string category)
        {
            CNode c = Get(category);
            return c != null ? new List<CNode>(c.Children) : new List<CNode>();
        }

        internal void Changed(CNode n)
        {
            if (NodeChanged != null) NodeChanged(State, n.Name);
        }

        static bool IsUserSetNode(string key)
        {
            return key.StartsWith("UserSet", StringComparison.Ordinal) || key.StartsWith("CurrentUserSet", StringComparison.Ordinal);
        }

        // Current feature values and registers, without the user-set features themselves.
        public KeyValuePair<Dictionary<string, object>, Dictionary<uint, uint>> Snapshot()
        {
            var values = new Dictionary<string, object>(StringComparer.Ordinal);
            foreach (CNode n in Nodes.Values)
                if (n.HoldsValue && !IsUserSetNode(n.Name))
                    foreach (string key in n.StoredKeys()) values[key] = n.ReadStored(key);
            return new KeyValuePair<Dictionary<string, object>, Dictionary<uint, uint>>(values, new Dictionary<uint, uint>(State.Registers));
        }

        void Restore(KeyValuePair<Dictionary<string, object>, Dictionary<uint, uint>> set)
        {
            foreach (string key in State.Values.Keys.Where(k => !IsUserSetNode(k)).ToList()) State.Values.Remove(key);
            foreach (var kv in set.Key) State.Values[kv.Key] = kv.Value;
            State.Registers.Clear();
            foreach (var kv in set.Value) State.Registers[kv.Key] = kv.Value;
        }

        string SelectedUserSet(CNode command)
        {
            CNode sel = Get("UserSetSelector");
            if (sel == null) throw Elvimex_FactoryWrapper.NodeError(command.Name, "the device has no UserSetSelector");
            return sel.Value.ToString();
        }

        // A transport layer's action command reaches each camera below it whose ActionDeviceKey
        // equals the device key sent and fires each of its actions whose ActionGroupKey equals the
        // group key sent and whose ActionGroupMask shares a bit with the group mask sent.
        void SendAction()
        {
            long deviceKey = (long)Get("ActionDeviceKey").Value, groupKey = (long)Get("ActionGroupKey").Value, groupMask = (long)Get("ActionGroupMask").Value;
            foreach (SimItem cam in State.Item.Children.SelectMany(i => i.Children))
            {
                NodeMap m = cam.State.SharedMap;
                CNode key = m.Get("ActionDeviceKey"), selector = m.Get("ActionSelector");
                if (key == null || selector == null || (long)key.Value != deviceKey) continue;
                for (long a = (long)selector.Min; a <= (long)selector.Max; a++)
                    if ((long)m.Get("ActionGroupKey").ReadStored("ActionGroupKey[" + a + "]") == groupKey
                        && ((long)m.Get("ActionGroupMask").ReadStored("ActionGroupMask[" + a + "]") & groupMask) != 0
                        && ActionReceived != null)
                        ActionReceived(cam.State, a);
            }
        }

        // The device side of a command.
        internal void Execute(CNode command)
        {
            switch (command.Name)
            {
                case "UserSetSave":
                    {
                        string set = SelectedUserSet(command);
                        if (set == "Factory" || set == "Default")
                            throw Elvimex_FactoryWrapper.NodeError(command.Name, "the user set " + set + " is read-only");
                        State.UserSets[set] = Snapshot();
                        break;
                    }
                case "UserSetLoad":
                    {
                        string set = SelectedUserSet(command);
                        if (State.UserSets.ContainsKey(set)) Restore(State.UserSets[set]);
                        else Restore(State.UserSets["Factory"]);
                        CNode current = Get("CurrentUserSetSelector");
                        if (current != null) current.Write(set, false);
                        break;
                    }
                case "AcquisitionStart":
                    State.Acquiring = true;
                    break;
                case "AcquisitionStop":
                case "AcquisitionAbort":
                    State.Acquiring = false;
                    break;
                case "ActionCommand":
                    SendAction();
                    break;
            }
            Changed(command);
            if (CommandExecuted != null) CommandExecuted(command);
        }
    }
}
