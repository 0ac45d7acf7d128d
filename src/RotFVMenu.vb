''' <summary>
''' Main menu window that starts the program and opens every other window: data input and output,
''' calculation, post-processing views, drawing, X3D export and mass calculation. Choices reach the
''' opened forms only through shared variables set just before each form is created: InOut picks the
''' mode of AnalDat6, KindPost picks the view of RotFVPost, and Fm holds the file path. Many actions
''' first call DataStoreCheck and stop when Ret comes back as vbNo. The recent-file items UseFileA1
''' to UseFileA6 mirror UFileA(1) to UFileA(6), refreshed at load and on popup after KnewUFileA is
''' raised.
''' </summary>
Public Class RotFVMenu
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Main"
    ''' <summary>
    ''' Entry point of the program; Windows Forms needs the STA thread, and Application.Run on the
    ''' default instance keeps the program alive until this form closes.
    ''' </summary>
    <System.STAThread()> Public Overloads Shared Sub Main()
        System.Windows.Forms.Application.Run(My.Forms.RotFVMenu)
    End Sub

    ''' <summary>
    ''' Fm must hold the chosen recent path before AnalDat6 is created. InOut 0 opens that form in
    ''' input mode. Unsaved changes are warned of first, as for ファイル読み込み.
    ''' </summary>
    Private Sub UFileAOpen(ByVal i As Integer)
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret = vbNo Then Exit Sub
        Fm = UFileA(i) : InOut = 0
        ' Each call creates a fresh AnalDat6 and shows it modeless, so the menu stays usable while
        ' it is open.
        Dim RotatAnalDat As New AnalDat6
        RotatAnalDat.Show()
    End Sub
    ''' <summary>
    ''' Only slots 1 to 6 of UFileA are shown. An empty slot disables its item and blanks its text;
    ''' a filled slot gets a numbered caption, e.g. UFileA(2) = "rotor.dat" gives "2: rotor.dat".
    ''' </summary>
    Private Sub UFileAtreat()
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True : UseFileA1.Text = "1: " + UFileA(1)
        Else
            UseFileA1.Enabled = False : UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True : UseFileA2.Text = "2: " + UFileA(2)
        Else
            UseFileA2.Enabled = False : UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True : UseFileA3.Text = "3: " + UFileA(3)
        Else
            UseFileA3.Enabled = False : UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True : UseFileA4.Text = "4: " + UFileA(4)
        Else
            UseFileA4.Enabled = False : UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True : UseFileA5.Text = "5: " + UFileA(5)
        Else
            UseFileA5.Enabled = False : UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True : UseFileA6.Text = "6: " + UFileA(6)
        Else
            UseFileA6.Enabled = False : UseFileA6.Text = ""
        End If
        ' Clearing the flag stops UseFileA_Popup from rebuilding the list again until something
        ' sets KnewUFileA above 0.
        KnewUFileA = 0
    End Sub
#End Region

    Private Sub RotFVMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DirOpen starts as the folder of the running executable.
        DirOpen = System.Windows.Forms.Application.StartupPath
        Dim msg As String
        Dim m1 As String = "対称回転体の強制振動解析"
        Dim m2 As String = "偏心および慣性主軸ずれの不釣合い力による強制振動"
        Dim m3 As String = "たわみ振動と傾き振動が連成"
        Dim m4 As String = "剪断変形、回転慣性、ジャイロモーメントを考慮"
        Dim m5 As String = "ＭＣＫ型の振動方程式"
        Dim m5a As String = "Ｍ(d^2ｕ／dt^2)＋Ｃ(dｕ／dt)＋Ｋｕ＝Ｆ"
        Dim m6 As String = "Ｍ：質量マトリックス（実対称・正定値）"
        Dim m7 As String = "Ｃ：減衰、Ｋ：剛性"
        Dim m8 As String = "Ｃ行列にはジャイロマトリックスと減衰係数を含む"
        ' Cr must be set before the message below is joined from its fixed lines.
        Cr = vbCrLf
        msg = m1 + Cr + m2 + Cr + Cr + m3 + Cr + m4
        msg = msg + Cr + Cr + m5 + Cr + m5a + Cr + Cr + m6 + Cr + m7
        Label1.Text = msg + Cr + Cr + m8

        ' These shared sizes are set on every load, before any other window can be opened from the
        ' menu.
        Ndim = 8 : Mprop = 5
        ' KdataBackup is set to 1 first, so it stays 1 unless OptFileIn changes it.
        KdataBackup = 1 : OptFileIn()
        ' Only the checked state is set here; a value of 0 leaves the item as the designer made
        ' it.
        If KdataBackup > 0 Then MenuItem2.Checked = True
        ' UseFileAIn must fill UFileA before UFileAtreat builds the captions from it.
        UseFileAIn() : UFileAtreat()
    End Sub
    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        ' This handler uses its own KdataChange check instead of DataStoreCheck. Yes clears the
        ' flag, so the unsaved changes are dropped from further warnings; No returns without
        ' opening anything.
        If KdataChange > 0 Then
            If MsgBox(Fm + "ファイルが変更されていますが、保存なしでよいですか？", _
              MsgBoxStyle.YesNo, "データ変更の警告") = MsgBoxResult.Yes Then
                KdataChange = 0
            Else
                Return
            End If
        End If
        InOut = 0 ' 入出力区分は 0:入力、 1:出力
        Dim RotatAnalDat As New AnalDat6
        RotatAnalDat.Show()
    End Sub
    ''' <summary>
    ''' Opens RotFVDat1 with no unsaved-data check and without setting any shared variable.
    ''' </summary>
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        Dim RotatFVDat1 As New RotFVDat1
        RotatFVDat1.Show()
    End Sub
    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click
        ' Output mode of AnalDat6; unlike mode 2 below, it opens with no unsaved-data check.
        InOut = 1 : Dim RotatAnalDat As New AnalDat6
        RotatAnalDat.Show()
    End Sub
    Private Sub MenuFile4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile4.Click
        Dim RotatFVDraw As New RotFVDraw
        RotatFVDraw.Show()
    End Sub
    Private Sub MenuFile5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile5.Click
        Dim Ret As Integer
        ' DataCheck is called with 1 as its first argument; nothing here acts on Ret afterwards.
        DataCheck(1, Ret)
    End Sub
    Private Sub MenuDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        ' Any Ret other than vbNo lets the action go ahead. The same gate guards calculation,
        ' post-processing, X3D export and RotatVib input.
        If Ret <> vbNo Then
            ' KindPost tells RotFVPost which view to build: 1 from this item, 2 stress, 3
            ' animation, 4 from MenuPostKD, 5 graph.
            KindPost = 1 : Dim RotatFVPost As New RotFVPost
            RotatFVPost.Show()
        End If
    End Sub
    Private Sub MenuStress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStress.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            KindPost = 2 : Dim RotatFVPost As New RotFVPost
            RotatFVPost.Show()
        End If
    End Sub
    Private Sub MenuAnim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAnim.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            KindPost = 3 : Dim RotatFVPost As New RotFVPost
            RotatFVPost.Show()
        End If
    End Sub
    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            KindPost = 4 : Dim RotatFVPost As New RotFVPost
            RotatFVPost.Show()
        End If
    End Sub
    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        ' End stops the whole process at once, closing every open window without their normal
        ' closing events.
        If Ret <> vbNo Then
            End
        End If
    End Sub
    Private Sub MenuCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            Dim RotatFVCalc As New RotFVCalc
            RotatFVCalc.Show()
        End If
    End Sub
    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        UFileAOpen(1)
    End Sub
    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        UFileAOpen(2)
    End Sub
    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        UFileAOpen(3)
    End Sub
    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        UFileAOpen(4)
    End Sub
    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        UFileAOpen(5)
    End Sub
    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        UFileAOpen(6)
    End Sub
    Private Sub UseFileA_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        ' The list is rebuilt only when KnewUFileA is above 0, so an unchanged list is not
        ' refreshed on each popup.
        If KnewUFileA > 0 Then UFileAtreat()
    End Sub
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' The check mark and KdataBackup are flipped together, then OptFileOut writes the new
        ' setting at once.
        If MenuItem2.Checked Then
            MenuItem2.Checked = False : KdataBackup = 0
        Else
            MenuItem2.Checked = True : KdataBackup = 1
        End If
        OptFileOut()
    End Sub
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            Dim X3DModOut As New X3DModOut
            X3DModOut.Show()
        End If
    End Sub
    Private Sub MenuCalMass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCalMass.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            Dim RotVMass As New RotVMass
            RotVMass.Show()
        End If
    End Sub
    Private Sub MenuFile8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile8.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            ' InOut 2 opens AnalDat6 in its third mode, and only after the unsaved-data gate.
            InOut = 2 : Dim RotatAnalDat As New AnalDat6
            RotatAnalDat.Show()
        End If
    End Sub
    Private Sub MenuGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGraph.Click
        Dim Ret As Integer
        DataStoreCheck(Ret)
        If Ret <> vbNo Then
            ' Mode 5 of RotFVPost, reached through the same gate as the other post-processing
            ' views.
            KindPost = 5 : Dim RotFVPost As New RotFVPost
            RotFVPost.Show()
        End If
    End Sub

End Class
