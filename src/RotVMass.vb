' Computes the mass of each part of a rotor model and the X coordinate of its centre of gravity,
' then writes the results to a report file. Button1 first checks that the input path can be
' opened, then loads it with DfileInputU and runs CalcExe. CalcExe resets the shared totals and
' runs ElemCalc, then DiscCalc and WheelCalc when those parts exist, then ResFile1U. The three
' calculation routines add into WTotal and Rmoment, so the reset in CalcExe must come before them.
' Button3 and Button4 tell a confirmed dialog from a cancelled one through KfileOK, which only the
' FileOk handlers set to 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Public Class RotVMass

    ''' <summary>
    ''' Path that ResFile1U opens for writing; it comes from TextBox2, or from FileName's output
    ''' with "-Mass.rep" appended.
    ''' </summary>
    Dim Fz As String
    ''' <summary>
    ''' WTotal is the running total mass and Rmoment the running sum of mass times axial position;
    ''' XGS is their quotient.
    ''' </summary>
    Dim Rmoment, WTotal, XGS As Single
    ''' <summary>
    ''' Per-part masses filled from index 1 upward; index 0 is never used.
    ''' </summary>
    Dim RMass() As Single
    Dim DiscMass() As Single
    Dim WheelMass() As Single

    '****** CalcExe ****************************************************************
    '*  各部質量計算の実行
    '*******************************************************************************
    Private Sub CalcExe()
        '*
        ReDim RMass(Nelem)
        ' ReDim reallocates, so masses from an earlier run are discarded; each array runs from 0
        ' to its count.
        ReDim DiscMass(Ndisc)
        ReDim WheelMass(Nwheel)
        ' The calculation routines only add to these totals, so a second run would double-count
        ' without this reset.
        WTotal = 0
        Rmoment = 0
        Call ElemCalc()
        If Ndisc > 0 Then Call DiscCalc()
        If Nwheel > 0 Then Call WheelCalc()
        ' Example: 2 at x=1 and 6 at x=3 give Rmoment 20 and WTotal 8, so XGS is 2.5; with zero
        ' total mass, Single division yields NaN or infinity rather than raising.
        XGS = Rmoment / WTotal
        Call ResFile1U()
        Me.Label2.Visible = False
        '
    End Sub

    '****** DiscCalc ***************************************************************
    '*  剛性円板の質量計算
    '*******************************************************************************
    Private Sub DiscCalc()
        '*
        Dim KP As Integer
        Dim mm, I1, I2, Isum As Single
        Dim D1, D2, Thick, rho, WT As Single
        '
        For KP = 1 To Ndisc
            ' Columns in use: 1 density, 2 outer diameter, 3 inner diameter, 4 axial thickness.
            ' Example: D1 0.2, D2 0.05, thickness 0.01, rho 7850 give an annulus area of about
            ' 0.02945 and a mass of about 2.31.
            D1 = DiscData(KP, 2)
            D2 = DiscData(KP, 3)
            Thick = DiscData(KP, 4)
            ' *** 軸方向円板 *** 
            I1 = PI / 4 * D1 ^ 2
            I2 = PI / 4 * D2 ^ 2
            Isum = I1 - I2
            rho = DiscData(KP, 1)
            WT = rho * Isum * Thick
            DiscMass(KP) = WT
            WTotal = WTotal + WT
            ' The whole disc mass acts at the X coordinate of node KPdisc(KP).
            mm = WT * Xdata(KPdisc(KP))
            Rmoment = Rmoment + mm
        Next
        '
    End Sub

    '****** ElemCalc ***************************************************************
    '*  線分要素の計算
    '*******************************************************************************
    Private Sub ElemCalc()
        '*
        Dim MatN As Integer
        Dim KN As Integer
        Dim SecArea, xcom, ElemL As Single
        Dim Rho As Single
        Dim Dia, Tube As Single
        Dim mm1, mm As Single
        '*
        For KN = 1 To Nelem
            ' *** 材料番号 ***
            MatN = NumMat(KN)
            ' *** 質量密度 ***
            Rho = DataMat(MatN, 3)
            ' *** 断面形状 ***
            Dia = DataMat(MatN, 4)
            ' DataMat columns in use are 3 density, 4 outer diameter and 5 inner diameter; an
            ' inner diameter of 0 selects the solid section.
            Tube = DataMat(MatN, 5)
            '*** 質量の計算 ***
            If Tube = 0 Then
                ' *** 円柱 *** 
                SecArea = PI / 4 * Dia ^ 2
            Else
                ' *** 円管 *** 
                SecArea = PI / 4 * (Dia ^ 2 - Tube ^ 2)
            End If
            ' Element KN spans nodes KN and KN+1, so Xdata needs Nelem+1 coordinates; if a
            ' coordinate decreases, the length, and thus the mass, is negative.
            ElemL = Xdata(KN + 1) - Xdata(KN)
            mm1 = Rho * SecArea * ElemL
            RMass(KN) = mm1
            WTotal = WTotal + mm1
            ' A uniform element's mass acts at its midpoint, so nodes at 0 and 0.5 put it at 0.25.
            xcom = 0.5 * (Xdata(KN + 1) + Xdata(KN))
            mm = mm1 * xcom
            Rmoment = Rmoment + mm
        Next
        '
    End Sub

    '****** ResFile1U **************************************************************
    '*  計算結果ファイルの出力
    '********************************************************************************
    Private Sub ResFile1U()
        '*
        Dim KP As Integer
        Dim KE As Integer
        Dim strbuf As String
        ' *** Open the file ***
        Dim objWriter As New System.IO.StreamWriter(Fz)
        '
        objWriter.WriteLine("＜＜各部質量の計算結果＞＞")
        objWriter.WriteLine(Title)
        strbuf = "［入力データファイル］," & Fm
        objWriter.WriteLine(strbuf)
        objWriter.WriteLine("-----------------------------------------------")
        objWriter.WriteLine("＜線分要素＞")
        strbuf = "要素番号、質量"
        objWriter.WriteLine(strbuf)
        For KE = 1 To (Nelem)
            ' Str puts a leading space before non-negative numbers; each line holds a part number
            ' and its mass, separated by a comma.
            strbuf = Str(KE) & ",  " & Str(RMass(KE))
            objWriter.WriteLine(strbuf)
        Next
        If Ndisc > 0 Then
            objWriter.WriteLine("＜剛性円板＞")
            strbuf = "円板番号、質量"
            objWriter.WriteLine(strbuf)
            For KP = 1 To Ndisc
                strbuf = Str(KP) & ",  " & Str(DiscMass(KP))
                objWriter.WriteLine(strbuf)
            Next
        End If
        If Nwheel > 0 Then
            objWriter.WriteLine("＜剛性円輪＞")
            strbuf = "円輪番号、質量"
            objWriter.WriteLine(strbuf)
            For KP = 1 To Nwheel
                strbuf = Str(KP) & ",  " & Str(WheelMass(KP))
                objWriter.WriteLine(strbuf)
            Next
        End If
        ' Totals follow all part sections, and "END" closes the report.
        strbuf = "＜総質量＞," & Str(WTotal)
        objWriter.WriteLine(strbuf)
        strbuf = "＜重心のX座標＞," & Str(XGS)
        objWriter.WriteLine(strbuf)
        objWriter.WriteLine("END")
        '
        objWriter.Close()
    End Sub

    '****** WheelCalc **************************************************************
    '*  剛性円輪の質量計算
    '*******************************************************************************
    Private Sub WheelCalc()
        '*
        Dim KP, N, LN As Integer
        Dim mm As Single
        Dim WTsum As Single
        Dim I1, I2, Isum, WT, Eps As Single
        Dim Rout, Rin, Thick1, Thick2, ThickL As Single
        Dim PLR1 As Single
        '*
        For KP = 1 To Nwheel
            ' *** 合計値の初期化 ***
            WTsum = 0
            ' *** 判定ゼロを決定 ***
            Eps = WheelData(KP, 3) * 0.0001
            ' *** データの取り出し ***
            PLR1 = WheelData(KP, 1)
            ' *** 外半径の決定 ***
            For LN = 1 To 5
                ' Up to five axial segments are summed. Segment 1 is the middle section, with
                ' length column 3 minus columns 6 and 7, outer value 8 and inner 9. Segment 2 has
                ' length 4, outer 10, inner 9. Segment 3 has length 5, outer 11, inner 9. Segment
                ' 4 has length 6, outer 8, inner 12. Segment 5 has length 7, outer 8, inner 13.
                N = 0
                If LN = 1 Then
                    ' *** 軸方向長さの決定 ***
                    Thick1 = WheelData(KP, 6)
                    Thick2 = WheelData(KP, 7)
                    ' Example: total 0.1 with ends 0.02 and 0.03 leaves 0.05, which is above
                    ' 0.00001, so the segment counts.
                    ThickL = WheelData(KP, 3) - Thick2 - Thick1
                    If ThickL > Eps Then
                        N = 1
                        Rout = WheelData(KP, 8)
                        Rin = WheelData(KP, 9)
                    End If
                ElseIf LN = 2 Then
                    ThickL = WheelData(KP, 4)
                    If ThickL > 0 Then
                        N = 1
                        Rout = WheelData(KP, 10)
                        Rin = WheelData(KP, 9)
                    End If
                ElseIf LN = 3 Then
                    ThickL = WheelData(KP, 5)
                    If ThickL > 0 Then
                        N = 1
                        Rout = WheelData(KP, 11)
                        Rin = WheelData(KP, 9)
                    End If
                ElseIf LN = 4 Then
                    ThickL = WheelData(KP, 6)
                    If ThickL > 0 Then
                        N = 1
                        Rout = WheelData(KP, 8)
                        Rin = WheelData(KP, 12)
                    End If
                ElseIf LN = 5 Then
                    ThickL = WheelData(KP, 7)
                    If ThickL > 0 Then
                        N = 1
                        Rout = WheelData(KP, 8)
                        Rin = WheelData(KP, 13)
                    End If
                End If
                ' N stays 0 for a segment of non-positive length; Rout and Rin keep stale values
                ' then but are not used.
                If (N > 0) Then
                    ' *** 軸方向長さに分けて計算 *** 
                    ' *** 質量の計算 ***
                    I1 = PI / 4 * Rout ^ 2
                    I2 = PI / 4 * Rin ^ 2
                    Isum = I1 - I2
                    ' Segment mass is column 1 times pi/4 times (Rout squared minus Rin squared)
                    ' times length.
                    WT = PLR1 * Isum * ThickL
                    WTsum = WTsum + WT
                End If
            Next
            WheelMass(KP) = WTsum
            WTotal = WTotal + WTsum
            ' The summed wheel mass acts at the X coordinate of node KPwheel(KP).
            mm = WTsum * Xdata(KPwheel(KP))
            Rmoment = Rmoment + mm
            '
        Next
        '
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        Fz = TextBox2.Text
        Dim InFile As StreamReader
        Try
            ' The reader is opened only to prove that the path can be read, and is closed at once.
            InFile = New StreamReader(Fm)
            InFile.Close()
        Catch
            KfileOK = 0
            MsgBox("構造ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        Me.Label2.Visible = True
        Dim IR As Integer = 0
        Try
            Call DfileInputU(Fm)
        Catch ex As Exception
            IR = -1
        End Try
        If IR < 0 Then
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        ' Any exception in CalcExe, from calculation or from writing, shows this same message.
        Try
            ' The report file is written at the end of CalcExe.
            Call CalcExe()
        Catch ex As Exception
            Me.Label2.Visible = False
            MsgBox("計算結果ファイルに書き込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End Try
        ' On success, the totals are shown and the form closes.
        MsgBox("計算が終了しました。" _
               & vbCrLf & "＜総質量＞" & Str(WTotal) & vbCrLf & "＜重心のX座標＞" & Str(XGS), MsgBoxStyle.OkOnly, "計算確認")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim strbuf4 As String = ""
        ' Cleared before the dialog opens, so it is 1 afterwards only if FileOk fired; a cancel
        ' leaves it at 0.
        KfileOK = 0
        'ファイルの種類の指定
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        'ダイアログボックスに最初に表示するファイル名
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        'ダイアログボックスを表示する
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm = "" Then Exit Sub
            Call FileName(Fm, strbuf4)
            ' The report path is FileName's output plus "-Mass.rep", so "rotor" becomes
            ' "rotor-Mass.rep".
            Fz = strbuf4 & "-Mass.rep"
            TextBox2.Text = Fz
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim strbuf3 As String = ""
        ' Fz is overwritten even if this dialog is then cancelled; Button1 rereads TextBox2, so
        ' the text box decides the path used.
        If Fm <> "" Then
            Call FileName(Fm, strbuf3)
            Fz = strbuf3 & "-Mass.rep"
        End If
        KfileOK = 0
        'ファイルの種類の指定
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        'ダイアログボックスに最初に表示するファイル名
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fz
        'ファイルが存在しないとき警告を表示するようにする
        SaveFileDialog1.CreatePrompt = True
        '既に存在するファイル名が指定されたとき警告を表示する
        SaveFileDialog1.OverwritePrompt = True
        'ダイアログボックスを表示する
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fz = SaveFileDialog1.FileName
            TextBox2.Text = Fz
        End If
    End Sub

    Private Sub RotVMass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label2.Visible = False

        Dim strbuf3 As String = ""
        ' TmpFileIn is tried only when no input path is set yet; if the path is still empty
        ' afterwards, the report box is cleared.
        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
        If Fm <> "" Then
            Call FileName(Fm, strbuf3)
            Fz = strbuf3 & "-Mass.rep"
            TextBox2.Text = Fz
        Else
            TextBox2.Text = ""
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' FileOk fires only when the user confirms a name, which is how Button3 detects a real
        ' choice.
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' Same flag as the open dialog; Button4 clears it before showing this dialog.
        KfileOK = 1
    End Sub
End Class
