''' <summary>
''' Collects the speed range, mesh count, iteration limit and tolerance for a calculation, checks
''' them, loads the model file and then opens the calculation form. All values live in the shared
''' Rahm3VCom state. On load the fields are filled from that state, and earlier settings are
''' restored from a temp file in DirOpen when its first line matches the current model path. The run
''' button writes the settings back to that file. The two FileOk handlers set KfileOK to 1, which
''' the browse buttons read after ShowDialog returns to tell a confirmed choice from a cancel.
''' </summary>
Public Class RotFVCalc

    ''' <summary>
    ''' Path of the settings temp file; it is set in the Load handler and written by the run button.
    ''' </summary>
    Dim Fx As String


    ''' <summary>
    ''' Sets kh to -1 when either speed is zero or negative, or when the minimum exceeds the
    ''' maximum. A negative mesh count is clamped to 0 in shared state. A nonzero mesh with equal
    ''' bounds also fails: 1000 to 1000 with MeshRev 5 is rejected, while MeshRev 0 passes.
    ''' </summary>
    Private Sub DataCheck2(ByRef kh As Integer)
        kh = 0
        If Rahm3VCom.RevMin <= 0 Or Rahm3VCom.RevMax <= 0 Then
            kh = -1
            Exit Sub
        End If
        If Rahm3VCom.RevMin > Rahm3VCom.RevMax Then
            kh = -1
            Exit Sub
        End If
        If Rahm3VCom.MeshRev < 0 Then Rahm3VCom.MeshRev = 0
        If Rahm3VCom.MeshRev > 0 And Rahm3VCom.RevMin = Rahm3VCom.RevMax Then kh = -1

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Rahm3VCom.Fm = TextBox1.Text
        Rahm3VCom.Fy = TextBox2.Text
        ' Val gives 0 for non-numeric text, so a blank speed field fails DataCheck2 instead of
        ' throwing.
        Rahm3VCom.RevMin = Val(TextBox3.Text)
        Rahm3VCom.RevMax = Val(TextBox4.Text)
        Rahm3VCom.MeshRev = Val(TextBox5.Text)

        DataCheck2(i)
        If i < 0 Then
            MsgBox("回転数の設定が間違っています！", vbOKOnly, "データ入力エラー")
            Exit Sub
        End If
        Rahm3VCom.NKmax = Val(TextBox6.Text)
        Rahm3VCom.EpsCalc = Val(TextBox7.Text)
        If Rahm3VCom.NKmax < 1 Then
            MsgBox("最大計算繰返し回数が設定されていません！", vbOKOnly, "入力エラー")
            Exit Sub
        End If
        If Rahm3VCom.EpsCalc <= 0 Then
            Rahm3VCom.EpsCalc = 0.005
        End If

        i = 0
        Dim kchk As Integer
        Try 'モデルデータ設定
            ' Any exception while loading becomes i = -1, which clears KfileOK and stops before
            ' anything is written.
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

        ' Written only after the model loads, in the order Load reads back; the model path on the
        ' first line acts as the key for restoring the rest.
        Dim fout As New System.IO.StreamWriter(Fx)
        fout.WriteLine(Rahm3VCom.Fm)
        fout.WriteLine(Rahm3VCom.RevMin)
        fout.WriteLine(Rahm3VCom.RevMax)
        fout.WriteLine(Rahm3VCom.MeshRev)
        fout.WriteLine(Rahm3VCom.NKmax)
        fout.WriteLine(Rahm3VCom.EpsCalc)
        fout.Close()

        ' The calculation form opens only when DataCheck returns kchk 0, but this form closes in
        ' either case.
        Rahm3VCom.DataCheck(0, kchk)


        If kchk = 0 Then
            Dim frVcal As New RotFVCal3
            frVcal.Show()
        End If
        MyBase.Close()



    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        MyBase.Close()
    End Sub


    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Dtitle As String
        Dtitle = ""

        Rahm3VCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Rahm3VCom.Fm
        ' The dialog's return value is ignored; KfileOK, set to 1 by the FileOk handler, shows
        ' whether a file was chosen.
        OpenFileDialog1.ShowDialog()

        If Rahm3VCom.KfileOK > 0 Then
            Rahm3VCom.Fm = OpenFileDialog1.FileName
            TextBox1.Text = Rahm3VCom.Fm

            If Rahm3VCom.Fm <> "" Then
                Call Rahm3VCom.FileName(Rahm3VCom.Fm, Dtitle)
                ' The report name is the title that FileName extracts from the model path plus
                ' ".rep".
                Rahm3VCom.Fy = Dtitle + ".rep"
                TextBox2.Text = Rahm3VCom.Fy
            End If

            Try
                '入力データファイルオープン確認 
                Dim srh As New System.IO.StreamReader(Rahm3VCom.Fm)
                srh.Close()

            Catch ex As Exception
                Rahm3VCom.KfileOK = 0
                MsgBox("入力データファイルが開けません。", vbOKOnly, "オープンエラー")
            End Try

        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Dtitle As String
        Dtitle = ""

        ' Proposes a report name derived from the current model file as the dialog's starting
        ' name.
        If Rahm3VCom.Fm <> "" Then
            Call Rahm3VCom.FileName(Rahm3VCom.Fm, Dtitle)
            Rahm3VCom.Fy = Dtitle + ".rep"
        End If

        Rahm3VCom.KfileOK = 0

        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Rahm3VCom.Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        ' Fy and its text box change only when the save dialog was confirmed.
        If Rahm3VCom.KfileOK > 0 Then
            Rahm3VCom.Fy = SaveFileDialog1.FileName
            TextBox2.Text = Rahm3VCom.Fy
        End If

    End Sub

    Private Sub RotFVCalc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Fwork As String
        Dim Dtitle As String
        Fwork = ""
        Dtitle = ""

        ' With no model path in shared state, TmpFileIn is asked to supply one before the fields
        ' are filled.
        If Rahm3VCom.Fm = "" Then
            Call Rahm3VCom.TmpFileIn()
        End If
        TextBox1.Text = Rahm3VCom.Fm
        If Rahm3VCom.Fm <> "" Then
            Call Rahm3VCom.FileName(Rahm3VCom.Fm, Dtitle)
            Rahm3VCom.Fy = Dtitle + ".rep"
            TextBox2.Text = Rahm3VCom.Fy
        Else
            TextBox2.Text = ""
        End If
        Fx = Rahm3VCom.DirOpen + "\RotFVCal.tmp"

        Dim srh As System.IO.StreamReader = Nothing
        Try
            'コマンド入力ファイルオープン確認 
            srh = New System.IO.StreamReader(Fx)
            Fwork = srh.ReadLine()
            ' Saved values are used only for the same model; otherwise the current shared values
            ' stay. A parse error jumps to Catch and keeps any values already read.
            If Fwork = Rahm3VCom.Fm Then
                Rahm3VCom.RevMin = CSng(srh.ReadLine())
                Rahm3VCom.RevMax = CSng(srh.ReadLine())
                Rahm3VCom.MeshRev = CInt(srh.ReadLine())
                Rahm3VCom.NKmax = CInt(srh.ReadLine())
                Rahm3VCom.EpsCalc = CSng(srh.ReadLine())
            End If
            srh.Close()

        Catch
            ' The file is closed here too, so that 設定 can write it again.
            If srh IsNot Nothing Then srh.Close()
        End Try

        TextBox3.Text = LTrim(Str(Rahm3VCom.RevMin))
        TextBox4.Text = LTrim(Str(Rahm3VCom.RevMax))
        TextBox5.Text = LTrim(Str(Rahm3VCom.MeshRev))
        ' NKmax 0 counts as unset, so both the limit and the tolerance take defaults 20 and 0.005.
        If Rahm3VCom.NKmax = 0 Then
            Rahm3VCom.NKmax = 20
            Rahm3VCom.EpsCalc = 0.005
        End If
        TextBox6.Text = LTrim(Str(Rahm3VCom.NKmax))
        TextBox7.Text = LTrim(Str(Rahm3VCom.EpsCalc))


    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Rahm3VCom.KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Rahm3VCom.KfileOK = 1
    End Sub

End Class
