// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the GenTL functions
// over the simulated transport layers and devices, and the SDK's own log file.
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace Elvimex_FactoryDotNET
{
    public partial class Elvimex_FactoryWrapper
    {
        public static EGenTLError J_GenTL_GetNumOfNodes(IntPtr itemHandle, ref uint count)
        {
            NodeMap map = SimHandles.Get<NodeMap>(itemHandle);
            if (map == null) return EGenTLError.Invalid_Handle;
            count = (uint)map.Nodes.Count;
            return EGenTLError.Success;
        }

        public static EFactoryError J_GenTL_GetNumberOfTransportLayers(IntPtr factoryHandle, ref uint count)
        {
            CFactory f = SimHandles.Get<CFactory>(factoryHandle);
            if (f == null) return EFactoryError.Invalid_Handle;
            count = (uint)f.TransportLayers.Count;
            return EFactoryError.Success;
        }

        public static EFactoryError J_GenTL_GetTransportLayerByIndex(IntPtr factoryHandle, uint index, ref IntPtr tlHandle, StringBuilder displayName, ref uint size)
        {
            CFactory f = SimHandles.Get<CFactory>(factoryHandle);
            if (f == null) return EFactoryError.Invalid_Handle;
            if (index >= f.TransportLayers.Count) return EFactoryError.Invalid_Parameter;
            CTransportLayer tl = f.TransportLayers[(int)index];
            if (size < tl.Name.Length + 1) return EFactoryError.Buffersize;
            tlHandle = tl.ItemHandle;
            displayName.Clear().Append(tl.Name);
            size = (uint)tl.Name.Length + 1;
            return EFactoryError.Success;
        }

        // Opens the GenTL device of a camera on an interface; control access is held by one
        // connection at a time.
        public static EFactoryError J_GenTL_IFOpenDevice(IntPtr ifHandle, string deviceName, EDeviceAccessFlags access, ref IntPtr deviceHandle)
        {
            NodeMap ifMap = SimHandles.Get<NodeMap>(ifHandle);
            if (ifMap == null || ifMap.State.Item.Kind != "Interface") return EFactoryError.Invalid_Handle;
            SimItem cam = ifMap.State.Item.Children.FirstOrDefault(c => c.Attr("DeviceID", c.Attr("Model") + "_" + c.Attr("MAC")) == deviceName);
            if (cam == null) return EFactoryError.Invalid_ID;
            SimState st = cam.LocalState;
            bool control = access == EDeviceAccessFlags.Control || access == EDeviceAccessFlags.DEVICE_ACCESS_EXCLUSIVE;
            if (control && st.DeviceOwner != null) return EFactoryError.BusyOrLocked;
            NodeMap view = null;
            view = new NodeMap(st, () => st.DeviceOwner == view);
            if (control) st.DeviceOwner = view;
            deviceHandle = view.Handle;
            return EFactoryError.Success;
        }

        // ---- Camera Link serial ports: two simulated frame grabber ports, a camera on the first,
        // and one COM port with nothing on it ----
        class CLDevice
        {
            public string DeviceID, ShortDeviceID, BaudRate = "9600";
            public string[] BaudRates;
        }

        static readonly System.Collections.Generic.Dictionary<string, CLDevice> clPorts = new System.Collections.Generic.Dictionary<string, CLDevice>
        {
            { "FG0-Port0", new CLDevice { DeviceID = "ELVIMEX#EVX-CL2000M#1.2#L200001", ShortDeviceID = "EVX-CL2000M", BaudRates = new[] { "9600", "19200", "57600", "115200" } } },
            { "FG0-Port1", null },
            { "COM1", null },
        };

        public static System.Collections.Generic.List<string> J_CL_GetSerialPorts(bool comPorts, bool framegrabberPorts)
        {
            return clPorts.Keys.Where(p => p.StartsWith("COM") ? comPorts : framegrabberPorts).ToList();
        }

        // The device on the port answers with its IDs and its baud rates, the one the port uses
        // first; a port without a device times out.
        public static EFactoryError J_CL_ProbePort(string port, ref string deviceID, ref string shortDeviceID, System.Collections.Generic.List<string> baudRates)
        {
            CLDevice d;
            if (!clPorts.TryGetValue(port, out d)) return EFactoryError.Invalid_ID;
            if (d == null) return EFactoryError.Timeout;
            deviceID = d.DeviceID;
            shortDeviceID = d.ShortDeviceID;
            baudRates.Add(d.BaudRate);
            baudRates.AddRange(d.BaudRates.Where(r => r != d.BaudRate));
            return EFactoryError.Success;
        }

        public static EFactoryError J_CL_SetPortBaudRate(string port, string baudRate)
        {
            CLDevice d;
            if (!clPorts.TryGetValue(port, out d)) return EFactoryError.Invalid_ID;
            if (d == null) return EFactoryError.Timeout;
            if (Array.IndexOf(d.BaudRates, baudRate) < 0) return EFactoryError.Invalid_Parameter;
            d.BaudRate = baudRate;
            return EFactoryError.Success;
        }

        // ---- the SDK's log ----
        static string logFile;
        static string logLevel = "INFO";
        static readonly string[] levels = { "TRACE", "DEBUG", "INFO", "WARN", "ERROR", "FATAL" };

        static readonly log4net.ILog logger = log4net.LogManager.GetLogger("Elvimex_FactoryDotNET");

        // An SDK log line: to log4net (the camera's name in the thread context "CameraName", as
        // the program's appender reads it) and to the file of J_EnableLogging.
        internal static void Log(string level, string text, string cameraName = "")
        {
            log4net.ThreadContext.Properties["CameraName"] = cameraName;
            if (level == "ERROR") logger.Error(text);
            else if (level == "WARN") logger.Warn(text);
            else logger.Info(text);
            string file = logFile;
            if (file == null || Array.IndexOf(levels, level) < Array.IndexOf(levels, logLevel)) return;
            try { File.AppendAllText(file, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " " + level + " " + text + Environment.NewLine); }
            catch (IOException) { }
        }

        public static EFactoryError J_EnableLogging(bool genApi, bool genTL, bool clProtocol, bool usb, string outputPath, string logLevelName, string formatString)
        {
            if (string.IsNullOrEmpty(outputPath)) return EFactoryError.Invalid_FileName;
            outputPath = ReplaceEnvironmentVariables(outputPath);
            try
            {
                string dir = Path.GetDirectoryName(Path.GetFullPath(outputPath));
                if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
            }
            catch (Exception) { return EFactoryError.Invalid_FileName; }
            string level = (logLevelName ?? "").ToUpperInvariant();
            logLevel = Array.IndexOf(levels, level) >= 0 ? level : "INFO";
            logFile = outputPath;
            Log("INFO", "Logging enabled (GenApi " + genApi + ", GenTL " + genTL + ", CL " + clProtocol + ", USB " + usb + ")");
            return EFactoryError.Success;
        }

        // Reads a log4j-style properties file: the "...File" entry names the log file and the
        // root logger entry ("log4j.rootLogger=LEVEL, ...") the level.
        public static EFactoryError J_EnableLoggingFromFile(string propertiesFile)
        {
            if (string.IsNullOrEmpty(propertiesFile) || !File.Exists(propertiesFile)) return EFactoryError.Invalid_FileName;
            string file = null, level = "INFO";
            foreach (string line in File.ReadAllLines(propertiesFile))
            {
                int eq = line.IndexOf('=');
                if (line.TrimStart().StartsWith("#") || eq < 0) continue;
                string key = line.Substring(0, eq).Trim(), value = line.Substring(eq + 1).Trim();
                if (key.EndsWith(".File", StringComparison.OrdinalIgnoreCase)) file = ReplaceEnvironmentVariables(value);
                if (key.EndsWith("rootLogger", StringComparison.OrdinalIgnoreCase)) level = value.Split(',')[0].Trim();
            }
            if (file == null) return EFactoryError.Invalid_Parameter;
            return J_EnableLogging(true, true, false, false, file, level, "");
        }

        public static EFactoryError J_DisableLogging()
        {
            Log("INFO", "Logging disabled");
            logFile = null;
            return EFactoryError.Success;
        }

        // Expands $(NAME) and %NAME%; a name that is not set stays as it is.
        static string ReplaceEnvironmentVariables(string s)
        {
            s = System.Text.RegularExpressions.Regex.Replace(s, @"\$\((\w+)\)", m => Environment.GetEnvironmentVariable(m.Groups[1].Value) ?? m.Value);
            return Environment.ExpandEnvironmentVariables(s);
        }

        // Expands $(NAME) and %NAME% in place, within the given capacity.
        public static EFactoryError J_ReplaceEnvironmentVariables(StringBuilder path, uint capacity)
        {
            string expanded = ReplaceEnvironmentVariables(path.ToString());
            if (expanded.Length >= capacity) return EFactoryError.Buffersize;
            path.Clear().Append(expanded);
            return EFactoryError.Success;
        }
    }
}
