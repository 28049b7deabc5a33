// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): camera scripts - a list
// of commands (set a feature, execute a command feature, wait, start/stop image acquisition) kept
// in a plain text format of the stand-in's own, checked against and run on a camera's node map.
//
// File format: one command a line, "FeatureName=FeatureValue" (split at the first '='); lines
// that start with ';' and empty lines are skipped. Special values and names:
//   Feature=#EXECUTE_COMMAND                     execute the command feature
//   #DELAY=500                                   wait 500 ms
//   #START_IMAGE_ACQUISITION=True,5              start image acquisition (show video, buffers)
//   #STOP_IMAGE_ACQUISITION=                     stop image acquisition
// In values, '\' is written "\\" and line breaks "\n" / "\r".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;

namespace Elvimex_FactoryDotNET
{
    public partial class CCamera
    {
        internal const string ExecuteCommandValue = "#EXECUTE_COMMAND";
        internal const string DelayName = "#DELAY";
        internal const string StartAcquisitionName = "#START_IMAGE_ACQUISITION";
        internal const string StopAcquisitionName = "#STOP_IMAGE_ACQUISITION";

        public enum RunScriptResult
        {
            SUCCESS = 0,
            FAILED = 1,
        }

        public class Command
        {
            public Command(string featureName, string featureValue)
            {
                FeatureName = featureName ?? "";
                FeatureValue = featureValue ?? "";
            }

            public string FeatureName { get; private set; }
            public string FeatureValue { get; private set; }

            internal int Line;            // line of the file it came from (0 = built in memory)
            internal bool Unreadable;     // a line LoadScript could not read; FeatureName holds it

            public override string ToString() { return FeatureName + "=" + FeatureValue; }
        }

        public class Script
        {
            public Script() { CommandList = new List<Command>(); }

            public List<Command> CommandList { get; private set; }

            public void AppendDelay(int delayMs)
            {
                CommandList.Add(new Command(DelayName, delayMs.ToString(CultureInfo.InvariantCulture)));
            }

            public void AppendStartImageAcquisition(bool showVideo, uint bufferCount)
            {
                CommandList.Add(new Command(StartAcquisitionName, showVideo + "," + bufferCount.ToString(CultureInfo.InvariantCulture)));
            }

            public void AppendStopImageAcquisition()
            {
                CommandList.Add(new Command(StopAcquisitionName, ""));
            }

            // Nothing when the file cannot be read; lines that do not parse are kept, marked, for
            // ValidateScript and RunScript to report.
            public static Script LoadScript(string fileName)
            {
                string[] lines;
                try { lines = File.ReadAllLines(fileName); }
                catch (Exception) { return null; }
                Script script = new Script();
                for (int i = 0; i < lines.Length; i++)
                {
                    string line = lines[i].Trim();
                    if (line.Length == 0 || line.StartsWith(";")) continue;
                    int eq = line.IndexOf('=');
                    string value;
                    Command c;
                    if (eq <= 0 || !Unescape(line.Substring(eq + 1), out value))
                        c = new Command(line, "") { Unreadable = true };
                    else
                        c = new Command(line.Substring(0, eq).Trim(), value);
                    c.Line = i + 1;
                    script.CommandList.Add(c);
                }
                return script;
            }

            public static bool SaveScript(string fileName, Script script)
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("; Camera script (camera SDK stand-in format): one command a line, Feature=Value.");
                sb.AppendLine("; " + ExecuteCommandValue + " executes a command feature; " + DelayName + "=ms waits; "
                    + StartAcquisitionName + "=ShowVideo,BufferCount and " + StopAcquisitionName + "= start and stop image acquisition.");
                foreach (Command c in script.CommandList)
                    sb.AppendLine(c.Unreadable ? "; " + c.FeatureName : c.FeatureName + "=" + Escape(c.FeatureValue));
                try { File.WriteAllText(fileName, sb.ToString()); }
                catch (Exception) { return false; }
                return true;
            }

            static string Escape(string v)
            {
                return v.Replace("\\", "\\\\").Replace("\r", "\\r").Replace("\n", "\\n");
            }

            static bool Unescape(string v, out string result)
            {
                StringBuilder sb = new StringBuilder();
                result = null;
                for (int i = 0; i < v.Length; i++)
                {
                    if (v[i] != '\\') { sb.Append(v[i]); continue; }
                    if (++i >= v.Length) return false;
                    switch (v[i])
                    {
                        case '\\': sb.Append('\\'); break;
                        case 'n': sb.Append('\n'); break;
                        case 'r': sb.Append('\r'); break;
                        default: return false;
                    }
                }
                result = sb.ToString();
                return true;
            }
        }

        // ---- running and checking scripts ------------------------------------------------------

        string scriptError = "";
        volatile int scriptProgress = -1;
        volatile Command scriptLastCommand;

        // The errors (and warnings) of the last RunScript or ValidateScript; "" = none.
        public string GetScriptErrorString() { return scriptError; }

        // Percent of the running script done; -1 when no script runs.
        public int GetScriptProgress() { return scriptProgress; }

        public Command GetScriptLastCommand() { return scriptLastCommand; }

        public RunScriptResult RunScript(string fileName)
        {
            Script script = Script.LoadScript(fileName);
            if (script == null)
            {
                scriptError = "Unable to load the script file '" + fileName + "'.";
                return RunScriptResult.FAILED;
            }
            return RunScript(script);
        }

        // Runs the commands in order; stops at the first that fails.
        public RunScriptResult RunScript(Script script)
        {
            scriptError = "";
            if (script == null)
            {
                scriptError = "No script to run.";
                return RunScriptResult.FAILED;
            }
            List<Command> list = script.CommandList;
            scriptProgress = 0;
            try
            {
                for (int i = 0; i < list.Count; i++)
                {
                    Command c = list[i];
                    scriptLastCommand = c;
                    string message;
                    RunScriptResult r = RunCommand(c, out message);
                    if (r != RunScriptResult.SUCCESS)
                    {
                        scriptError = LinePrefix(c, i) + message;
                        return r;
                    }
                    scriptProgress = (i + 1) * 100 / list.Count;
                    Pump();
                }
                return RunScriptResult.SUCCESS;
            }
            finally { scriptProgress = -1; }
        }

        // The calling window stays alive while a script runs, so it can show the script's progress.
        static void Pump() { System.Windows.Forms.Application.DoEvents(); }

        static string LinePrefix(Command c, int index)
        {
            return "Line " + (c.Line > 0 ? c.Line : index + 1) + ": ";
        }

        RunScriptResult RunCommand(Command c, out string message)
        {
            message = null;
            if (c.Unreadable)
            {
                message = "cannot read '" + c.FeatureName + "'.";
                return RunScriptResult.FAILED;
            }
            switch (c.FeatureName)
            {
                case DelayName:
                    int ms;
                    if (!int.TryParse(c.FeatureValue, NumberStyles.Integer, CultureInfo.InvariantCulture, out ms) || ms < 0)
                    {
                        message = "invalid delay '" + c.FeatureValue + "'.";
                        return RunScriptResult.FAILED;
                    }
                    for (DateTime end = DateTime.Now.AddMilliseconds(ms); DateTime.Now < end; Thread.Sleep(10)) Pump();
                    return RunScriptResult.SUCCESS;
                case StartAcquisitionName:
                    bool show;
                    uint buffers;
                    if (!ParseStart(c.FeatureValue, out show, out buffers))
                    {
                        message = "invalid acquisition start '" + c.FeatureValue + "'.";
                        return RunScriptResult.FAILED;
                    }
                    Elvimex_FactoryWrapper.EFactoryError err = StartImageAcquisition(show, buffers, 0u);
                    if (err != Elvimex_FactoryWrapper.EFactoryError.Success)
                    {
                        message = "image acquisition did not start: " + Elvimex_FactoryWrapper.GetFactoryErrorString(err);
                        return RunScriptResult.FAILED;
                    }
                    return RunScriptResult.SUCCESS;
                case StopAcquisitionName:
                    StopImageAcquisition();
                    return RunScriptResult.SUCCESS;
            }
            CNode node = GetNode(c.FeatureName);
            if (node == null)
            {
                message = "unknown feature '" + c.FeatureName + "'.";
                return RunScriptResult.FAILED;
            }
            try
            {
                if (c.FeatureValue == ExecuteCommandValue)
                {
                    node.ExecuteCommand();
                    return RunScriptResult.SUCCESS;
                }
                object value;
                if (!ParseValue(node, c.FeatureValue, out value))
                {
                    message = "'" + c.FeatureValue + "' is no valid value for '" + c.FeatureName + "'.";
                    return RunScriptResult.FAILED;
                }
                node.Value = value;
                return RunScriptResult.SUCCESS;
            }
            catch (Exception ex)
            {
                message = (c.FeatureValue == ExecuteCommandValue ? "executing '" + c.FeatureName + "'" : "setting '" + c.FeatureName + "' to '" + c.FeatureValue + "'")
                    + " failed: " + ex.Message;
                return RunScriptResult.FAILED;
            }
        }

        static bool ParseStart(string v, out bool show, out uint buffers)
        {
            show = false;
            buffers = 0;
            string[] parts = v.Split(',');
            return parts.Length == 2 && bool.TryParse(parts[0].Trim(), out show)
                && uint.TryParse(parts[1].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out buffers);
        }

        static bool IsCommand(CNode n)
        {
            return n.NodeType == Elvimex_FactoryWrapper.EConfNodeType.Command;
        }

        static bool IsCategory(CNode n)
        {
            return n.NodeType == Elvimex_FactoryWrapper.EConfNodeType.Category;
        }

        // The text as a value of the node's type (numbers in invariant or the current culture).
        static bool ParseValue(CNode node, string text, out object value)
        {
            value = text;
            Type t = node.NodeValueType;
            if (t == typeof(long))
            {
                long l;
                if (!long.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out l)
                    && !long.TryParse(text, NumberStyles.Integer, CultureInfo.CurrentCulture, out l)) return false;
                value = l;
            }
            else if (t == typeof(double))
            {
                double d;
                if (!double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out d)
                    && !double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out d)) return false;
                value = d;
            }
            else if (t == typeof(bool))
            {
                bool b;
                if (text == "1" || text == "0") b = text == "1";
                else if (!bool.TryParse(text, out b)) return false;
                value = b;
            }
            else if (t == typeof(CNode.IEnumValue))
            {
                if (node.FindEnumValue(text, true) == null)
                {
                    long l;
                    if (!long.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out l)) return false;
                    bool found = false;
                    foreach (CNode.IEnumValue e in node.EnumValues) found |= e.Value == l;
                    if (!found) return false;
                }
            }
            return true;
        }

        // Errors make it false: lines that cannot be read, unknown features, values of the wrong
        // kind or no entry of the enumeration. Warnings leave it true: values out of the feature's
        // present range, entries not available now, features not writable now. Both go to
        // GetScriptErrorString.
        public bool ValidateScript(Script script)
        {
            List<string> errors = new List<string>(), warnings = new List<string>();
            List<Command> list = script != null ? script.CommandList : new List<Command>();
            for (int i = 0; i < list.Count; i++)
            {
                Command c = list[i];
                string at = LinePrefix(c, i);
                if (c.Unreadable) { errors.Add(at + "cannot read '" + c.FeatureName + "'."); continue; }
                bool b;
                uint u;
                int ms;
                switch (c.FeatureName)
                {
                    case DelayName:
                        if (!int.TryParse(c.FeatureValue, NumberStyles.Integer, CultureInfo.InvariantCulture, out ms) || ms < 0)
                            errors.Add(at + "invalid delay '" + c.FeatureValue + "'.");
                        continue;
                    case StartAcquisitionName:
                        if (!ParseStart(c.FeatureValue, out b, out u)) errors.Add(at + "invalid acquisition start '" + c.FeatureValue + "'.");
                        continue;
                    case StopAcquisitionName:
                        continue;
                }
                CNode node = GetNode(c.FeatureName);
                if (node == null) { errors.Add(at + "unknown feature '" + c.FeatureName + "'."); continue; }
                if (c.FeatureValue == ExecuteCommandValue || IsCommand(node))
                {
                    if (!IsCommand(node)) errors.Add(at + "'" + c.FeatureName + "' is no command.");
                    else if (c.FeatureValue != ExecuteCommandValue) errors.Add(at + "command '" + c.FeatureName + "' takes " + ExecuteCommandValue + ".");
                    continue;
                }
                object value;
                if (IsCategory(node) || node.NodeValueType == typeof(byte[]))
                {
                    errors.Add(at + "'" + c.FeatureName + "' takes no value.");
                    continue;
                }
                if (!ParseValue(node, c.FeatureValue, out value))
                {
                    errors.Add(at + "'" + c.FeatureValue + "' is no valid value for '" + c.FeatureName + "'.");
                    continue;
                }
                try
                {
                    if (value is long || value is double)
                    {
                        double v = Convert.ToDouble(value), min = Convert.ToDouble(node.Min), max = Convert.ToDouble(node.Max);
                        if (v < min || v > max)
                            warnings.Add(at + "'" + c.FeatureName + "' = " + c.FeatureValue + " is out of the present range " + node.Min + " .. " + node.Max + ".");
                    }
                    else if (node.NodeValueType == typeof(CNode.IEnumValue))
                    {
                        CNode.IEnumValue e = node.FindEnumValue(c.FeatureValue, true);
                        if (e != null && !e.IsAvailable) warnings.Add(at + "entry '" + c.FeatureValue + "' of '" + c.FeatureName + "' is not available now.");
                    }
                }
                catch (Exception) { }
                if (!node.IsWritable) warnings.Add(at + "'" + c.FeatureName + "' is not writable now.");
            }
            List<string> all = new List<string>(errors);
            all.AddRange(warnings);
            scriptError = string.Join(Environment.NewLine, all.Count > 40 ? all.GetRange(0, 40) : all);
            if (all.Count > 40) scriptError += Environment.NewLine + "... " + (all.Count - 40) + " more.";
            return errors.Count == 0;
        }

        // ---- settings script -----------------------------------------------------------------

        static string ValueText(object v)
        {
            if (v is double) return ((double)v).ToString("R", CultureInfo.InvariantCulture);
            if (v is IFormattable) return ((IFormattable)v).ToString(null, CultureInfo.InvariantCulture);
            return v.ToString();
        }

        static bool Settable(CNode n)
        {
            if (IsCategory(n) || IsCommand(n) || !n.IsImplemented || !n.IsAvailable || !n.IsWritable || !n.IsReadable) return false;
            Type t = n.NodeValueType;
            return t == typeof(long) || t == typeof(double) || t == typeof(bool) || t == typeof(string) || t == typeof(CNode.IEnumValue);
        }

        void CollectFeatures(string category, List<CNode> into, HashSet<string> seen)
        {
            foreach (CNode n in GetSubFeatures(category))
            {
                if (n == null || !seen.Add(n.Name)) continue;
                if (IsCategory(n)) CollectFeatures(n.Name, into, seen);
                else into.Add(n);
            }
        }

        // The present value of every writable feature. Each selector comes first with every entry
        // it offers, followed by the values of the features it selects, and is then set back to
        // its present value; the other features follow in tree order.
        public Script CreateSettingsScript()
        {
            Script script = new Script();
            List<CNode> features = new List<CNode>();
            CollectFeatures("Root", features, new HashSet<string>());
            HashSet<string> selected = new HashSet<string>();
            foreach (CNode n in features)
                if (n.SelectingNodeNames.Count > 0) selected.Add(n.Name);

            foreach (CNode sel in features)
            {
                if (!sel.IsSelector || !Settable(sel) || selected.Contains(sel.Name)) continue;
                if (!sel.SelectedNodes.Exists(Settable)) { AddValue(script, sel); continue; }
                object original = sel.Value;
                foreach (string entry in SelectorEntries(sel))
                {
                    try { sel.Value = ParseOrText(sel, entry); }
                    catch (Exception) { continue; }
                    script.CommandList.Add(new Command(sel.Name, entry));
                    foreach (CNode dep in sel.SelectedNodes)
                        AddValue(script, dep);
                }
                try { sel.Value = original is CNode.IEnumValue ? (object)original.ToString() : original; }
                catch (Exception) { }
                AddValue(script, sel);
            }
            foreach (CNode n in features)
                if (!n.IsSelector && !selected.Contains(n.Name)) AddValue(script, n);
            return script;
        }

        static object ParseOrText(CNode n, string text)
        {
            object v;
            return ParseValue(n, text, out v) ? v : text;
        }

        // Entry names of an enumeration selector, or the values of an integer one (up to 4096).
        static List<string> SelectorEntries(CNode sel)
        {
            List<string> entries = new List<string>();
            if (sel.NodeValueType == typeof(CNode.IEnumValue))
            {
                foreach (CNode.IEnumValue e in sel.EnumValues)
                    if (e.IsAvailable) entries.Add(e.Name);
            }
            else if (sel.NodeValueType == typeof(long))
            {
                long min = Convert.ToInt64(sel.Min), max = Convert.ToInt64(sel.Max), inc = 1;
                try { inc = Math.Max(1, Convert.ToInt64(sel.Inc)); } catch (Exception) { }
                for (long v = min; v <= max && entries.Count < 4096; v += inc)
                    entries.Add(v.ToString(CultureInfo.InvariantCulture));
            }
            return entries;
        }

        static void AddValue(Script script, CNode n)
        {
            if (!Settable(n)) return;
            try
            {
                object v = n.Value;
                if (v != null) script.CommandList.Add(new Command(n.Name, ValueText(v)));
            }
            catch (Exception) { }
        }
    }
}
