Imports System.IO

''' <summary>データ > 構造の作画, and its データ設定モード through RotFVDraw1 and RotFVDraw2.</summary>
Public Class DrawTests
    Inherits ProgramTest

    Private Function OpenDrawing() As RotFVDraw
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile4.PerformClick())
        Return Ui.Open(Of RotFVDraw)()
    End Function

    ''' <summary>Right-clicks the middle of element 1 and takes choice 1 to 4 of RotFVDraw1.</summary>
    Private Function Edit(ByVal draw As RotFVDraw, ByVal choice As Integer) As DataTable
        Dim x As Single = 0.125F, y As Single = 0
        XYCalc(x, y)
        Ui.Run(Sub() Ui.Press(draw.PictureBox1, MouseButtons.Right, x, y))
        Assert.Equal(1, KmouseElem)
        Dim chooser As RotFVDraw1 = Ui.Open(Of RotFVDraw1)()
        Ui.Run(Sub() CType(chooser.Controls("Button" & choice), Button).PerformClick())
        Assert.Null(Ui.Open(Of RotFVDraw1)())
        Return CType(Ui.Open(Of RotFVDraw2)().DataGrid1.DataSource, DataTable)
    End Function

    ''' <summary>Stores the table shown with 設定.</summary>
    Private Sub Store()
        Ui.Run(Sub() Ui.Open(Of RotFVDraw2)().Button1.PerformClick())
        Assert.Null(Ui.Open(Of RotFVDraw2)())
    End Sub

    <Fact>
    Public Sub StructureDrawingShowsTheModel()
        Dim draw As RotFVDraw = OpenDrawing()
        Assert.Equal(Title, draw.Label1.Text)
        Assert.Equal(0.0F, XaxisMin, 3)
        Assert.Equal(1.0F, XaxisMax, 3)
        ' The disc (D 0.3) sets the height of the drawing.
        Assert.Equal(0.15F, YaxisMax, 3)
        AssertMouseKeepsItsPoints(draw, draw.PictureBox1)
    End Sub

    <Fact>
    Public Sub DataSettingModeEditsEachKindOfData()
        Dim draw As RotFVDraw = OpenDrawing()
        draw.CheckBox5.Checked = True
        ' 要素データ: e of element 1.
        Dim table As DataTable = Edit(draw, 1)
        Assert.Equal({"1", "1", "1", "2", "0", "0", "0", "0"}, table.Rows(0).ItemArray.Select(Function(v) CStr(v).Trim()).ToArray())
        table.Rows(0)(4) = ".0002"
        Store()
        Assert.Equal(0.0002F, DataElem(1, 1))
        ' 拘束節点: node 1's restraint, which frees Z.
        table = Edit(draw, 2)
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("1", CStr(table.Rows(0)(1)).Trim())
        table.Rows(0)(3) = "0"
        Store()
        Assert.Equal(0, Jdirect(1, 2))
        ' バネ支持: a new spring under node 2.
        table = Edit(draw, 3)
        Assert.Equal(1, table.Rows.Count)
        table.Rows(0)(1) = "2" : table.Rows(0)(2) = "-1000" : table.Rows(0)(3) = "-2000"
        Store()
        Assert.Equal({2, -1000.0F, -2000.0F}, {Nspring * KPspring(1), Cspring(1, 1), Cspring(1, 2)})
        ' 減衰: a new damper on node 1.
        table = Edit(draw, 4)
        Assert.Equal("減衰節点データの入力", Ui.Open(Of RotFVDraw2)().Label1.Text)
        table.Rows(0)(1) = "1" : table.Rows(0)(2) = "30" : table.Rows(0)(3) = "40"
        Store()
        Assert.Equal({1, 30.0F, 40.0F}, {Ndamp * KPdamp(1), Cdamp(1, 1), Cdamp(1, 2)})
    End Sub

    ''' <summary>Clicks a cell of a grid's last row, types a value and commits it as Enter does.</summary>
    Private Sub TypeInLastRow(ByVal grid As DataGridView, ByVal column As Integer, ByVal value As String)
        Dim cell As Rectangle = grid.GetCellDisplayRectangle(column, grid.Rows.Count - 1, False)
        Ui.Press(grid, MouseButtons.Left, cell.X + 5, cell.Y + 5)
        Ui.Press(grid, MouseButtons.Left, cell.X + 5, cell.Y + 5, "OnMouseUp")
        grid.BeginEdit(True)
        grid.EditingControl.Text = value
        GetType(DataGridView).GetMethod("ProcessEnterKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {Keys.Enter})
    End Sub

    <Fact>
    Public Sub LastRowOfEachGridTakesAnEntry()
        ' データ入力・修正: e of the last element.
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile1.PerformClick())
        Ui.Run(Sub() Ui.Open(Of RotFVDat1)().Button1.PerformClick())
        Dim grid As DataGridView = Ui.Open(Of RotFVDat2)().DataGrid1
        Ui.Run(Sub() TypeInLastRow(grid, 4, "7"))
        Dim table As DataTable = CType(grid.DataSource, DataTable)
        Assert.Equal(4, table.Rows.Count)
        Assert.Equal("7", table.Rows(3)(4))
        ' データ設定モード: the node of a new damper, in the blank row kept for it.
        Dim draw As RotFVDraw = OpenDrawing()
        draw.CheckBox5.Checked = True
        table = Edit(draw, 4)
        Ui.Run(Sub() TypeInLastRow(Ui.Open(Of RotFVDraw2)().DataGrid1, 1, "1"))
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal("1", table.Rows(0)(1))
    End Sub
End Class
