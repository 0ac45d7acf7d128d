''' <summary>
''' The 説明 window of the displacement, stress and animation views: how the mouse works there.
''' </summary>
Public Class MouseShift

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
