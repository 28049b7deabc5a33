' Stretches the contrast of one colour channel and produces a printable report of the camera's
' feature tree. For contrast, histogram counts are read through unmanaged pointers to find the
' occupied intensity range. That range is then written as a linear ramp into a new lookup table,
' which is copied from the camera's current one, handed to the camera, and saved to a per-camera
' settings file. A timer and check box drive periodic histogram refresh, and a combo box picks the
' channel. For the report, BuildSettingsList clears the rich text box and walks the features
' recursively from "Root", stepping selectors through their values and restoring them. The print
' and preview handlers rebuild that report and apply the page settings kept by page setup.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports ZedGraph

Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits Form
    Implements ILoggingForm

    ''' <summary>
    ''' updateHistogramCheckBox switches periodic histogram refresh on and off through
    ''' histogramTimer, and colorIndexComboBox picks the channel that maxContrastButton_Click
    ''' stretches.
    ''' </summary>
    Private updateHistogramCheckBox As System.Windows.Forms.CheckBox
    Private histogramTimer As System.Windows.Forms.Timer
    Private colorIndexComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Holds the settings report that BuildSettingsList writes; every print and preview handler
    ''' below rebuilds it before printing.
    ''' </summary>
    Private richTextBoxPrintCtrl1 As RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Private printDocument1 As System.Drawing.Printing.PrintDocument
    Private printDialog1 As System.Windows.Forms.PrintDialog
    Private pageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Private printPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' Time the report was last built; BuildSettingsList sets it on each call, before the optional
    ''' header that prints it.
    ''' </summary>
    Private m_CreationDateTime As DateTime
    ' Starts as default page settings: print and preview assign it to their document before any page setup.
    Private StoredPageSettings As New PageSettings()

    ''' <summary>
    ''' Maps the chosen channel's occupied intensity range onto the full output range of a new
    ''' lookup table. The three branches differ only in histogram pointer, point pair and table
    ''' channel.
    ''' </summary>
    Private Sub maxContrastButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A bin counts as occupied above 1% of the channel's peak count, by integer division: a
        ' peak of 5000 gives 50, and a peak under 100 gives 0, so any non-empty bin counts.
        Dim MaxOccurence_R As Int32 = myHistogramMaxValueR \ 100
        Dim MaxOccurence_G As Int32 = myHistogramMaxValueG \ 100
        Dim MaxOccurence_B As Int32 = myHistogramMaxValueB \ 100

        ' Index 0 doesn't need Colors > 1, so a mono histogram goes through this branch, while
        ' green and blue need a colour histogram. Nothing happens when the chosen channel's
        ' histogram pointer is zero.
        If myColorIndex = 0 AndAlso myHistogramInfo.HistR <> IntPtr.Zero Then

            ' Defaults span the whole histogram, so if no bin exceeds the threshold, the ramp
            ' covers the full range.
            Dim FirstPoint As Int32 = 0
            Dim LastPoint As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1

            Dim pHistogram As IntPtr = myHistogramInfo.HistR
            For i As Int32 = 0 To CType(myHistogramInfo.HistEntries, Int32) - 1
                ' Each bin is a 32-bit count at byte offset i*4, and masking with the Long
                ' &HFFFFFFFF makes it unsigned so counts above Int32.MaxValue aren't compared as
                ' negative. Example: with 256 bins and threshold 50, if bins 0 to 19 are at or
                ' under 50 and bin 20 holds 80, FirstPoint is 20.
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_R Then
                    FirstPoint = i
                    Exit For
                End If
            Next

            ' Scans down from the top but stops at FirstPoint, so LastPoint can't fall below it.
            ' In the example, if bin 230 is the highest above 50, LastPoint is 230.
            For i As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1 To FirstPoint Step -1
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_R Then
                    LastPoint = i
                    Exit For
                End If
            Next

            ' A single occupied bin would give a zero-width ramp, so the range falls back to the
            ' full histogram.
            If FirstPoint = LastPoint Then
                FirstPoint = 0
                LastPoint = CType(myHistogramInfo.HistEntries, Int32) - 1
            End If


            ' The histogram scan runs even without an open camera; only the table update below
            ' needs one.
            If SelectedCamera IsNot Nothing AndAlso SelectedCamera.IsOpen Then
                myLUTMode = 1

                Dim imageInfo As New ImageInfo

                ' The new table is sized from the camera's pixel format, and an 8-bit mono format
                ' is assumed when there is no PixelFormat node.
                Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
                If pixelFormatNode IsNot Nothing Then
                    imageInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
                Else
                    imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
                End If

                ' Order matters: allocate the new table, copy the current one into it, change it,
                ' give it to the camera, and free the old table only after that.
                Dim oldLUTInfo As LUTInfo = SelectedCamera.LUT
                Dim LUTInfo As New LUTInfo
                Dim ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, LUTInfo)
                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_ConvertLUT(oldLUTInfo, LUTInfo)

                ' Input FirstPoint maps to output 0 and input LastPoint to the top table entry.
                ' With 256 entries and the range 20 to 230, 20 maps to 0 and 230 to 255, and these
                ' points feed J_Image_CreateLinearLUT below.
                myLUTPointsR(0).X = FirstPoint
                myLUTPointsR(1).X = LastPoint
                myLUTPointsR(0).Y = 0
                myLUTPointsR(1).Y = CType(LUTInfo.LUTEntries - 1, Int32)

                ' Called after the absolute points are set and before the channel is written, with
                ' the newly allocated table.
                AdjustRelativeLUTPoints(LUTInfo)

                ' Channel 0 matches colour index 0. Only this channel is written, and the other
                ' channels keep the curves of the old table copied above.
                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(LUTInfo, 0, CType(myLUTPointsR(0).X, UInt32), CType(myLUTPointsR(1).X, UInt32), CType(myLUTPointsR(0).Y, UInt32), CType(myLUTPointsR(1).Y, UInt32))

                SelectedCamera.LUT = LUTInfo

                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_FreeLUT(oldLUTInfo)
                UpdateGraphControl(LUTInfo)

                ' The settings mode is changed before saving, so the file written below records
                ' it.
                myLUTSettings.LUTMode = 4

                ' One settings file per camera, named after its MAC address under the ELVIMEX_SDK_DATA
                ' folder. Another camera with the same MAC would share the file.
                LUTSettings.SaveSettings(myLUTSettings, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\LUT_" + SelectedCamera.MACAddress + ".lutSettings")
            End If
        ElseIf myColorIndex = 1 AndAlso myHistogramInfo.Colors > 1 AndAlso myHistogramInfo.HistG <> IntPtr.Zero Then
            ' Same steps as the red branch, on HistG, the green point pair and table channel 1.
            Dim FirstPoint As Int32 = 0
            Dim LastPoint As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1

            Dim pHistogram As IntPtr = myHistogramInfo.HistG
            For i As Int32 = 0 To CType(myHistogramInfo.HistEntries, Int32) - 1
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_G Then
                    FirstPoint = i
                    Exit For
                End If
            Next

            For i As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1 To FirstPoint Step -1
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_G Then
                    LastPoint = i
                    Exit For
                End If
            Next

            If FirstPoint = LastPoint Then
                FirstPoint = 0
                LastPoint = CType(myHistogramInfo.HistEntries, Int32) - 1
            End If

            If SelectedCamera IsNot Nothing AndAlso SelectedCamera.IsOpen Then
                myLUTMode = 1

                Dim imageInfo As New ImageInfo

                Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
                If pixelFormatNode IsNot Nothing Then
                    imageInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
                Else
                    imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
                End If

                Dim oldLUTInfo As LUTInfo = SelectedCamera.LUT
                Dim LUTInfo As New LUTInfo
                Dim ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, LUTInfo)
                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_ConvertLUT(oldLUTInfo, LUTInfo)

                myLUTPointsG(0).X = FirstPoint
                myLUTPointsG(1).X = LastPoint
                myLUTPointsG(0).Y = 0
                myLUTPointsG(1).Y = CType(LUTInfo.LUTEntries - 1, Int32)

                ' relatives points
                AdjustRelativeLUTPoints(LUTInfo)

                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(LUTInfo, 1, CType(myLUTPointsG(0).X, UInt32), CType(myLUTPointsG(1).X, UInt32), CType(myLUTPointsG(0).Y, UInt32), CType(myLUTPointsG(1).Y, UInt32))

                SelectedCamera.LUT = LUTInfo

                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_FreeLUT(oldLUTInfo)
                UpdateGraphControl(LUTInfo)

                myLUTSettings.LUTMode = 4

                LUTSettings.SaveSettings(myLUTSettings, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\LUT_" + SelectedCamera.MACAddress + ".lutSettings")
            End If
       
        ElseIf myColorIndex = 2 AndAlso myHistogramInfo.Colors > 1 AndAlso myHistogramInfo.HistB <> IntPtr.Zero Then
            ' Same steps again, on HistB, the blue point pair and table channel 2.
            Dim FirstPoint As Int32 = 0
            Dim LastPoint As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1

            Dim pHistogram As IntPtr = myHistogramInfo.HistB
            For i As Int32 = 0 To CType(myHistogramInfo.HistEntries, Int32) - 1
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_B Then
                    FirstPoint = i
                    Exit For
                End If
            Next

            For i As Int32 = CType(myHistogramInfo.HistEntries, Int32) - 1 To FirstPoint Step -1
                If (Marshal.ReadInt32(pHistogram, i * 4) And &HFFFFFFFFL) > MaxOccurence_B Then
                    LastPoint = i
                    Exit For
                End If
            Next

            If FirstPoint = LastPoint Then
                FirstPoint = 0
                LastPoint = CType(myHistogramInfo.HistEntries, Int32) - 1
            End If

            If SelectedCamera IsNot Nothing AndAlso SelectedCamera.IsOpen Then
                myLUTMode = 1

                Dim imageInfo As New ImageInfo

                Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
                If pixelFormatNode IsNot Nothing Then
                    imageInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
                Else
                    imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
                End If

                Dim oldLUTInfo As LUTInfo = SelectedCamera.LUT
                Dim LUTInfo As New LUTInfo
                Dim ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, LUTInfo)
                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_ConvertLUT(oldLUTInfo, LUTInfo)

                myLUTPointsB(0).X = FirstPoint
                myLUTPointsB(1).X = LastPoint
                myLUTPointsB(0).Y = 0
                myLUTPointsB(1).Y = CType(LUTInfo.LUTEntries - 1, Int32)

                ' relatives points
                AdjustRelativeLUTPoints(LUTInfo)

                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(LUTInfo, 2, CType(myLUTPointsB(0).X, UInt32), CType(myLUTPointsB(1).X, UInt32), CType(myLUTPointsB(0).Y, UInt32), CType(myLUTPointsB(1).Y, UInt32))

                SelectedCamera.LUT = LUTInfo

                ELVIMEXErr = Elvimex_FactoryWrapper.J_Image_FreeLUT(oldLUTInfo)
                UpdateGraphControl(LUTInfo)

                myLUTSettings.LUTMode = 4

                LUTSettings.SaveSettings(myLUTSettings, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\LUT_" + SelectedCamera.MACAddress + ".lutSettings")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the histogram on each tick by running the histogram button handler, then unchecks
    ''' the box when there is nothing to show. Unchecking stops the timer through
    ''' updateHistogramCheckBox_CheckedChanged.
    ''' </summary>
    Private Sub histogramTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        histogramButton_Click(Nothing, Nothing)

        ' AndAlso binds tighter than OrElse, so this reads: no histogram entries, or no camera, or
        ' a camera that isn't open.
        If myHistogramInfo.HistEntries = 0 OrElse SelectedCamera Is Nothing OrElse SelectedCamera IsNot Nothing AndAlso SelectedCamera.IsOpen = False Then
            updateHistogramCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the timer in step with the box. On uncheck, the histogram data is replaced by an empty
    ''' HistogramInfo and the graph is redrawn from the camera's current table.
    ''' </summary>
    Private Sub updateHistogramCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        histogramTimer.Enabled = updateHistogramCheckBox.Checked
        If updateHistogramCheckBox.Checked = False Then
            myHistogramInfo = New HistogramInfo
            If SelectedCamera IsNot Nothing Then
                UpdateGraphControl(SelectedCamera.LUT)
            End If
        End If
    End Sub

    Private Sub colorIndexComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The index picks the branch in maxContrastButton_Click: 0 for HistR, 1 for HistG, 2 for
        ' HistB.
        myColorIndex = CType(Me.colorIndexComboBox.SelectedIndex, UInt32)
        UpdateProcessing()
    End Sub

    Private Sub RedGainNumericUpDown_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub GreenGainNumericUpDown_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub BlueGainNumericUpDown_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub GammaNumericUpDown_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Asks only while the cancel flag is still clear, so once cancellation has been requested,
    ''' further clicks do nothing. No is the default button.
    ''' </summary>
    Private Sub saveProgressToolStripProgressBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not m_CancelAVIFileCreation AndAlso MessageBox.Show(Me, "Do you want to stop the AVI-file creation?", "AVI-file creation", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            m_CancelAVIFileCreation = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the report from scratch on each call, showing a wait cursor meanwhile. The header
    ''' is added only when bIncludeHeader is True, which the print handlers here don't ask for.
    ''' </summary>
    Public Sub BuildSettingsList(ByVal bIncludeHeader As Boolean)
        Dim previousCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        m_CreationDateTime = DateTime.Now

        richTextBoxPrintCtrl1.Clear()

        If bIncludeHeader Then
            ' The title is the model name, plus " - " and the user name when one is set; it stays
            ' empty with no camera.
            Dim cameraName As String = ""
            If SelectedCamera IsNot Nothing Then
                cameraName = SelectedCamera.ModelName
                If Not SelectedCamera.UserName.Equals("") Then
                    cameraName += " - " + SelectedCamera.UserName
                End If
            End If

            richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)
            richTextBoxPrintCtrl1.SelectedText = "Properties for " & cameraName & vbCrLf

            richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)
            richTextBoxPrintCtrl1.SelectedText = vbCrLf
            richTextBoxPrintCtrl1.SelectedText = "Date created: " & m_CreationDateTime.ToString() & vbCrLf
            richTextBoxPrintCtrl1.SelectedText = vbCrLf
        End If

        ' One tab stop at 360 pixels forms the value column; every line below puts a tab between
        ' name and value, so the values line up.
        Dim tabs As Integer() = New Integer(0) {}
        tabs(0) = 360
        richTextBoxPrintCtrl1.SelectionTabs = tabs

        ' The walk starts from the "Root" category with level 0, which AddNodeListToSettingsList
        ' raises to 1 for the top entries.
        Dim rootNodeList As List(Of CNode) = SelectedCamera.GetSubFeatures("Root")
        Dim level As Integer = 0
        AddNodeListToSettingsList(rootNodeList, level, "")

        Cursor.Current = previousCursor
    End Sub


    ''' <summary>
    ''' Appends one line per visible feature and recurses into categories and selector-controlled
    ''' features. level is ByRef, and each call adds one on entry and removes it on exit, so it is
    ''' back to the caller's value after each recursion. SelectorValueString is the chain of
    ''' selector values, such as "[1][0]", appended to every name printed under a selector.
    ''' </summary>
    Private Sub AddNodeListToSettingsList(ByVal rootNodeList As List(Of CNode), ByRef level As Integer, ByVal SelectorValueString As String)
        Dim outputString As String = ""
        Dim displayNotationFormat As String = "F5"
        level += 1
        For Each node As CNode In rootNodeList
            ' Features selected by another node in the same list are skipped here; they are
            ' printed once per selector value when that selector is expanded through
            ' SelectedNodes.
            If SelectingNodeInList(node, rootNodeList) Then
                Continue For
            End If
            ' Features above the visibility level in mySettings are left out, together with
            ' everything under them.
            If node.Visibility > mySettings.Visibility Then
                Continue For
            End If

            ' A category prints as a bold heading, indented two spaces per level above 1, with "+"
            ' when nested; at level 3 that is four spaces, then "+" and the name. A blank line
            ' follows its contents.
            If node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.ICategory Then
                Dim tmpRootNodeList As List(Of CNode) = SelectedCamera.GetSubFeatures(node.Name)
                richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)

                outputString = ""
                Dim i As Integer
                For i = 0 To level - 2
                    outputString += "  "
                Next i
                If level > 1 Then
                    outputString += "+"
                End If
                outputString += node.DisplayName & vbCrLf

                richTextBoxPrintCtrl1.SelectedText = outputString

                AddNodeListToSettingsList(tmpRootNodeList, level, "")
                richTextBoxPrintCtrl1.SelectedText = vbCrLf
            ElseIf node.IsSelector Then
                ' Selectors are stepped through their values so each dependent feature is reported
                ' per value. The value held before is saved here and written back at the end, so
                ' the camera is left as it was.
                Dim prevValue As Object = node.Value
                Dim selectorIndexString As String = ""
                If Not SelectorValueString.Equals("") Then
                    selectorIndexString = SelectorValueString
                End If

                Select Case node.NodeType
                    Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IInteger
                        ' Only a bounded integer range is enumerated. If Min or Max sits at the
                        ' Int64 limit, dependents are printed once, for the current value.
                        ' Example: Min 0, Max 2 and Inc 1 give passes suffixed "[0]", "[1]" and
                        ' "[2]".
                        If Not Convert.ToInt64(node.Max) = Int64.MaxValue AndAlso Not Convert.ToInt64(node.Min) = Int64.MinValue Then
                            Dim i As Long
                            For i = Convert.ToInt64(node.Min) To Convert.ToInt64(node.Max) Step Convert.ToInt64(node.Inc)
                                Try
                                    ' The first value the camera refuses ends the enumeration.
                                    node.Value = i
                                Catch
                                    Exit For
                                End Try
                                ' Only the outermost selector prints its own line; nested integer
                                ' selectors show their value only inside the bracket suffix.
                                If Not SelectorValueString.Contains("[") Then
                                    Dim leftAdjust As Integer
                                    richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)
                                    outputString = " "
                                    For leftAdjust = 0 To level - 2
                                        outputString += "  "
                                    Next leftAdjust
                                    outputString += "+ " + node.DisplayName + selectorIndexString + vbTab + i.ToString() + vbCrLf
                                    richTextBoxPrintCtrl1.SelectedText = outputString
                                End If

                                AddNodeListToSettingsList(node.SelectedNodes, level, selectorIndexString + "[" + i.ToString() + "]")
                            Next
                        Else
                            AddNodeListToSettingsList(node.SelectedNodes, level, selectorIndexString + "[" + node.Value.ToString() + "]")
                        End If
                    Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IEnumeration
                        Dim enumValue As CNode.IEnumValue
                        ' Only available entries are visited. An entry the camera refuses is
                        ' skipped and the rest are still tried, unlike the integer case, which
                        ' stops.
                        For Each enumValue In node.EnumValues
                            If enumValue.IsAvailable Then
                                Try
                                    node.Value = enumValue.Name
                                Catch
                                    Continue For
                                End Try

                                Dim leftAdjust As Integer
                                richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)
                                outputString = " "
                                For leftAdjust = 0 To level - 2
                                    outputString += "  "
                                Next leftAdjust
                                outputString += "+ " + node.DisplayName + selectorIndexString + vbTab + enumValue.DisplayName + vbCrLf
                                richTextBoxPrintCtrl1.SelectedText = outputString

                                AddNodeListToSettingsList(node.SelectedNodes, level, selectorIndexString + "[" + enumValue.DisplayName + "]")
                            End If
                        Next
                    Case Else
                        ' Only integer and enumeration selectors are expected here; any other type
                        ' has its value restored with no dependents printed.
                        Debug.Assert(False)
                End Select
                ' Restoring the saved value also undoes the last value set by the loops above.
                node.Value = prevValue
            ElseIf node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IInteger OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IIntReg OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IEnumeration OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IBoolean OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IStringReg OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IIntSwissKnife Then
                ' Integer-like, enumeration, boolean and string features print as "- Name" with
                ' the value after the tab, indented three spaces per level above 1. Unreadable
                ' ones get an empty value column.
                If node.IsReadable Then
                    Dim i As Integer

                    richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)

                    outputString = " "
                    For i = 0 To level - 2
                        outputString += "   "
                    Next i

                    ' These features hold IPv4 addresses and are printed in address form rather
                    ' than as raw numbers.
                    If node.Name.Equals("GevCurrentIPAddress") OrElse _
                        node.Name.Equals("GevCurrentSubnetMask") OrElse _
                        node.Name.Equals("GevCurrentDefaultGateway") OrElse _
                        node.Name.Equals("GevMCDA") OrElse _
                        node.Name.Equals("GevSCDA") OrElse _
                        node.Name.Equals("GevPersistentIPAddress") OrElse _
                        node.Name.Equals("GevPersistentSubnetMask") OrElse _
                        node.Name.Equals("GevPersistentDefaultGateway") OrElse _
                        node.Name.Equals("GevPrimaryApplicationIPAddress") OrElse _
                        node.Name.Equals("GevInterfaceDefaultIPAddress") OrElse _
                        node.Name.Equals("GevInterfaceDefaultSubnetMask") OrElse _
                        node.Name.Equals("GevInterfaceDefaultGateway") OrElse _
                        node.Name.Equals("GevInterfaceGateway") OrElse _
                        node.Name.Equals("GevInterfaceSubnetIPAddress") OrElse _
                        node.Name.Equals("GevInterfaceSubnetMask") OrElse _
                        node.Name.Equals("GevDeviceIPAddress") OrElse _
                        node.Name.Equals("GevDeviceSubnetMask") OrElse _
                        node.Name.Equals("MulticastIPAddress") OrElse _
                        node.Name.Equals("GevDeviceGateway") Then

                        ' The value's text goes through IPAddress.Parse and back to text, giving
                        ' the form IPAddress.ToString produces.
                        Dim ipAdressString As String = System.Net.IPAddress.Parse(node.Value.ToString()).ToString()

                        outputString += "- " + node.DisplayName + SelectorValueString + vbTab + ipAdressString + vbCrLf
                    ElseIf node.Name.Equals("GevMACAddress") OrElse _
                            node.Name.Equals("GevInterfaceMACAddress") OrElse _
                            node.Name.Equals("GevDeviceMACAddress") Then
                        Dim MacLongValue As Int64 = Convert.ToInt64(node.Value)
                        ' The low 48 bits are cut into six bytes from bit 40 down, each as two hex
                        ' digits: &H001122334455 prints as 00-11-22-33-44-55.
                        Dim macAddress As String = (((MacLongValue >> 40) And 255).ToString("X2") & "-" + ((MacLongValue >> 32) And 255).ToString("X2") & "-" + ((MacLongValue >> 24) And 255).ToString("X2") & "-" + ((MacLongValue >> 16) And 255).ToString("X2") & "-" + ((MacLongValue >> 8) And 255).ToString("X2") & "-" + (MacLongValue And 255).ToString("X2"))

                        outputString += "- " + node.DisplayName + SelectorValueString + vbTab + macAddress + vbCrLf
                    ElseIf node.Name.Equals("GevMACAddressHigh") Then
                        Dim MacLongValue As Int64 = Convert.ToInt64(node.Value)
                        ' The high part keeps only its low 16 bits as two bytes, so &H0A0B gives
                        ' 0A-0B. The Low part below gives the remaining four bytes.
                        Dim macAddress As String = ((MacLongValue >> 8) And 255).ToString("X2") & "-" & (MacLongValue And 255).ToString("X2")

                        outputString += "- " + node.DisplayName + SelectorValueString + vbTab + macAddress + vbCrLf
                    ElseIf node.Name.Equals("GevMACAddressLow") Then
                        Dim MacLongValue As Int64 = Convert.ToInt64(node.Value)
                        Dim macAddress As String = (((MacLongValue >> 24) And 255).ToString("X2") & "-" + ((MacLongValue >> 16) And 255).ToString("X2") & "-" + ((MacLongValue >> 8) And 255).ToString("X2") & "-" + (MacLongValue And 255).ToString("X2"))

                        outputString += "- " + node.DisplayName + SelectorValueString + vbTab + macAddress + vbCrLf
                    Else
                        ' Every other feature, enumerations included, prints its value's own
                        ' ToString text.
                        outputString += "- " + node.DisplayName + SelectorValueString & vbTab & node.Value.ToString() & vbCrLf
                    End If

                    richTextBoxPrintCtrl1.SelectedText = outputString
                Else
                    Dim i As Integer

                    richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)

                    outputString = " "
                    For i = 0 To level - 2
                        outputString += "   "
                    Next i

                    outputString += "- " + node.DisplayName + SelectorValueString + vbTab + vbCrLf
                    richTextBoxPrintCtrl1.SelectedText = outputString
                End If
            ElseIf node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IFloat OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.IFloatReg OrElse node.NodeType = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfNodeType.ISwissKnife Then

                ' Float features with library-defined notation and zero precision take both from
                ' mySettings. These are set on the node itself, not only used for this line.
                If node.DisplayNotation = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDisplayNotation.ELVIMEXGenICamDefined AndAlso node.DisplayPrecision = 0 Then
                    node.DisplayNotation = mySettings.DisplayNotation
                    node.DisplayPrecision = mySettings.DisplayPrecision
                End If
                ' The format is "G" by default, "F" for fixed and "E" for scientific, with the
                ' precision appended when above 0. Fixed with precision 3 gives "F3", so 12.34567
                ' prints as 12.346.
                displayNotationFormat = "G"
                If node.DisplayNotation = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDisplayNotation.Fixed Then
                    displayNotationFormat = "F"
                ElseIf node.DisplayNotation = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDisplayNotation.Scientific Then
                    displayNotationFormat = "E"
                End If

                If node.DisplayPrecision > 0 Then
                    displayNotationFormat += node.DisplayPrecision.ToString()
                End If

                If node.IsReadable Then
                    Dim i As Integer
                    richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)

                    outputString = " "
                    For i = 0 To level - 2
                        outputString += "   "
                    Next i
                    outputString += "- " + node.DisplayName + SelectorValueString & vbTab & Convert.ToDouble(node.Value).ToString(displayNotationFormat) & vbCrLf
                    richTextBoxPrintCtrl1.SelectedText = outputString
                Else
                    Dim i As Integer

                    richTextBoxPrintCtrl1.SelectionFont = New Font("Microsoft Sans Serif", 8)

                    outputString = " "
                    For i = 0 To level - 2
                        outputString += "   "
                    Next i

                    outputString += "- " + node.DisplayName + SelectorValueString + vbTab + vbCrLf
                    richTextBoxPrintCtrl1.SelectedText = outputString
                End If
            End If
        Next node
        ' Undoes the increment at entry, so the caller's level is unchanged.
        level -= 1
    End Sub  'AddNodeListToSettingsList

    ''' <summary>
    ''' Returns True when any name in n.SelectingNodeNames matches the Name of another node in
    ''' rootNodeList; a node with n's own name is never compared. An empty list or no selecting
    ''' names gives False.
    ''' </summary>
    Private Function SelectingNodeInList(ByVal n As CNode, ByVal rootNodeList As List(Of CNode)) As Boolean
        Dim NodeIsSelector As Boolean = False
        For Each lookingNode As CNode In rootNodeList
            'If n selects the node from the list then don't add
            If Not n.Name.Equals(lookingNode.Name) Then
                For Each displayname As String In n.SelectingNodeNames
                    If displayname.Equals(lookingNode.Name) Then
                        NodeIsSelector = True
                        Exit For
                    End If
                Next
            End If

            If NodeIsSelector Then
                Exit For
            End If
        Next
        Return NodeIsSelector
    End Function

    Private Sub printToolStripSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds the report without a header so the printout shows current values, applies the
    ''' stored page settings, and prints only if the dialog returns OK.
    ''' </summary>
    Private Sub toolStripMenuItemPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BuildSettingsList(False)
        printDocument1.DefaultPageSettings = StoredPageSettings

        printDialog1.Document = printDocument1
        If printDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Same rebuild for preview. The window opens with a 600x350 client area and can't be shrunk
    ''' below 400x300.
    ''' </summary>
    Private Sub toolStripMenuItemPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BuildSettingsList(False)
        printDocument1.DefaultPageSettings = StoredPageSettings

        printPreviewDialog1.ClientSize = New System.Drawing.Size(600, 350)
        printPreviewDialog1.MinimumSize = New System.Drawing.Size(400, 300)
        printPreviewDialog1.Document = printDocument1
        printPreviewDialog1.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' A null stored value is replaced by default settings, the dialog always gets new default
    ''' printer settings, and its network button is hidden. Only OK stores the edited settings and
    ''' applies them to printDocument1.
    ''' </summary>
    Private Sub toolStripMenuItemPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If StoredPageSettings Is Nothing Then
            pageSetupDialog1.PageSettings = New PageSettings()
        Else
            pageSetupDialog1.PageSettings = StoredPageSettings
        End If

        pageSetupDialog1.PrinterSettings = New PrinterSettings()
        pageSetupDialog1.ShowNetwork = False
        Dim result As System.Windows.Forms.DialogResult = pageSetupDialog1.ShowDialog(Me)
        If result = System.Windows.Forms.DialogResult.OK Then
            StoredPageSettings = pageSetupDialog1.PageSettings
            printDocument1.DefaultPageSettings = StoredPageSettings
        End If
    End Sub

    ''' <summary>
    ''' The split button's main part works like the Print menu item, except that the dialog is shown
    ''' without an owner window.
    ''' </summary>
    Private Sub printToolStripSplitButton_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BuildSettingsList(False)

        printDocument1.DefaultPageSettings = StoredPageSettings

        If printDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            printDocument1.Print()
        End If
    End Sub
End Class 'TelriVexForm
End Namespace
