' Drives the lookup-table and histogram panel of the camera form. Mouse events on the graph show
' point values and, with Alt and the left button held in manual mode, redraw the table entry by
' entry, updating both the plotted curve and the selected camera's table. Each button that builds
' a table (inverted, linear or knee) allocates a new one sized for the current pixel format, swaps
' it into the camera, frees the old one, redraws the graph and saves the settings to a per-camera
' file. Linear and knee tables come from fractional points in myLUTSettings, which
' CreateLUTPointsFromRelativeLUTPoints scales to the table size and AdjustRelativeLUTPoints scales
' back. The histogram button recomputes the histogram from the last frame and records per-channel
' peak counts before redrawing.
Imports Win32Support
Imports System.Runtime.InteropServices
Imports Elvimex_FactoryDotNET
Imports System.Drawing.Imaging
Imports ZedGraph


Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements ILoggingForm

    ''' <summary>
    ''' Peak bin counts per channel from the latest histogram, set by histogramButton_Click. R is
    ''' reset on every run; G and B are reset only when the histogram has entries, and for a
    ''' single-channel image they stay 0.
    ''' </summary>
    Private myHistogramMaxValueR As Integer
    Private myHistogramMaxValueG As Integer
    Private myHistogramMaxValueB As Integer

    Private maxContrastButton As System.Windows.Forms.Button
    ''' <summary>
    ''' When checked, the histogram is built from the camera's last raw frame copy instead of its
    ''' processed frame copy.
    ''' </summary>
    Private RAWhistogramCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' One tooltip shared by both mouse handlers; its title, icon, delays and text are rewritten on
    ''' each event, so whichever handler ran last decides what it shows.
    ''' </summary>
    Private myLUTToolTip As System.Windows.Forms.ToolTip


    ''' <summary>
    ''' Works in two ways. With Alt and the left button held, it converts the cursor to graph values
    ''' and, in manual mode, writes that point into the first curve and into the camera's table.
    ''' Otherwise it looks up the nearest plotted point and shows its value, with a title chosen
    ''' from the curve's Tag.
    ''' </summary>
    Private Sub zedGraphControl1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If (Not SelectedCamera Is Nothing) Then
            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim lutMin As Integer = 0
            ' Highest valid output value, for example 4095 for a table with 4096 entries.
            Dim lutMax As Integer = CInt(lut.LUTEntries - 1)

            If (Keys.Alt = (System.Windows.Forms.Control.ModifierKeys And Keys.Alt)) AndAlso (e.Button = Windows.Forms.MouseButtons.Left) Then
                Dim xPos As Double
                Dim yPos As Double

                ' ReverseTransform maps the pixel position to values on the pane's X and Y axes,
                ' so X becomes a table input and Y an output value.
                zedGraphControl1.GraphPane.ReverseTransform(New System.Drawing.PointF(Single.Parse(e.X.ToString), Single.Parse(e.Y.ToString)), xPos, yPos)

                ' Convert.ToInt32 rounds to the nearest integer, with ties going to the even
                ' number: 12.5 becomes 12 and 13.5 becomes 14.
                Dim X As Int32 = Convert.ToInt32(xPos)
                Dim Y As Int32 = Convert.ToInt32(yPos)

                ' Only Y is clamped here. For example, -0.3 rounds to 0, and 5000 becomes 4095 on
                ' a 4096-entry table. X is checked against the curve's point count below.
                If (Y < lutMin) Then Y = lutMin
                If (Y > lutMax) Then Y = lutMax

                Dim myIndex As Int32 = X

                ' Drawing only happens in mode 0, which the manual and invert buttons set. After
                ' the linear or knee buttons set mode 1 or 2, dragging changes nothing.
                If ((Me.myLUTMode = 0)) Then
                    ' The point index is used directly as the table input, so the first curve must
                    ' hold one point per table entry in input order, starting at input 0.
                    If ((myIndex >= 0) AndAlso (myIndex < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count)) Then
                        Me.zedGraphControl1.GraphPane.CurveList(0).Points(myIndex).Y = Y
                        Me.zedGraphControl1.Refresh()

                        ' Writes into the table currently held by the camera, for the channel in
                        ' myColorIndex. The curve was already changed above, so the display and
                        ' the table are updated together.
                        Elvimex_FactoryWrapper.J_Image_SetLUTValue(lut, myColorIndex, Convert.ToUInt32(myIndex), Convert.ToUInt32(Y))

                        myLUTToolTip.ToolTipTitle = "Keep Alt+Left mouse button down to draw"
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & X.ToString() & "," & Y.ToString() & ")")
                    Else
                        myLUTToolTip.SetToolTip(zedGraphControl1, "")
                    End If
                End If
            Else
                Dim curve As ZedGraph.CurveItem
                Dim lowestIndex As Int32 = 0

                ' FindNearestPoint returns True only if a plotted point lies close to the cursor,
                ' and then fills curve and lowestIndex.
                Dim found As Boolean = Me.zedGraphControl1.GraphPane.FindNearestPoint(e.Location, curve, lowestIndex)

                If (found = True) Then
                    Dim myPointPair As ZedGraph.PointPair = curve.Points(lowestIndex)

                    ' Tags are matched by substring in this order, so a tag containing "LUT" wins
                    ' over the histogram names. A curve whose tag matches none of them leaves the
                    ' tooltip unchanged.
                    If (curve.Tag.ToString.Contains("LUT")) Then
                        myLUTToolTip.ToolTipTitle = "Use Shift+Left mouse button to drag value"
                        myLUTToolTip.ToolTipIcon = ToolTipIcon.Info
                        myLUTToolTip.AutoPopDelay = 50000
                        myLUTToolTip.InitialDelay = 1
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & Convert.ToInt32(myPointPair.X).ToString & "," & Convert.ToInt32(myPointPair.Y).ToString & ")")
                    ElseIf (curve.Tag.ToString.Contains("MHistogram")) Then
                        myLUTToolTip.ToolTipTitle = "Histogram value"
                        myLUTToolTip.ToolTipIcon = ToolTipIcon.Info
                        myLUTToolTip.AutoPopDelay = 50000
                        myLUTToolTip.InitialDelay = 1
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & Convert.ToInt32(myPointPair.X).ToString & "," & Convert.ToInt32(myPointPair.Y).ToString & ")")
                    ElseIf (curve.Tag.ToString.Contains("RHistogram")) Then
                        myLUTToolTip.ToolTipTitle = "Red Histogram value"
                        myLUTToolTip.ToolTipIcon = ToolTipIcon.Info
                        myLUTToolTip.AutoPopDelay = 50000
                        myLUTToolTip.InitialDelay = 1
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & Convert.ToInt32(myPointPair.X).ToString & "," & Convert.ToInt32(myPointPair.Y).ToString & ")")
                    ElseIf (curve.Tag.ToString.Contains("GHistogram")) Then
                        myLUTToolTip.ToolTipTitle = "Green Histogram value"
                        myLUTToolTip.ToolTipIcon = ToolTipIcon.Info
                        myLUTToolTip.AutoPopDelay = 50000
                        myLUTToolTip.InitialDelay = 1
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & Convert.ToInt32(myPointPair.X).ToString & "," & Convert.ToInt32(myPointPair.Y).ToString & ")")
                    ElseIf (curve.Tag.ToString.Contains("BHistogram")) Then
                        myLUTToolTip.ToolTipTitle = "Blue Histogram value"
                        myLUTToolTip.ToolTipIcon = ToolTipIcon.Info
                        myLUTToolTip.AutoPopDelay = 50000
                        myLUTToolTip.InitialDelay = 1
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & Convert.ToInt32(myPointPair.X).ToString & "," & Convert.ToInt32(myPointPair.Y).ToString & ")")
                    End If
                Else
                    ' With no point under the cursor but Alt held, the tooltip previews the
                    ' rounded and clamped coordinates that drawing would write. Nothing is
                    ' changed, and neither the mouse button nor the mode is checked.
                    If (Keys.Alt = (System.Windows.Forms.Control.ModifierKeys And Keys.Alt)) Then
                        Dim xPos As Double
                        Dim yPos As Double

                        zedGraphControl1.GraphPane.ReverseTransform(New System.Drawing.PointF(Single.Parse(e.X.ToString), Single.Parse(e.Y.ToString)), xPos, yPos)

                        Dim X As Int32 = Convert.ToInt32(xPos)
                        Dim Y As Int32 = Convert.ToInt32(yPos)

                        If (Y < lutMin) Then Y = lutMin
                        If (Y > lutMax) Then Y = lutMax

                        Dim myIndex As Int32 = X

                        If ((myIndex >= 0) AndAlso (myIndex < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count)) Then
                            myLUTToolTip.ToolTipTitle = "Keep Alt+Left mouse button down to draw"
                            myLUTToolTip.SetToolTip(zedGraphControl1, "(" & X.ToString() & "," & Y.ToString() & ")")
                        Else
                            myLUTToolTip.SetToolTip(zedGraphControl1, "")
                        End If
                    Else
                        myLUTToolTip.SetToolTip(zedGraphControl1, "")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-click version of the Alt-drag drawing in the MouseMove handler. It uses the same
    ''' transform, rounding, clamping, mode check and index check, so one click with Alt sets a
    ''' single entry without the mouse having to move.
    ''' </summary>
    Private Sub zedGraphControl1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If (Not SelectedCamera Is Nothing) Then
            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim lutMin As Integer = 0
            Dim lutMax As Integer = CInt(lut.LUTEntries - 1)

            If (Keys.Alt = (System.Windows.Forms.Control.ModifierKeys And Keys.Alt)) AndAlso (e.Button = Windows.Forms.MouseButtons.Left) Then
                Dim xPos As Double
                Dim yPos As Double

                zedGraphControl1.GraphPane.ReverseTransform(New System.Drawing.PointF(Single.Parse(e.X.ToString), Single.Parse(e.Y.ToString)), xPos, yPos)

                Dim X As Int32 = Convert.ToInt32(xPos)
                Dim Y As Int32 = Convert.ToInt32(yPos)

                If (Y < lutMin) Then Y = lutMin
                If (Y > lutMax) Then Y = lutMax

                Dim myIndex As Int32 = X

                If ((Me.myLUTMode = 0)) Then
                    If ((myIndex >= 0) AndAlso (myIndex < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count)) Then
                        Me.zedGraphControl1.GraphPane.CurveList(0).Points(myIndex).Y = Y
                        Me.zedGraphControl1.Refresh()

                        Elvimex_FactoryWrapper.J_Image_SetLUTValue(lut, myColorIndex, Convert.ToUInt32(myIndex), Convert.ToUInt32(Y))
                        myLUTToolTip.SetToolTip(zedGraphControl1, "(" & X.ToString() & "," & Y.ToString() & ")")
                    Else
                        myLUTToolTip.SetToolTip(zedGraphControl1, "")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs an open camera. It sets manual mode so the inverted curve can then be edited by hand,
    ''' and stores LUTMode 2 in the settings; that setting number is separate from the myLUTMode
    ''' values.
    ''' </summary>
    Private Sub InvertLUTButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If ((Not SelectedCamera Is Nothing) AndAlso SelectedCamera.IsOpen) Then
            myLUTMode = 0

            Dim imageInfo As Elvimex_FactoryWrapper.ImageInfo
            imageInfo = New Elvimex_FactoryWrapper.ImageInfo
            ' The pixel format read from the camera sizes the new table. If the camera has no
            ' PixelFormat node, Mono8 is assumed.
            Dim PixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
            If (PixelFormatNode IsNot Nothing) Then
                imageInfo.PixelFormat = CType(DirectCast(PixelFormatNode.Value, Elvimex_FactoryDotNET.CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
            Else
                imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
            End If

            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim myNewLUT As New Elvimex_FactoryWrapper.LUTInfo

            ' Allocates the table's buffers for the pixel format chosen above, which sets
            ' LUTEntries and Colors.
            Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, myNewLUT)
            For myIndex As UInt32 = 0 To myNewLUT.Colors - 1
                ' The arguments are (table, channel, x1, x2, y1, y2), so input 0 maps to the top
                ' value and the top input maps to 0. With 4096 entries, 0 maps to 4095 and 4095
                ' maps to 0. Every channel gets the same curve.
                ' The new table gives the size: it follows the current pixel format, which may
                ' differ from the one the camera's table was made for.
                Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(myNewLUT, myIndex, 0, (myNewLUT.LUTEntries - 1), (myNewLUT.LUTEntries - 1), 0)
            Next
            ' The camera is switched to the new table before the old one is freed, so it is not
            ' left holding freed buffers between the two calls.
            SelectedCamera.LUT = myNewLUT
            Elvimex_FactoryWrapper.J_Image_FreeLUT(lut)

            Me.UpdateGraphControl(myNewLUT)

            myLUTSettings.LUTMode = 2
            ' Settings are stored per camera, keyed by MAC address, under the folder named in
            ' ELVIMEX_SDK_DATA.
            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
        End If

    End Sub

    ''' <summary>
    ''' Builds a straight line per channel through two points taken from the saved fractional
    ''' settings. It sets myLUTMode 1, stores LUTMode 4 and saves the settings.
    ''' </summary>
    Private Sub LinearLUTButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If ((Not SelectedCamera Is Nothing) AndAlso SelectedCamera.IsOpen) Then
            myLUTMode = 1

            Dim imageInfo As Elvimex_FactoryWrapper.ImageInfo
            imageInfo = New Elvimex_FactoryWrapper.ImageInfo
            Dim PixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
            If (PixelFormatNode IsNot Nothing) Then
                imageInfo.PixelFormat = CType(DirectCast(PixelFormatNode.Value, Elvimex_FactoryDotNET.CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
            Else
                imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
            End If

            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim myNewLUT As New Elvimex_FactoryWrapper.LUTInfo

            Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, myNewLUT)

            ' If the key state has bit &H80 set, Shift is taken as held during the click. The
            ' settings are then reset before being scaled, so Shift-click rebuilds the table from
            ' defaults.
            Dim myState As Int16 = Win32Support.GetKeyState(Win32Support.VirtualKey.VK_SHIFT)
            If ((myState And &H80) = &H80) Then
                myLUTSettings.Reset()
            End If

            ' Must run after J_Image_MallocLUT, because the fractions are scaled by the new
            ' table's LUTEntries. For example, X1R = 0.25 on a 4096-entry table gives 0.25 × 4095
            ' = 1023.75, which rounds to 1024.
            Me.CreateLUTPointsFromRelativeLUTPoints(myNewLUT)

            Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(myNewLUT, 0, myLUTPointsR(0).X, myLUTPointsR(1).X, myLUTPointsR(0).Y, myLUTPointsR(1).Y)
            ' Channels 1 and 2 are written only when the table has more than one colour. A
            ' single-channel table gets only the red points.
            If (myNewLUT.Colors > 1) Then
                Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(myNewLUT, 1, myLUTPointsG(0).X, myLUTPointsG(1).X, myLUTPointsG(0).Y, myLUTPointsG(1).Y)
                Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(myNewLUT, 2, myLUTPointsB(0).X, myLUTPointsB(1).X, myLUTPointsB(0).Y, myLUTPointsB(1).Y)
            End If

            SelectedCamera.LUT = myNewLUT
            Elvimex_FactoryWrapper.J_Image_FreeLUT(lut)

            Me.UpdateGraphControl(myNewLUT)

            myLUTSettings.LUTMode = 4

            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the linear button, but each channel's two points go to J_Image_CreateKneeLUT as
    ''' POINT structures. It sets myLUTMode 2, stores LUTMode 5 and saves the settings.
    ''' </summary>
    Private Sub KneeLUTButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If ((Not SelectedCamera Is Nothing) AndAlso SelectedCamera.IsOpen) Then
            myLUTMode = 2

            Dim imageInfo As Elvimex_FactoryWrapper.ImageInfo
            imageInfo = New Elvimex_FactoryWrapper.ImageInfo
            Dim PixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
            If (PixelFormatNode IsNot Nothing) Then
                imageInfo.PixelFormat = CType(DirectCast(PixelFormatNode.Value, Elvimex_FactoryDotNET.CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
            Else
                imageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.GVSP_PIX_MONO8
            End If

            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim myNewLUT As New Elvimex_FactoryWrapper.LUTInfo

            Elvimex_FactoryWrapper.J_Image_MallocLUT(imageInfo, myNewLUT)

            Dim myState As Int16 = Win32Support.GetKeyState(Win32Support.VirtualKey.VK_SHIFT)
            If ((myState And &H80) = &H80) Then
                myLUTSettings.Reset()
            End If

            Me.CreateLUTPointsFromRelativeLUTPoints(myNewLUT)

            ' Both structures are reused for every channel, refilled field by field from that
            ' channel's point array before each call.
            Dim myPoint1 As Elvimex_FactoryWrapper.POINT
            Dim myPoint2 As Elvimex_FactoryWrapper.POINT

            myPoint1.X = myLUTPointsR(0).X
            myPoint1.Y = myLUTPointsR(0).Y
            myPoint2.X = myLUTPointsR(1).X
            myPoint2.Y = myLUTPointsR(1).Y

            Elvimex_FactoryWrapper.J_Image_CreateKneeLUT(myNewLUT, 0, myPoint1, myPoint2)
            If (myNewLUT.Colors > 1) Then

                myPoint1.X = myLUTPointsG(0).X
                myPoint1.Y = myLUTPointsG(0).Y
                myPoint2.X = myLUTPointsG(1).X
                myPoint2.Y = myLUTPointsG(1).Y

                Elvimex_FactoryWrapper.J_Image_CreateKneeLUT(myNewLUT, 1, myPoint1, myPoint2)

                myPoint1.X = myLUTPointsB(0).X
                myPoint1.Y = myLUTPointsB(0).Y
                myPoint2.X = myLUTPointsB(1).X
                myPoint2.Y = myLUTPointsB(1).Y

                Elvimex_FactoryWrapper.J_Image_CreateKneeLUT(myNewLUT, 2, myPoint1, myPoint2)
            End If

            SelectedCamera.LUT = myNewLUT
            Elvimex_FactoryWrapper.J_Image_FreeLUT(lut)

            Me.UpdateGraphControl(myNewLUT)

            myLUTSettings.LUTMode = 5
            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
        End If

    End Sub

    ''' <summary>
    ''' Reverse of CreateLUTPointsFromRelativeLUTPoints: it divides each absolute point by the
    ''' highest index to store fractions, then saves at once. This lets the points follow a change
    ''' of table size. For example, 1024 / 4095 ≈ 0.25, which scales back to 0.25 × 255 ≈ 63.8,
    ''' rounded to 64, on a 256-entry table.
    ''' </summary>
    Private Sub AdjustRelativeLUTPoints(ByVal lutInfo As Elvimex_FactoryWrapper.LUTInfo)

        ' An empty table has no highest index to divide by, so the settings are left as they are
        ' and nothing is saved.
        If (lutInfo.LUTEntries = 0) Then
            Exit Sub
        End If

        ' Despite the name, this is the highest index (LUTEntries - 1), so a fraction of 1.0 maps
        ' exactly to the last entry.
        Dim entries As Single = CSng(lutInfo.LUTEntries - 1UI)

        myLUTSettings.X1R = CSng(myLUTPointsR(0).X) / entries
        myLUTSettings.Y1R = CSng(myLUTPointsR(0).Y) / entries
        myLUTSettings.X2R = CSng(myLUTPointsR(1).X) / entries
        myLUTSettings.Y2R = CSng(myLUTPointsR(1).Y) / entries

        myLUTSettings.X1G = CSng(myLUTPointsG(0).X) / entries
        myLUTSettings.Y1G = CSng(myLUTPointsG(0).Y) / entries
        myLUTSettings.X2G = CSng(myLUTPointsG(1).X) / entries
        myLUTSettings.Y2G = CSng(myLUTPointsG(1).Y) / entries

        myLUTSettings.X1B = CSng(myLUTPointsB(0).X) / entries
        myLUTSettings.Y1B = CSng(myLUTPointsB(0).Y) / entries
        myLUTSettings.X2B = CSng(myLUTPointsB(1).X) / entries
        myLUTSettings.Y2B = CSng(myLUTPointsB(1).Y) / entries

        LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")

    End Sub

    ''' <summary>
    ''' Turns the fractional settings into absolute table coordinates for lutInfo's size, rounding
    ''' to the nearest integer with ties to even. The results go into the shared point arrays that
    ''' the linear and knee buttons read next.
    ''' </summary>
    Private Sub CreateLUTPointsFromRelativeLUTPoints(ByVal lutInfo As Elvimex_FactoryWrapper.LUTInfo)

        Dim entries As Single = CSng(lutInfo.LUTEntries - 1UI)

        myLUTPointsR(0).X = Convert.ToInt32(myLUTSettings.X1R * entries)
        myLUTPointsR(0).Y = Convert.ToInt32(myLUTSettings.Y1R * entries)
        myLUTPointsR(1).X = Convert.ToInt32(myLUTSettings.X2R * entries)
        myLUTPointsR(1).Y = Convert.ToInt32(myLUTSettings.Y2R * entries)

        myLUTPointsG(0).X = Convert.ToInt32(myLUTSettings.X1G * entries)
        myLUTPointsG(0).Y = Convert.ToInt32(myLUTSettings.Y1G * entries)
        myLUTPointsG(1).X = Convert.ToInt32(myLUTSettings.X2G * entries)
        myLUTPointsG(1).Y = Convert.ToInt32(myLUTSettings.Y2G * entries)

        myLUTPointsB(0).X = Convert.ToInt32(myLUTSettings.X1B * entries)
        myLUTPointsB(0).Y = Convert.ToInt32(myLUTSettings.Y1B * entries)
        myLUTPointsB(1).X = Convert.ToInt32(myLUTSettings.X2B * entries)
        myLUTPointsB(1).Y = Convert.ToInt32(myLUTSettings.Y2B * entries)

    End Sub

    ''' <summary>
    ''' Only switches to manual mode and redraws the camera's existing table. No new table is built,
    ''' nothing is saved, and the camera does not need to be open.
    ''' </summary>
    Private Sub ManualLUTButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If (Not SelectedCamera Is Nothing) Then
            Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT

            myLUTMode = 0
            Me.UpdateGraphControl(lut)
        End If

    End Sub

    ''' <summary>
    ''' Needs a last frame. It rebuilds the histogram over the full image, enables the contrast
    ''' button only when there are bins, finds each channel's peak count and then redraws the graph.
    ''' </summary>
    Private Sub histogramButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If (Not SelectedCamera Is Nothing) AndAlso (SelectedCamera.IsLastFrameAvailable) Then
            Dim imageInfo As Elvimex_FactoryWrapper.ImageInfo
            imageInfo = New Elvimex_FactoryWrapper.ImageInfo

            If (RAWhistogramCheckBox.Checked) Then
                imageInfo = SelectedCamera.LastRawFrameCopy
            Else
                imageInfo = SelectedCamera.LastFrameCopy
            End If

            Dim rect As Elvimex_FactoryWrapper.RECT
            ' myHistogramInfo is kept between clicks, so the previous histogram's buffers are
            ' released before new ones are allocated for this frame's format.
            Elvimex_FactoryWrapper.J_Image_FreeHistogram(myHistogramInfo)
            Elvimex_FactoryWrapper.J_Image_MallocHistogram(imageInfo, myHistogramInfo)
            ' The rectangle covers the whole frame, from (0,0) to SizeX by SizeY, so every pixel
            ' is counted.
            rect = New Elvimex_FactoryWrapper.RECT(0, 0, CInt(imageInfo.SizeX), CInt(imageInfo.SizeY))
            Elvimex_FactoryWrapper.J_Image_CreateHistogram(imageInfo, rect, myHistogramInfo)

            Me.maxContrastButton.Enabled = (myHistogramInfo.HistEntries <> 0)

            myHistogramMaxValueR = 0

            If (myHistogramInfo.HistEntries <> 0) Then
                myHistogramMaxValueR = 0
                myHistogramMaxValueG = 0
                myHistogramMaxValueB = 0
                Dim histR As IntPtr = myHistogramInfo.HistR
                Dim histG As IntPtr
                Dim histB As IntPtr

                For i As Integer = 0 To myHistogramInfo.HistEntries - 1
                    ' Each bin is a 4-byte count at offset i × 4. Masking with &HFFFFFFFF treats
                    ' it as unsigned, so a raw value of -1 is read as 4294967295 rather than as a
                    ' negative count.
                    Dim histValue As Long = CLng(Marshal.ReadInt32(histR, i * 4)) And &HFFFFFFFFL
                    If (histValue > myHistogramMaxValueR) Then
                        myHistogramMaxValueR = CInt(histValue)
                    End If
                Next

                ' Green and blue bins exist only for colour images; for a single channel, only the
                ' red peak is computed.
                If (myHistogramInfo.Colors > 1) Then
                    histG = myHistogramInfo.HistG
                    For i As Integer = 0 To myHistogramInfo.HistEntries - 1
                        Dim histValue As Long = CLng(Marshal.ReadInt32(histG, i * 4)) And &HFFFFFFFFL
                        If (histValue > myHistogramMaxValueG) Then
                            myHistogramMaxValueG = CInt(histValue)
                        End If
                    Next

                    histB = myHistogramInfo.HistB
                    For i As Integer = 0 To myHistogramInfo.HistEntries - 1
                        Dim histValue As Long = CLng(Marshal.ReadInt32(histB, i * 4)) And &HFFFFFFFFL
                        If (histValue > myHistogramMaxValueB) Then
                            myHistogramMaxValueB = CInt(histValue)
                        End If
                    Next
                End If
            End If

            ' Redraws with the camera's current table once the histogram buffers and peak values
            ' have been refreshed.
            Me.UpdateGraphControl(SelectedCamera.LUT)
        End If

    End Sub


End Class
End Namespace
