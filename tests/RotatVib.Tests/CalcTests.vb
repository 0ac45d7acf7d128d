Imports System.IO
Imports System.Numerics

Public Class CalcTests
    Inherits ProgramTest

    <Fact>
    Public Sub CentralDiscFollowsTheSingleMassResponseAndTheBeamMoment()
        ' Example: steel shaft d 0.02, L 1, simply supported; disc D 0.3, bore 0.02, t 0.05, e 1e-4.
        Dim repFile As String = Calculate(Example, "2", "6", "2")
        Assert.Equal(Path.Combine(Work, "shaft.rep"), repFile)
        Dim E As Double = 206000000000.0, I As Double = Math.PI * 0.02 ^ 4 / 64
        ' The disc carries the unbalance; the shaft adds 17/35 of its mass to the moving mass.
        Dim md As Double = 7850 * Math.PI / 4 * (0.3 ^ 2 - 0.02 ^ 2) * 0.05
        Dim m As Double = md + 17 / 35 * 7850 * Math.PI / 4 * 0.02 ^ 2
        Dim fc As Double = Math.Sqrt(48 * E * I / m) / (2 * Math.PI)
        For k As Integer = 0 To 2
            Dim r2 As Double = ((2 + 2 * k) / fc) ^ 2
            Dim disp As List(Of Double()) = Rep.Rows(repFile, k, "＜変位関係＞")
            Dim x As Double = 0.0001 * md / m * r2 / (1 - r2)
            Assert.Equal(x, disp(2)(1), x * 0.01)
            ' The disc in the middle of the symmetric shaft does not tilt.
            Assert.True(disp(2)(5) < disp(0)(5) * 0.000000001)
        Next
        ' At the k's largest deflection δ, the moment beside the disc is 12·E·I·δ/L² and zero at the supports.
        Dim delta As Double = Rep.Rows(repFile, 2, "＜変位＞")(2).Skip(1).Take(2).Select(Function(v) v * v).Sum() ^ 0.5
        Dim forces As List(Of Double()) = Rep.Rows(repFile, 2, "＜力・応力等＞")
        Dim moment As Func(Of Double(), Double) = Function(row) Math.Sqrt(row(4) ^ 2 + row(5) ^ 2)
        Assert.Equal(12 * E * I * delta, moment(forces(3)), 12 * E * I * delta * 0.03)
        Assert.Equal(moment(forces(3)), moment(forces(4)), moment(forces(3)) * 0.001)
        Assert.True(moment(forces(0)) < 12 * E * I * delta * 0.01)
    End Sub

    Friend Const Overhung As String = "プログラム名,RotatForceVib
張出し円板
要素数, 2
剛性円板数, {0}
剛性円輪数, {1}
材料データ数, 1
拘束節点数, 1
バネ支持節点数, 1
減衰節点数, 1
１節点当り変数の数, 8
材料データの成分数, 5
要素データ (要素番号、材料番号、2節点番号、e、φe、ψ、φi)
 1,   1,   1,   2, 0, 0, 0, 0
 2,   1,   2,   3, 0, 0, 0, 0
節点データ（節点番号、X）
 1,   0
 2,   .3
 3,   .45
{2}材料データ (材料番号、ヤング率、ポアソン比、密度、直径、穴径）
 1,   2.06E+11,   .3,   7850,   .01,   0
拘束節点データ（拘束番号、節点番号、Y拘束、Z拘束）
 1,   2,   1,   1
バネ支持節点 (番号､節点番号､Ｋsy、Ｋsz）
 1,   1,  -1000000,  -1000000
減衰節点 (番号､節点番号､Ｃy、Ｃz）
 1,   3,   20,   20
"
    Friend Const Disc As String = "剛性円板データ（円板番号、取付節点番号、密度、外径、内径、厚さ、e、φe、ψ、φi）
 1,   3,   7850,   .25,   .01,   .02,   .0001,   0,   0,   0
"
    Friend Const Ring As String = "剛性円輪データ
円輪番号=, 1,   取付節点番号=, 3
  密度、Lx、H、Hb1、Hb2、Hc1、Hc2
7850,   .01,   .02,   0,   0,   0,   0
  D1、D2、Db1、Db2、Dc1、Dc2、e、φe、ψ、φi
.25,   .01,   0,   0,   0,   0,   .0001,   0,   0,   0
"

    ''' <summary>
    ''' Overhung disc (or the equal ring) on a light shaft: a spring under node 1, a bearing at node
    ''' 2, the disc with a damper at node 3. The forward whirl of a rigid disc on a massless shaft:
    ''' tip flexibility α, force mΩ²(y + e) + iΩc·y, moment (Id − Ip)Ω²θ.
    ''' </summary>
    <Fact>
    Public Sub OverhungDiscAndRingFollowTheRigidDiscWhirl()
        Dim EI As Double = 206000000000.0 * Math.PI * 0.01 ^ 4 / 64, a As Double = 0.3, b As Double = 0.15, ks As Double = 1000000.0
        Dim m As Double = 7850 * Math.PI / 4 * (0.25 ^ 2 - 0.01 ^ 2) * 0.02
        Dim Ip As Double = m * (0.25 ^ 2 + 0.01 ^ 2) / 8, Id As Double = Ip / 2 + m * 0.02 ^ 2 / 12
        Dim a11 As Double = b * b * (a + b) / (3 * EI) + b * b / (a * a * ks)
        Dim a12 As Double = b * (2 * a + 3 * b) / (6 * EI) + b / (a * a * ks)
        Dim a22 As Double = (a + 3 * b) / (3 * EI) + 1 / (a * a * ks)
        For Each part As String() In {New String() {"1", "0", Disc}, New String() {"0", "1", Ring}}
            Dim model As String = Path.Combine(Work, "overhung" & part(0) & ".dat")
            File.WriteAllText(model, String.Format(Overhung, part))
            Dim repFile As String = Calculate(model, "5", "15", "2")
            For k As Integer = 0 To 2
                Dim w As Double = 2 * Math.PI * (5 + 5 * k)
                ' y = a11·F + a12·M, θ = a12·F + a22·M, F = m w²(y + e) + i w c y, M = (Id - Ip) w² θ
                Dim kf As Complex = m * w * w + Complex.ImaginaryOne * w * 20, km As Double = (Id - Ip) * w * w
                Dim theta As Complex = a12 * kf / (1 - a22 * km)
                Dim y As Complex = (a11 * kf + a12 * km * theta) * 0.0001 / (1 - a11 * kf - a12 * km * theta)
                Dim tip As Double() = Rep.Rows(repFile, k, "＜変位関係＞")(2)
                Assert.Equal(y.Magnitude, tip(1), y.Magnitude * 0.03)
                Assert.Equal(tip(1), tip(3), tip(1) * 0.00001)
            Next
        Next
    End Sub

    <Fact>
    Public Sub SettingsThatCannotRunAreRefused()
        Fm = Example
        Ui.Run(Sub() Main.MenuCal.PerformClick())
        Dim calc As RotFVCalc = Ui.Open(Of RotFVCalc)()
        calc.TextBox3.Text = "10" : calc.TextBox4.Text = "5"
        Ui.Run(Sub() calc.Button1.PerformClick())
        Assert.Equal("データ入力エラー|回転数の設定が間違っています！", Ui.Said.Single())
        Assert.Null(Ui.Open(Of RotFVCal3)())
        Assert.False(File.Exists(Fy))
        ' No report file named.
        calc.TextBox3.Text = "1" : calc.TextBox4.Text = "5" : calc.TextBox2.Text = ""
        Ui.Run(Sub() calc.Button1.PerformClick())
        Assert.Equal("ファイルエラー|計算結果ファイルに書き込めません！", Ui.Said.Single())
        Assert.Null(Ui.Open(Of RotFVCal3)())
    End Sub
End Class
