''' <summary>
''' Runs the program's forms for the tests: one UI thread with a message loop, a fresh copy of
''' the run folder as the current directory, and answers to the message boxes and dialogs the
''' program opens, given in the order they come.
''' </summary>
Public Module UI
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly seen As New HashSet(Of Form)
    Private ReadOnly closedDialogs As New List(Of Form)
    Private uiThread As Threading.Thread
    Private marshal As Control
    Private timer As Timer

    ''' <summary>Runs body on the UI thread and rethrows what it throws.</summary>
    Public Sub Run(ByVal body As Action)
        If uiThread Is Nothing Then Start()
        Dim err As Exception = Nothing
        Dim done As IAsyncResult = marshal.BeginInvoke(New MethodInvoker(Sub()
                                                                            Try
                                                                                body()
                                                                            Catch ex As Exception
                                                                                err = ex
                                                                            End Try
                                                                        End Sub))
        If Not done.AsyncWaitHandle.WaitOne(120000) Then Throw New TimeoutException(String.Join(vbLf, Messages))
        If Not err Is Nothing Then Throw New Exception(String.Join(vbLf, Messages) & vbLf & err.ToString, err)
    End Sub

    ''' <summary>A fresh run folder as the current directory, and the main window loaded in it.</summary>
    Public Function NewMain() As frmMain
        Dim dir As String = Path.Combine(Path.GetTempPath(), "smeta-" & Guid.NewGuid().ToString("N"))
        Dim src As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Directory.CreateDirectory(dir)
        For Each f As String In Directory.GetFiles(src, "*.x").Concat(Directory.GetFiles(src, "*.sql"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        For Each sub1 As String In {"Est", "Xml"}
            Directory.CreateDirectory(Path.Combine(dir, sub1))
            For Each f As String In Directory.GetFiles(Path.Combine(src, sub1))
                File.Copy(f, Path.Combine(dir, sub1, Path.GetFileName(f)))
            Next
        Next
        Environment.CurrentDirectory = dir
        For Each f As Form In Application.OpenForms.Cast(Of Form).Concat(closedDialogs).ToList()
            If Not f Is marshal Then f.Dispose()
        Next
        closedDialogs.Clear()
        modPublicVar.frmBB = Nothing
        modPublicVar.frmBBF = Nothing
        Messages.Clear()
        answers.Clear()
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    ''' <summary>The next modal window is handed to answer, which closes it.</summary>
    Public Sub Answer(ByVal answer As Action(Of Form))
        answers.Enqueue(answer)
    End Sub

    ''' <summary>The next message box is answered with result.</summary>
    Public Sub Answer(ByVal result As DialogResult)
        answers.Enqueue(Sub(f) f.DialogResult = result)
    End Sub

    ''' <summary>Presses a toolbar button as a click does.</summary>
    Public Sub Press(ByVal bar As ToolBar, ByVal button As ToolBarButton)
        Dim m As Reflection.MethodInfo = GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        m.Invoke(bar, New Object() {New ToolBarButtonClickEventArgs(button)})
    End Sub

    ''' <summary>A mouse click on a toolbar button through the toolbar's window procedure, where
    ''' Mono's toolbar also takes the focus and so validates the control that had it.</summary>
    Public Sub Click(ByVal bar As ToolBar, ByVal button As ToolBarButton)
        Application.DoEvents()
        Dim r As Drawing.Rectangle = button.Rectangle
        Dim at As Integer = (r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2)
        Send(bar, &H201, 1, at)
        Send(bar, &H202, 0, at)
    End Sub

    ''' <summary>Calls a form's own event handler by name.</summary>
    Public Sub Handle(ByVal target As Object, ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        Dim m As Reflection.MethodInfo = target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        m.Invoke(target, New Object() {target, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>A mouse click in the middle of a grid's cell.</summary>
    Public Sub Click(ByVal grid As DataGrid, ByVal row As Integer, ByVal column As Integer)
        Dim at As Drawing.Point = Middle(grid, row, column)
        ClickAt(grid, at.X, at.Y)
    End Sub

    ''' <summary>A mouse press in the middle of a grid's cell through the grid's window procedure,
    ''' whose release goes elsewhere, as to a message that the press opens.</summary>
    Public Sub PressOn(ByVal grid As DataGrid, ByVal row As Integer, ByVal column As Integer)
        Dim at As Drawing.Point = Middle(grid, row, column)
        Cursor.Position = grid.PointToScreen(at)
        Send(grid, &H201, 1, at.Y << 16 Or at.X)
    End Sub

    ' The middle of a grid's cell, once the grid has drawn its pending changes.
    Private Function Middle(ByVal grid As DataGrid, ByVal row As Integer, ByVal column As Integer) As Drawing.Point
        Application.DoEvents()
        Dim cell As Drawing.Rectangle = grid.GetCellBounds(row, column)
        Return New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2)
    End Function

    ''' <summary>A mouse click at a point of the control through its window procedure, where Mono
    ''' also gives the control the focus.</summary>
    Public Sub ClickOn(ByVal target As Control, ByVal x As Integer, ByVal y As Integer)
        Cursor.Position = target.PointToScreen(New Drawing.Point(x, y))
        Send(target, &H201, 1, y << 16 Or x)
        Send(target, &H202, 0, y << 16 Or x)
    End Sub

    ''' <summary>A mouse click at a point of the control, with the pointer moved there.</summary>
    Public Sub ClickAt(ByVal target As Control, ByVal x As Integer, ByVal y As Integer)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        Cursor.Position = target.PointToScreen(e.Location)
        For Each name As String In {"OnMouseDown", "OnMouseUp", "OnClick", "OnMouseClick"}
            GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {e})
        Next
    End Sub

    ''' <summary>The control's DoubleClick, as a double click raises it.</summary>
    Public Sub DoubleClick(ByVal target As Control)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>A key pressed in the control, as the message loop hands it on: WM_KEYDOWN, then WM_KEYUP.</summary>
    Public Sub Key(ByVal target As Control, ByVal k As Keys)
        Send(target, &H100, k)
        Send(target, &H101, k)
    End Sub

    ''' <summary>Text typed into the control: a WM_CHAR for each character.</summary>
    Public Sub Type(ByVal target As Control, ByVal text As String)
        For Each c As Char In text
            Send(target, &H102, AscW(c))
        Next
    End Sub

    ' What Mono's message loop does with a key or mouse message: the control's preprocessing, then
    ' its window procedure unless the preprocessing took the message.
    Private Sub Send(ByVal target As Control, ByVal msg As Integer, ByVal wParam As Integer, Optional ByVal lParam As Integer = 0)
        Dim args As Object() = {Message.Create(target.Handle, msg, New IntPtr(wParam), New IntPtr(lParam))}
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim state As Object = GetType(Control).GetMethod("PreProcessControlMessageInternal", flags).Invoke(target, args)
        If CType(state, PreProcessControlState) <> PreProcessControlState.MessageProcessed Then
            GetType(Control).GetMethod("WndProc", flags).Invoke(target, args)
        End If
        Application.DoEvents()
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Sub Start()
        Dim ready As New Threading.ManualResetEvent(False)
        uiThread = New Threading.Thread(Sub()
                                            marshal = New Form
                                            Dim h As IntPtr = marshal.Handle
                                            timer = New Timer
                                            timer.Interval = 50
                                            AddHandler timer.Tick, AddressOf Tick
                                            timer.Start()
                                            ready.Set()
                                            Application.Run()
                                        End Sub)
        uiThread.SetApartmentState(Threading.ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
    End Sub

    Private Sub Reply(ByVal f As Form, ByVal answer As Action(Of Form))
        Try
            answer(f)
        Catch ex As Exception
            Console.Error.WriteLine(ex)
            Messages.Add(ex.ToString)
            f.DialogResult = DialogResult.Cancel
        End Try
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Visible AndAlso f.Modal AndAlso Not seen.Contains(f) Then
                seen.Add(f)
                ' Once hidden, the dialog is answered again when it is shown again.
                Dim shown As Form = f
                Dim hidden As EventHandler = Nothing
                hidden = Sub(o, ev)
                             If shown.Visible Then Exit Sub
                             seen.Remove(shown)
                             ' Mono's finalizer of an undisposed form can fail at exit.
                             closedDialogs.Add(shown)
                             GC.SuppressFinalize(shown)
                             RemoveHandler shown.VisibleChanged, hidden
                         End Sub
                AddHandler f.VisibleChanged, hidden
                Dim isBox As Boolean = f.GetType().Name = "MessageBoxForm"
                If isBox Then Messages.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f).ToString)
                If answers.Count > 0 Then
                    ' Answered from the message loop, not inside this tick, so that a dialog the
                    ' answer opens is answered in turn.
                    marshal.BeginInvoke(New Action(Of Form, Action(Of Form))(AddressOf Reply), f, answers.Dequeue())
                Else
                    f.DialogResult = If(isBox, DialogResult.OK, DialogResult.Cancel)
                End If
            End If
        Next
    End Sub
End Module
