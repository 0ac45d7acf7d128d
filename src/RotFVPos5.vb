' Sets up a result-view form: on load it reads the revolution range (minimum, maximum, step count)
' from the result file Fy, then lets the user pick a step number that is mapped linearly onto that
' range. Button1 then opens a follow-on form chosen by KindPost, while Button3 shows a block of
' summary lines taken from the same file and keeps it in Res. Everything works through shared
' variables such as KindPost, Kvalue, MeshRev, RevMin, RevMax, KmeshDisp and RevDisp, so the
' load-time read must succeed before either button gives meaningful values.
Option Explicit On
Public Class RotFVPos5
    Dim Res As String
    '
    Private Sub CfileInput1U(ByRef ik As Integer, ByVal fxx As String)
        Dim FR As System.IO.StreamReader
        Dim LData As String
        '
        ik = 0        'Ok
        Try
            FR = New System.IO.StreamReader(fxx)
            '
            LData = FR.ReadLine()
            LData = FR.ReadLine()
            LData = FR.ReadLine()
            '
            LData = FR.ReadLine()
            Dim DelimiChars() As Char = {","c}
            Dim StrArray() As String = LData.Split(DelimiChars)
            RevMin = CSng(StrArray(1))
            RevMax = CSng(StrArray(2))
            MeshRev = CInt(StrArray(3))
            '
            FR.Close()
        Catch ex As Exception
            ' FR is still Nothing when the constructor itself failed.
            If FR IsNot Nothing Then FR.Close()
            ik = -1   'Data Error
            MsgBox("計算結果ファイルのデータが不適合です！", MsgBoxStyle.OkOnly, "データエラー")
        End Try
    End Sub
    '
    Private Sub ResMaxDataU()
        Dim LData As String
        Dim j As Integer
        Dim n1 As Integer
        Dim n2 As Integer
        Dim FR As System.IO.StreamReader
        '
        FR = New System.IO.StreamReader(Fy)
        ' Both branches first discard the line right after the heading. Other kinds then keep the
        ' next 6 lines, while KindPost 2 skips those 6 and keeps the 9 lines after them.
        n1 = 5
        n2 = 8
        ' Reading continues until this heading line. A file without it leaves Res empty.
        Do
            LData = FR.ReadLine()
        Loop Until LData = "＜各回転数最大変位時の集計＞" Or LData Is Nothing
        If LData Is Nothing Then
            FR.Close()
            Exit Sub
        End If
        '
        LData = FR.ReadLine()
        If KindPost = 2 Then
            For j = 1 To n1
                LData = FR.ReadLine()
            Next
            LData = FR.ReadLine()
            Res = LData
            For j = 1 To n2
                LData = FR.ReadLine()
                Res = Res + vbCrLf + LData
            Next
        Else
            Res = LData
            For j = 1 To n1
                LData = FR.ReadLine()
                Res = Res + vbCrLf + LData
            Next
        End If
        FR.Close()
    End Sub

    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ik As Integer
        '
        KmeshDisp = Val(TextBox1.Text)
        ' Steps above MeshRev are capped at MeshRev, and below 0 at 0, instead of being rejected.
        If KmeshDisp > MeshRev Then KmeshDisp = MeshRev
        If KmeshDisp < 0 Then KmeshDisp = 0
        ' This guards the division; with no steps every choice maps to RevMin.
        If MeshRev = 0 Then
            RevDisp = RevMin
        Else
            RevDisp = RevMin + (RevMax - RevMin) * KmeshDisp / MeshRev
        End If
        '
        If KindPost = 2 Then
            If RadioButton1.Checked Then
                Kvalue = 1
            ElseIf RadioButton2.Checked Then
                Kvalue = 2
            ElseIf RadioButton3.Checked Then
                Kvalue = 3
            Else
                Kvalue = 4
            End If
        End If
        '
        If ik = 0 Then
            ' Every view starts from the whole model, so a zoom in one view does not narrow the next.
            Npoint = Nelem + 1
            Elem3DPrep()
            ' Tdisp is sized from the reset Npoint, after Elem3DPrep has run with it.
            ReDim Tdisp(Npoint, 2)
            Select Case KindPost
                ' KindPost 4 opens no form.
                Case 4
                Case 1
                    Dim RotFVPos6 As New RotFVPos6()
                    RotFVPos6.Show()
                Case 2
                    Dim RotFVPos3 As New RotFVPos3()
                    RotFVPos3.Show()
                Case 3
                    Dim RotFVPos9 As New RotFVPos9()
                    RotFVPos9.Show()
                Case 5
                    Dim RotFVPos7 As New RotFVPos7()
                    RotFVPos7.Show()
            End Select
        Else
            MsgBox("結果ファイルに対象データがありません！", MsgBoxStyle.OkOnly, "データエラー")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Res acts as a cache, so the file is read only until a block is found; if the heading is
        ' missing, every click scans the file again.
        If Res = "" Then ResMaxDataU()
        If Res = "" Then
            MsgBox("結果ファイルに対象データがありません！", MsgBoxStyle.OkOnly, "データエラー")
        Else
            MsgBox(Res, MsgBoxStyle.OkOnly, "最大値データ")
        End If

    End Sub

    Private Sub RotFVPos5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ik As Integer
        '
        Select Case KindPost
            Case 1
                Label1.Text = "変位図の仕様設定"
                GroupBox1.Visible = False
            Case 2
                Label1.Text = "応力図の仕様設定"
                ' An unset Kvalue defaults to 3, so the third radio button starts checked. The
                ' option group stays visible only for kind 2, and kind 4 leaves the label
                ' unchanged.
                If Kvalue = 0 Then
                    Kvalue = 3
                End If
                '
                Select Case Kvalue
                    Case 1
                        RadioButton1.Checked = True
                    Case 2
                        RadioButton2.Checked = True
                    Case 3
                        RadioButton3.Checked = True
                    Case 4
                        RadioButton4.Checked = True
                End Select
            Case 3
                Label1.Text = "アニメーションの仕様設定"
                GroupBox1.Visible = False
            Case 5
                Label1.Text = "グラフデータの仕様設定"
                GroupBox1.Visible = False
        End Select
        '
        Call CfileInput1U(ik, Fy)
        If ik = 0 Then   'Ok
            Npoint = Nelem + 1
            '
            Label4.Text = "回転数No.（0～" & Str(MeshRev) & "）"
            ' The default step is MeshRev, which maps to RevMax, so Label7 shows RevMax to match.
            KmeshDisp = MeshRev
            TextBox1.Text = LTrim(Str(KmeshDisp))
            Label7.Text = "上記の回転数は" & Str(RevMax)
            Label6.Text = "［回転数範囲］" & Str(RevMin) & "～" & Str(RevMax)
            '
        Else              'No Data
            Dim RotFVPost As New RotFVPost()
            RotFVPost.Show()
            Me.Close()
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Unlike Button1, an out-of-range step is rejected here instead of capped, though
        ' KmeshDisp keeps the rejected value. Enter only updates the displayed revolution and
        ' opens no view.
        If e.KeyChar = ControlChars.Cr Then
            KmeshDisp = Val(TextBox1.Text)
            If KmeshDisp > MeshRev Or KmeshDisp < 0 Then
                MsgBox("回転数No.が間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
                Exit Sub
            End If
            If MeshRev = 0 Then
                RevDisp = RevMin
            Else
                RevDisp = RevMin + (RevMax - RevMin) * KmeshDisp / MeshRev
            End If

            Label7.Text = "上記の回転数は" & Str(RevDisp)
        End If
    End Sub
End Class
