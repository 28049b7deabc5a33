// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): error codes, node
// enums, the exception and the factory/GenTL/logging functions, over the simulated cameras.
using System;
using System.IO;
using System.Text;

namespace Elvimex_FactoryDotNET
{
    public partial class Elvimex_FactoryWrapper
    {
        // GenTL-style codes; the success and "opened elsewhere" codes have several names.
        public enum EFactoryError
        {
            Success = 0, NoError = 0, FactoryNoError = 0, Error_NoError = 0,
            Error = -1001, NotInitialized = -1002,
            Access_Denied = -1005, BusyOrLocked = -1005, Invalid_Handle = -1006, Invalid_ID = -1007,
            No_Data = -1008, Invalid_Parameter = -1009, IOerror = -1010, Timeout = -1011,
            NotAvailable = -1014, Invalid_Address = -1015, Buffersize = -1016,
            Invalid_FileName = -2001, GenICamError = -2002,
        }

        public enum EConfNodeType
        {
            Undefined = 100,
            Category = 101, McEConfNodeTypeCategory = 101, ICategory = 101,
            Integer = 102, IInteger = 102, IntegerValue = 102,
            Boolean = 103, IBoolean = 103,
            Command = 104, McEConfNodeTypeCommand = 104,
            Enumeration = 105, IEnumeration = 105, EnumValue = 105,
            Selector = 106,
            IntegerReg = 107, IIntReg = 107,
            Float = 108, IFloat = 108,
            FloatReg = 109, IFloatReg = 109,
            StringReg = 110, IStringReg = 110,
            SwissKnife = 111, ISwissKnife = 111,
            IIntSwissKnife = 112, BooleanReg = 113, EnumReg = 114, MaskedIntegerReg = 115,
            StructReg = 116, PortReg = 117, VendorSpecificFeaturePort = 118,
            BufferReg = 119, RawReg = 120, RegisterDescriptionNode = 121,
        }

        public enum EConfRepresentation { Linear = 0, Logarithmic = 1, Boolean = 2, PureNumber = 3, HexNumber = 4, IPV4Address = 5, MACAddress = 6, Undefined = 7 }

        // Ordered: a node shows when its visibility is at most the chosen level.
        public enum EConfVisibility { conf_vis_Beginner = 0, conf_vis_Expert = 1, conf_vis_Guru = 2, conf_vis_Invisible = 3, conf_vis_All = 4 }

        public enum EDisplayNotation { Automatic = 0, ELVIMEXGenICamDefined = 0, Fixed = 1, Scientific = 2 }

        public enum EDeviceAccessFlags : uint
        {
            DEVICE_ACCESS_NONE = 1, DEVICE_ACCESS_READONLY = 2, Monitor = 2,
            DEVICE_ACCESS_CONTROL = 3, Control = 3, DEVICE_ACCESS_EXCLUSIVE = 4,
        }

        public enum EDeviceConnectionType { Ok = 0, Device_Connected = 0, Device_Disconnected = 1 }

        public enum EGenTLError { Success = 0, Error = -1001, Invalid_Handle = -1006 }

        public class FactoryErrorException : Exception
        {
            public EFactoryError Error { get; private set; }
            public FactoryErrorException(EFactoryError error, string message) : base(message) { Error = error; }
        }

        public struct GenICamErrorInfo
        {
            public string NodeName;
            public string Description;
        }

        internal static GenICamErrorInfo lastGenICamError;

        // Records a refused node access as the last GenICam error and builds its exception.
        internal static FactoryErrorException NodeError(string nodeName, string description)
        {
            lastGenICamError.NodeName = nodeName;
            lastGenICamError.Description = description;
            return new FactoryErrorException(EFactoryError.GenICamError, "GenICam error on node " + nodeName + ": " + description);
        }

        public static string GetFactoryErrorString(EFactoryError error)
        {
            switch (error)
            {
                case EFactoryError.Success: return "No error";
                case EFactoryError.BusyOrLocked: return "Access denied: the device is busy or locked by another application";
                case EFactoryError.Invalid_Handle: return "Invalid handle";
                case EFactoryError.Invalid_ID: return "Invalid ID";
                case EFactoryError.No_Data: return "No data";
                case EFactoryError.Invalid_Parameter: return "Invalid parameter";
                case EFactoryError.IOerror: return "I/O error";
                case EFactoryError.Timeout: return "Timeout";
                case EFactoryError.NotAvailable: return "Not available";
                case EFactoryError.Invalid_Address: return "Invalid address";
                case EFactoryError.Buffersize: return "Buffer too small";
                case EFactoryError.Invalid_FileName: return "Invalid file name";
                case EFactoryError.GenICamError: return "GenICam error: " + lastGenICamError.Description;
                default: return "Error " + (int)error;
            }
        }

        public static EFactoryError J_Factory_GetGenICamErrorInfo(ref GenICamErrorInfo info)
        {
            info = lastGenICamError;
            return EFactoryError.Success;
        }

        public static EFactoryError J_Camera_InvalidateNodes(IntPtr cameraHandle)
        {
            return SimHandles.Get<NodeMap>(cameraHandle) != null ? EFactoryError.Success : EFactoryError.Invalid_Handle;
        }
    }
}
