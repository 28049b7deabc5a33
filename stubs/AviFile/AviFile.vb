' Stand-in for the outside library AviFile (a Win32 AVI-writing wrapper), which is not to be had here.
' It writes a real, playable uncompressed AVI file (RIFF 'AVI ' with one video stream of
' 32-bit or 8-bit indexed DIB frames, the palette in the stream format, and an idx1 index)
' in managed code. No codecs are to be had here, so the codec prompt offers none and the
' stream is written uncompressed. Only the members 002_TelriVex calls are here.

Namespace AviFile

    Public Class AviManager
        Private ReadOnly m_file As FileStream
        Private ReadOnly m_writer As BinaryWriter
        Private m_stream As VideoStream

        ''' <summary>Creates the AVI file; open = True (read an existing file) is not used by the callers.</summary>
        Public Sub New(ByVal fileName As String, ByVal open As Boolean, ByVal owner As IntPtr)
            m_file = New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)
            m_writer = New BinaryWriter(m_file, Encoding.ASCII)
        End Sub

        ''' <summary>
        ''' Starts the one video stream. showCodecDialog would offer the installed codecs; there
        ''' are none here, so the frames are stored uncompressed either way.
        ''' </summary>
        Public Function AddVideoStream(ByVal showCodecDialog As Boolean, ByVal frameRate As Double, ByVal frameSize As Integer, ByVal width As Integer, ByVal height As Integer, ByVal format As PixelFormat) As VideoStream
            m_stream = New VideoStream(m_writer, frameRate, width, height, format)
            Return m_stream
        End Function

        ''' <summary>Writes the index, fills in the headers and closes the file.</summary>
        Public Sub Close()
            If m_stream IsNot Nothing Then m_stream.Finish()
            m_writer.Close()
        End Sub
    End Class

    Public Class VideoStream
        Private Const HeaderSize As Integer = 12 + 12 + 8 + 56 + 12 + 8 + 56 + 8 + 40 + 1024 + 12
        Private ReadOnly m_writer As BinaryWriter
        Private ReadOnly m_rate As Integer
        Private ReadOnly m_scale As Integer = 1000
        Private ReadOnly m_width As Integer
        Private ReadOnly m_height As Integer
        Private ReadOnly m_format As PixelFormat
        Private ReadOnly m_bitCount As Integer
        Private ReadOnly m_stride As Integer
        Private ReadOnly m_palette As Integer() = New Integer(255) {}
        Private ReadOnly m_offsets As New List(Of Integer)

        Friend Sub New(ByVal writer As BinaryWriter, ByVal frameRate As Double, ByVal width As Integer, ByVal height As Integer, ByVal format As PixelFormat)
            m_writer = writer
            m_rate = CInt(Math.Round(frameRate * m_scale))
            m_width = width
            m_height = height
            m_format = format
            m_bitCount = If(format = PixelFormat.Format8bppIndexed, 8, 32)
            m_stride = ((width * m_bitCount \ 8) + 3) And Not 3
            For c As Integer = 0 To 255
                m_palette(c) = c * &H10101
            Next
            ' The headers are written at Finish, when the frame count and the palette are known.
            m_writer.Write(New Byte(HeaderSize - 1) {})
        End Sub

        ''' <summary>
        ''' Appends one frame as a bottom-up DIB. An 8-bit indexed stream takes its palette from
        ''' the first frame.
        ''' </summary>
        Public Sub AddFrame(ByVal bmp As Bitmap)
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, m_width, m_height), ImageLockMode.ReadOnly, m_format)
            Dim row As Byte() = New Byte(m_stride - 1) {}
            Dim rowBytes As Integer = m_width * m_bitCount \ 8
            If m_offsets.Count = 0 AndAlso m_bitCount = 8 Then
                Dim entries As Color() = bmp.Palette.Entries
                For c As Integer = 0 To Math.Min(entries.Length, 256) - 1
                    m_palette(c) = entries(c).ToArgb() And &HFFFFFF
                Next
            End If
            m_offsets.Add(CInt(m_writer.BaseStream.Position))
            m_writer.Write(Encoding.ASCII.GetBytes("00db"))
            m_writer.Write(m_stride * m_height)
            For y As Integer = m_height - 1 To 0 Step -1
                System.Runtime.InteropServices.Marshal.Copy(New IntPtr(data.Scan0.ToInt64() + CLng(y) * data.Stride), row, 0, rowBytes)
                m_writer.Write(row)
            Next
            bmp.UnlockBits(data)
        End Sub

        Private Sub FourCC(ByVal code As String)
            m_writer.Write(Encoding.ASCII.GetBytes(code))
        End Sub

        Friend Sub Finish()
            Dim frameBytes As Integer = m_stride * m_height
            Dim moviStart As Integer = HeaderSize - 4
            ' idx1: one key-frame entry per frame, offsets counted from the 'movi' fourcc.
            FourCC("idx1")
            m_writer.Write(m_offsets.Count * 16)
            For Each offset As Integer In m_offsets
                FourCC("00db")
                m_writer.Write(&H10)
                m_writer.Write(offset - moviStart)
                m_writer.Write(frameBytes)
            Next
            Dim fileEnd As Integer = CInt(m_writer.BaseStream.Position)
            Dim paletteBytes As Integer = If(m_bitCount = 8, 1024, 0)
            Dim usPerFrame As Integer = CInt(Math.Round(1000000.0 * m_scale / m_rate))

            m_writer.Seek(0, SeekOrigin.Begin)
            FourCC("RIFF") : m_writer.Write(fileEnd - 8) : FourCC("AVI ")
            FourCC("LIST") : m_writer.Write(4 + 8 + 56 + 12 + 8 + 56 + 8 + 40 + paletteBytes) : FourCC("hdrl")
            ' MainAVIHeader
            FourCC("avih") : m_writer.Write(56)
            m_writer.Write(usPerFrame)
            m_writer.Write(CInt(Math.Round(CDbl(frameBytes) * m_rate / m_scale)))
            m_writer.Write(0)                   ' padding granularity
            m_writer.Write(&H10)                ' AVIF_HASINDEX
            m_writer.Write(m_offsets.Count)
            m_writer.Write(0)                   ' initial frames
            m_writer.Write(1)                   ' streams
            m_writer.Write(frameBytes)
            m_writer.Write(m_width)
            m_writer.Write(m_height)
            m_writer.Write(New Byte(15) {})
            FourCC("LIST") : m_writer.Write(4 + 8 + 56 + 8 + 40 + paletteBytes) : FourCC("strl")
            ' AVIStreamHeader
            FourCC("strh") : m_writer.Write(56)
            FourCC("vids") : FourCC("DIB ")
            m_writer.Write(0)                   ' flags
            m_writer.Write(0)                   ' priority, language
            m_writer.Write(0)                   ' initial frames
            m_writer.Write(m_scale)
            m_writer.Write(m_rate)
            m_writer.Write(0)                   ' start
            m_writer.Write(m_offsets.Count)     ' length in frames
            m_writer.Write(frameBytes)
            m_writer.Write(-1)                  ' quality: default
            m_writer.Write(0)                   ' sample size
            m_writer.Write(0S) : m_writer.Write(0S) : m_writer.Write(CShort(m_width)) : m_writer.Write(CShort(m_height))
            ' BITMAPINFOHEADER, then the palette for 8-bit frames
            FourCC("strf") : m_writer.Write(40 + paletteBytes)
            m_writer.Write(40)
            m_writer.Write(m_width)
            m_writer.Write(m_height)            ' positive: bottom-up rows
            m_writer.Write(1S)
            m_writer.Write(CShort(m_bitCount))
            m_writer.Write(0)                   ' BI_RGB
            m_writer.Write(frameBytes)
            m_writer.Write(0) : m_writer.Write(0)
            m_writer.Write(If(m_bitCount = 8, 256, 0))
            m_writer.Write(0)
            If m_bitCount = 8 Then
                For Each entry As Integer In m_palette
                    m_writer.Write(entry)       ' RGBQUAD: blue, green, red, 0
                Next
            Else
                ' 32-bit frames have no palette: the reserved space becomes a JUNK chunk.
                FourCC("JUNK") : m_writer.Write(1024 - 8)
                m_writer.Seek(1024 - 8, SeekOrigin.Current)
            End If
            FourCC("LIST") : m_writer.Write(fileEnd - 8 - m_offsets.Count * 16 - moviStart) : FourCC("movi")
            m_writer.Seek(fileEnd, SeekOrigin.Begin)
        End Sub
    End Class

End Namespace
