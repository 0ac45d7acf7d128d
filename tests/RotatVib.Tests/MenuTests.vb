''' <summary>
''' Checks that the main window starts visible with its title and its four top menus, and that 終了
''' with unsaved changes (KdataChange = 1) shows the warning naming the file and, answered No,
''' leaves the window open and the change flag still 1.
''' </summary>
Public Class MenuTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsMenus()
        Assert.True(Main.Visible)
        Assert.Contains("対称回転体の強制振動解析", Main.Label1.Text)
        Assert.Equal({"データ", "計算", "後処理", "終了"}, Main.MainMenu1.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text.Trim()).ToArray())
    End Sub

    <Fact>
    Public Sub EndWarnsOfUnsavedChangesAndStaysOnNo()
        KdataChange = 1 : Fm = Example
        Ui.Run(Sub() Main.MenuEnd.PerformClick(), "No")
        Assert.Equal("データ変更の警告|" & Example & "ファイルが変更されていますが、保存なしでよいですか？", Ui.Said.Single())
        Assert.True(Main.Visible)
        Assert.Equal(1, KdataChange)
    End Sub
End Class
