Imports System.IO
Imports System.Threading.Tasks

''' <summary>後処理: RotFVPost → RotFVPos5 → the view of each job, on the computed example.</summary>
Public Class PostTests
    Inherits ProgramTest

    ''' <summary>Runs the menu item, RotFVPost's 設定 and RotFVPos5 at speed step 1.</summary>
    Private Function Post(ByVal item As MenuItem, Optional ByVal setup As Action(Of RotFVPos5) = Nothing) As RotFVPos5
        ' Each post step starts from a fresh calculation of the example, and RotFVPost is expected
        ' to offer the model and shaft.rep in Work as the result file it will read.
        Calculate(Example, "2", "6", "2")
        Ui.Run(Sub() item.PerformClick())
        Dim post1 As RotFVPost = Ui.Open(Of RotFVPost)()
        Assert.Equal(Example, post1.TextBox1.Text)
        Assert.Equal(Path.Combine(Work, "shaft.rep"), post1.TextBox2.Text)
        Ui.Run(Sub() post1.Button1.PerformClick())
        Dim pos5 As RotFVPos5 = Ui.Open(Of RotFVPos5)()
        ' Speed step 1 is typed before setup runs, so a setup action can still overwrite it or
        ' pick other options, such as the stress component, before 設定 is clicked.
        pos5.TextBox1.Text = "1"
        If setup IsNot Nothing Then setup(pos5)
        Ui.Run(Sub() pos5.Button1.PerformClick())
        ' Ui.Run clears Said at its start, so an empty list means the plotting step raised no
        ' message box at all.
        Assert.Empty(Ui.Said)
        Return pos5
    End Function

    ''' <summary>The view drew something besides white, and its 説明 button opens MouseShift, which closes.</summary>
    Private Sub AssertDrawnWithHelp(ByVal picture As PictureBox, ByVal help As Button)
        Dim bmp As Bitmap = CType(picture.Image, Bitmap)
        ' Only every fourth column is sampled, to keep the number of GetPixel calls down; the test
        ' passes as soon as any sampled column holds a pixel that is not white, so an untouched
        ' white image fails.
        Assert.Contains(Enumerable.Range(0, bmp.Width).Where(Function(x) x Mod 4 = 0), Function(x) Enumerable.Range(0, bmp.Height).Any(Function(y) bmp.GetPixel(x, y).ToArgb() <> Color.White.ToArgb()))
        Ui.Run(Sub() help.PerformClick())
        Dim helpForm As MouseShift = Ui.Open(Of MouseShift)()
        Assert.Contains("Shift＋マウスドラッグ", helpForm.TextBox1.Text)
        Ui.Run(Sub() helpForm.Button1.PerformClick())
        ' Ui.Open skips disposed forms and returns Nothing when none is left, so this shows the
        ' help form's button really closed it.
        Assert.Null(Ui.Open(Of MouseShift)())
    End Sub

    <Fact>
    Public Sub DisplacementViewDrawsTheShaftAtTheChosenSpeed()
        Post(Main.MenuDisp)
        Dim view As RotFVPos6 = Ui.Open(Of RotFVPos6)()
        ' The third data row under step 1's displacement heading in the result file, column 1,
        ' must equal Tdisp(3, 1) to within 1e-10, which ties the view's data to the file.
        Assert.Equal(Rep.Rows(Fy, 1, "＜変位＞")(2)(1), Tdisp(3, 1), 0.0000000001)
        ' 4 is the speed of step 1, the same as the graph test's 2 + 2 * k gives for k = 1.
        Assert.Equal(4.0F, RevDisp)
        AssertMouseKeepsItsPoints(view, view.PictureBox1)
        AssertDrawnWithHelp(view.PictureBox1, view.Button10)
    End Sub

    <Fact>
    Public Sub StressViewDrawsTheChosenComponent()
        ' The stress component is chosen in the setup, before 設定, and RadioButton2 must leave
        ' Kvalue at 2.
        Post(Main.MenuStress, Sub(p) p.RadioButton2.Checked = True)
        Assert.Equal(2, Kvalue)
        Dim view As RotFVPos3 = Ui.Open(Of RotFVPos3)()
        AssertMouseKeepsItsPoints(view, view.PictureBox1)
        AssertDrawnWithHelp(view.PictureBox1, view.Button9)
    End Sub

    <Fact>
    Public Sub AnimationSavesItsFramesAsJpeg()
        Post(Main.MenuAnim)
        Dim view As RotFVPos9 = Ui.Open(Of RotFVPos9)()
        Dim frames As String = Path.Combine(Work, "anim.jpg")
        ' Button6 opens a file dialog, and the answer frames gives it anim.jpg in Work as the base
        ' name.
        Ui.Run(Sub() view.Button6.PerformClick(), frames)
        view.TextBox7.Text = "90"
        Ui.Run(Sub() view.Button7.PerformClick())
        Assert.Equal("動作終了|スライドのファイル保存が終了しました！", Ui.Said.Last())
        ' The base file plus _0001 to _0004 are expected; the names are sorted so the order
        ' GetFiles returns does not matter.
        Assert.Equal({"anim.jpg", "anim_0001.jpg", "anim_0002.jpg", "anim_0003.jpg", "anim_0004.jpg"}, Directory.GetFiles(Work, "anim*.jpg").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray())
        ' RawFormat checks the content itself is JPEG, not only the extension.
        Assert.Equal(Imaging.ImageFormat.Jpeg, Image.FromFile(frames).RawFormat)
        AssertDrawnWithHelp(view.PictureBox1, view.Button10)
    End Sub

    <Fact>
    Public Sub KeyResultsShowTheSummaryOfTheResultFile()
        Dim pos5 As RotFVPos5 = Post(Main.MenuPostKD)
        Ui.Run(Sub() pos5.Button3.PerformClick())
        ' Only the header and the first label of the maxima summary are compared, so the numbers
        ' after them can change without failing the test.
        Assert.StartsWith("最大値データ|変数項目、    変数値、         節点番号、   回転数" & vbCrLf & "全δ max,", Ui.Said.Single())
    End Sub

    <Fact>
    Public Sub MissingResultFileReturnsToTheFileChoice()
        Ui.Run(Sub() DfileInputU(Example))
        ' Fy is set after the model is loaded, so only the result file is missing while the model
        ' data stays valid.
        Fm = Example : Fy = Path.Combine(Work, "none.rep")
        Ui.Run(Sub() Main.MenuDisp.PerformClick())
        Ui.Run(Sub() Ui.Open(Of RotFVPost)().Button1.PerformClick())
        Assert.Equal("データエラー|計算結果ファイルのデータが不適合です！", Ui.Said.Single())
        Assert.Null(Ui.Open(Of RotFVPos6)())
        ' After the failed read no displacement view opens and RotFVPost stays open for another
        ' choice of file.
        Assert.NotNull(Ui.Open(Of RotFVPost)())
    End Sub
    ''' <summary>
    ''' Parses a CSV line with the invariant culture, so a dot decimal point reads the same under
    ''' any system locale; a header line would throw here.
    ''' </summary>
    Private Shared Function Numbers(ByVal line As String) As Double()
        Return line.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

    <Fact>
    Public Sub GraphDataHoldsTheChosenNodesPerSpeed()
        Post(Main.MenuGraph)
        Dim graph As RotFVPos7 = Ui.Open(Of RotFVPos7)()
        Dim csv As String = Path.Combine(Work, "shaft-Graph.csv")
        Assert.Equal(csv, graph.TextBox2.Text)
        ' Displacement Rz at nodes 3 and 2.
        graph.TextBox1.Text = "3, 2" : graph.RadioButton1.Checked = True : graph.RadioButton4.Checked = True
        Ui.Run(Sub() graph.Button1.PerformClick())
        Dim lines() As String = File.ReadAllLines(csv)
        Assert.Equal("回転数,Rz 節点 3,Rz 節点 2", lines(0))
        ' One header line plus one line per speed step: 4 lines means steps 0, 1 and 2.
        Assert.Equal(4, lines.Length)
        For k As Integer = 0 To 2
            Dim disp As List(Of Double()) = Rep.Rows(Fy, k, "＜変位関係＞")
            ' Each line is the speed (2, 4, 6 for k = 0, 1, 2), then column 3 of the node rows in
            ' the order typed; the test takes row node − 1, so node 3 is disp(2) and node 2 is
            ' disp(1).
            Assert.Equal({2 + 2 * k, disp(2)(3), disp(1)(3)}, Numbers(lines(k + 1)))
        Next
        ' Stress σby at node 3: the larger of the ends of elements 2 and 3 that meet there.
        graph.TextBox1.Text = "3" : graph.RadioButton2.Checked = True : graph.RadioButton5.Checked = True
        Ui.Run(Sub() graph.Button1.PerformClick())
        Dim forces As List(Of Double()) = Rep.Rows(Fy, 2, "＜力・応力等＞")
        Assert.Equal({6, Math.Max(forces(3)(8), forces(4)(8))}, Numbers(File.ReadAllLines(csv)(3)))
        ' A node outside 1..5 is refused and nothing is written.
        File.Delete(csv)
        graph.TextBox1.Text = "2,6"
        Ui.Run(Sub() graph.Button1.PerformClick())
        Assert.Equal("入力エラー|節点番号が間違っています！（1～5、20個まで）", Ui.Said.Single())
        Assert.False(File.Exists(csv))
    End Sub

    <Fact>
    Public Sub AnimationZoomKeepsTheRotatedView()
        Post(Main.MenuAnim)
        Dim view As RotFVPos9 = Ui.Open(Of RotFVPos9)()
        Dim pic As PictureBox = view.PictureBox1
        ' OnKeyDown is raised through reflection, as no real keyboard is used, so the form sees
        ' Shift held during the drag.
        Dim key As Reflection.MethodInfo = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Shift + drag along the top band turns the view about Z.
        key.Invoke(view, {New KeyEventArgs(Keys.ShiftKey Or Keys.Shift)})
        Ui.Press(pic, MouseButtons.Left, 100, 10)
        Ui.Press(pic, MouseButtons.Left, 300, 10, "OnMouseMove")
        Ui.Run(Sub() Ui.Press(pic, MouseButtons.Left, 300, 10, "OnMouseUp"))
        ' Releasing Shift after the mouse is up ends the turning mode, so the next drag acts as a
        ' rectangle selection.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {New KeyEventArgs(Keys.ShiftKey)})
        ' The model coordinates after the turn are kept as one array, so the zoom can be shown not
        ' to change them.
        Dim turned As Single() = Ymodel.Concat(Zmodel).ToArray()
        ' A rectangle over the whole picture, zoomed: the still view keeps that orientation.
        Ui.Press(pic, MouseButtons.Left, 2, 2)
        Ui.Press(pic, MouseButtons.Left, pic.Width - 2, pic.Height - 2, "OnMouseMove")
        ' The zoom asks for confirmation, and Yes is given as the answer.
        Ui.Run(Sub() Ui.Press(pic, MouseButtons.Left, pic.Width - 2, pic.Height - 2, "OnMouseUp"), "Yes")
        Assert.Equal("画像の拡大|選択領域を拡大しますか？", Ui.Said.Single())
        ' Zooming must keep the rotation: Ymodel and Zmodel stay as they were after the turn.
        Assert.Equal(turned, Ymodel.Concat(Zmodel).ToArray())
        AssertMouseKeepsItsPoints(view, pic, False)
    End Sub

    <Fact>
    Public Sub ResultFileCutInsideAStepIsRefused()
        Dim pos5 As RotFVPos5 = Post(Main.MenuPostKD)
        ' As a calculation stopped in speed step 2 leaves it: no summary, step 2 without its rows.
        Dim lines() As String = File.ReadAllLines(Fy)
        ' Take keeps the lines up to the step-2 marker and the two lines after it, dropping the
        ' summary and every data row of step 2.
        File.WriteAllLines(Fy, lines.Take(Array.FindIndex(lines, Function(l) l.Replace(" ", "") = "回転数のメッシュ番号,2") + 3))
        Dim summary As Reflection.MethodInfo = GetType(RotFVPos5).GetMethod("ResMaxDataU", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' ResMaxDataU runs on a worker thread with a 5 s limit, so a read that never returns on
        ' the cut file fails the test rather than hanging it.
        Assert.True(Task.Run(Sub() summary.Invoke(pos5, Nothing)).Wait(5000))
        Ui.Run(Sub() pos5.Button3.PerformClick())
        Assert.Equal("データエラー|結果ファイルに対象データがありません！", Ui.Said.Single())
        ' 応力図 at step 2 closes with its message.
        Ui.Run(Sub() Main.MenuStress.PerformClick())
        Ui.Run(Sub() Ui.Open(Of RotFVPost)().Button1.PerformClick())
        pos5 = Ui.Open(Of RotFVPos5)()
        pos5.TextBox1.Text = "2"
        ' Step 2 now has no rows, so reading it must fail with the message and no RotFVPos3 may
        ' open.
        Ui.Run(Sub() pos5.Button1.PerformClick())
        Assert.Equal("データエラー|結果ファイルの読み込みでエラーになりました！", Ui.Said.Single())
        Assert.Null(Ui.Open(Of RotFVPos3)())
    End Sub

    <Fact>
    Public Sub NoDisplacementIsDrawnAtScaleOne()
        Dim ratio As Single = 0
        ' The call runs with a 5 s limit so a loop that does not end fails the test; the ratio it
        ' leaves must be exactly 1.
        Assert.True(Task.Run(Sub() AdjustRatio(ratio)).Wait(5000))
        Assert.Equal(1.0F, ratio)
    End Sub
End Class
