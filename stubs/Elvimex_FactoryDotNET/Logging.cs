// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the logging
// interface the main form implements and the log4net appender base with the log types.
using log4net.Appender;
using log4net.Core;

namespace Elvimex_FactoryDotNET
{
    public interface ILoggingForm
    {
        void LogMessage(ElvimexLog4netAppender.LogType logType, string message);
        void SyncLocalDeviceWithCamera(CCamera camera);
        void SyncCameraWithLocalDevice(CLocalDevice localDevice);
    }

    // Base of the program's appender; the log type is also the icon index of the error list
    // (0 information, 1 warning, 2 error).
    public class ElvimexLog4netAppender : AppenderSkeleton
    {
        public enum LogType
        {
            Info = 0, Information = 0, INFO_TYPE = 0, Status = 0, ElvimexDebug = 0, Log_None = 0,
            Warning = 1, Warn = 1, WARNING_TYPE = 1, Log_Warning = 1,
            Error = 2, ERROR_TYPE = 2, Log_Error = 2, Exception = 2,
        }

        public enum ErrorCodes
        {
            NoError = 0,
            AbnormalApplicationTermination = 1,
        }

        protected override void Append(LoggingEvent loggingEvent)
        {
        }
    }
}
