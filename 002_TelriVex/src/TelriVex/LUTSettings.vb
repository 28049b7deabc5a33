Namespace TelriVex
''' <summary>
''' The LUT state of one camera, kept in %ELVIMEX_SDK_DATA%\LUT_&lt;MAC&gt;.lutSettings so it is
''' rebuilt when the camera is selected again. LUTMode: 0 none, 1 clear, 2 invert, 3 gamma,
''' 4 linear, 5 knee, 6 file. The linear and knee points are fractions of the top LUT index.
''' </summary>
Public Class LUTSettings
    Public Enable As Boolean = False
    Public LUTMode As Integer = 0
    Public LUTFile As String = ""
    Public GammaR As Double = 1
    Public GammaG As Double = 1
    Public GammaB As Double = 1
    Public X1R As Single
    Public Y1R As Single
    Public X2R As Single = 1
    Public Y2R As Single = 1
    Public X1G As Single
    Public Y1G As Single
    Public X2G As Single = 1
    Public Y2G As Single = 1
    Public X1B As Single
    Public Y1B As Single
    Public X2B As Single = 1
    Public Y2B As Single = 1

    ''' <summary>
    ''' Puts the linear and knee points back to the identity line (0,0)-(1,1).
    ''' </summary>
    Public Sub Reset()
        X1R = 0 : Y1R = 0 : X2R = 1 : Y2R = 1
        X1G = 0 : Y1G = 0 : X2G = 1 : Y2G = 1
        X1B = 0 : Y1B = 0 : X2B = 1 : Y2B = 1
    End Sub

    ''' <summary>
    ''' A missing or unreadable file gives the defaults.
    ''' </summary>
    Public Shared Sub LoadSettings(ByRef s As LUTSettings, ByVal fileName As String)
        Try
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                s = DirectCast(New XmlSerializer(GetType(LUTSettings)).Deserialize(stream), LUTSettings)
            End Using
        Catch
            s = New LUTSettings()
        End Try
    End Sub

    Public Shared Sub SaveSettings(ByVal s As LUTSettings, ByVal fileName As String)
        Using writer As New StreamWriter(fileName)
            Dim serializer As New XmlSerializer(GetType(LUTSettings))
            serializer.Serialize(writer, s)
        End Using
    End Sub
End Class
End Namespace
