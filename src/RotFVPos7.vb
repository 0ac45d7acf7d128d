''' <summary>
''' Graph data: one row per speed step of the result file Fy, with the speed and the chosen value
''' at each of up to 20 nodes. KindGraph 1 takes the displacement amplitude (＜変位関係＞), 2 the
''' stress (＜力・応力等＞); KvalueG 1 to 4 is the component.
''' </summary>
Public Class RotFVPos7

    ''' <summary>
    ''' Builds the whole file text in res, so nothing is written when the result file fails to read.
    ''' A stress node takes the larger of the two element ends that meet there.
    ''' </summary>
    Private Sub GraphDataU(ByRef res As String)
        Dim bufa As String, buf() As String, row As String = ""
        Dim vmax(Npoint) As Single, vtxt(Npoint) As String
        Dim i, k, n, m As Integer
        Dim sr As New System.IO.StreamReader(Fy)

        Try
            res = "回転数"
            For k = 1 To NPgraph
                If KindGraph = 1 Then
                    res = res & "," & Choose(KvalueG, "Ry", "Rz", "θy", "θz")
                Else
                    res = res & "," & Choose(KvalueG, "τy", "τz", "σby", "σbz")
                End If
                res = res & " 節点" & Str(KPgraph(k))
            Next k
            Do
                bufa = sr.ReadLine()
                If bufa = "＜各回転数最大変位時の集計＞" Then Exit Do
                buf = bufa.Split(","c)
                If buf(0) = "回転数" Then
                    row = Trim(buf(1))
                ElseIf (buf(0) = "＜変位関係＞" And KindGraph = 1) Or (buf(0) = "＜力・応力等＞" And KindGraph = 2) Then
                    bufa = sr.ReadLine()
                    m = Npoint
                    If KindGraph = 2 Then m = 2 * Nelem
                    For i = 1 To Npoint
                        vtxt(i) = ""
                    Next i
                    ' Displacement rows are node, then amplitude and angle per component; stress rows
                    ' are element, node, four forces, then the four stresses.
                    For i = 1 To m
                        buf = sr.ReadLine().Split(","c)
                        If KindGraph = 1 Then
                            vtxt(i) = Trim(buf(2 * KvalueG - 1))
                        Else
                            n = CInt(buf(1))
                            If vtxt(n) = "" OrElse CSng(buf(5 + KvalueG)) > vmax(n) Then
                                vmax(n) = CSng(buf(5 + KvalueG)) : vtxt(n) = Trim(buf(5 + KvalueG))
                            End If
                        End If
                    Next i
                    For k = 1 To NPgraph
                        row = row & "," & vtxt(KPgraph(k))
                    Next k
                    res = res & vbCrLf & row
                End If
            Loop
        Finally
            sr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the node list and the choices. kh is -1 when there is no node, more than 20, or one
    ''' outside 1 to Npoint.
    ''' </summary>
    Private Sub ParamInp(ByRef kh As Integer)
        Dim buf() As String, i As Integer
        kh = 0
        If RadioButton1.Checked Then KindGraph = 1 Else KindGraph = 2
        For i = 1 To 4
            If CType(GroupBox2.Controls("RadioButton" & LTrim(Str(i + 2))), RadioButton).Checked Then KvalueG = i
        Next i
        Fgraph = TextBox2.Text
        buf = TextBox1.Text.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
        If buf.Length < 1 Or buf.Length > 20 Then kh = -1 : Exit Sub
        For i = 1 To buf.Length
            If Val(buf(i - 1)) < 1 Or Val(buf(i - 1)) > Npoint Then kh = -1 : Exit Sub
        Next i
        NPgraph = buf.Length
        For i = 1 To NPgraph
            KPgraph(i) = Val(buf(i - 1))
        Next i
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh As Integer, res As String = ""
        Call ParamInp(kh)
        If kh < 0 Then
            MsgBox("節点番号が間違っています！（1～" & LTrim(Str(Npoint)) & "、20個まで）", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        Try
            Call GraphDataU(res)
        Catch ex As Exception
            kh = -1
        End Try
        If kh < 0 Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        Dim sw As New System.IO.StreamWriter(Fgraph)
        sw.WriteLine(res)
        sw.Close()
        MsgBox("グラフデータをファイルへ保存しました。", MsgBoxStyle.OkOnly, "ファイル保存完了")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|グラフデータファイル(*.csv)|*.csv"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            TextBox2.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub RotFVPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer, fxb As String = ""
        ' The choices of the last graph are shown again; the first time, node 1 and Ry.
        If KindGraph = 2 Then RadioButton2.Checked = True Else RadioButton1.Checked = True
        If KvalueG < 1 Then KvalueG = 1
        CType(GroupBox2.Controls("RadioButton" & LTrim(Str(KvalueG + 2))), RadioButton).Checked = True
        If NPgraph < 1 Then NPgraph = 1 : KPgraph(1) = 1
        TextBox1.Text = LTrim(Str(KPgraph(1)))
        For i = 2 To NPgraph
            TextBox1.Text = TextBox1.Text & "," & LTrim(Str(KPgraph(i)))
        Next i
        Call FileName(Fy, fxb)
        TextBox2.Text = fxb & "-Graph.csv"
        Label3.Text = "（1～" & LTrim(Str(Npoint)) & "、カンマ区切りで20個まで）"
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
