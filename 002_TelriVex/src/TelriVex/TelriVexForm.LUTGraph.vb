' Draws and edits the camera's lookup table (LUT) on a ZedGraph chart, and keeps a per-camera
' settings file in step with it. UpdateGraphControl is the shared renderer, and every handler that
' builds a new table calls it after swapping that table into SelectedCamera.LUT. The handlers
' follow one pattern: read the camera's PixelFormat node (Mono8 when missing), allocate a fresh
' table for that format, fill it, assign it to the camera, free the old one, redraw, then save
' myLUTSettings with a mode number. myLUTMode, myColorIndex and the per-channel control points
' decide which curve the renderer draws, and myHistogramInfo adds histogram curves on secondary Y
' axes.
Imports Elvimex_FactoryDotNET

Namespace TelriVex
Partial Public Class TelriVexForm
	Inherits System.Windows.Forms.Form
	Implements ILoggingForm

	''' <summary>
	''' Selects how UpdateGraphControl draws the LUT: 0 plots every table entry, 1 a linear range
	''' through two control points, 2 a two-segment knee, and any other value draws no LUT curve.
	''' The handlers here that rebuild the table reset it to 0.
	''' </summary>
	Private myLUTMode As Integer
	''' <summary>
	''' Channel being shown and edited: 0 red, 1 green, 2 blue. It is passed to the factory wrapper
	''' as the color index when reading or building table values, so a gamma change is built for
	''' this channel only.
	''' </summary>
	Private myColorIndex As UInteger
	Private LUTgroupBox As GroupBox
	Private zedGraphControl1 As ZedGraph.ZedGraphControl
	Private GammaNumericUpDown As NumericUpDown
	Private openLUTFileDialog As OpenFileDialog
	Private saveLUTFileDialog As SaveFileDialog
	''' <summary>
	''' Control points for the red channel. Modes 1 and 2 read indices 0 and 1, so the array must
	''' hold at least two points before those modes are drawn; the green and blue arrays below use
	''' the same layout.
	''' </summary>
	Private myLUTPointsR() As System.Drawing.Point
	Private myLUTPointsG() As System.Drawing.Point
	Private myLUTPointsB() As System.Drawing.Point
	''' <summary>
	''' Histogram overlaid on the chart. A HistEntries of zero removes the secondary axes, Colors of
	''' 1 draws one gray curve, and Colors above 1 draws red, green and blue curves.
	''' </summary>
	Private myHistogramInfo As Elvimex_FactoryWrapper.HistogramInfo

	''' <summary>
	''' Rebuilds the whole chart from lutInfo. It clears all curves, sets both axes to 0..last table
	''' index, draws the LUT curve for the current mode and channel, then overlays the histogram.
	''' When lutInfo holds no table, it forces table mode and asks the factory wrapper to allocate
	''' one for the camera's pixel format.
	''' </summary>
	Private Sub UpdateGraphControl(ByVal lutInfo As Elvimex_FactoryWrapper.LUTInfo)

		If zedGraphControl1.GraphPane.CurveList.Count > 0 Then
			zedGraphControl1.GraphPane.CurveList.Clear()
		End If

		Dim list1 As New ZedGraph.PointPairList()
		Dim list2 As New ZedGraph.PointPairList()
		Dim list3 As New ZedGraph.PointPairList()
		Dim list4 As New ZedGraph.PointPairList()
		Dim minLUTValue As UInteger = 0
		Dim maxLUTValue As UInteger = 0

		' The last index sets the axis range, so a 256-entry table gives 0..255 and a 4096-entry
		' table gives 0..4095. With no entries reported, the range falls back to 0..255.
		If lutInfo.LUTEntries > 0 Then
			maxLUTValue = lutInfo.LUTEntries - 1UI
		Else
			maxLUTValue = 255
		End If


		' Set the titles
		zedGraphControl1.GraphPane.XAxis.Title.Text = "Input"
		zedGraphControl1.GraphPane.YAxis.Title.Text = "Output"
		zedGraphControl1.GraphPane.XAxis.Scale.Min = Convert.ToDouble(minLUTValue)
		zedGraphControl1.GraphPane.XAxis.Scale.Max = Convert.ToDouble(maxLUTValue)
		zedGraphControl1.GraphPane.XAxis.Scale.MajorStep = 25
		zedGraphControl1.GraphPane.XAxis.Scale.MinorStep = 5
		' Scroll limits match the axis range in both directions, so panning stays inside the
		' 0..max square. The Y limits reuse the input range because output values share it.
		zedGraphControl1.ScrollMinX = Convert.ToDouble(minLUTValue)
		zedGraphControl1.ScrollMaxX = Convert.ToDouble(maxLUTValue)
		zedGraphControl1.ScrollMinY = Convert.ToDouble(minLUTValue)
		zedGraphControl1.ScrollMaxY = Convert.ToDouble(maxLUTValue)

		' Set the Y axis scale
		zedGraphControl1.GraphPane.YAxis.Scale.Min = Convert.ToDouble(minLUTValue)
		zedGraphControl1.GraphPane.YAxis.Scale.Max = Convert.ToDouble(maxLUTValue)
		zedGraphControl1.GraphPane.YAxis.Scale.MajorStep = 25
		zedGraphControl1.GraphPane.YAxis.Scale.MinorStep = 5

		' Is a LUT activated ?
		If (lutInfo.LutR = IntPtr.Zero) OrElse (lutInfo.LUTEntries = 0) Then
			' A table counts as inactive when its red buffer pointer is zero or it reports no
			' entries. In that case table mode is forced and a table is allocated, so there is
			' something to plot.
			myLUTMode = 0 ' Set the mode to 0 and clear any LUT

			' Do we have a ELVIMEX CCamera object ?
			Dim imgInfo As New Elvimex_FactoryWrapper.ImageInfo()
			' Mono8 is assumed when there is no open camera or the node is missing. If reading the
			' node throws, the exception is swallowed and the format keeps the structure's default
			' value.
			If (SelectedCamera IsNot Nothing) AndAlso (SelectedCamera.IsOpen) Then
				Try
					Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
					If pixelFormatNode IsNot Nothing Then
						imgInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
					Else
						imgInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.Mono8
					End If
				Catch

				End Try
			Else
				imgInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.Mono8
			End If
			Elvimex_FactoryWrapper.J_Image_MallocLUT(imgInfo, lutInfo)
			' The LUT controls' group box is enabled only when allocation produced entries. Zero
			' entries disables it and keeps the 0..255 range.
			If lutInfo.LUTEntries = 0 Then
				LUTgroupBox.Enabled = False
				maxLUTValue = 255
			Else
				LUTgroupBox.Enabled = True
				maxLUTValue = lutInfo.LUTEntries - 1UI
			End If
		End If


		' Table mode samples every index from 0 to maxLUTValue for the current channel, so a
		' 256-entry table gives 256 points. Horizontal editing is turned off so dragged points
		' cannot shift along the input axis.
		If myLUTMode = 0 Then
			zedGraphControl1.GraphPane.Title.Text = "Lookup-table values"
			For j As UInteger = 0 To maxLUTValue
				Dim r As UInteger = 0
				Elvimex_FactoryWrapper.J_Image_GetLUTValue(lutInfo, myColorIndex, j, r)
				list1.Add(Convert.ToDouble(j), Convert.ToDouble(r))
			Next
			zedGraphControl1.IsEnableHEdit = False
			Dim curve As ZedGraph.LineItem = zedGraphControl1.GraphPane.AddCurve("Shift+Left button to drag values or Alt+Left button to draw values", list1, Color.Black, ZedGraph.SymbolType.None)
			curve.Tag = "LUT"
		ElseIf myLUTMode = 1 Then
			' Linear mode draws four points. The curve is flat at point 0's output from input 0 to
			' point 0's X, ramps to point 1, then stays flat at point 1's output up to the last
			' index. With points (20,0) and (230,255) on a 256-entry table, the curve is (0,0),
			' (20,0), (230,255), (255,255).
			zedGraphControl1.GraphPane.Title.Text = "Linear LUT range values"
			' Add in the the points for the graph 
			If myColorIndex = 0 Then ' RED
				list1.Add(0, Convert.ToDouble(myLUTPointsR(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsR(0).X), Convert.ToDouble(myLUTPointsR(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsR(1).X), Convert.ToDouble(myLUTPointsR(1).Y))
				list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(myLUTPointsR(1).Y))
			ElseIf myColorIndex = 1 Then ' GREEN
				list1.Add(0, Convert.ToDouble(myLUTPointsG(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsG(0).X), Convert.ToDouble(myLUTPointsG(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsG(1).X), Convert.ToDouble(myLUTPointsG(1).Y))
				list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(myLUTPointsG(1).Y))
			ElseIf myColorIndex = 2 Then ' BLUE
				list1.Add(0, Convert.ToDouble(myLUTPointsB(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsB(0).X), Convert.ToDouble(myLUTPointsB(0).Y))
				list1.Add(Convert.ToDouble(myLUTPointsB(1).X), Convert.ToDouble(myLUTPointsB(1).Y))
				list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(myLUTPointsB(1).Y))
			End If
			' Horizontal editing is enabled so the control points can be dragged along the input
			' axis as well as vertically.
			zedGraphControl1.IsEnableHEdit = True
			Dim curve As ZedGraph.LineItem = zedGraphControl1.GraphPane.AddCurve("Shift+Left button to drag values or Alt+Left button to draw values", list1, Color.Black, ZedGraph.SymbolType.Circle)
			curve.Tag = "LUT"
		ElseIf myLUTMode = 2 Then
			' Knee mode picks the curve's end points from the order of the two control points'
			' outputs. If point 0 is higher, the line runs from (0,max) down through both points
			' to (max,0); otherwise it runs from (0,0) up to (max,max). For example, points
			' (50,200) and (200,50) with max 255 give (0,255), (50,200), (200,50), (255,0).
			zedGraphControl1.GraphPane.Title.Text = "Linear Knee LUT range values"
			' Add in the the points for the graph 
			If myColorIndex = 0 Then ' RED
				If myLUTPointsR(0).Y > myLUTPointsR(1).Y Then
					' 1:st line 
					list1.Add(0, Convert.ToDouble(maxLUTValue))
					list1.Add(Convert.ToDouble(myLUTPointsR(0).X), Convert.ToDouble(myLUTPointsR(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsR(1).X), Convert.ToDouble(myLUTPointsR(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), 0)
				Else
					' 1:st line 
					list1.Add(0, 0)
					list1.Add(Convert.ToDouble(myLUTPointsR(0).X), Convert.ToDouble(myLUTPointsR(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsR(1).X), Convert.ToDouble(myLUTPointsR(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(maxLUTValue))
				End If
			ElseIf myColorIndex = 1 Then ' GREEN
				If myLUTPointsG(0).Y > myLUTPointsG(1).Y Then
					' 1:st line 
					list1.Add(0, Convert.ToDouble(maxLUTValue))
					list1.Add(Convert.ToDouble(myLUTPointsG(0).X), Convert.ToDouble(myLUTPointsG(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsG(1).X), Convert.ToDouble(myLUTPointsG(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), 0)
				Else
					' 1:st line 
					list1.Add(0, 0)
					list1.Add(Convert.ToDouble(myLUTPointsG(0).X), Convert.ToDouble(myLUTPointsG(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsG(1).X), Convert.ToDouble(myLUTPointsG(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(maxLUTValue))
				End If
			ElseIf myColorIndex = 2 Then ' BLUE
				If myLUTPointsB(0).Y > myLUTPointsB(1).Y Then
					' 1:st line 
					list1.Add(0, Convert.ToDouble(maxLUTValue))
					list1.Add(Convert.ToDouble(myLUTPointsB(0).X), Convert.ToDouble(myLUTPointsB(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsB(1).X), Convert.ToDouble(myLUTPointsB(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), 0)
				Else
					' 1:st line 
					list1.Add(0, 0)
					list1.Add(Convert.ToDouble(myLUTPointsB(0).X), Convert.ToDouble(myLUTPointsB(0).Y))
					' 2:nd line 
					list1.Add(Convert.ToDouble(myLUTPointsB(1).X), Convert.ToDouble(myLUTPointsB(1).Y))
					list1.Add(Convert.ToDouble(maxLUTValue), Convert.ToDouble(maxLUTValue))
				End If
			End If
			zedGraphControl1.IsEnableHEdit = True
			Dim curve As ZedGraph.LineItem = zedGraphControl1.GraphPane.AddCurve("Shift+Left button to drag values or Alt+Left button to draw values", list1, Color.Black, ZedGraph.SymbolType.Diamond)
			curve.Tag = "LUT"
		End If

		' The secondary Y axes are rebuilt only when their count differs from what the histogram
		' needs: 1 for mono, 3 for color. Otherwise the existing axes are reused, and only the
		' curves, which were cleared at the top, are added again.
		If myHistogramInfo.HistEntries <> 0 Then
			Dim doRedraw As Boolean = False
			If myHistogramInfo.Colors = 1 Then
				If zedGraphControl1.GraphPane.Y2AxisList.Count <> 1 Then
					zedGraphControl1.GraphPane.Y2AxisList.Clear()
					doRedraw = True
				End If
				Dim lutValue As UInteger = 0
				' HistEntries is nonzero inside this branch, so subtracting 1 cannot wrap. Entries
				' whose lookup fails are skipped rather than plotted as zero.
				For i As UInteger = 0 To myHistogramInfo.HistEntries - 1UI
					If Elvimex_FactoryWrapper.J_Image_GetHistogramValue(myHistogramInfo, 0, i, lutValue) = Elvimex_FactoryWrapper.EFactoryError.Success Then
						list2.Add(Convert.ToDouble(i), Convert.ToDouble(lutValue))
					End If
				Next

				If doRedraw Then
					Dim YAxis2 As New ZedGraph.Y2Axis("Histogram")
					YAxis2.IsVisible = True
					zedGraphControl1.GraphPane.Y2AxisList.Add(YAxis2)

					' Make the additional Y axis tics out
					YAxis2.MajorTic.IsInside = False
					YAxis2.MinorTic.IsInside = False
					YAxis2.MajorTic.IsOpposite = False
					YAxis2.MinorTic.IsOpposite = False

					' Make the additional Y axis spines gray to show they go with the Y2 axis
					YAxis2.Scale.FontSpec.FontColor = Color.Gray
					YAxis2.Title.FontSpec.FontColor = Color.Gray

					' Align the Y2 axis labels so they are flush to the axis
					YAxis2.Scale.Align = ZedGraph.AlignP.Inside
				End If

				' IsY2Axis together with YAxisIndex 0 binds the mono histogram to the first
				' secondary axis.
				Dim histCurve As ZedGraph.LineItem = zedGraphControl1.GraphPane.AddCurve("Histogram", list2, Color.Gray, ZedGraph.SymbolType.None)
				histCurve.IsY2Axis = True
				histCurve.Tag = "MHistogram"
				histCurve.YAxisIndex = 0

			ElseIf myHistogramInfo.Colors > 1 Then
				doRedraw = False
				If zedGraphControl1.GraphPane.Y2AxisList.Count <> 3 Then
					zedGraphControl1.GraphPane.Y2AxisList.Clear()
					doRedraw = True
				End If
				Dim lutValue As UInteger = 0
				For i As UInteger = 0 To myHistogramInfo.HistEntries - 1UI
					If Elvimex_FactoryWrapper.J_Image_GetHistogramValue(myHistogramInfo, 0, i, lutValue) = Elvimex_FactoryWrapper.EFactoryError.Success Then
						list2.Add(Convert.ToDouble(i), Convert.ToDouble(lutValue))
					End If
				Next

				If doRedraw Then
					Dim YAxis2 As New ZedGraph.Y2Axis("Red Histogram")
					YAxis2.IsVisible = True
					zedGraphControl1.GraphPane.Y2AxisList.Add(YAxis2)

					' Make the additional Y axis tics out
					YAxis2.MajorTic.IsInside = False
					YAxis2.MinorTic.IsInside = False
					YAxis2.MajorTic.IsOpposite = False
					YAxis2.MinorTic.IsOpposite = False

					' Make the additional Y axis spines red to show they go with the Y2 axis
					YAxis2.Scale.FontSpec.FontColor = Color.Red
					YAxis2.Title.FontSpec.FontColor = Color.Red

					' Align the Y2 axis labels so they are flush to the axis
					YAxis2.Scale.Align = ZedGraph.AlignP.Inside
				End If

				Dim colorCurve As ZedGraph.LineItem = zedGraphControl1.GraphPane.AddCurve("Red Histogram", list2, Color.Red, ZedGraph.SymbolType.None)
				colorCurve.IsY2Axis = True
				colorCurve.Tag = "RHistogram"
				colorCurve.YAxisIndex = 0

				' Green color data
				For i As UInteger = 0 To myHistogramInfo.HistEntries - 1UI
					' lutValue is reused from the red pass, but each successful lookup overwrites
					' it before it is added.
					If Elvimex_FactoryWrapper.J_Image_GetHistogramValue(myHistogramInfo, 1, i, lutValue) = Elvimex_FactoryWrapper.EFactoryError.Success Then
						list3.Add(Convert.ToDouble(i), Convert.ToDouble(lutValue))
					End If
				Next

				If doRedraw Then
					Dim YAxis2 As New ZedGraph.Y2Axis("Green Histogram")
					YAxis2.IsVisible = True
					zedGraphControl1.GraphPane.Y2AxisList.Add(YAxis2)

					' Make the additional Y axis tics out
					YAxis2.MajorTic.IsInside = False
					YAxis2.MinorTic.IsInside = False
					YAxis2.MajorTic.IsOpposite = False
					YAxis2.MinorTic.IsOpposite = False

					' Make the additional Y axis spines green to show they go with the Y2 axis
					YAxis2.Scale.FontSpec.FontColor = Color.Green
					YAxis2.Title.FontSpec.FontColor = Color.Green

					' Align the Y2 axis labels so they are flush to the axis
					YAxis2.Scale.Align = ZedGraph.AlignP.Inside
				End If
				colorCurve = zedGraphControl1.GraphPane.AddCurve("Green Histogram", list3, Color.Green, ZedGraph.SymbolType.None)
				colorCurve.IsY2Axis = True
				colorCurve.Tag = "GHistogram"
				colorCurve.YAxisIndex = 1

				' Blue color data
				For i As UInteger = 0 To myHistogramInfo.HistEntries - 1UI
					If Elvimex_FactoryWrapper.J_Image_GetHistogramValue(myHistogramInfo, 2, i, lutValue) = Elvimex_FactoryWrapper.EFactoryError.Success Then
						list4.Add(Convert.ToDouble(i), Convert.ToDouble(lutValue))
					End If
				Next

				If doRedraw Then
					Dim YAxis2 As New ZedGraph.Y2Axis("Blue Histogram")
					YAxis2.IsVisible = True
					zedGraphControl1.GraphPane.Y2AxisList.Add(YAxis2)

					' Make the additional Y axis tics out
					YAxis2.MajorTic.IsInside = False
					YAxis2.MinorTic.IsInside = False
					YAxis2.MajorTic.IsOpposite = False
					YAxis2.MinorTic.IsOpposite = False

					' Make the additional Y axis spines blue to show they go with the Y2 axis
					YAxis2.Scale.FontSpec.FontColor = Color.Blue
					YAxis2.Title.FontSpec.FontColor = Color.Blue

					' Align the Y2 axis labels so they are flush to the axis
					YAxis2.Scale.Align = ZedGraph.AlignP.Inside
				End If
				colorCurve = zedGraphControl1.GraphPane.AddCurve("Blue Histogram", list4, Color.Blue, ZedGraph.SymbolType.None)
				colorCurve.IsY2Axis = True
				colorCurve.Tag = "BHistogram"
				colorCurve.YAxisIndex = 2
			End If
		Else
			' No Histogram data available.. Let's clear any Y2 axis
			zedGraphControl1.GraphPane.Y2AxisList.Clear()
		End If

		' AxisChange recomputes the axis layout for the new curves before Refresh repaints the
		' control.
		zedGraphControl1.AxisChange()
		zedGraphControl1.Refresh()
	End Sub

    ''' <summary>
    ''' Resets the camera's LUT to a freshly allocated table for its pixel format and sets all three
    ''' gamma values back to 1. It then redraws and persists the settings with LUTMode 1. Nothing
    ''' happens without an open camera.
    ''' </summary>
    Private Sub ClearLUTButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If (SelectedCamera IsNot Nothing) AndAlso (SelectedCamera.IsOpen) Then

            myLUTMode = 0 ' Set the mode to 0 and clear any LUT

            Dim imgInfo As New Elvimex_FactoryWrapper.ImageInfo()
            Try
                Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
                If pixelFormatNode IsNot Nothing Then
                    imgInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
                Else
                    imgInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.Mono8
                End If
            Catch
            End Try

            ' The current table is held so it can be freed after the new one is assigned.
            ' Assigning first means the camera never holds a table that has already been freed.
            Dim lutInfo As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim newLUT As New Elvimex_FactoryWrapper.LUTInfo()

            Elvimex_FactoryWrapper.J_Image_MallocLUT(imgInfo, newLUT)
            GammaNumericUpDown.Value = 1 ' Clear 
            myLUTSettings.GammaR = 1
            myLUTSettings.GammaG = 1
            myLUTSettings.GammaB = 1

            SelectedCamera.LUT = newLUT
            Elvimex_FactoryWrapper.J_Image_FreeLUT(lutInfo)

            UpdateGraphControl(newLUT)

            ' Save it
            myLUTSettings.LUTMode = 1
            ' The settings are stored once per camera, in a file named after its MAC address in
            ' the ELVIMEX_SDK_DATA folder.
            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
        End If

    End Sub

    ''' <summary>
    ''' Applies the spinner's gamma to the current channel. The existing table is converted into a
    ''' newly allocated one for the camera's pixel format, and the gamma curve is built into that
    ''' copy for myColorIndex. The gamma is stored in the matching per-channel setting and saved
    ''' with LUTMode 3.
    ''' </summary>
    Private Sub GammaNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Do we have a ELVIMEX CCamera object ?
        If (SelectedCamera IsNot Nothing) AndAlso (SelectedCamera.IsOpen) Then

            myLUTMode = 0

            Dim imgInfo As New Elvimex_FactoryWrapper.ImageInfo()
            Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
            If pixelFormatNode IsNot Nothing Then
                imgInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
            Else
                imgInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.Mono8
            End If

            Dim lutInfo As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
            Dim newLUT As New Elvimex_FactoryWrapper.LUTInfo()

            Elvimex_FactoryWrapper.J_Image_MallocLUT(imgInfo, newLUT)
            Elvimex_FactoryWrapper.J_Image_ConvertLUT(lutInfo, newLUT)

            If myColorIndex = 0 Then ' RED
                myLUTSettings.GammaR = Convert.ToDouble(GammaNumericUpDown.Value)
                Call Elvimex_FactoryWrapper.J_Image_CreateGammaLUT(newLUT, myColorIndex, myLUTSettings.GammaR)
            ElseIf myColorIndex = 1 Then ' GREEN
                myLUTSettings.GammaG = Convert.ToDouble(GammaNumericUpDown.Value)
                Call Elvimex_FactoryWrapper.J_Image_CreateGammaLUT(newLUT, myColorIndex, myLUTSettings.GammaG)
            ElseIf myColorIndex = 2 Then ' BLUE
                myLUTSettings.GammaB = Convert.ToDouble(GammaNumericUpDown.Value)
                Call Elvimex_FactoryWrapper.J_Image_CreateGammaLUT(newLUT, myColorIndex, myLUTSettings.GammaB)
            End If

            ' Same swap order as the clear handler: the camera gets the new table before the old
            ' one is freed.
            SelectedCamera.LUT = newLUT
            Elvimex_FactoryWrapper.J_Image_FreeLUT(lutInfo)

            UpdateGraphControl(newLUT)

            ' Save it
            myLUTSettings.LUTMode = 3
            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
        End If
    End Sub

    ''' <summary>
    ''' Writes the camera's current table to a chosen file, but only when the table has entries and
    ''' a red buffer. A failed save shows the wrapper's error text and leaves the settings
    ''' untouched. A successful save records the path with LUTMode 6.
    ''' </summary>
    Private Sub SaveLUTButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Do we have a ELVIMEX CCamera object ?
        If (SelectedCamera IsNot Nothing) Then

            If (SelectedCamera.LUT.LUTEntries > 0) Then
                If (SelectedCamera.LUT.LutR <> IntPtr.Zero) Then

                    If (saveLUTFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                        Dim lutInfo As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
                        Dim err As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.J_Image_SaveLUT(lutInfo, saveLUTFileDialog.FileName)
                        If err <> Elvimex_FactoryWrapper.EFactoryError.Success Then
                            MessageBox.Show(Me, Elvimex_FactoryWrapper.GetFactoryErrorString(err), "Error during save of LUT!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            ' Save it the settings
                            myLUTSettings.LUTMode = 6
                            myLUTSettings.LUTFile = saveLUTFileDialog.FileName
                            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
                        End If
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a table from a chosen file, converts it into a table allocated for the camera's
    ''' current pixel format, swaps that in, redraws, and records the file path with LUTMode 6.
    ''' </summary>
    Private Sub LoadLUTButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Do we have a ELVIMEX CCamera object ?
        If (SelectedCamera IsNot Nothing) Then

            Dim lutInfo As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT

            If (openLUTFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

                ' The file is read into a copy of the camera's table structure. On failure the
                ' error text is shown, and nothing is swapped or saved.
                Dim err As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.J_Image_LoadLUT(lutInfo, openLUTFileDialog.FileName)
                If err <> Elvimex_FactoryWrapper.EFactoryError.Success Then
                    MessageBox.Show(Me, Elvimex_FactoryWrapper.GetFactoryErrorString(err), "Error during Load of LUT!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    Dim imgInfo As New Elvimex_FactoryWrapper.ImageInfo()
                    Dim pixelFormatNode As CNode = SelectedCamera.GetNode("PixelFormat")
                    If pixelFormatNode IsNot Nothing Then
                        imgInfo.PixelFormat = CType(CType(pixelFormatNode.Value, CNode.IEnumValue).Value, Elvimex_FactoryWrapper.EPixelFormatType)
                    Else
                        imgInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.Mono8
                    End If

                    Dim newLUT As New Elvimex_FactoryWrapper.LUTInfo()
                    Elvimex_FactoryWrapper.J_Image_MallocLUT(imgInfo, newLUT)
                    Elvimex_FactoryWrapper.J_Image_ConvertLUT(lutInfo, newLUT)

                    ' The converted table replaces the camera's table before the loaded one is
                    ' freed, following the same order as the other handlers.
                    SelectedCamera.LUT = newLUT
                    Elvimex_FactoryWrapper.J_Image_FreeLUT(lutInfo)

                    UpdateGraphControl(newLUT)


                    ' Save it the new file 
                    myLUTSettings.LUTMode = 6
                    myLUTSettings.LUTFile = openLUTFileDialog.FileName
                    LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handler for ZedGraph's point-value event; it returns Nothing, so no custom text is supplied
    ''' for the hovered point.
    ''' </summary>
    Private Function zedGraphControl1_PointValueEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal pane As ZedGraph.GraphPane, ByVal curve As ZedGraph.CurveItem, ByVal iPt As Integer) As String
		Return Nothing
    End Function

End Class
End Namespace
