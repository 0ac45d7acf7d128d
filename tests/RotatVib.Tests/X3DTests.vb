Imports System.IO
Imports System.Xml.Linq

''' <summary>データ > X3Dファイルの出力 through X3DModOut.</summary>
Public Class X3DTests
    Inherits ProgramTest

    ''' <summary>Each cylinder as {x, length, radius}, in the order written.</summary>
    Private Function Export(ByVal model As String) As Double()()
        ' Fm names the model that the export reads; X3DModOut is expected to propose the same path
        ' with .x3d.
        Fm = model
        Ui.Run(Sub() Main.MenuItem3.PerformClick())
        Dim form As X3DModOut = Ui.Open(Of X3DModOut)()
        Dim x3d As String = Path.ChangeExtension(model, ".x3d")
        Assert.Equal(x3d, form.TextBox2.Text)
        Ui.Run(Sub() form.Button1.PerformClick())
        Assert.Equal("ファイル保存完了|X3Dファイルを出力しました。", Ui.Said.Single())
        ' Each Transform under Scene yields one shape: the first number of its translation, then
        ' the height and radius of its single Cylinder.
        Dim scene As XElement = XDocument.Load(x3d).Root.Element("Scene")
        Dim num As Func(Of String, Double) = Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)
        Return scene.Elements("Transform").Select(Function(t) New Double() {
            num(t.Attribute("translation").Value.Split(" "c)(0)),
            num(t.Descendants("Cylinder").Single().Attribute("height").Value),
            num(t.Descendants("Cylinder").Single().Attribute("radius").Value)}).ToArray()
    End Function

    <Fact>
    Public Sub ShaftDiscAndRingBecomeCylindersAlongX()
        Dim shapes As Double()() = Export(Example)
        ' The example gives five cylinders.
        Assert.Equal(5, shapes.Length)
        ' An X3D Cylinder is centred on its translation, so a piece 0.25 long starting at 0 sits
        ' at x = 0.125.
        Assert.Equal({0.125, 0.25, 0.01}, shapes(0), New Tolerance())
        Assert.Equal({0.875, 0.25, 0.01}, shapes(3), New Tolerance())
        ' Radius 0.15 is half the disc's D 0.3, and the disc is 0.05 long at the middle of the
        ' shaft, x = 0.5.
        Assert.Equal({0.5, 0.05, 0.15}, shapes(4), New Tolerance())
        Dim model As String = Path.Combine(Work, "ring.dat")
        ' The overhung model from CalcTests, filled with the ring, is written to ring.dat in Work
        ' and exported in the same way.
        File.WriteAllText(model, String.Format(CalcTests.Overhung, "0", "1", CalcTests.Ring))
        shapes = Export(model)
        Assert.Equal(3, shapes.Length)
        Assert.Equal({0.375, 0.15, 0.005}, shapes(1), New Tolerance())
        Assert.Equal({0.45, 0.02, 0.125}, shapes(2), New Tolerance())
    End Sub

    <Fact>
    Public Sub UnreadableModelGetsTheFileMessage()
        ' The model path does not exist, so the export must report the read failure and leave no
        ' .x3d behind.
        Fm = Path.Combine(Work, "none.dat")
        Ui.Run(Sub() Main.MenuItem3.PerformClick())
        Dim form As X3DModOut = Ui.Open(Of X3DModOut)()
        Ui.Run(Sub() form.Button1.PerformClick())
        Assert.Equal("ファイルエラー|入力データファイルを読み込めません！", Ui.Said.Single())
        Assert.False(File.Exists(Path.Combine(Work, "none.x3d")))
    End Sub

    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        ''' <summary>
        ''' Values within 1e-6 count as equal, absorbing the rounding of numbers written to the file
        ''' as text.
        ''' </summary>
        Public Overloads Function Equals(ByVal a As Double, ByVal b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(a - b) < 0.000001
        End Function
        Public Overloads Function GetHashCode(ByVal a As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' Values that count as equal must hash alike, and a constant hash is the simplest way
            ' to keep that rule.
            Return 0
        End Function
    End Class
End Class
