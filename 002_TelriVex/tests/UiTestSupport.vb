' Shared support for the tests that drive the program's forms under Xvfb.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module UiTestSupport

    ''' <summary>
    ''' Runs the action while a timer answers every message box (or other modal dialog) it opens by
    ''' clicking the button with the given text (or closing the dialog when there is none).
    ''' Returns the caption and message of each dialog answered.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, Optional answer As String = "OK") As List(Of String)
        Return AnswerDialogs(action, {answer})
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers each modal dialog it opens (dialogs open before are
    ''' left alone): prepare runs first, then the first of the answers' buttons that the dialog has
    ''' is clicked, else the dialog is closed. With answerFor, the button it names for the dialog's
    ''' caption comes first, and a dialog without any of the buttons gets its default button.
    ''' Returns the caption and message of each dialog.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, answers As String(), Optional prepare As Action(Of Form) = Nothing, Optional answerFor As Func(Of String, String) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso Not before.Contains(x)).ToList()
                    shown.Add(f.Text & ": " & DialogMessage(f))
                    If prepare IsNot Nothing Then prepare(f)
                    Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                    Dim texts = answers
                    If answerFor IsNot Nothing AndAlso answerFor(f.Text) IsNot Nothing Then texts = {answerFor(f.Text)}.Concat(answers).ToArray()
                    Dim button = texts.Select(Function(t) buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = t)).FirstOrDefault(Function(b) b IsNot Nothing)
                    If button Is Nothing AndAlso answerFor IsNot Nothing Then button = TryCast(f.AcceptButton, Button)
                    If button IsNot Nothing Then button.PerformClick() Else f.Close()
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>
    ''' Creates the main window and shows it as Program does, once its startup scan has filled the
    ''' tree. Its Shared selection and closing-down flag are cleared first, as a new program has them.
    ''' </summary>
    Public Function ShowMainWindow() As TelriVexForm
        For Each name In {"SelectedCamera", "SelectedTreeNodeObject", "ClosingDown"}
            GetType(TelriVexForm).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Next
        Dim form As New TelriVexForm()
        AnswerDialogs(Sub()
                          form.Show()
                          PumpUntil(Function() CType(Member(form, "CameraTreeView"), TreeView).Nodes.Count > 0 AndAlso CType(Member(form, "timer4"), Timer).Enabled)
                      End Sub, "Yes")
        Return form
    End Function

    ''' <summary>
    ''' Stops every camera's acquisition and closes the main window, answering No to saving. The error
    ''' window's log file is closed too, so the next window of this process can open it.
    ''' </summary>
    Public Sub CloseMainWindow(form As TelriVexForm)
        For Each c As CCamera In form.factory.CameraList
            c.StopImageAcquisition()
        Next
        If Not form.IsDisposed Then AnswerDialogs(Sub() form.Close(), "No")
        Application.DoEvents()
        ' An error window that was never shown is only disposed by Close, which leaves its log file open,
        ' and entries logged after that reopen it. Closed here, it stays closed.
        Dim logFile = CType(Member(form.myErrorStatusForm, "m_swLogFile"), StreamWriter)
        If logFile IsNot Nothing Then logFile.Close()
        form.myErrorStatusForm.Dispose()
        form.Dispose()
    End Sub

    ''' <summary>Pumps the message loop until the condition holds or the time runs out.</summary>
    Public Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>Reads a private field or property of an object by name.</summary>
    Public Function Member(target As Object, name As String) As Object
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim t = target.GetType()
        While t IsNot Nothing
            Dim f = t.GetField(name, flags)
            If f IsNot Nothing Then Return f.GetValue(target)
            Dim p = t.GetProperty(name, flags)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            t = t.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>Calls a private method of an object by name, as its control's event would.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim m = target.GetType().GetMethods(flags).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(target, args)
    End Function

    ''' <summary>Runs the action while the file dialog it opens is answered with the given file, as a user picks it.</summary>
    Public Sub WithFile(dialog As FileDialog, file As String, action As Action)
        dialog.InitialDirectory = Path.GetDirectoryName(file)
        dialog.FileName = Path.GetFileName(file)
        AnswerDialogs(action, If(TypeOf dialog Is SaveFileDialog, "Save", "Open"))
    End Sub

    ''' <summary>Selects the grid row of a feature, as a click on it does.</summary>
    Public Sub SelectRow(grid As PropertyGrid, name As String)
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim items As New List(Of GridItem)
        Dim stack As New Stack(Of GridItem)({root})
        While stack.Count > 0
            Dim g = stack.Pop()
            items.Add(g)
            For Each c As GridItem In g.GridItems
                stack.Push(c)
            Next
        End While
        grid.SelectedGridItem = items.First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = name)
    End Sub

    ''' <summary>
    ''' Runs the action while the first dialog of the given type that it shows is handed to check,
    ''' which leaves it closed; a failure in check is thrown once the action is back.
    ''' </summary>
    Public Sub WhileShown(Of T As Form)(check As Action(Of T), action As Action)
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                   timer.Stop()
                                   Try
                                       check(dialog)
                                   Catch ex As Exception
                                       failure = ex
                                   Finally
                                       If Not dialog.IsDisposed Then dialog.Close()
                                   End Try
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function

    ' The message of a dialog: the text a message box keeps; other dialogs have none.
    Private Function DialogMessage(f As Form) As String
        Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return If(message Is Nothing, "", CStr(message.GetValue(f)))
    End Function

End Module
