Imports System.IO

''' <summary>コピー印刷 of the three drawings, to the stand-in printer (stubs/printer).</summary>
Public Class PrintTests
    Inherits ProgramTest

    <Fact>
    Public Sub StructureDrawingPrintsToTheDefaultPrinter()
        Ui.Run(Sub() DfileInputU(Example))
        Ui.Run(Sub() Main.MenuFile4.PerformClick())
        Dim draw As RotFVDraw = Ui.Open(Of RotFVDraw)()
        Ui.Run(Sub() draw.Button1.PerformClick())
        Console.WriteLine(String.Join(";", Ui.Said))
    End Sub
End Class
