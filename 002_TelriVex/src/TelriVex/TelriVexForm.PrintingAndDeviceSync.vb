' Builds a rich-text report from a camera's property grid so it can be printed, previewed, saved
' or mailed, and copies image size and pixel format between a camera and its local frame-grabber
' device in either direction. BuildPropertyList fills richTextBoxPrintCtrl1 from
' NodePropertyGridEx, recursing through AddGridItems in category view. The print and preview
' handlers then hand printDocument2 to a dialog, whose BeginPrint and PrintPage handlers page
' through that text. checkPrint and myPageCounter are shared by both PrintDocument handler sets,
' and BeginPrint must reset them before the first page of each job. m_CreationDateTime is stamped
' when the list is built and reused in every page footer, while the two Sync methods log
' out-of-range values to myErrorStatusForm when that form exists.
Imports System.Text
Imports Elvimex_FactoryDotNET

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements Elvimex_FactoryDotNET.ILoggingForm

#Region " Global variables "

#End Region

    ' Specify what is to be printed.
    Private checkPrint As Integer

    ''' <summary>
    ''' Holds the number of the page being printed; PrintPage reads it and then advances it, and
    ''' BeginPrint sets it back to 1.
    ''' </summary>
    Private myPageCounter As Integer
    ' Print the content of the RichTextBox. Store the last character printed.
    Private printDocument2 As Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Shared by both save handlers, which preset its FileName from the camera's model and MAC
    ''' address before showing it.
    ''' </summary>
    Private saveRTFFileDialog As SaveFileDialog

    ' Print the content of the RichTextBox. Store the last character printed.
#Region "RichTextBox property printing - printDocument1 print event"

    ''' <summary>
    ''' Draws one page: a centered title in the top margin, a rule above the text area, the next
    ''' chunk of the rich text, then a rule and a footer with the page number and the time the list
    ''' was built.
    ''' </summary>
    Private Sub printDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' With no camera selected the name stays empty, so the title reads just "Properties for ".
        Dim ModelName As String = ""

        If SelectedCamera IsNot Nothing Then
            ModelName = SelectedCamera.ModelName
            ' The " - UserName" suffix is added only for a non-empty user name; Equals is called
            ' on UserName, so it must not be Nothing here.
            If Not SelectedCamera.UserName.Equals("") Then
                ModelName = ModelName + " - " + SelectedCamera.UserName
            End If
        End If

        Dim printFont As Font
        Dim printBrush As Brush
        Dim stringFormat As StringFormat

        ' Draw the text to the printed page.
        Dim printString As String
        ' The title box spans the full page width from the page's left edge, not the margins, so
        ' it is centered on the paper.
        Dim PageX As Integer = e.PageBounds.Left

        Dim PageY As Integer = e.MarginBounds.Top

        printFont = New Font("Microsoft Sans Serif", 20, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        printBrush = New SolidBrush(DefaultForeColor)
        stringFormat = New StringFormat()

        printString = "Properties for " + ModelName
        stringFormat.Alignment = StringAlignment.Center

        Dim g As Graphics = e.Graphics

        ' The box's top is half the top margin minus half the font height, which centers the title
        ' vertically in the top margin; e.g. margin top 100 and font height 30 gives a box from 35
        ' to 65, centered on 50.
        g.DrawString(printString, printFont, printBrush, New Rectangle(PageX, PageY \ 2 - printFont.Height \ 2, e.PageBounds.Width, printFont.Height), stringFormat)

        ' The rule sits 5 units above the margin top, just over the first line of text.
        g.DrawLine(Pens.Black, e.MarginBounds.Left, (e.MarginBounds.Top - 5), e.MarginBounds.Right, e.MarginBounds.Top - 5)

        ' Print each line of the file.

        checkPrint = richTextBoxPrintCtrl1.Print(checkPrint, richTextBoxPrintCtrl1.TextLength, e)

        ' Check for more pages to print

        If checkPrint < richTextBoxPrintCtrl1.TextLength Then
            ' The index returned by Print is where the next page starts; e.g. text length 5000 and
            ' a page ending at 3200 sets HasMorePages, and the next PrintPage call starts at 3200
            ' until the returned index reaches 5000.
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        ' Draw the page and date information below the text.
        printFont.Dispose()
        ' The title font and brush are released here and new, smaller ones are created for the
        ' footer.
        printBrush.Dispose()
        printFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        printBrush = New SolidBrush(DefaultForeColor)
        ' Interlocked.Increment returns the new value, so subtracting 1 prints the value from
        ' before the increment: the counter starts at 1, becomes 2, and the first page reads "Page
        ' 1".
        printString = "Page " + (System.Threading.Interlocked.Increment(myPageCounter) - 1).ToString + ", Date created: " + Me.m_CreationDateTime.ToString
        stringFormat.Alignment = StringAlignment.Near
        ' The footer rule sits 2 units below the text area.
        g.DrawLine(Pens.Black, e.MarginBounds.Left, e.MarginBounds.Bottom + 2, e.MarginBounds.Right, e.MarginBounds.Bottom + 2)
        ' The footer text box starts one font height below the margin bottom; e.g. margin bottom
        ' 1000 and height 16 places it from 1016 to 1032.
        g.DrawString(printString, printFont, printBrush, New Rectangle(e.MarginBounds.Left, e.MarginBounds.Bottom + printFont.Height, e.MarginBounds.Width, printFont.Height), stringFormat)
        printFont.Dispose()
        printBrush.Dispose()
        stringFormat.Dispose()


    End Sub


    ' The PrintPage event handler is called for a page, so _
    ' it should be reset to print from the beginning of the _
    ' text.

#Region "RichTextBox property printing - printDocument1 print begin event"

    ''' <summary>
    ''' Runs once per print or preview job before the first page, so every job starts at text index
    ''' 0 and page 1; without it a second job would resume where the previous one stopped.
    ''' </summary>
    Private Sub printDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        checkPrint = 0
        myPageCounter = 1

    End Sub


#End Region

#Region "RichTextBox property printing - printDocument1 print ended event"

    Private Sub printDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
    End Sub


#End Region
#End Region

#Region "RichTextBox preparation for print and print event handlers"

#Region "RichTextBox property printing - Fill the RichTextBox with the property pages"
    ''' <summary>
    ''' Rebuilds the text box from the grid item currently selected. bIncludeHeader adds a bold
    ''' title and a date line; the print paths pass False because PrintPage draws its own title and
    ''' date, while the feature-tree save and send paths pass True.
    ''' </summary>
    Private Sub BuildPropertyList(ByVal bIncludeHeader As Boolean)
        Dim oldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        ' Stamped here so the file header and every page footer show the same build time.
        m_CreationDateTime = DateTime.Now

        ' Cleared first so that repeated builds replace the old text instead of adding to it.
        richTextBoxPrintCtrl1.Clear()

        If bIncludeHeader Then
            Dim HeaderString As String = ""

            If SelectedCamera IsNot Nothing Then
                HeaderString = SelectedCamera.ModelName
                If Not SelectedCamera.UserName.Equals("") Then
                    HeaderString = HeaderString + " - " + SelectedCamera.UserName
                End If
            End If

            ' Each SelectionFont/SelectedText pair inserts text in that font at the caret and
            ' moves the caret past it, so the pieces appear in the order they are written.
            richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)
            richTextBoxPrintCtrl1.SelectedText = "Feature Tree Info for " + HeaderString + vbCrLf

            richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)
            richTextBoxPrintCtrl1.SelectedText = vbCrLf
            richTextBoxPrintCtrl1.SelectedText = "Date created: " + Me.m_CreationDateTime.ToString + vbCrLf
            richTextBoxPrintCtrl1.SelectedText = vbCrLf
        End If

        ' The tab setting is applied after the header, so it governs the property lines inserted
        ' below it, where a tab separates each label from its value.
        Dim tabs(0 To 0) As Integer

        tabs(0) = 360 ' Set tab stops at every half inch (360 twips).
        ' Note that 1440 twips = 1 inch.

        ' Set tab stops.
        richTextBoxPrintCtrl1.SelectionTabs = tabs

        Dim value As String = ""

        ' When no grid item is selected, the box holds only the header, or nothing if no header
        ' was asked for.
        Dim selgi As GridItem = NodePropertyGridEx.SelectedGridItem
        If Not selgi Is Nothing Then

            ' In alphabetical view only the selected item and its siblings (the parent's children)
            ' are listed, flat and without recursion.
            If NodePropertyGridEx.PropertySort = PropertySort.Alphabetical Then
                'show parent and its siblings
                Dim gi As GridItem = selgi.Parent
                For Each tigi As GridItem In gi.GridItems
                    value = " - " + tigi.Label + vbTab _
                    + tigi.PropertyDescriptor.Converter.ConvertToString(tigi.Value) _
                    + vbCrLf
                    richTextBoxPrintCtrl1.SelectedText = value
                Next
            Else ' Category View defined
                ' In category view the code climbs from the selected item up to the Root item, so
                ' the whole grid is written no matter which item is selected.
                Dim gi As GridItem = selgi.Parent

                While gi.GridItemType <> GridItemType.Root
                    gi = gi.Parent
                End While

                ' Starting at 0 means AddGridItems raises the level to 1 for the root's children,
                ' which are the categories.
                Dim level As Integer = 0
                AddGridItems(gi, level)
            End If
        End If

        Cursor.Current = oldCursor
    End Sub

    ''' <summary>
    ''' Walks the grid depth-first, writing one line per item. level is ByRef: it is raised on entry
    ''' and lowered on exit, so after each recursive call the caller sees its own level again.
    ''' </summary>
    Private Sub AddGridItems(ByVal p_gi As GridItem, ByRef level As Integer)
        Dim value As String = ""
        Dim format As String = "F5"
        level = level + 1

        Dim tigi As GridItem
        For Each tigi In p_gi.GridItems
            Dim n As Integer
            ' Categories are written as a bold label only; their values are not printed.
            If level = 1 Then 'process each category
                Me.richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                value = tigi.Label + vbCrLf
                richTextBoxPrintCtrl1.SelectedText = value
            ElseIf Not tigi.PropertyDescriptor.Converter.ConvertToString(tigi.Value).Contains("Push to Execute Command") Then
                Me.richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)
                value = " "
                ' Indent is one space plus two spaces for each level below 1: level 2 gives 3
                ' spaces and level 3 gives 5.
                For n = 0 To level - 2
                    value = value + "  "
                Next
                ' Doubles are formatted from the display settings; e.g. Fixed notation with
                ' precision 3 gives "F3", so 1.23456 prints as "1.235".
                If TypeOf tigi.Value Is Double Then
                    format = "G" 'Default
                    If Me.mySettings.DisplayNotation = settings.ELocalDisplayNotation.Fixed Then
                        format = "F" ' Fixed
                    ElseIf Me.mySettings.DisplayNotation = settings.ELocalDisplayNotation.Scientific Then
                        format = "E" 'Scientific
                    End If
                    ' With a precision of 0 or less no digits are appended, so "G", "F" or "E"
                    ' uses the .NET default precision for that specifier.
                    If Me.mySettings.DisplayPrecision > 0 Then
                        format = format + Me.mySettings.DisplayPrecision.ToString
                    End If

                    value = value + "- " + tigi.Label + vbTab _
                         + tigi.PropertyDescriptor.Converter.ConvertToString(Convert.ToDouble(tigi.Value).ToString(format)) _
                         + vbCrLf
                Else
                    value = value + "- " + tigi.Label + vbTab _
                    + tigi.PropertyDescriptor.Converter.ConvertToString(tigi.Value) _
                    + vbCrLf
                End If
                richTextBoxPrintCtrl1.SelectedText = value
            End If

            ' Count is used as a Boolean, so any nonzero count recurses into the children.
            If tigi.GridItems.Count Then
                AddGridItems(tigi, level)
            End If

            ' A blank line follows each category once its whole subtree has been written.
            If level = 1 Then
                richTextBoxPrintCtrl1.SelectedText = vbCrLf
            End If
        Next
        ' Restores the caller's level before returning.
        level = level - 1
    End Sub

#End Region

#Region "RichTextBox property printing - printFeatureTreeToolStripSplitButton's butttonclick handler"
    ''' <summary>
    ''' Builds the list without a header, applies the stored page settings and lets the user pick a
    ''' printer; Print then raises BeginPrint and then printDocument2_PrintPage once per page until
    ''' HasMorePages is False.
    ''' </summary>
    Private Sub printFeatureTreeToolStripSplitButton_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        BuildPropertyList(False)

        printDocument2.DefaultPageSettings = StoredPageSettings

        'Use dialog to select printer
        printDialog1.Document = printDocument2

        If (printDialog1.ShowDialog() = DialogResult.OK) Then
            ' Print document if ok-button was pressed.
            printDocument2.Print()
        End If

    End Sub
#End Region

#Region "RichTextBox property printing - printFeatureTreeToolStripMenuItem's click handler"

    ''' <summary>
    ''' Does the same as the split button's click: build without a header, apply the stored page
    ''' settings, pick a printer, then print.
    ''' </summary>
    Private Sub printFeatureTreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        BuildPropertyList(False)

        printDocument2.DefaultPageSettings = StoredPageSettings

        ' Use dialog to select printer
        printDialog1.Document = printDocument2

        If (printDialog1.ShowDialog() = DialogResult.OK) Then
            ' Print document if ok-button was pressed.
            printDocument2.Print()
        End If


    End Sub


#End Region

#Region "RichTextBox property printout  - printPreview button click handler"

    ''' <summary>
    ''' The preview dialog renders its pages through the same printDocument2 BeginPrint and
    ''' PrintPage handlers as a real print job.
    ''' </summary>
    Private Sub printPreviewFeatureTreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        BuildPropertyList(False)

        printDocument2.DefaultPageSettings = StoredPageSettings

        'Set the size of the Print Preview dialog.
        printPreviewDialog1.ClientSize = New System.Drawing.Size(600, 350)
        ' Keeps the preview window from being shrunk below 400 by 300.
        printPreviewDialog1.MinimumSize = New System.Drawing.Size(400, 300)

        printPreviewDialog1.Document = printDocument2

        ' Shows the dialog.
        printPreviewDialog1.ShowDialog(Me)

    End Sub

#End Region

#Region "RichTextBox property pagesetup - pageSetupFeatureTreeToolStripMenuItem's click handler"

    ''' <summary>
    ''' Edits the page settings kept for later print and preview runs; the result is stored only
    ''' when the user confirms.
    ''' </summary>
    Private Sub pageSetupFeatureTreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ' On first use, before any settings are stored, the dialog starts from a new default
        ' PageSettings.
        If StoredPageSettings Is Nothing Then
            pageSetupDialog1.PageSettings = New Drawing.Printing.PageSettings
        Else
            pageSetupDialog1.PageSettings = StoredPageSettings
        End If

        ' A new PrinterSettings refers to the default printer, so the dialog starts from it each
        ' time.
        pageSetupDialog1.PrinterSettings = New Drawing.Printing.PrinterSettings

        pageSetupDialog1.ShowNetwork = False

        ' Show the dialog storing the result.
        Dim result1 As DialogResult = pageSetupDialog1.ShowDialog(Me)

        ' Cancel leaves both StoredPageSettings and the document unchanged.
        If result1 = DialogResult.OK Then
            StoredPageSettings = pageSetupDialog1.PageSettings
            printDocument2.DefaultPageSettings = StoredPageSettings
        End If

    End Sub

#End Region
#End Region

#Region "RichTextBox property printing - printDocument2 print event"
    ''' <summary>
    ''' Same page layout as printDocument1_PrintPage, but titled "Feature Tree Info for"; this is
    ''' the handler set the print and preview commands in this class drive through printDocument2.
    ''' </summary>
    Private Sub printDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim ModelName As String = ""

        If SelectedCamera IsNot Nothing Then
            ModelName = SelectedCamera.ModelName
            If Not SelectedCamera.UserName.Equals("") Then
                ModelName = ModelName + " - " + SelectedCamera.UserName
            End If
        End If

        Dim printFont As Font
        Dim printBrush As Brush
        Dim stringFormat As StringFormat

        ' Draw the text to the printed page.
        Dim printString As String
        Dim PageX As Integer = e.PageBounds.Left

        Dim PageY As Integer = e.MarginBounds.Top

        printFont = New Font("Microsoft Sans Serif", 20, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        printBrush = New SolidBrush(DefaultForeColor)
        stringFormat = New StringFormat()

        ' With no camera selected the title ends after "for ".
        printString = "Feature Tree Info for " + ModelName
        stringFormat.Alignment = StringAlignment.Center

        Dim g As Graphics = e.Graphics

        g.DrawString(printString, printFont, printBrush, New Rectangle(PageX, PageY \ 2 - printFont.Height \ 2, e.PageBounds.Width, printFont.Height), stringFormat)

        g.DrawLine(New Pen(Color.Black), e.MarginBounds.Left, (e.MarginBounds.Top - 5), e.MarginBounds.Right, e.MarginBounds.Top - 5)

        ' Print each line of the file.

        checkPrint = richTextBoxPrintCtrl1.Print(checkPrint, richTextBoxPrintCtrl1.TextLength, e)

        ' Check for more pages to print

        If checkPrint < richTextBoxPrintCtrl1.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        ' Draw the page and date information below the text.
        printFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        printBrush = New SolidBrush(DefaultForeColor)
        ' Same numbering as the other handler: the counter starts at 1 and the first page reads
        ' "Page 1".
        printString = "Page " + (System.Threading.Interlocked.Increment(myPageCounter) - 1).ToString + ", Date created: " + Me.m_CreationDateTime.ToString
        stringFormat.Alignment = StringAlignment.Near
        g.DrawLine(New Pen(Color.Black), e.MarginBounds.Left, e.MarginBounds.Bottom + 2, e.MarginBounds.Right, e.MarginBounds.Bottom + 2)
        g.DrawString(printString, printFont, printBrush, New Rectangle(e.MarginBounds.Left, e.MarginBounds.Bottom + printFont.Height, e.MarginBounds.Width, printFont.Height), stringFormat)

    End Sub

#End Region

#Region "RichTextBox property printinf - printDocument2 print begin event"
    ' The PrintPage event handler is called for a page, so _
    ' it should be reset to print from the beginning of the _
    ' text.
    Private Sub printDocument2_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' Resets the text position and page number for each print or preview job of
        ' printDocument2.
        checkPrint = 0
        myPageCounter = 1
    End Sub

#End Region

#Region "RichTextBox property printing - printDocument2 print ended event"

    Private Sub printDocument2_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
    End Sub

#End Region


#Region "SaveFileMenuItem Click Handler"

    ''' <summary>
    ''' Does nothing without a selected camera. It fills the text box through BuildSettingsList,
    ''' proposes a model_MAC_CurrentSettings.rtf name, and writes the file only on OK with a
    ''' non-empty name.
    ''' </summary>
    Private Sub toolStripMenuItemSaveFeatureProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectedCamera Is Nothing Then 'nothing to do now
            Return
        End If
        BuildSettingsList(True)

        'Set the filename to for instance CV-M4CL_CamwithMACaddress.rtf
        Me.saveRTFFileDialog.FileName = SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress + "_CurrentSettings.rtf"

        If (Me.saveRTFFileDialog.ShowDialog() = DialogResult.OK AndAlso Me.saveRTFFileDialog.FileName.Length > 0) Then
            Me.richTextBoxPrintCtrl1.SaveFile(saveRTFFileDialog.FileName)
            ' Opening the saved file is optional, and a failure to start it is logged as a status
            ' entry under the camera's display name instead of being raised.
            If mySettings.OpenDefaultApplicationAfterSavingCameraSettings Then
                Try

                    Dim myProcess As New System.Diagnostics.Process()

                    ' StartInfo properties are used to start a process.
                    myProcess.StartInfo.FileName = saveRTFFileDialog.FileName

                    ' Shell execution lets a document path start whatever program is registered
                    ' for .rtf files.
                    myProcess.StartInfo.UseShellExecute = True
                    myProcess.Start()
                Catch ex As Exception
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Status, 0, SelectedCamera.DisplayName, DateTime.UtcNow, ex.Message)
                    End If
                End Try
            End If ' Hookup to default application for rtf
        End If
    End Sub

#End Region


#Region "SendFileMenuItem Click Handler"

    ''' <summary>
    ''' Saves the text box without a dialog to a fixed name in the folder named by ELVIMEX_SDK_DATA,
    ''' then opens a mail window with that file attached, addressed to the support address from the
    ''' settings.
    ''' </summary>
    Private Sub toolStripMenuItemSendFeatureProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectedCamera Is Nothing Then 'nothing to do now
            Return
        End If
        BuildSettingsList(True)
        'Set the filename to for instance CV-M4CL_CamwithMACaddress.rtf
        Dim filename As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\" + SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress + "_CurrentSettings.rtf"
        Me.richTextBoxPrintCtrl1.SaveFile(filename, RichTextBoxStreamType.RichText)

        ' The file must already be written by SaveFile above, because only its path is given as
        ' the attachment.
        Dim MFC1 As SendFileTo.MAPI = New SendFileTo.MAPI()

        MFC1.AddAttachment(filename)
        MFC1.AddRecipientTo(Me.mySettings.DefaultSupportEmailAddress)

        MFC1.SendMailPopup("Camera Settings for '" + SelectedCamera.ModelName + "' with MAC-address '" + SelectedCamera.MACAddress + "'", _
                           "These are the current camera settings for the '" + SelectedCamera.ModelName + "' camera with MAC-address '" + SelectedCamera.MACAddress + "'")

    End Sub

#End Region

    Private Sub saveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

#Region "SaveFeatureTreeMenuItem Click Handler"

    ''' <summary>
    ''' Like the settings save, but fills the text box through BuildPropertyList(True), so the saved
    ''' file begins with its own title and date lines.
    ''' </summary>
    Private Sub toolStripMenuItemSaveFeatureTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectedCamera Is Nothing Then 'nothing to do now
            Return
        End If
        Me.BuildPropertyList(True)

        'Set the filename to for instance CV-M4CL_CamwithMACaddress.rtf
        Me.saveRTFFileDialog.FileName = SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress + "_CurrentFeatureTreeInfo.rtf"

        ' Nothing is written if the dialog is cancelled or the name is empty.
        If (Me.saveRTFFileDialog.ShowDialog() = DialogResult.OK AndAlso Me.saveRTFFileDialog.FileName.Length > 0) Then
            Me.richTextBoxPrintCtrl1.SaveFile(saveRTFFileDialog.FileName)
            If mySettings.OpenDefaultApplicationAfterSavingCameraSettings Then
                Try
                    Dim myProcess As New System.Diagnostics.Process()

                    ' StartInfo properties are used to start a process.
                    myProcess.StartInfo.FileName = saveRTFFileDialog.FileName

                    myProcess.StartInfo.UseShellExecute = True
                    myProcess.Start()
                Catch ex As Exception
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Status, 0, SelectedCamera.DisplayName, DateTime.UtcNow, ex.Message)
                    End If
                End Try
            End If ' Hookup WITH default application for rtf
        End If
    End Sub

#End Region


#Region "SendFeatureTreeMenuItem Click Handler"

    ''' <summary>
    ''' Like the settings send, but the attached file holds the feature-tree list with its header,
    ''' under a _CurrentFeatureTreeInfo.rtf name.
    ''' </summary>
    Private Sub toolStripMenuItemSendFeatureTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectedCamera Is Nothing Then 'nothing to do now
            Return
        End If
        BuildPropertyList(True)
        'Set the filename to for instance CV-M4CL_CamwithMACaddress.rtf
        Dim filename As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\" + SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress + "_CurrentFeatureTreeInfo.rtf"
        Me.richTextBoxPrintCtrl1.SaveFile(filename, RichTextBoxStreamType.RichText)

        Dim MFC1 As SendFileTo.MAPI = New SendFileTo.MAPI()

        MFC1.AddAttachment(filename)
        MFC1.AddRecipientTo(Me.mySettings.DefaultSupportEmailAddress)

        MFC1.SendMailPopup("Feature Tree Information for '" + SelectedCamera.ModelName + "' with MAC-address '" + SelectedCamera.MACAddress + "'", _
                   "These are the current feature tree informations for the '" + SelectedCamera.ModelName + "' camera with MAC-address '" + SelectedCamera.MACAddress + "'")

    End Sub

#End Region

#Region "SendSettingScriptMenuItem Click Handler"

    ''' <summary>
    ''' Mails the camera's recorded settings script; a file is written and mailed only when the
    ''' script holds at least one command.
    ''' </summary>
    Private Sub sendSettingsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectedCamera Is Nothing Then 'nothing to do now
            Return
        End If
        Dim s As CCamera.Script = SelectedCamera.CreateSettingsScript
        If s.CommandList.Count > 0 Then
            Dim filename As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\" + SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress + "_CameraSettings.script"
            ' The script is saved to the ELVIMEX_SDK_DATA folder first, because the mail only
            ' takes the file's path.
            CCamera.Script.SaveScript(filename, s)

            Dim MFC1 As SendFileTo.MAPI = New SendFileTo.MAPI()
            MFC1.AddAttachment(filename)
            MFC1.AddRecipientTo(Me.mySettings.DefaultSupportEmailAddress)

            MFC1.SendMailPopup("Camera Settings Script for '" + SelectedCamera.ModelName + "' with MAC-address '" + SelectedCamera.MACAddress + "'", _
                       "This is the current camera settings script for the '" + SelectedCamera.ModelName + "' camera with MAC-address '" + SelectedCamera.MACAddress + "'")

        Else ' No commands has been recorded
            ' An empty script yields only this warning; no file is written.
            MessageBox.Show(Me, "No commands has been recorded in the Script!" + ControlChars.Lf + "No Script file will be sent.", "Script recording warning!")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Copies the camera's Width, Height and PixelFormat to its frame grabber, and also to the
    ''' grabber's Incoming nodes when it has them. It only runs for cameras whose vendor is exactly
    ''' "ELVIMEX" (case-sensitive) and that have sync enabled. Any node not found is skipped without
    ''' notice.
    ''' </summary>
    Public Sub SyncLocalDeviceWithCamera(ByVal cam As CCamera) Implements ILoggingForm.SyncLocalDeviceWithCamera

        Dim oldCursor As Cursor = Cursor.Current

        If cam Is Nothing Then
            Return
        End If

        ' The sync runs only when both conditions hold; otherwise the method returns without
        ' touching any node.
        If "ELVIMEX" = cam.ConfigVendorName AndAlso cam.SyncRemoteAndLocalDevices Then
            ' A camera with no parent local device gets no sync.
            Dim local As CLocalDevice = cam.m_ParentLocalDevice
            If local IsNot Nothing Then
                ' GetNode can return Nothing; every use below checks for it first.
                Dim remote_width As CNode = CNodeHandler.GetNode(cam.ItemHandle, "Width")
                Dim remote_height As CNode = CNodeHandler.GetNode(cam.ItemHandle, "Height")
                Dim remote_pixelformat As CNode = CNodeHandler.GetNode(cam.ItemHandle, "PixelFormat")

                Dim local_width As CNode = CNodeHandler.GetNode(local.ItemHandle, "Width")
                Dim local_height As CNode = CNodeHandler.GetNode(local.ItemHandle, "Height")
                Dim local_pixelformat As CNode = CNodeHandler.GetNode(local.ItemHandle, "PixelFormat")

                Dim local_incoming_width As CNode = CNodeHandler.GetNode(local.ItemHandle, "IncomingWidth")
                Dim local_incoming_height As CNode = CNodeHandler.GetNode(local.ItemHandle, "IncomingHeight")
                Dim local_incoming_pixelformat As CNode = CNodeHandler.GetNode(local.ItemHandle, "IncomingPixelFormat")
                If remote_width IsNot Nothing AndAlso local_width IsNot Nothing Then
                    ' The range is checked before the write: a value the grabber cannot take is
                    ' not written but warned about. Both the value and the limits must be boxed
                    ' Int64, or DirectCast throws.
                    If DirectCast(remote_width.Value, Int64) < DirectCast(local_width.Min, Int64) OrElse DirectCast(remote_width.Value, Int64) > DirectCast(local_width.Max, Int64) Then

                        Dim s As String = String.Format("Warning: Cannot set framegrabber width to {0}.", remote_width.Value.ToString)
                        ' A warning is logged only when the error form exists, under the name of
                        ' the cam being synced.
                        If myErrorStatusForm IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                        End If
                    Else
                        local_width.Value = remote_width.Value
                    End If
                    ' The incoming width is checked against its own limits, whether or not the
                    ' main width was written; e.g. remote 4096, local maximum 2048 and incoming
                    ' maximum 8192 gives a width warning but still writes 4096 to IncomingWidth.
                    If local_incoming_width IsNot Nothing Then
                        If DirectCast(remote_width.Value, Int64) < DirectCast(local_incoming_width.Min, Int64) OrElse DirectCast(remote_width.Value, Int64) > DirectCast(local_incoming_width.Max, Int64) Then

                            Dim s As String = String.Format("Warning: Cannot set framegrabber incoming width to {0}.", remote_width.Value.ToString)
                            If myErrorStatusForm IsNot Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                            End If
                        Else
                            local_incoming_width.Value = remote_width.Value
                        End If
                    End If
                End If
                ' Height follows the same steps as width, including its own Incoming node.
                If remote_height IsNot Nothing AndAlso local_height IsNot Nothing Then
                    If DirectCast(remote_height.Value, Int64) < DirectCast(local_height.Min, Int64) OrElse DirectCast(remote_height.Value, Int64) > DirectCast(local_height.Max, Int64) Then

                        Dim s As String = String.Format("Warning: Cannot set framegrabber height to {0}.", remote_height.Value.ToString)
                        If myErrorStatusForm IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                        End If
                    Else
                        local_height.Value = remote_height.Value
                    End If
                    If local_incoming_height IsNot Nothing Then
                        If DirectCast(remote_height.Value, Int64) < DirectCast(local_incoming_height.Min, Int64) OrElse DirectCast(remote_height.Value, Int64) > DirectCast(local_incoming_height.Max, Int64) Then

                            Dim s As String = String.Format("Warning: Cannot set framegrabber incoming height to {0}.", remote_height.Value.ToString)
                            If myErrorStatusForm IsNot Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                            End If
                        Else
                            local_incoming_height.Value = remote_height.Value
                        End If
                    End If
                End If
                If remote_pixelformat IsNot Nothing AndAlso local_pixelformat IsNot Nothing Then
                    Dim sb As StringBuilder = New StringBuilder(512)
                    ' If the camera's pixel format value is not an enum entry, the pixel format is
                    ' skipped with no warning.
                    Dim enumvalue As CNode.IEnumValue = TryCast(remote_pixelformat.Value, CNode.IEnumValue)
                    If enumvalue IsNot Nothing Then
                        Dim s As String = enumvalue.Name
                        ' The camera's format name and camera handle go to the wrapper, which
                        ' writes a compatible format name of at most 512 characters into sb; any
                        ' result other than Success skips both pixel format nodes.
                        Dim err As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.J_Image_Get_Compatible_PixelFormat(cam.CameraHandle, s, sb, 512)
                        If err = Elvimex_FactoryWrapper.EFactoryError.Success Then
                            ' The compatible name, not the camera's own name, is looked up in the
                            ' device node.
                            Dim f_enumvalue As CNode.IEnumValue = local_pixelformat.FindEnumValue(sb.ToString, True)
                            If f_enumvalue IsNot Nothing Then
                                ' The display name is tried first and the plain name second; if
                                ' both throw, the node keeps its value and no warning is logged.
                                Try
                                    local_pixelformat.Value = f_enumvalue.DisplayName
                                Catch
                                    Try
                                        local_pixelformat.Value = f_enumvalue.Name
                                    Catch
                                    End Try
                                End Try
                            End If
                            ' IncomingPixelFormat is set whenever the wrapper succeeded, even if
                            ' no match was found in the main PixelFormat node.
                            If local_incoming_pixelformat IsNot Nothing Then

                                Dim f_enumvalue2 As CNode.IEnumValue = local_incoming_pixelformat.FindEnumValue(sb.ToString, True)
                                If f_enumvalue2 IsNot Nothing Then
                                    Try
                                        local_incoming_pixelformat.Value = f_enumvalue2.DisplayName
                                    Catch
                                        Try
                                            local_incoming_pixelformat.Value = f_enumvalue2.Name
                                        Catch
                                        End Try
                                    End Try
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return
    End Sub

    ''' <summary>
    ''' Pushes the local device's Width, Height and PixelFormat to its remote camera, the reverse of
    ''' SyncLocalDeviceWithCamera, under the same vendor and sync-enabled conditions. Incoming nodes
    ''' play no part in this direction, and the camera's own Min/Max limits decide whether a value
    ''' is written or warned about.
    ''' </summary>
    Public Sub SyncCameraWithLocalDevice(ByVal local As CLocalDevice) Implements ILoggingForm.SyncCameraWithLocalDevice
        Dim oldCursor As Cursor = Cursor.Current

        If local Is Nothing Then
            Return
        End If

        ' The camera is reached through local.RemoteCamera; with none attached, nothing happens.
        Dim cam As CCamera = local.RemoteCamera
        If cam IsNot Nothing AndAlso "ELVIMEX" = cam.ConfigVendorName AndAlso cam.SyncRemoteAndLocalDevices Then
            Dim remote_width As CNode = CNodeHandler.GetNode(cam.ItemHandle, "Width")
            Dim remote_height As CNode = CNodeHandler.GetNode(cam.ItemHandle, "Height")
            Dim remote_pixelformat As CNode = CNodeHandler.GetNode(cam.ItemHandle, "PixelFormat")

            Dim local_width As CNode = CNodeHandler.GetNode(local.ItemHandle, "Width")
            Dim local_height As CNode = CNodeHandler.GetNode(local.ItemHandle, "Height")
            Dim local_pixelformat As CNode = CNodeHandler.GetNode(local.ItemHandle, "PixelFormat")

            If remote_width IsNot Nothing AndAlso local_width IsNot Nothing Then
                ' As above, the Min/Max check comes first: a value out of range is warned about
                ' and not written. The values must be boxed Int64.
                If DirectCast(local_width.Value, Int64) < DirectCast(remote_width.Min, Int64) OrElse DirectCast(local_width.Value, Int64) > DirectCast(remote_width.Max, Int64) Then

                    Dim s As String = String.Format("Warning: Cannot set camera width to {0}.", local_width.Value.ToString)
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                    End If
                Else
                    remote_width.Value = local_width.Value
                End If
            End If
            ' Height uses the same range check and warning as width.
            If remote_height IsNot Nothing AndAlso local_height IsNot Nothing Then
                If DirectCast(local_height.Value, Int64) < DirectCast(remote_height.Min, Int64) OrElse DirectCast(local_height.Value, Int64) > DirectCast(remote_height.Max, Int64) Then

                    Dim s As String = String.Format("Warning: Cannot set camera height to {0}.", local_height.Value.ToString)
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, cam.DisplayName, DateTime.UtcNow, s)
                    End If
                Else
                    remote_height.Value = local_height.Value
                End If
            End If
            If remote_pixelformat IsNot Nothing AndAlso local_pixelformat IsNot Nothing Then
                Dim sb As StringBuilder = New StringBuilder(512)
                ' The device's current format is the source here, but the compatible name is still
                ' looked up with the camera's handle and matched against the camera's node.
                Dim enumvalue As CNode.IEnumValue = TryCast(local_pixelformat.Value, CNode.IEnumValue)
                If enumvalue IsNot Nothing Then
                    Dim s As String = enumvalue.Name
                    Dim err As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.J_Image_Get_Compatible_PixelFormat(cam.CameraHandle, s, sb, 512)
                    If err = Elvimex_FactoryWrapper.EFactoryError.Success Then
                        Dim f_enumvalue As CNode.IEnumValue = remote_pixelformat.FindEnumValue(sb.ToString, True)
                        If f_enumvalue IsNot Nothing Then
                            Try
                                ' As in the other direction, the display name is tried first, then
                                ' the plain name, and a double failure is silent.
                                remote_pixelformat.Value = f_enumvalue.DisplayName
                            Catch
                                Try
                                    remote_pixelformat.Value = f_enumvalue.Name
                                Catch
                                End Try
                            End Try
                        End If
                    End If
                End If
            End If
        End If

        Return
    End Sub

End Class
End Namespace
