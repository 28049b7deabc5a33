Imports ZedGraph
Imports Elvimex_FactoryDotNET

Namespace TelriVex
Partial Public Class LUTEditorForm
  Inherits Form
  ' Working ToolTip as messages to an operator
  Private myToolTip As New ToolTip()

  ' Constructor
  Public Sub New(ByVal camera As CCamera)
    ' Set access my camera
    myCamera = camera

    ' Manually invoked
    InitializeComponent()

    ' Set or open a graph panel with (X1, Y1, X2, Y2)
    ' (0, 0) is the top left corner, increasing to the right and bottom
    Me.zedGraphControl1.GraphPane = New GraphPane(New RectangleF(0.0F, 0.0F, 10.0F, 10.0F), "Lookup table values", "LUT Index", "LUT Value")

    AddHandler Me.zedGraphControl1.PointEditEvent, New ZedGraph.ZedGraphControl.PointEditHandler(AddressOf Me.zedGraphControl1_PointEditEvent)
  End Sub

  ' Initial fill
  Private Sub LUTEditorForm_Load(ByVal sender As Object, ByVal e As EventArgs)
    ' Assign LUT nodes
    myLutIndexNode = myCamera.GetNode("LUTIndex")
    myIndexMin = Convert.ToInt32(myLutIndexNode.Min)
    myIndexMax = Convert.ToInt32(myLutIndexNode.Max)
    myLutValueNode = myCamera.GetNode("LUTValue")
    myValueMin = Convert.ToInt32(myLutValueNode.Min)
    myValueMax = Convert.ToInt32(myLutValueNode.Max)

    ' Create and fill original values then duplicate into new values
    myOldValues = New Integer(myIndexMax - myIndexMin) {}
    For index As Integer = myIndexMin To myIndexMax
      ' Read original LUT value
      myLutIndexNode.Value = index
      ' LUTIndex picks the entry that LUTValue reads, so the index must be set before the value is
      ' read on each pass.
      myOldValues(index - myIndexMin) = Convert.ToInt32(myLutValueNode.Value)
    Next index

    ' This is a separate copy, so edits never touch the snapshot that Reset copies back.
    myNewValues = New Integer(myOldValues.Length - 1) {}
    Array.Copy(myOldValues, myNewValues, myOldValues.Length)

    ' Update our graph
    UpdateGraphControl()
    ' Set default sorting
    Me.listView1.Columns(0).DisplayIndex = 1
    ' The index column is shown first, but the value stays in column 0 as the item text, so label
    ' editing changes the value.
    Me.listView1.Columns(1).DisplayIndex = 0
    ' Update our listview with the values
    UpdateListview()

    ' Repaint the graph page
    tabPage1.Invalidate()
  End Sub

  ' Initialize the graph control
  Private Sub UpdateGraphControl()
    Dim graphPane As GraphPane = Me.zedGraphControl1.GraphPane

    ' Clear the old points first
    If graphPane.CurveList.Count > 0 Then
      ' Only one curve may exist, because the rest of the form always uses CurveList(0).
      graphPane.CurveList.Clear()
    End If

    ' Create our points
    Dim pointPairList As New PointPairList()

    For index As Integer = myIndexMin To myIndexMax
      ' The array offset is index - myIndexMin, while the plotted X is the real LUT index.
      pointPairList.Add(Convert.ToDouble(index), Convert.ToDouble(myNewValues(index - myIndexMin)))
    Next index

    ' Add them to the graph
    graphPane.AddCurve("Shift+Left button to drag values or Alt+Left button to draw values", pointPairList, _
    Color.Black, SymbolType.Circle)

    graphPane.XAxis.Scale.Min = Convert.ToDouble(myIndexMin)
    graphPane.XAxis.Scale.Max = Convert.ToDouble(myIndexMax)
    graphPane.XAxis.Scale.MajorStep = 20
    graphPane.XAxis.Scale.MinorStep = 10
    Me.zedGraphControl1.ScrollMinX = Convert.ToDouble(myIndexMin)
    Me.zedGraphControl1.ScrollMaxX = Convert.ToDouble(myIndexMax)
    Me.zedGraphControl1.ScrollMinY = Convert.ToDouble(myValueMin)
    Me.zedGraphControl1.ScrollMaxY = Convert.ToDouble(myValueMax)
    graphPane.YAxis.Scale.Min = Convert.ToDouble(myValueMin)
    graphPane.YAxis.Scale.Max = Convert.ToDouble(myValueMax)
    ' This uses integer division; for example, values 0..4095 give a major step of 409 and a minor
    ' step of 204.
    graphPane.YAxis.Scale.MajorStep = Convert.ToDouble((myValueMax - myValueMin) \ 10)
    graphPane.YAxis.Scale.MinorStep = Convert.ToDouble((myValueMax - myValueMin) \ 20)

    ' Setting the default control size to the tabpage's size
    Me.zedGraphControl1.Size = tabPage1.Size
    ' Render the control
    Me.zedGraphControl1.Refresh()
  End Sub

  ' Initialize the listview
  Private Sub UpdateListview()
    ' Clear the list
    Me.listView1.Items.Clear()

    For index As Integer = 0 To myNewValues.Length - 1
      ' The item text is the value, since LabelEdit only edits the first column.
      Dim listItem As New ListViewItem(myNewValues(index).ToString())
      listItem.SubItems.Add((index + myIndexMin).ToString())

      ' Add item
      Me.listView1.Items.Add(listItem)
    Next index
  End Sub

  ' No custom point value text
  Private Function zedGraphControl1_PointValueEvent(ByVal sender As ZedGraphControl, ByVal pane As GraphPane, ByVal curve As CurveItem, ByVal iPt As Integer) As String
    Return Nothing
  End Function

  ' A point dragged with Shift+Left button: clamp it and keep the list and the array in step,
  ' as drawing does
  Private Function zedGraphControl1_PointEditEvent(ByVal sender As ZedGraphControl, ByVal pane As GraphPane, ByVal curve As CurveItem, ByVal iPt As Integer) As String
    Dim newY As Integer = Math.Min(Math.Max(Convert.ToInt32(curve.Points(iPt).Y), myValueMin), myValueMax)
    curve.Points(iPt).Y = newY
    Me.listView1.Items(iPt).Text = newY.ToString()
    myNewValues(iPt) = newY
    Return Nothing
  End Function

  ' Update values according to the change in the listview
  Private Sub listView1_AfterLabelEdit(ByVal sender As Object, ByVal e As LabelEditEventArgs)
    ' Edit was cancelled
    If e.Label Is Nothing Then
      Return
    End If

    ' Text that is no number is refused; a number outside the node's range is clamped to it and
    ' the row shows the clamped value, as drawing does.
    Dim newY As Integer
    If Not Int32.TryParse(e.Label, newY) Then
      e.CancelEdit = True
      Return
    End If
    newY = Math.Min(Math.Max(newY, myValueMin), myValueMax)
    e.CancelEdit = True
    Me.listView1.Items(e.Item).Text = newY.ToString()

    ' The row position matches the curve point and the array offset, because the list, the curve
    ' and myNewValues are all built in the same order.
    Me.zedGraphControl1.GraphPane.CurveList(0).Points(e.Item).Y = newY
    myNewValues(e.Item) = newY
  End Sub


  ' Duplicate draw behavior especial mouse move event with left mouse button and Alt key
  Private Sub zedGraphControl1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    ' FindNearestPoint fills objPt and index by reference.
    Dim objPt As CurveItem = Nothing
    ' Set default 0
    Dim index As Integer = 0
    Dim x As Double
    Dim y As Double
    Dim xInt As Integer
    Dim yInt As Integer
    Dim newIndex As Integer
    Dim nearestPoint As PointPair
    Dim hoverX As Double
    Dim hoverY As Double
    Dim hoverXInt As Integer
    Dim hoverYInt As Integer
    Dim hoverIndex As Integer

    ' Check if the Alt key is down
    If (ModifierKeys And Keys.Alt) = Keys.Alt AndAlso e.Button = MouseButtons.Left Then

      ' Reverse transform the mouse point to get our Y value
      Me.zedGraphControl1.GraphPane.ReverseTransform(New PointF(e.X, e.Y), x, y)
      ' Convert.ToInt32 rounds to the nearest whole number, so the cursor snaps to the closest
      ' index and value.
      xInt = Convert.ToInt32(x)
      yInt = Convert.ToInt32(y)

      ' Clamp to allowed values
      If yInt < myValueMin Then
        ' Y is clamped to the node's range, but X is not, so an out-of-range index is skipped
        ' below instead.
        yInt = myValueMin
      End If

      If yInt > myValueMax Then
        yInt = myValueMax
      End If

      ' Calculate the index in the control array
      newIndex = xInt - myIndexMin

      ' Make sure it's in range
      If newIndex >= 0 AndAlso newIndex < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count Then

        ' If so, update its Y value
        Me.zedGraphControl1.GraphPane.CurveList(0).Points(newIndex).Y = yInt
        ' Force a redraw
        Me.zedGraphControl1.Refresh()

        ' Update the listview
        Me.listView1.Items(newIndex).Text = yInt.ToString()
        ' The array must stay in step with the graph point and the list text, because saving and
        ' the script read only myNewValues.
        myNewValues(newIndex) = yInt

        myToolTip.ToolTipTitle = "Keep Alt+Left mouse button down to draw"
        myToolTip.SetToolTip(Me.zedGraphControl1, "(" & xInt.ToString() & "," & yInt.ToString() & ")")
        ' Returning here keeps the nearest-point tooltip below from replacing the draw tooltip.
        Return

      End If

      ' Remove tooltip
      myToolTip.SetToolTip(Me.zedGraphControl1, "")
      Return

    End If

    ' Invoke curve item finder
    If Me.zedGraphControl1.GraphPane.FindNearestPoint(e.Location, objPt, index) Then

      ' Make a local instance of the PointPair which is near the cursor
      nearestPoint = objPt.Points(index)

      ' Convert X and Y to show on Popup window
      Me.myToolTip.ToolTipTitle = "Use Shift+Left mouse button to drag value"
      myToolTip.ToolTipIcon = ToolTipIcon.Info
      ' The tooltip stays up for 50 seconds and appears after 1 millisecond, so it follows the
      ' cursor.
      myToolTip.AutoPopDelay = 50000
      myToolTip.InitialDelay = 1
      myToolTip.SetToolTip(Me.zedGraphControl1, "(" & Convert.ToInt32(nearestPoint.X).ToString() & "," & Convert.ToInt32(nearestPoint.Y).ToString() & ")")
      Return
    End If

    ' Show the position to draw at while only the Alt key is down
    If (ModifierKeys And Keys.Alt) = Keys.Alt Then

      ' Reverse transform the mouse point to get our Y value
      Me.zedGraphControl1.GraphPane.ReverseTransform(New PointF(e.X, e.Y), hoverX, hoverY)
      hoverXInt = Convert.ToInt32(hoverX)
      hoverYInt = Convert.ToInt32(hoverY)

      ' Clamp to allowed values
      If hoverYInt < myValueMin Then
        hoverYInt = myValueMin
      End If

      If hoverYInt > myValueMax Then
        hoverYInt = myValueMax
      End If

      ' Calculate the index in the control array
      hoverIndex = hoverXInt - myIndexMin

      ' Make sure it's in range
      If hoverIndex >= 0 AndAlso hoverIndex < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count Then
        myToolTip.ToolTipTitle = "Keep Alt+Left mouse button down to draw"
        myToolTip.SetToolTip(Me.zedGraphControl1, "(" & hoverXInt.ToString() & "," & hoverYInt.ToString() & ")")
        Return
      End If

      ' Remove tooltip
      myToolTip.SetToolTip(Me.zedGraphControl1, "")
      Return
    End If

    ' Remove tooltip
    myToolTip.SetToolTip(Me.zedGraphControl1, "")
  End Sub

  Private Sub saveScriptButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    Dim script As New CCamera.Script()

    For index As Integer = myIndexMin To myIndexMax
      ' Each index command comes before its value command, so replaying the script in order
      ' selects an entry before writing it.
      Dim command As CCamera.Command = New CCamera.Command("LUTIndex", index)
      script.CommandList.Add(command)

      command = New CCamera.Command("LUTValue", Me.myNewValues(index - myIndexMin).ToString())
      script.CommandList.Add(command)
    Next index

    If Me.scriptSaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
      ' The script is built before the dialog opens, but nothing is saved if the operator cancels.
      CCamera.Script.SaveScript(Me.scriptSaveFileDialog.FileName, script)
    End If
  End Sub

  ''' <summary>
  ''' The button's DialogResult is OK, so the form closes once this handler has written every entry.
  ''' </summary>
  Private Sub saveAndCloseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    For index As Integer = myIndexMin To myIndexMax
      ' Update LUT nodes
      myLutIndexNode.Value = index.ToString()
      ' The index must be written before the value, because LUTValue writes to whichever entry
      ' LUTIndex currently selects.
      myLutValueNode.Value = myNewValues(index - myIndexMin)
    Next index
  End Sub

  Private Sub resetButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    ' Both arrays have the same length, so the copy restores every entry in place.
    Array.Copy(myOldValues, myNewValues, myOldValues.Length)

    ' Update our graph
    UpdateGraphControl()
    ' Update our listview with the values
    UpdateListview()
  End Sub

  Private Sub linearButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    For index As Integer = 0 To myNewValues.Length - 1
      ' Multiplying before dividing keeps precision; for example, with 256 entries over 0..4095,
      ' entry 1 becomes 4095 * 1 \ 255 = 16.
      myNewValues(index) = myValueMin + (myValueMax - myValueMin) * index \ (myNewValues.Length - 1)
    Next index

    ' Update our graph
    UpdateGraphControl()
    ' Update our listview with the values
    UpdateListview()
  End Sub

  ' Adding on MouseClick with Alt modifier key and left mouse button
  Private Sub zedGraphControl1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    ' Check if the Alt key is down
    If ((ModifierKeys And Keys.Alt) = Keys.Alt) AndAlso e.Button = MouseButtons.Left Then
      Dim xValue As Double
      Dim yValue As Double

      ' Reverse transform the mouse point to get our Y value
      Me.zedGraphControl1.GraphPane.ReverseTransform(New PointF(e.X, e.Y), xValue, yValue)
      Dim x As Integer = Convert.ToInt32(xValue)
      Dim newY As Integer = Convert.ToInt32(yValue)

      ' Clamp to allowed values
      If newY < myValueMin Then
        newY = myValueMin
      End If

      If newY > myValueMax Then
        newY = myValueMax
      End If

      ' Calculate the index in the control array
      Dim index As Integer = x - myIndexMin

      ' Make sure it's in range
      If index >= 0 AndAlso index < Me.zedGraphControl1.GraphPane.CurveList(0).Points.Count Then
        ' If so, update its Y value
        Me.zedGraphControl1.GraphPane.CurveList(0).Points(index).Y = newY

        ' Force a redraw
        Me.zedGraphControl1.Refresh()

        ' Update the listview
        Me.listView1.Items(index).Text = newY.ToString()
        ' Like drawing, this keeps the array, the graph point and the list row in step.
        myNewValues(index) = newY

        myToolTip.SetToolTip(Me.zedGraphControl1, "(" & x.ToString() & "," & newY.ToString() & ")")
        Return
      End If

      ' Remove tooltip
      myToolTip.SetToolTip(Me.zedGraphControl1, "")
    End If
  End Sub

  ' Field declarations
  Private myCamera As CCamera
  Private myLutIndexNode As CNode
  Private myLutValueNode As CNode
  Private myIndexMin As Integer
  Private myIndexMax As Integer
  Private myValueMin As Integer
  Private myValueMax As Integer
  ''' <summary>
  ''' This is the camera snapshot taken on load and restored by Reset.
  ''' </summary>
  Private myOldValues As Integer()
  ''' <summary>
  ''' This is the working copy that is edited, saved to the camera and written to scripts, with
  ''' offset index - myIndexMin.
  ''' </summary>
  Private myNewValues As Integer()

End Class
End Namespace
