Namespace SendFileTo

''' <summary>
''' Sends a message with attachments through Simple MAPI: MAPISendMail of the default mail
''' client (mapi32.dll), or Thunderbird's own entry point when Thunderbird is installed.
''' </summary>
Public Class MAPI

    ''' <summary>
    ''' SendMail passes IntPtr.Zero for both the session and the window handle, so no existing MAPI
    ''' session is reused and no owner window is given.
    ''' </summary>
    <Runtime.InteropServices.DllImport("MAPI32.DLL")> _
    Private Shared Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flg As Int32, ByVal rsv As Int32) As Int32
    End Function

    Private Const MAPI_TO As Integer = 1
    ''' <summary>
    ''' SendMailPopup combines these flags: &amp;H1 Or &amp;H8 gives 9, which lets the client ask
    ''' for a logon and open its compose dialog instead of sending silently.
    ''' </summary>
    Private Const MAPI_LOGON_UI As Integer = &H1
    Private Const MAPI_DIALOG As Integer = &H8

    ''' <summary>
    ''' Both lists stay filled for the life of the object, and every call to SendMail reads all of
    ''' them.
    ''' </summary>
    Private ReadOnly m_recipients As New List(Of MapiRecipDesc)
    Private ReadOnly m_attachments As New List(Of String)

    Public Sub AddRecipientTo(ByVal email As String)
        Dim recipient As New MapiRecipDesc()
        recipient.recipClass = MAPI_TO
        recipient.name = email
        ' The display name is the plain address, and the address itself carries the SMTP address
        ' type prefix that MAPI expects.
        recipient.address = "SMTP:" & email
        m_recipients.Add(recipient)
    End Sub

    Public Sub AddAttachment(ByVal fileName As String)
        m_attachments.Add(fileName)
    End Sub

    ''' <summary>Opens the mail client's compose window with the message filled in; returns the MAPI result code.</summary>
    Public Function SendMailPopup(ByVal subject As String, ByVal body As String) As Integer
        Return SendMail(subject, body, MAPI_LOGON_UI Or MAPI_DIALOG)
    End Function

    Private Function SendMail(ByVal subject As String, ByVal body As String, ByVal how As Integer) As Integer
        Dim msg As New MapiMessage()
        msg.subject = subject
        msg.noteText = body
        msg.recipCount = m_recipients.Count
        ' For an empty list ToNative returns IntPtr.Zero, so recips is a null pointer and
        ' recipCount is 0.
        msg.recips = ToNative(m_recipients)
        Dim files As New List(Of MapiFileDesc)
        For Each fileName As String In m_attachments
            Dim file As New MapiFileDesc()
            ' A position of -1 tells Simple MAPI not to place the attachment at a point in the
            ' body text.
            file.position = -1
            file.path = fileName
            ' The name the client shows for the attachment is the file name without its directory.
            file.name = IO.Path.GetFileName(fileName)
            files.Add(file)
        Next
        msg.fileCount = files.Count
        msg.files = ToNative(files)

        Dim result As Integer
        Try
            ' When Mozilla reports it is installed, its MozMAPISendMail gets exactly the same
            ' message and flags instead of mapi32's MAPISendMail.
            If Mozilla.IsInstalled Then
                result = Mozilla.MozMAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, how, 0)
            Else
                result = MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, how, 0)
            End If
        Finally
            ' The Finally block frees both unmanaged arrays even if the send throws. The counts
            ' passed here must be the ones ToNative used, or structures are missed or read past
            ' the block.
            FreeNative(Of MapiRecipDesc)(msg.recips, m_recipients.Count)
            FreeNative(Of MapiFileDesc)(msg.files, files.Count)
        End Try
        Return result
    End Function

    ' Lays the structures out one after another in unmanaged memory, as the MAPI arrays are.
    Private Shared Function ToNative(Of T)(ByVal items As List(Of T)) As IntPtr
        ' Returning IntPtr.Zero for an empty list lets FreeNative skip the free.
        If items.Count = 0 Then Return IntPtr.Zero
        Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(T))
        Dim block As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size * items.Count)
        For i As Integer = 0 To items.Count - 1
            ' Item i goes at block + i * size. For example, three files of size s take 3s bytes,
            ' and the third starts at 2s. The False argument is used because the memory is fresh
            ' from AllocHGlobal, so there are no old structures to free.
            Runtime.InteropServices.Marshal.StructureToPtr(items(i), New IntPtr(block.ToInt64() + i * size), False)
        Next
        Return block
    End Function

    Private Shared Sub FreeNative(Of T)(ByVal block As IntPtr, ByVal count As Integer)
        If block = IntPtr.Zero Then Return
        Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(T))
        For i As Integer = 0 To count - 1
            ' DestroyStructure releases the unmanaged strings that StructureToPtr allocated for
            ' each item's string fields, before the block itself is freed.
            Runtime.InteropServices.Marshal.DestroyStructure(New IntPtr(block.ToInt64() + i * size), GetType(T))
        Next
        Runtime.InteropServices.Marshal.FreeHGlobal(block)
    End Sub

End Class

''' <summary>Simple MAPI's MapiMessage; passed by reference, so a class.</summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
Public Class MapiMessage
    ''' <summary>
    ''' With LayoutKind.Sequential, the order of these fields has to follow the native MapiMessage
    ''' layout.
    ''' </summary>
    Public reserved As Integer
    Public subject As String
    Public noteText As String
    Public messageType As String
    Public dateReceived As String
    Public conversationID As String
    Public flags As Integer
    Public originator As IntPtr
    Public recipCount As Integer
    Public recips As IntPtr
    Public fileCount As Integer
    Public files As IntPtr
End Class

<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
Public Class MapiRecipDesc
    Public reserved As Integer
    Public recipClass As Integer
    Public name As String
    Public address As String
    Public eIDSize As Integer
    Public entryID As IntPtr
End Class

<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
Public Class MapiFileDesc
    Public reserved As Integer
    Public flags As Integer
    Public position As Integer
    Public path As String
    Public name As String
    Public type As IntPtr
End Class

End Namespace
