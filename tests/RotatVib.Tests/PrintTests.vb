Imports System.IO

''' <summary>
''' コピー印刷 of the three drawings goes to the default printer: with stubs/printer started, a PDF
''' of the page in ~/PDF.
''' </summary>
Public Class PrintTests
    Inherits ProgramTest

    ''' <summary>
    ''' New PDFs are looked for in the PDF folder of the user profile.
    ''' </summary>
    Private Shared ReadOnly Printed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    Private Sub AssertPrints(ByVal print As Button)
        ' PDFs already there are counted first, so any file added after the click counts as the
        ' new page.
        Dim before As Integer = If(Directory.Exists(Printed), Directory.GetFiles(Printed, "*.pdf").Length, 0)
        Ui.Run(Sub() print.PerformClick())
        Assert.Empty(Ui.Said)
        Dim waited As Integer = 0
        ' Polls every 100 ms until the count rises, giving up after 201 waits, about 20 s.
        Do Until Directory.Exists(Printed) AndAlso Directory.GetFiles(Printed, "*.pdf").Length > before OrElse waited > 200
            Threading.Thread.Sleep(100) : waited += 1
        Loop
        Dim newest As String = New DirectoryInfo(Printed).GetFiles("*.pdf").OrderBy(Function(f) f.LastWriteTimeUtc).Last().FullName
        ' A short pause lets the file finish being written before its header and size are read.
        Threading.Thread.Sleep(500)
        Assert.StartsWith("%PDF", File.ReadAllText(newest).Substring(0, 4))
        ' The file must start with %PDF and be over 5000 bytes.
        Assert.True(New FileInfo(newest).Length > 5000)
    End Sub

    <Fact>
    Public Sub EachDrawingPrintsItsPage()
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile4.PerformClick())
        AssertPrints(Ui.Open(Of RotFVDraw)().Button1)
        Calculate(Example, "2", "6", "2")
        For Each item As MenuItem In {Main.MenuDisp, Main.MenuStress}
            Ui.Run(Sub() item.PerformClick())
            Ui.Run(Sub() Ui.Open(Of RotFVPost)().Button1.PerformClick())
            ' Each pass leaves its view open, RotFVPos6 from the first item and RotFVPos3 from the
            ' second, and both are printed below.
            Ui.Run(Sub() Ui.Open(Of RotFVPos5)().Button1.PerformClick())
        Next
        AssertPrints(Ui.Open(Of RotFVPos6)().Button1)
        AssertPrints(Ui.Open(Of RotFVPos3)().Button1)
        Assert.True(Main.Visible)
    End Sub
End Class
