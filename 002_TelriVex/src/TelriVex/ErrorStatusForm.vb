' Keeps a newest-first list of log entries in memory and also writes each entry to a text log file
' that rotates by size. AddItem can be called from any thread. It hands each entry to
' InsertItemInListView1 on the list's thread, which builds the row, trims the list, calls
' LogToFile and raises m_HighestLogType when needed. Acknowledging a row adds three to its image
' index, and RefreshErrorLevel works out the highest unacknowledged level from those indices.
Imports Elvimex_FactoryDotNET.ElvimexLog4netAppender
Imports System.Reflection
Imports System.IO

Namespace TelriVex
''' <summary>
''' Error log window. Entries are listed newest first, capped at 1000 rows, and each one is appended
''' to a rotating set of log files under ELVIMEX_SDK_DATA.
''' </summary>
Public Class ErrorStatusForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves and restores the window's state under a key built from the product name and the form
    ''' name.
    ''' </summary>
    Private formPersistence As UIPersistLib.FormPersistence

    Private myELVIMEXControlForm As TelriVexForm

    ''' <summary>
    ''' Row number shown in the first column; Clear never resets it, so numbering carries on after
    ''' the list is emptied.
    ''' </summary>
    Private myListIndex As Integer

    Public Sub New(ByVal newELVIMEXControlForm As TelriVexForm)
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        formPersistence = New UIPersistLib.FormPersistence(Me, Application.ProductName & "\" & Me.Name, 0)

        myELVIMEXControlForm = newELVIMEXControlForm

        ' The first entry records the assembly version and the machine name.
        AddItem(LogType.ElvimexDebug, 0, "", DateTime.UtcNow, Application.ProductName + " version: " + Assembly.GetExecutingAssembly().GetName().Version.ToString() & " starting on " & System.Windows.Forms.SystemInformation.ComputerName())
    End Sub

    Public Delegate Sub InsertItemInListView1Callback(ByVal logtype As LogType, ByVal LogLevel As Integer, ByVal CameraName As String, ByVal LogTime As DateTime, ByVal Text As String)

    ''' <summary>
    ''' Must run on the list's thread, which AddItem ensures. The row's ImageIndex is set to
    ''' CInt(logType), so RefreshErrorLevel can read the level back from the icon.
    ''' </summary>
    Private Sub InsertItemInListView1(ByVal logType As LogType, ByVal LogLevel As Integer, ByVal CameraName As String, ByVal LogTime As DateTime, ByVal Text As String)
        Dim strings As String() = New String(4) {}
        strings(0) = myListIndex.ToString()
        myListIndex += 1
        strings(1) = LogTime.ToString("yyyy-MM-dd HH:mm:ss:fff")
        strings(2) = LogLevel.ToString()
        strings(3) = CameraName
        strings(4) = Text
        Dim listViewItem As ListViewItem = New ListViewItem(strings, CInt(logType))
        ' The newest row goes to index 0, so when the 1001st row arrives the oldest one sits at
        ' index 1000 and is removed.
        listView1.Items.Insert(0, listViewItem)
        If listView1.Items.Count > 1000 Then
            listView1.Items.RemoveAt(1000)
        End If
        ' Rows trimmed from the list are still kept in the file.
        LogToFile(strings)
        ' Only a higher level can change the maximum, so a full rescan is needed only then.
        If (logType > m_HighestLogType) Then
            RefreshErrorLevel()
        End If
    End Sub

    ''' <summary>
    ''' Append writer that is opened on first use and shared with Form_Closing; Nothing means
    ''' closed.
    ''' </summary>
    Dim m_swLogFile As StreamWriter

    ''' <summary>
    ''' Appends one space-separated line per entry to LogFile01.log. Once that file passes the size
    ''' limit, the older files are shifted and LogFile01 is started again on the next call.
    ''' </summary>
    Private Sub LogToFile(ByVal strings() As String)
        If m_swLogFile Is Nothing Then
            m_swLogFile = New StreamWriter(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile01.log", True)
        End If
        m_swLogFile.WriteLine("{0} {1} {2} {3} {4}", strings(0), strings(1), strings(2), strings(3), strings(4))
        ' Flushing before the size check makes fi.Length include the line just written.
        m_swLogFile.Flush()
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile01.log")
        ' 1048576 bytes is 1 MiB.
        If fi.Length > 1048576 Then
            Dim NumberOfFiles As Integer = 5
            Dim NamingFormat As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile0{0}.log"
            Dim LastFileName As String = String.Format(NamingFormat, NumberOfFiles - 1)
            ' The writer must be closed before LogFile01 can be moved. Setting it to Nothing makes
            ' the next call open a new, empty LogFile01.
            m_swLogFile.Close()
            m_swLogFile = Nothing
            ' With NumberOfFiles = 5 this deletes LogFile04, so the files LogFile01 to LogFile04
            ' remain.
            File.Delete(LastFileName)
            Dim i As Integer
            ' i = 4, 3, 2 moves 03→04, then 02→03, then 01→02. Going highest-first keeps each move
            ' from overwriting a file that has not yet been moved.
            For i = NumberOfFiles - 1 To 2 Step -1
                Dim CurrentFileName As String
                CurrentFileName = String.Format(NamingFormat, i - 1)
                LastFileName = String.Format(NamingFormat, i)
                If IO.File.Exists(CurrentFileName) Then
                    File.Move(CurrentFileName, LastFileName)
                End If
            Next i
        End If
    End Sub

    Public Sub AddItem(ByVal logType As LogType, ByVal LogLevel As Integer, ByVal CameraName As String, ByVal LogTime As DateTime, ByVal Text As String)
        Try
            If (listView1.InvokeRequired) Then
                Dim d As New InsertItemInListView1Callback(AddressOf InsertItemInListView1)
                ' BeginInvoke queues the insert without blocking the calling thread.
                listView1.BeginInvoke(d, logType, LogLevel, CameraName, LogTime, Text)
            Else
                InsertItemInListView1(logType, LogLevel, CameraName, LogTime, Text)
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                ' Ignore.
            End If
        End Try

    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Not m_swLogFile Is Nothing Then
            m_swLogFile.Close()
            m_swLogFile = Nothing
        End If
        Me.Hide()
        ' Cancels the close and hides the form, so the list survives. The writer is released now
        ' and reopened by the next entry.
        e.Cancel = True
    End Sub

    Private Sub clearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        listView1.Items.Clear()
        ' No rows remain, so the level drops to the lowest value.
        m_HighestLogType = LogType.ElvimexDebug
    End Sub

    Public m_HighestLogType As LogType

    Private Sub openLogfileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Process.Start(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile01.log")
    End Sub

    Private Sub acknowledgeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ListViewItem
        For Each item In listView1.SelectedItems
            ' Indices 0–2 mark unacknowledged rows. Adding 3 marks a row as acknowledged (2
            ' becomes 5), and rows already at 3 or above are left as they are.
            If item.ImageIndex < 3 Then
                item.ImageIndex = item.ImageIndex + 3
            End If
        Next item

        RefreshErrorLevel()

    End Sub

    Private Sub RefreshErrorLevel()
        Dim NewErrorLevel As LogType = LogType.ElvimexDebug

        Dim item As ListViewItem
        For Each item In listView1.Items
            ' Finds the highest level among unacknowledged rows. An empty or fully acknowledged
            ' list gives ElvimexDebug.
            If item.ImageIndex < 3 AndAlso NewErrorLevel < item.ImageIndex Then
                NewErrorLevel = CType(item.ImageIndex, LogType)
            End If
        Next item
        If NewErrorLevel <> m_HighestLogType Then
            m_HighestLogType = NewErrorLevel
        End If
    End Sub

    Private Sub acknowledgeAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ListViewItem
        For Each item In listView1.Items
            If item.ImageIndex < 3 Then
                item.ImageIndex = item.ImageIndex + 3
            End If
        Next item
        RefreshErrorLevel()
    End Sub

    Public Sub Clear()
        listView1.Items.Clear()
        m_HighestLogType = LogType.ElvimexDebug

    End Sub
End Class
End Namespace
