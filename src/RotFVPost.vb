''' <summary>
''' The step before RotFVPos5 for every 後処理 item: it names the model file Fm and the
''' result file Fy, loads the model that the result was computed from, and opens RotFVPos5.
''' </summary>
Public Class RotFVPost

    ''' <summary>
    ''' Both names go into the shared Fm and Fy before the load is tried, so they stay changed even
    ''' when the load fails. Any exception from DfileInputU sets i to -1, clears KfileOK, shows an
    ''' error and leaves this form open. Only a successful load reaches TmpFileOut and RotFVPos5.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Rahm3VCom.Fm = TextBox1.Text
        Rahm3VCom.Fy = TextBox2.Text

        i = 0
        Try 'モデルデータ設定
            Rahm3VCom.DfileInputU(Rahm3VCom.Fm)
        Catch ex As Exception
            i = -1
        End Try
        If i < 0 Then
            Rahm3VCom.KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", vbOKOnly, "ファイルエラー")
            Exit Sub
        End If
        Rahm3VCom.TmpFileOut()

        Dim frPos5 As New RotFVPos5
        frPos5.Show()
        MyBase.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' KfileOK is cleared before the dialog opens, and only the FileOk handler sets it back to 1. A
    ''' cancelled dialog therefore leaves Fm and TextBox1 unchanged.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Rahm3VCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Rahm3VCom.Fm
        OpenFileDialog1.ShowDialog()
        If Rahm3VCom.KfileOK > 0 Then
            Rahm3VCom.Fm = OpenFileDialog1.FileName
            TextBox1.Text = Rahm3VCom.Fm
        End If
    End Sub

    ''' <summary>
    ''' The result file is picked the same way as the model file. KfileOK is reset, and Fy is
    ''' replaced only when FileOk fires.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Rahm3VCom.KfileOK = 0
        OpenFileDialog2.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        OpenFileDialog2.FilterIndex = 2
        OpenFileDialog2.FileName = Rahm3VCom.Fy
        OpenFileDialog2.ShowDialog()
        If Rahm3VCom.KfileOK > 0 Then
            Rahm3VCom.Fy = OpenFileDialog2.FileName
            TextBox2.Text = Rahm3VCom.Fy
        End If
    End Sub

    Private Sub RotFVPost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Dtitle As String = ""

        ' KindPost 1 to 5 picks the heading. Any other value leaves Label1 with its designed text.
        Select Case Rahm3VCom.KindPost
            Case 1
                Label1.Text = "変位図の作画"
            Case 2
                Label1.Text = "応力図の作画"
            Case 3
                Label1.Text = "アニメーション"
            Case 4
                Label1.Text = "解析結果の主要値表示"
            Case 5
                Label1.Text = "グラフデータの作成"
        End Select

        ' The temp file is read only when no model is named yet, so a model chosen earlier in the
        ' session takes precedence.
        If Rahm3VCom.Fm = "" Then
            Call Rahm3VCom.TmpFileIn()
        End If
        TextBox1.Text = Rahm3VCom.Fm
        ' The result file kept in the temp file is shown; without one it is named after the model.
        If Rahm3VCom.Fy = "" And Rahm3VCom.Fm <> "" Then
            Call Rahm3VCom.FileName(Rahm3VCom.Fm, Dtitle)
            Rahm3VCom.Fy = Dtitle + ".rep"
        End If
        TextBox2.Text = Rahm3VCom.Fy
    End Sub

    ''' <summary>
    ''' Both file dialogs signal acceptance through the one shared KfileOK flag that the button
    ''' handlers test.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Rahm3VCom.KfileOK = 1
    End Sub

    Private Sub OpenFileDialog2_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk
        Rahm3VCom.KfileOK = 1
    End Sub

End Class
