Imports System.IO

''' <summary>Reads the rows that RotFVCal3 writes under a heading of one speed step.</summary>
Friend Module Rep
    Public Function Rows(ByVal file As String, ByVal mesh As Integer, ByVal heading As String) As List(Of Double())
        Dim lines() As String = IO.File.ReadAllLines(file)
        ' The step marker is matched with spaces removed, then the first line equal to the heading
        ' after it is found; data rows start two lines below that heading.
        Dim i As Integer = Array.FindIndex(lines, Function(l) l.Replace(" ", "") = "回転数のメッシュ番号," & mesh)
        Do Until lines(i) = heading : i += 1 : Loop
        Dim result As New List(Of Double())
        i += 2
        ' Rows are read while the trimmed line starts with a digit, so a blank line, a text line
        ' or one opening with a sign ends them; values parse with the invariant culture.
        Do While lines(i).Length > 0 AndAlso (Char.IsDigit(lines(i).Trim()(0)))
            result.Add(lines(i).Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray())
            i += 1
        Loop
        Return result
    End Function
End Module
