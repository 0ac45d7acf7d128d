Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that the program opens while a test step runs, as a user would: a
''' message box is read and its button clicked, a file dialog gets a file name and its OK button.
''' </summary>
Friend Module Ui
    Private ReadOnly Answers As New Queue(Of String)
    ''' <summary>Caption and text of every message box shown, "caption|text".</summary>
    Public ReadOnly Said As New List(Of String)

    ''' <summary>
    ''' Runs one step. Each answer is used in turn: a path for a file dialog ("" cancels it), or
    ''' the text of the message-box button to click; with none left a message box gets its first
    ''' button.
    ''' </summary>
    Public Sub Run(ByVal stepAction As Action, ByVal ParamArray answerList() As String)
        Said.Clear() : Answers.Clear()
        For Each a As String In answerList : Answers.Enqueue(a) : Next
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, AddressOf Tick
        t.Start()
        Try
            stepAction()
            Settle()
        Finally
            t.Stop() : t.Dispose()
        End Try
    End Sub

    Public Sub Settle()
        For i As Integer = 1 To 5
            Application.DoEvents() : Threading.Thread.Sleep(20)
        Next
    End Sub

    Private seenDialog As Form, seenTicks As Integer, seenPath As String

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Said.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", flags).GetValue(f)))
                Dim want As String = If(Answers.Count > 0 AndAlso f.Controls.Cast(Of Control)().Any(Function(c) c.Text = Answers.Peek()), Answers.Dequeue(), Nothing)
                Dim b As Button = f.Controls.OfType(Of Button)().First(Function(c) want Is Nothing OrElse c.Text = want)
                ' Clicked after this tick returns, so a dialog that the click opens is answered too.
                f.BeginInvoke(New Action(AddressOf b.PerformClick))
                Exit Sub
            ElseIf f.GetType().Name = "DialogForm" Then
                ' The name is typed on the fifth look and confirmed on the tenth, so that the
                ' dialog's folder reader has filled its view each time.
                If f IsNot seenDialog Then seenDialog = f : seenTicks = 0 : seenPath = If(Answers.Count > 0, Answers.Dequeue(), "")
                seenTicks += 1
                Dim d As Object = f.GetType().GetField("owner", flags).GetValue(f)
                If seenTicks = 5 Then CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(d), ComboBox).Text = seenPath
                ' A dialog still open ten looks after its answer is cancelled.
                If seenTicks > 10 Then seenPath = ""
                If seenTicks Mod 10 <> 0 Then Exit Sub
                Dim handler As MethodInfo = GetType(FileDialog).GetMethod(If(seenPath = "", "OnClickCancelButton", "OnClickOpenSaveButton"), flags)
                f.BeginInvoke(New Action(Sub() handler.Invoke(d, {Nothing, EventArgs.Empty})))
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>A mouse button pressed on a control at a point, as the control raises it.</summary>
    Public Sub Press(ByVal target As Control, ByVal button As MouseButtons, ByVal x As Single, ByVal y As Single, Optional ByVal handler As String = "OnMouseDown")
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {New MouseEventArgs(button, 1, CInt(x), CInt(y), 0)})
    End Sub

    ''' <summary>The open form of type T that the program itself created.</summary>
    Public Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) Not f.IsDisposed)
    End Function

    Public Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not x.IsDisposed).ToList()
            f.Close()
        Next
        Settle()
    End Sub
End Module
