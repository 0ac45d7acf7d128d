Imports System.IO

''' <summary>The データ jobs, 各部質量計算 and the option, as the menu runs them.</summary>
Public Class DataTests
    Inherits ProgramTest

    ''' <summary>
    ''' Runs a menu item, answering its file dialog with the given path, then requires that no
    ''' message box appeared.
    ''' </summary>
    Private Sub Read(ByVal item As MenuItem, ByVal file As String)
        Ui.Run(Sub() item.PerformClick(), file)
        Assert.Empty(Ui.Said)
    End Sub

    <Fact>
    Public Sub ReadKeepsABackupAndTheRecentList()
        KdataBackup = 1
        Read(Main.MenuFile0, Example)
        Assert.Equal(Example, Fm)
        Assert.Equal({4, 1, 2}, {Nelem, Ndisc, Nbound})
        Assert.Equal(0.02F, DataMat(1, 4))
        Assert.Equal(File.ReadAllText(Example), File.ReadAllText(Path.Combine(Work, "shaft.bak")))
        Assert.Equal(Example, UFileA(1))
        ' The recent-file list is stored in RotVUFileA.tmp under DirOpen, with the newest file on
        ' the first line.
        Assert.Equal(Example, File.ReadAllLines(Path.Combine(DirOpen, "RotVUFileA.tmp"))(0))
        ' 最近使用したファイル 1 reads it again, once the list is rebuilt on opening.
        Main.UseFileA.PerformSelect()
        ' Popup is raised by calling the protected OnPopup through reflection. This is the step
        ' that rebuilds the submenu captions as "1: path".
        GetType(MenuItem).GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.UseFileA, {EventArgs.Empty})
        Assert.Equal("1: " & Example, Main.UseFileA1.Text)
        ' Nelem is zeroed so that the 4 checked afterwards can only come from a fresh read.
        Nelem = 0
        Read(Main.UseFileA1, Example)
        Assert.Equal(4, Nelem)
        ' With unsaved changes it asks first, and No keeps them.
        KdataChange = 1
        ' The "No" answer to the unsaved-changes warning must keep KdataChange at 1 and open no
        ' AnalDat6.
        Ui.Run(Sub() Main.UseFileA1.PerformClick(), "No")
        Assert.Equal("データ変更の警告|" & Example & "ファイルが変更されていますが、保存なしでよいですか？", Ui.Said.Single())
        Assert.Equal(1, KdataChange)
        Assert.Null(Ui.Open(Of AnalDat6)())
    End Sub

    <Fact>
    Public Sub FileOfTheOtherFormatIsNeitherLoadedNorListed()
        ' RotatVibファイルから入力 refuses a model file of this program.
        Ui.Run(Sub() Main.MenuFile8.PerformClick(), Example)
        ' The import item, given a model of this program, reports both a data error and a read
        ' error. Fm still holds the chosen path, but KdataChange stays 0 and the recent list is
        ' not updated.
        Assert.Equal({"データエラー|データファイルが違います！", "ファイルエラー|入力データファイルを読み込めません！"}, Ui.Said)
        Assert.Equal({Example, "0"}, {Fm, CStr(KdataChange)})
        Assert.NotEqual(Example, UFileA(1))
        ' ファイル読み込み refuses a RotatVib file.
        Dim other As String = Path.Combine(Work, "rotor.dat")
        ' A single header line naming the other program is enough for ファイル読み込み to refuse the file.
        File.WriteAllText(other, "プログラム名,RotatVib" & vbCrLf)
        Ui.Run(Sub() Main.MenuFile0.PerformClick(), other)
        Assert.Equal({"データエラー|データファイルが違います！", "ファイルエラー|入力データファイルを読み込めません！"}, Ui.Said)
        Assert.NotEqual(other, UFileA(1))
    End Sub

    ''' <summary>Types rows into the table on show and marks it changed, as a click in the grid does.</summary>
    Private Sub Fill(ByVal form As RotFVDat2, ByVal ParamArray rows()() As String)
        ' Cells are written starting at column 1, leaving column 0 as the grid fills it, and
        ' Nothing leaves a cell's value in place. The mouse-up marks the table changed, then
        ' Button1 moves on to the next table.
        Dim table As DataTable = CType(form.DataGrid1.DataSource, DataTable)
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                If rows(r)(c) IsNot Nothing Then table.Rows(r)(c + 1) = rows(r)(c)
            Next
        Next
        Ui.Press(form.DataGrid1, MouseButtons.Left, 1, 1, "OnMouseUp")
        Ui.Run(Sub() form.Button1.PerformClick())
    End Sub

    <Fact>
    Public Sub NewHollowModelIsEnteredSavedAndReadBackEqual()
        ' Every count and the title are cleared so the new-model form starts from an empty model.
        Nelem = 0 : Ndisc = 0 : Nwheel = 0 : Nmat = 0 : Nbound = 0 : Nspring = 0 : Ndamp = 0 : Title = ""
        Ui.Run(Sub() Main.MenuFile1.PerformClick())
        Dim dat1 As RotFVDat1 = Ui.Open(Of RotFVDat1)()
        dat1.TextBox1.Text = "中空軸" : dat1.TextBox2.Text = "2" : dat1.TextBox5.Text = "1" : dat1.TextBox6.Text = "2"
        Ui.Run(Sub() dat1.Button1.PerformClick())
        Dim dat2 As RotFVDat2 = Ui.Open(Of RotFVDat2)()
        ' The tables come in order: elements (2 rows), nodes (3 rows, X = 0, 0.5, 1), materials,
        ' restraints. The element rows give material 1, leave the node columns unset and give
        ' element 1 an unbalance of 0.0001.
        Fill(dat2, {"1", Nothing, Nothing, ".0001", "0", "0", "0"}, {"1", Nothing, Nothing, "0", "0", "0", "0"})
        Fill(dat2, {"0"}, {".5"}, {"1"})
        Assert.Equal("材料データの入力", dat2.Label1.Text)
        Assert.Equal(6, CType(dat2.DataGrid1.DataSource, DataTable).Columns.Count)
        ' The shaft is hollow, with diameter 0.05 and bore 0.03, which fills all five material
        ' values.
        Fill(dat2, {"2.06E+11", ".3", "7850", ".05", ".03"})
        Fill(dat2, {"1", "1", "1"}, {"3", "1", "1"})
        dat1 = Ui.Open(Of RotFVDat1)()
        Dim saved As String = Path.Combine(Work, "hollow.dat")
        Ui.Run(Sub() dat1.Button3.PerformClick(), "Yes", saved)
        Assert.Equal("ファイル保存完了|データをファイルへ保存しました。", Ui.Said.Last())
        Assert.Contains("材料データの成分数, 5", File.ReadAllLines(saved))
        Dim text As String = File.ReadAllText(saved)
        ' Reading the saved file back and writing it out again must reproduce the identical text.
        Ui.Run(Sub() DfileInputU(saved))
        Assert.Equal({0.05F, 0.03F}, {DataMat(1, 4), DataMat(1, 5)})
        Assert.Equal({0.0001F, 1.0F}, {DataElem(1, 1), Xdata(3)})
        Ui.Run(Sub() DfileOutU(saved))
        Assert.Equal(text, File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub UndoRestoresTheElementTableAfterAPaste()
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile1.PerformClick())
        Ui.Run(Sub() Ui.Open(Of RotFVDat1)().Button1.PerformClick())
        Dim dat2 As RotFVDat2 = Ui.Open(Of RotFVDat2)()
        Dim table As DataTable = CType(dat2.DataGrid1.DataSource, DataTable)
        ' Two rows pasted on the last element: the row past the table is dropped.
        dat2.DataGrid1.CurrentCell = dat2.DataGrid1.Item(4, 3)
        Clipboard.SetText(".5" & vbTab & "30" & vbCrLf & ".6" & vbTab & "40" & vbCrLf)
        Ui.Run(Sub() dat2.Button5.PerformClick())
        Assert.Equal({".5", "30"}, {table.Rows(3)(4), table.Rows(3)(5)})
        Assert.Equal(4, table.Rows.Count)
        Ui.Run(Sub() dat2.Button6.PerformClick())
        Assert.Empty(Ui.Said)
        Assert.Equal({"0", "0"}, {table.Rows(3)(4), table.Rows(3)(5)}.Select(Function(v) CStr(v).Trim()).ToArray())
    End Sub

    <Fact>
    Public Sub DataCheckPassesTheExampleAndListsErrors()
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile5.PerformClick())
        Assert.Equal("データＯＫ|データのエラーチェックが終了しました！", Ui.Said.Single())
        ' Clearing disc column 5 and moving node 3 to X = 0.2 produce exactly the two listed
        ' errors, in this order.
        DiscData(1, 5) = 0 : Xdata(3) = 0.2F
        Ui.Run(Sub() Main.MenuFile5.PerformClick())
        Assert.Equal("データエラー|Error1  節点番号 2、 3の 座標関係が間違っています！" & vbCrLf &
                     "Error2  不釣合いが設定されていません！" & vbCrLf, Ui.Said.Single())
    End Sub

    <Fact>
    Public Sub RotatVibFileIsImportedWithFiveMaterialValues()
        ' The source file has 4 values per node and 4 material components. The import must raise
        ' these to 8 and 5, save under a name ending in FV, and leave the model marked as changed.
        Dim source As String = Path.Combine(Work, "rotor.dat")
        File.WriteAllText(source, "プログラム名,RotatVib
軸
要素数, 2
剛性円板数, 1
剛性円輪数, 0
材料データ数, 1
拘束節点数, 2
バネ支持節点数, 0
減衰節点数, 0
１節点当り変数の数, 4
材料データの成分数, 4
要素データ
 1,   1,   1,   2
 2,   1,   2,   3
節点データ
 1,   0
 2,   .5
 3,   1
剛性円板データ
 1,   2,   7850,   .3,   .02,   .05
材料データ
 1,   2.06E+11,   .3,   7850,   .02
拘束節点データ
 1,   1,   1,   1
 2,   3,   1,   1
")
        Ui.Run(Sub() Main.MenuFile8.PerformClick(), source)
        Assert.Empty(Ui.Said)
        Assert.Equal(Path.Combine(Work, "rotorFV.dat"), Fm)
        Assert.Equal({2, 1, 5, 8, 1}, {Nelem, Ndisc, Mprop, Ndim, KdataChange})
        ' The material table is widened to a fifth column for the imported data.
        Assert.Equal(5, DataMat.GetUpperBound(1))
        Assert.Equal({7850.0F, 0.02F, 0.05F}, {DiscData(1, 1), DiscData(1, 3), DiscData(1, 4)})
    End Sub

    <Fact>
    Public Sub MassCalculationGivesMassAndCentreOfGravity()
        Dim model As String = Path.Combine(Work, "ring.dat")
        File.WriteAllText(model, String.Format(CalcTests.Overhung, "0", "1", CalcTests.Ring))
        Fm = model
        Ui.Run(Sub() Main.MenuCalMass.PerformClick())
        Ui.Run(Sub() Ui.Open(Of RotVMass)().Button1.PerformClick())
        Dim shaft As Double = 7850 * Math.PI / 4 * 0.01 ^ 2, ring As Double = 7850 * Math.PI / 4 * (0.25 ^ 2 - 0.01 ^ 2) * 0.02
        Dim total As Double = shaft * 0.45 + ring
        ' The centre of gravity takes element 1 (length 0.3, centre 0.15), element 2 (length 0.15,
        ' centre 0.375) and the ring at node X 0.45. The total is the shaft mass per length times
        ' 0.45, plus the ring mass.
        Dim cg As Double = (shaft * 0.3 * 0.15 + shaft * 0.15 * 0.375 + ring * 0.45) / total
        Dim lines() As String = File.ReadAllLines(Path.Combine(Work, "ring-Mass.rep"))
        Assert.Equal(total, Double.Parse(lines.Single(Function(l) l.StartsWith("＜総質量＞")).Split(","c)(1)), total * 0.00001)
        Assert.Equal(cg, Double.Parse(lines.Single(Function(l) l.StartsWith("＜重心のX座標＞")).Split(","c)(1)), 0.00001)
        Assert.StartsWith("計算確認|計算が終了しました。", Ui.Said.Single())
        ' With no report file named, it says so.
        Ui.Run(Sub() Main.MenuCalMass.PerformClick())
        Dim mass As RotVMass = Ui.Open(Of RotVMass)()
        ' An empty report name must stop the calculation with a write error.
        mass.TextBox2.Text = ""
        Ui.Run(Sub() mass.Button1.PerformClick())
        Assert.Equal("ファイルエラー|計算結果ファイルに書き込めません！", Ui.Said.Single())
    End Sub

    <Fact>
    Public Sub BackupOptionIsKeptAcrossStarts()
        ' A second RotFVMenu has to read the toggled backup option. The final click restores the
        ' option for the tests that follow.
        Dim before As Boolean = Main.MenuItem2.Checked
        Ui.Run(Sub() Main.MenuItem2.PerformClick())
        Dim again As New RotFVMenu()
        Ui.Run(Sub() again.Show())
        Assert.Equal(Not before, again.MenuItem2.Checked)
        Assert.Equal(If(before, 0, 1), KdataBackup)
        Ui.Run(Sub() again.MenuItem2.PerformClick())
    End Sub
End Class
