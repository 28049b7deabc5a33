' Forwards each log4net event to one shared form as a rendered message tagged Info, Warning or
' Error, and drops events while no form is assigned.
Imports log4net.Core

Namespace TelriVex
Public Class ElvimexLog4netAppender
    Inherits Elvimex_FactoryDotNET.ElvimexLog4netAppender
    ''' <summary>
    ''' Shared by every instance of this appender; while it is Nothing, Append discards events.
    ''' </summary>
    Shared Public m_Form As TelriVexForm

    Protected Overrides Sub Append(ByVal loggingEvent As log4net.Core.LoggingEvent)
        If m_Form IsNot Nothing Then

            Dim logtype As ElvimexLog4netAppender.LogType = ElvimexLog4netAppender.LogType.Info
            ' Matched by exact level name: FATAL shows as Error; DEBUG and custom levels show as Info.
            Select Case loggingEvent.Level.Name
                Case "WARN"
                    logtype = ElvimexLog4netAppender.LogType.Warning
                Case "ERROR", "FATAL"
                    logtype = ElvimexLog4netAppender.LogType.Error
            End Select
            ' Formats the event with the appender's configured layout.
            Dim Message As String = RenderLoggingEvent(loggingEvent)
            m_Form.LogMessage(logtype, Message)
        End If

    End Sub

End Class
End Namespace
