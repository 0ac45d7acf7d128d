''' <summary>
''' The chooser between a right click in データ設定モード and RotFVDraw2: it sets KmouseDset to the
''' data of element KmouseElem that is to be edited (1 element, 2 restraints, 3 springs, 4 dampers).
''' </summary>
Public Class RotFVDraw1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click
        KmouseDset = CInt(CType(sender, Button).Tag)
        Dim frmchild As New RotFVDraw2
        frmchild.Show()
        Me.Close()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    Private Sub RotFVDraw1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "要素番号" & Str(KmouseElem) & "（節点" & Str(KmouseElem) & "、" & Str(KmouseElem + 1) & "）"
    End Sub

End Class
