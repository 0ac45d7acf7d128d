Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared set-up: a fresh work folder with a copy of the example model, and the main menu as the
''' program starts it.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "rotatvib.test-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Example As String
    Protected ReadOnly Main As RotFVMenu

    Protected Sub New()
        Directory.CreateDirectory(Work)
        ' Mono's file dialogs start on the desktop folder, which a bare test machine lacks.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Example = Path.Combine(Work, "shaft.dat")
        File.Copy(Path.Combine(Root(), "examples", "shaft.dat"), Example)
        Fm = "" : Fy = "" : KdataChange = 0
        Main = New RotFVMenu()
        Ui.Run(Sub() Main.Show())
    End Sub

    Protected Shared Function Root() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(d, "examples", "shaft.dat"))
            d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return d
    End Function

    ''' <summary>計算 > 強制振動計算の実行 through RotFVCalc and RotFVCal3, as the menu runs it.</summary>
    Protected Function Calculate(ByVal model As String, ByVal revMin As String, ByVal revMax As String, ByVal mesh As String) As String
        Fm = model
        Ui.Run(Sub() Main.MenuCal.PerformClick())
        Dim calc As RotFVCalc = Ui.Open(Of RotFVCalc)()
        calc.TextBox3.Text = revMin : calc.TextBox4.Text = revMax : calc.TextBox5.Text = mesh
        calc.TextBox6.Text = "1"
        Ui.Run(Sub() calc.Button1.PerformClick())
        Assert.StartsWith("計算確認|計算が終了しました。", Ui.Said.Single())
        Return Fy
    End Function

    ''' <summary>
    ''' A left drag up and to the left over two moves keeps its press point as a corner, and a
    ''' middle press released where it was pressed, after a pan, leaves the pan as it was.
    ''' </summary>
    Protected Shared Sub AssertMouseKeepsItsPoints(ByVal view As Form, ByVal pic As PictureBox, Optional ByVal pan As Boolean = True)
        Ui.Press(pic, MouseButtons.Left, 300, 200)
        Ui.Press(pic, MouseButtons.Left, 250, 150, "OnMouseMove")
        Ui.Press(pic, MouseButtons.Left, 200, 100, "OnMouseMove")
        Assert.Equal({200.0F, 300.0F, 100.0F, 200.0F}, {Xmouse(1), Xmouse(2), Ymouse(1), Ymouse(2)})
        Ui.Run(Sub() Ui.Press(pic, MouseButtons.Left, 200, 100, "OnMouseUp"), "No")
        If Not pan Then Exit Sub
        Dim xmove As Reflection.FieldInfo = view.GetType().GetField("Xmove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim before As Single = CSng(xmove.GetValue(view))
        Ui.Press(pic, MouseButtons.Middle, 100, 100)
        Ui.Press(pic, MouseButtons.Middle, 150, 100, "OnMouseMove")
        Ui.Press(pic, MouseButtons.Middle, 150, 100, "OnMouseUp")
        Ui.Press(pic, MouseButtons.Middle, 200, 200)
        Ui.Press(pic, MouseButtons.Middle, 200, 200, "OnMouseUp")
        Assert.Equal(before + 50, CSng(xmove.GetValue(view)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CloseAll()
        KdataChange = 0
        Try
            Directory.Delete(Work, True)
        Catch
        End Try
    End Sub
End Class
