Namespace TelriVex
Partial Public Class TelriVexForm

    ''' <summary>
    ''' A point of the LUT curve dragged with Shift+Left button, told when the drag ends. On the
    ''' table curve (mode 0) the entry under the point takes its new value. On the linear and knee
    ''' curves the two inner points are the curve's points: they are kept as fractions of the top
    ''' index and the selected colour's table is made again from them. Other points go back.
    ''' </summary>
    Private Function zedGraphControl1_PointEditEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal pane As ZedGraph.GraphPane, ByVal curve As ZedGraph.CurveItem, ByVal iPt As Integer) As String
        If SelectedCamera Is Nothing OrElse Not "LUT".Equals(curve.Tag) Then
            Return Nothing
        End If
        Dim lut As Elvimex_FactoryWrapper.LUTInfo = SelectedCamera.LUT
        Dim top As Double = CDbl(lut.LUTEntries) - 1
        Dim point As ZedGraph.PointPair = curve.Points(iPt)
        point.Y = Math.Min(Math.Max(Math.Round(point.Y), 0), top)
        If myLUTMode = 0 Then
            Elvimex_FactoryWrapper.J_Image_SetLUTValue(lut, myColorIndex, CUInt(iPt), CUInt(point.Y))
        ElseIf iPt = 1 OrElse iPt = 2 Then
            point.X = Math.Min(Math.Max(Math.Round(point.X), 0), top)
            Dim points() As System.Drawing.Point = {myLUTPointsR, myLUTPointsG, myLUTPointsB}(CInt(myColorIndex))
            points(iPt - 1) = New System.Drawing.Point(CInt(point.X), CInt(point.Y))
            AdjustRelativeLUTPoints(lut)
            If myLUTMode = 1 Then
                Elvimex_FactoryWrapper.J_Image_CreateLinearLUT(lut, myColorIndex, CUInt(points(0).X), CUInt(points(1).X), CUInt(points(0).Y), CUInt(points(1).Y))
            Else
                Elvimex_FactoryWrapper.J_Image_CreateKneeLUT(lut, myColorIndex, New Elvimex_FactoryWrapper.POINT(points(0).X, points(0).Y), New Elvimex_FactoryWrapper.POINT(points(1).X, points(1).Y))
            End If
        End If
        ' The event comes when the drag ends: the curve is drawn again from the table and points.
        UpdateGraphControl(lut)
        Return Nothing
    End Function

End Class
End Namespace
