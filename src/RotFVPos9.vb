' Displays a line-element model in perspective inside PictureBox1 and animates its whirling
' deflection, where each node moves in y and z by an amplitude times the sine of the frame angle
' plus a per-node phase read from a results file. Load reads the largest displacement so
' DispRateAnim can set the drawing ratio, and DrawExecute then builds the undeformed view. Button1
' and Button7 compute one displaced frame per angle step and pass it to DrawExecute2, either on
' screen or as numbered JPEG files. Each redraw is steered by the shared flags InitFlag,
' KparamChange, KmouseDrag and KindRot and by the accumulated matrix TransMatA, so handlers set
' those flags before calling InitDrawExe. A Shift-drag rotates the view and a plain drag selects a
' region to enlarge.
Option Strict Off
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Math
''' <summary>
''' Element e joins node e and node e+1, so both drawing loops over KE1..KE2 read node indices up to
''' KE2+1.
''' </summary>
Public Class RotFVPos9

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Backing bitmap shown in PictureBox1; handlers that resize or start a run dispose it and
    ''' allocate a new one at the current PictureBox1 size, so Load must create the first one before
    ''' any of them runs.
    ''' </summary>
    Private PicImage As Bitmap
    ''' <summary>
    ''' Sorted selection rectangle in PictureBox1 coordinates, rewritten on every plain drag move.
    ''' </summary>
    Private XYfocus As Rectangle
    Dim Fx As String ' 作画の入力ファイル名
    Dim AngleN As Single ' 回転角度
    ''' <summary>
    ''' InitFlag 0 makes DrawExecute rebuild the model from Xdata and reapply TransMatA, while 2
    ''' keeps the already transformed model; any value above 0 also tells TextInputAll and ResizeEnd
    ''' that a drawing exists. KparamChange 1 or 2 makes DrawExecute redo projection and scale.
    ''' KmouseDrag is 1 while a selection is pressed and 2 once a reversible frame is on screen.
    ''' </summary>
    Dim InitFlag, KeyShift, KindRot, KmouseDrag, KparamChange As Integer
    ''' <summary>
    ''' Frame index of the animation; together with AngleN it only feeds the caption in
    ''' DrawExecute2.
    ''' </summary>
    Dim Kstep As Integer ' 回転角度番号
    ''' <summary>
    ''' DrawRatio, Xmove and Ymove are the zoom and pan that ReDrawExe applies when painting
    ''' PicImage and that MouseUp removes from a selection; InitDrawExe resets them to 1, 0, 0.
    ''' TimeWait is the minimum number of seconds per on-screen frame.
    ''' </summary>
    Dim DrawRatio, Rmax, TimeWait, Xmb, Ymb, Xmove, Ymove As Single
    ''' <summary>
    ''' Accumulated 4x4 homogeneous transform, used from index 1. TmatAcalc(0) replaces it and
    ''' TmatAcalc(1) premultiplies it, and ModelTransA applies it to freshly built coordinates so
    ''' that a rebuilt model keeps the current orientation.
    ''' </summary>
    Dim TransMatA(4, 4) As Single    ' 累計変換マトリクス

    ''' <summary>
    ''' Reads one frame's whirl data from the block whose header number equals KmeshDisp. It skips
    ''' to that header, then to the displacement marker, and then reads Npoint rows. The Finally
    ''' closes the reader even when parsing fails, and the exception then reaches the caller.
    ''' </summary>
    Private Sub CfileInput2U(ByVal fxx As String)
        ' 出力データファイル名から（＊.fv2、U）作画用出力データの入力
        ' １フレーム分 
        ReDim Alpy(Npoint), Alpz(Npoint), RPy(Npoint), RPz(Npoint)
        Dim Instruct, Dmesg() As String
        Dim i As Integer
        Dim fr As IO.StreamReader

        fr = New IO.StreamReader(fxx)
        Try
            Do
                Instruct = fr.ReadLine
                Dmesg = Instruct.Split(","c)
            Loop Until Dmesg(0) = "回転数のメッシュ番号" AndAlso CInt(Dmesg(1)) = KmeshDisp
            Do
                Instruct = fr.ReadLine
            Loop Until Instruct = "＜変位関係＞" Or Instruct Is Nothing
            ' Skips the heading line that follows the marker.
            Instruct = fr.ReadLine
            ' Row i belongs to node i, and field 0 is not read. Fields 1 to 4 are the y amplitude,
            ' y phase, z amplitude and z phase, and the animation loops pass the phases to Sin
            ' after scaling them by Pai/180.
            For i = 1 To Npoint
                Instruct = fr.ReadLine
                Dmesg = Instruct.Split(","c)
                RPy(i) = CSng(Dmesg(1))
                Alpy(i) = CSng(Dmesg(2))
                RPz(i) = CSng(Dmesg(3))
                Alpz(i) = CSng(Dmesg(4))
            Next i

            ' Three lines are skipped, and the fourth supplies Rmax from its third field.
            Instruct = fr.ReadLine
            Instruct = fr.ReadLine
            Instruct = fr.ReadLine
            Instruct = fr.ReadLine
            Dmesg = Instruct.Split(","c)
            Rmax = CSng(Dmesg(2))
        Finally
            fr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Walks the MeshRev+1 blocks numbered 0 to MeshRev and returns in dmax the largest absolute
    ''' value in fields 1 and 2 of the Npoint rows under each block's maximum-displacement marker.
    ''' Example: rows 1,0.3,-0.8 and 2,-0.5,0.1 give 0.8. If the file holds fewer blocks, ReadLine
    ''' returns Nothing and Split throws; Load catches this and closes the form.
    ''' </summary>
    Private Sub CfileDispMaxU(ByRef dmax As Single, ByVal fxx As String)
        ' 変位ファイルから（＊.ebu、U）作画の変位最大の入力
        ' １フレーム分 
        Dim Instruct, Dmesg() As String
        Dim i, j, k As Integer
        Dim fr As IO.StreamReader

        fr = New IO.StreamReader(fxx)
        Dim disp As Single

        Try
            ' Starts at 0, so a file whose values are all zero returns 0.
            dmax = 0
            For j = 0 To MeshRev
                Do
                    Instruct = fr.ReadLine
                    Dmesg = Instruct.Split(","c)
                Loop Until Dmesg(0) = "回転数のメッシュ番号"
                Do
                    Instruct = fr.ReadLine
                Loop Until Instruct = "＊＊ 最大変位時の出力 ＊＊" Or Instruct Is Nothing
                ' Four lines between the marker and the data rows are skipped.
                Instruct = fr.ReadLine
                Instruct = fr.ReadLine
                Instruct = fr.ReadLine
                Instruct = fr.ReadLine
                For i = 1 To Npoint
                    Instruct = fr.ReadLine
                    Dmesg = Instruct.Split(","c)
                    For k = 1 To 2
                        disp = Math.Abs(CSng(Dmesg(k)))
                        If dmax < disp Then dmax = disp
                    Next k
                Next i
            Next j
        Finally
            fr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes the first nx entries of Xscreen and Yscreen to a file in DirOpen and then halts at
    ''' Stop. The heading lines go through WriteLine, which quotes them, and the data rows go
    ''' through PrintLine unquoted.
    ''' </summary>
    Private Sub Debug1(ByVal nx As Integer)

        Dim i As Integer
        Dim inst, fbx As String
        Dim fb As Integer

        fb = FreeFile()
        fbx = DirOpen + "\RotFVPos9debug1.dat"
        FileOpen(fb, fbx, OpenMode.Output)
        inst = "＜スクリーン座標＞"
        WriteLine(fb, inst)
        inst = "節点番号、X、Y"
        WriteLine(fb, inst)
        For i = 1 To nx
            inst = Str(i)
            inst = inst + ",  " + Str(Xscreen(i))
            inst = inst + ",  " + Str(Yscreen(i))
            PrintLine(fb, inst)
        Next i
        FileClose(fb)
        Stop

    End Sub
    ''' <summary>
    ''' Leaves a 40-dot margin on each side, e.g. a 600 x 450 box gives X 40 to 560 and Y 40 to 410.
    ''' Because it reads the current size, callers resize PictureBox1 first.
    ''' </summary>
    Private Sub DrawAreaSet()
        ' Drawエリアの画面左上端を原点とするdot座標値の設定
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub
    ''' <summary>
    ''' Draws the undeformed model into gr. TextInputAll runs first because it may raise
    ''' KparamChange or reset InitFlag to 0. With InitFlag 0 the model is rebuilt and transformed;
    ''' with KparamChange set, the projection, screen bounds and scale are recomputed. The one-shot
    ''' flags and angles are cleared at the end so the next call does not repeat them.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim e1, e2, i, j As Integer
        Dim xm(2), ym(2) As Single
        Dim xsc, ysc, wx, wy, Lx, Rxy, ys, dw, xc As Single
        Dim fcol As Color
        Dim pen As New Pen(Color.Black, 2)
        Dim dpix, dpiy As Single

        dpix = gr.DpiX
        dpiy = gr.DpiY
        wx = Xupper - Xlower
        wy = Yupper - Ylower

        ' 入力された数字を代入
        Call TextInputAll()

        If InitFlag = 0 Then
            ' 新規の図への初期設定
            ' 要素番号の範囲
            ' メッシュの軸方向範囲(形鋼メッシュも含む)
            Call AxisCheckX(KE1, KE2, Rxy, Xdata)
            ' Load zeroes Rlenmax, so only the first build sets it; later builds of a selected
            ' range keep the full model's length as the reference for eye height, distance and
            ' projection.
            If Rlenmax = 0 Then Rlenmax = Rxy ' 回転の最初の図

            ' 原点移動
            CenterPos(1) = 0.5 * (AxisMin(1) + AxisMax(1))
            ' モデルの座標値
            For i = 1 To Npoint
                ' Only x comes from the data, and y and z start at zero, so before rotation the
                ' undeformed model is a straight line along x.
                Xmodel(i) = Xdata(i) - CenterPos(1)
                Ymodel(i) = 0
                Zmodel(i) = 0
            Next i

            ' Skipped when MouseUp rebuilds a zoomed range with KmouseDrag 1. TransMatA then keeps
            ' the current orientation instead of being reset from ZRotate.
            If KmouseDrag = 0 Then
                ' トランスマトリクス(RotateCalcの値がある場合、以下は1図目以外はKmouseDrag＝0)
                ' Eyeの設定
                Eyeh = Rlenmax * HFactor
                Call TmatrixCalD(0, 0, ZRotate, TransMat)
                ' Kind 0 replaces TransMatA with TransMat and drops every earlier rotation.
                Call TmatAcalc(0)
            End If

            ' モデルの回転
            Call ModelTransA(Npoint)

        End If

        ' Value 1 also resets the eye height from Rlenmax; value 2, set after a Shift rotation,
        ' keeps Eyeh.
        If KparamChange > 0 Then
            If KparamChange = 1 Then
                Eyeh = Rlenmax * HFactor
            End If

            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            Rxy = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, Rxy, Xview, Yview, _
                Zview, Xscreen, Yscreen)
            Call AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, _
               YaxisMin, YaxisMax, Xscreen, Yscreen)

            ' スケール作画まで(スケール図ではDrawAreaSetにて、設定済)
            Call DrawScale(dpix, dpiy, wx, wy, XaxisMin, _
                XaxisMax, YaxisMin, YaxisMax)
        End If


        ' 線材部分の作画
        For e1 = KE1 To KE2  ' e1は部材番号、e2は節点番号
            ' j = 1 takes node e1 and j = 2 takes node e1+1; after XYCalc they are the two ends of
            ' the line.
            For j = 1 To 2
                If j = 1 Then
                    e2 = e1
                Else
                    e2 = e1 + 1
                End If
                xc = Xscreen(e2)
                ys = Yscreen(e2)
                ' 座標をスクリーンｄｏｔ座標へ
                Call XYCalc(xc, ys)
                xm(j) = xc
                ym(j) = ys
            Next j
            ' 色の設定
            Call ColorSet(NumMat(e1), fcol)
            pen.Color = fcol
            gr.DrawLine(pen, xm(1), ym(1), xm(2), ym(2))
        Next e1

        ' 剛性円盤、輪の表示
        If Ndisc > 0 Then
            ' Marks are 12-dot circles (dw = 6) drawn only for nodes within KE1..KE2, so node
            ' KE2+1, the far end of the last element, is never marked.
            pen.Color = Color.Green
            For i = 1 To Ndisc
                e2 = KPdisc(i)
                If e2 >= KE1 And e2 <= KE2 Then
                    xc = Xscreen(e2)
                    ys = Yscreen(e2)
                    ' 座標をスクリーンｄｏｔ座標へ
                    Call XYCalc(xc, ys)
                    dw = 6
                    xsc = xc - dw
                    ysc = ys - dw
                    Lx = 2 * dw
                    gr.DrawEllipse(pen, xsc, ysc, Lx, Lx)
                End If
            Next i
        End If
        If Nwheel > 0 Then
            pen.Color = Color.Blue
            For i = 1 To Nwheel
                e2 = KPwheel(i)
                If e2 >= KE1 And _
                    e2 <= KE2 Then
                    xc = Xscreen(e2)
                    ys = Yscreen(e2)
                    ' 座標をスクリーンｄｏｔ座標へ
                    Call XYCalc(xc, ys)
                    dw = 6
                    xsc = xc - dw
                    ysc = ys - dw
                    Lx = 2 * dw
                    gr.DrawEllipse(pen, xsc, ysc, Lx, Lx)
                End If
            Next i
        End If

        ' パラメータ変数の初期化
        KparamChange = 0 : KindRot = 0 : ZRotate = 0 : XRotate = 0
        YRotate = 0
        pen.Dispose()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Draws one displaced frame with the CenterPos(1), Rlenmodel and TransMatA left by earlier
    ''' calls, so DrawExecute must have run first. It calls neither AxisCheckS nor DrawScale, so
    ''' XaxisMin and the other bounds keep their values from the last DrawExecute.
    ''' </summary>
    Private Sub DrawExecute2(ByRef gr As Graphics, ByVal deltamax As Single)
        Dim e1, e2, j, i As Integer
        Dim xm(2), ym(2) As Single
        Dim xsc, ysc, Rxy, ys, dw, xc, Lx As Single
        Dim ranks As String
        Dim font1 As New System.Drawing.Font("ＭＳ ゴシック", 9) 'システムのフォント
        Dim brush1 As System.Drawing.Brush 'フォントの描画に使うブラシ
        brush1 = New SolidBrush(Color.Black)
        Dim pen As New Pen(Color.Blue, 2)

        ' モデルの座標値
        For i = 1 To Npoint
            Xmodel(i) = Xdata(i) - CenterPos(1)
            ' Example: DispRatio 100 and Tdisp(i,1) = 0.002 give a drawn y offset of 0.2.
            Ymodel(i) = DispRatio * Tdisp(i, 1)
            Zmodel(i) = DispRatio * Tdisp(i, 2)
        Next i

        ' トランスマトリクス(RotateCalcの値がある場合、以下は1図目以外はKmouseDrag＝0)
        ' モデルの回転
        Call ModelTransA(Npoint)

        Call CoordiChange(Rlenmodel)
        Rxy = 0.8 * Rlenmax
        Call PerspecCalc(KE1, KE2, Rxy, Xview, Yview, _
            Zview, Xscreen, Yscreen)


        ' 線材部分の作画
        For e1 = KE1 To KE2  ' e1は部材番号、e2は節点番号
            For j = 1 To 2
                If j = 1 Then
                    e2 = e1
                Else
                    e2 = e1 + 1
                End If
                xc = Xscreen(e2)
                ys = Yscreen(e2)
                ' 座標をスクリーンｄｏｔ座標へ
                Call XYCalc(xc, ys)
                xm(j) = xc
                ym(j) = ys
            Next j
            ' Unlike DrawExecute, there is no per-material colour here; every element uses the
            ' blue pen.
            gr.DrawLine(pen, xm(1), ym(1), xm(2), ym(2))
        Next e1

        ' 剛性円盤、輪の表示
        If Ndisc > 0 Then
            pen.Color = Color.Green
            For i = 1 To Ndisc
                e2 = KPdisc(i)
                If e2 >= KE1 And e2 <= KE2 Then
                    xc = Xscreen(e2)
                    ys = Yscreen(e2)
                    ' 座標をスクリーンｄｏｔ座標へ
                    Call XYCalc(xc, ys)
                    dw = 6
                    xsc = xc - dw
                    ysc = ys - dw
                    Lx = 2 * dw
                    gr.DrawEllipse(pen, xsc, ysc, Lx, Lx)
                End If
            Next i
        End If
        If Nwheel > 0 Then
            pen.Color = Color.Blue
            For i = 1 To Nwheel
                e2 = KPwheel(i)
                If e2 >= KE1 And e2 <= KE2 Then
                    xc = Xscreen(e2)
                    ys = Yscreen(e2)
                    ' 座標をスクリーンｄｏｔ座標へ
                    Call XYCalc(xc, ys)
                    dw = 6
                    xsc = xc - dw
                    ysc = ys - dw
                    Lx = 2 * dw
                    gr.DrawEllipse(pen, xsc, ysc, Lx, Lx)
                End If
            Next i
        End If

        ranks = "回転数" + Str(RevDisp)
        ranks = ranks + "    作画範囲の最大変位量＝" + Str(deltamax)
        ranks = ranks + "   角度No." + Str(Kstep)
        ranks = ranks + "    角度" + Str(AngleN)
        gr.DrawString(ranks, font1, brush1, 10.0F, 10.0F)
        font1.Dispose() : brush1.Dispose() : pen.Dispose()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Draws the rectangle between slots 1 and 2 as a dashed reversible frame. The corners are
    ''' sorted so width and height are never negative, e.g. (200,50) and (100,150) give a 100 x 100
    ''' frame at (100,50). DrawReversibleFrame inverts pixels, so drawing the same rectangle twice
    ''' removes it, and MouseMove relies on this.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim FocusRect As Rectangle
        Dim pt1, pt2 As Point

        If Xmouse(1) <= Xmouse(2) Then
            pt1.X = Xmouse(1)
            pt2.X = Xmouse(2)
        Else
            pt1.X = Xmouse(2)
            pt2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            pt1.Y = Ymouse(1)
            pt2.Y = Ymouse(2)
        Else
            pt1.Y = Ymouse(2)
            pt2.Y = Ymouse(1)
        End If

        ' フォーム座標をスクリーン座標に変換
        pt1 = PictureBox1.PointToScreen(pt1)
        pt2 = PictureBox1.PointToScreen(pt2)

        ' Pt1を矩形の左上の位置、Pt2を右下の位置とした
        ' Rectangle構造体の作成
        FocusRect.X = pt1.X
        FocusRect.Y = pt1.Y
        FocusRect.Width = pt2.X - pt1.X
        FocusRect.Height = pt2.Y - pt1.Y
        ' 矩形を描く
        ControlPaint.DrawReversibleFrame(FocusRect, _
            Color.DarkGray, FrameStyle.Dashed)

    End Sub
    ''' <summary>
    ''' Attaches PicImage, clears it, draws through DrawExecute, resets zoom and pan, and sets
    ''' InitFlag to 2 so that later redraws keep the model until a handler sets InitFlag back to 0.
    ''' </summary>
    Private Sub InitDrawExe()
        ' 作画の再開や最初の図への設定
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)                     ' 消去

        Call DrawExecute(gr)

        DrawRatio = 1
        InitFlag = 2
        Xmove = 0
        Ymove = 0
        gr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Applies rows 1 to 3 of TransMatA in place to the first nb points: x' = A(1,1)x + A(1,2)y +
    ''' A(1,3)z + A(1,4), and likewise for y and z; row 4 is not used. An identity with A(1,4) = 5
    ''' shifts every x by 5. Copying into xm first stops the new Xmodel from feeding the y and z
    ''' results.
    ''' </summary>
    Private Sub ModelTransA(ByVal nb As Integer)
        ' モデルの座標値を累計トランスマトリクスA(4, 4)による変換 : OlFVPos4
        Dim i, j, k As Integer
        Dim xm(3), sum As Single

        For i = 1 To nb
            xm(1) = Xmodel(i)
            xm(2) = Ymodel(i)
            xm(3) = Zmodel(i)
            For j = 1 To 3
                sum = 0
                For k = 1 To 3
                    sum = sum + TransMatA(j, k) * xm(k)
                Next k
                sum = sum + TransMatA(j, 4)
                Select Case j
                    Case 1
                        Xmodel(i) = sum
                    Case 2
                        Ymodel(i) = sum
                    Case 3
                        Zmodel(i) = sum
                End Select
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Redraws into PicImage, then paints that bitmap straight onto the control through
    ''' CreateGraphics, scaled by DrawRatio and shifted by Xmove and Ymove; e.g. DrawRatio 1.5 on
    ''' 600 x 450 gives 900 x 675. The scaled copy is on the control surface only, not in
    ''' PictureBox1.Image.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim dxm, dym As Integer
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        ' 再描画
        Call DrawExecute(gr)
        gr.Dispose()
        gr = PictureBox1.CreateGraphics
        ' 移動、拡大後の再描画
        dxm = DrawRatio * PicImage.Width
        dym = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, dxm, dym)
        gr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Frame 0 is named fb.jpg, and frames 1 to 9999 get an underscore and four digits, e.g. 7
    ''' gives fb_0007.jpg. LTrim removes the blank that Str puts before positive numbers. At 10000
    ''' or more, kh becomes -1, a message is shown, Label8 is hidden and fxb stays as passed in.
    ''' </summary>
    Private Sub SfileName(ByVal fb As String, ByRef fxb As String, _
        ByRef kh As Integer, ByVal knum As Integer)
        ' swf作成用のファイル名
        kh = 0
        If knum = 0 Then
            fxb = fb + ".jpg"
        Else
            Dim buf As String
            If knum < 10 Then
                buf = "_000" + LTrim(Str(knum))
            ElseIf knum < 100 Then
                buf = "_00" + LTrim(Str(knum))
            ElseIf knum < 1000 Then
                buf = "_0" + LTrim(Str(knum))
            ElseIf knum < 10000 Then
                buf = "_" + LTrim(Str(knum))
            Else
                kh = -1
                buf = "画像枚数オーバーのため、出力終了！"
                MsgBox(buf, , "画像数エラー")
                Label8.Visible = False
                Exit Sub
            End If
            fxb = fb + buf + ".jpg"
        End If

    End Sub
    ''' <summary>
    ''' LTrim drops the sign blank that Str adds, so 3 is shown as 3 and not as " 3".
    ''' </summary>
    Private Sub TextDispAll()
        ' 全テキスト表示 : PosCanvs6
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
    End Sub
    ''' <summary>
    ''' Val turns non-numeric text into 0. When a drawing exists, the old values are compared with
    ''' the new ones: any change sets KparamChange to 1, and a change in DispRatio also sets
    ''' InitFlag to 0 and ZRotate to 30, so the model is rebuilt in its starting view. With InitFlag
    ''' 0 nothing is compared, since the model is rebuilt anyway.
    ''' </summary>
    Private Sub TextInputAll()
        ' テキストボックスの入力数字を代入 :  OlFVPos4
        Dim i As Integer
        Dim v(3), vx As Single

        If InitFlag > 0 Then
            v(1) = DistFactor : v(2) = HFactor : v(3) = DispRatio
        End If
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        DispRatio = Val(TextBox6.Text)
        If InitFlag > 0 Then
            For i = 1 To 3
                Select Case i
                    Case 1
                        vx = DistFactor
                    Case 2
                        vx = HFactor
                    Case 3
                        vx = DispRatio
                End Select
                If vx <> v(i) Then
                    KparamChange = 1  ' パラメータの変化
                    If i = 3 Then
                        InitFlag = 0
                        ZRotate = 30
                    End If
                End If
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Both times become seconds since midnight with millisecond resolution, and 86400 is added to
    ''' date2 when the dates differ. Example: 23:59:59.500 followed by 00:00:00.200 on the next day
    ''' gives about 0.7.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, _
        ByVal date2 As Date) As Single
        ' date2の系列秒からdate1の系列秒を引いた秒数を出力
        Dim S1, S2, Sx As Single
        Sx = 0
        If date1.Date <> date2.Date Then Sx = 86400
        S1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        S1 = S1 + 0.001 * date1.Millisecond
        S2 = Sx + 3600 * date2.Hour + 60 * date2.Minute
        S2 = S2 + date2.Second
        S2 = S2 + 0.001 * date2.Millisecond
        TimeLap = S2 - S1

    End Function
    ''' <summary>
    ''' Kind 0 copies TransMat. Any other kind sets TransMatA = TransMat x TransMatA, so the newest
    ''' rotation acts after the earlier ones. The product goes through Tx because TransMatA is still
    ''' being read while the result is built.
    ''' </summary>
    Private Sub TmatAcalc(ByVal kind As Integer)
        ' 累計用トランスマトリクスの計算:OlFVPos4(Eyeh(1, 5)下記のkind=1に)Trans3
        Dim i, j, k As Integer
        Dim Tx(4, 4), ssum As Single

        If kind = 0 Then
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = TransMat(i, j)
                Next j
            Next i
        Else
            For i = 1 To 4
                For j = 1 To 4
                    ssum = 0
                    For k = 1 To 4
                        ssum = ssum + TransMat(i, k) * TransMatA(k, j)
                    Next k
                    Tx(i, j) = ssum
                Next j
            Next i

            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = Tx(i, j)
                Next j
            Next i
        End If

    End Sub


    ''' <summary>
    ''' Plays the animation on screen. The results file is read once; each frame then computes
    ''' Tdisp, waits, and draws into a fresh bitmap through DrawExecute2. Button2 stays hidden and
    ''' disabled until the loop ends.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim gr As Graphics
        Dim font1 As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim dmesg As String
        Dim ud As Integer
        Dim brush1 As System.Drawing.Brush
        brush1 = New SolidBrush(Color.Green)
        Dim deltamax As Single
        Dim timekeep As DateTime
        Dim timess As DateTime
        Dim i, j As Integer
        Dim dd, ddz, dw1, alphadw As Single

        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        ' 入力された数字を代入
        DOmegat = Val(TextBox7.Text)
        If DOmegat <= 0 Then
            dmesg = "角度刻みが正になっていません！"
            MsgBox(dmesg, , "入力エラー")
            Exit Sub
        End If
        ' Rounded to Integer: a step of 5 gives 72, so 73 frames are drawn including both 0 and
        ' 360, and a step of 7 gives 51.43, which becomes 51.
        ud = 360 / DOmegat
        TimeWait = Val(TextBox3.Text)
        Button2.Enabled = False
        Button2.Visible = False
        dmesg = "結果データ読込み中！  しばらくお待ちください。"
        gr.DrawString(dmesg, font1, brush1, 10.0F, 10.0F)

        Call CfileInput2U(Fy)
        InitFlag = 2

        gr.Dispose() : font1.Dispose() : brush1.Dispose()

        ' アニメーション開始
        dw1 = Pai / 180 ' 度→ラディアン変換係数
        For i = 0 To ud
            If TimeWait > 0 Then
                ' The start time is taken before the displacements are computed, so TimeWait
                ' covers the computation and the pause but not the drawing.
                timekeep = Now
            End If
            Kstep = i
            AngleN = i * DOmegat
            alphadw = dw1 * AngleN
            deltamax = 0
            For j = 1 To Npoint
                ' Each node's offset is amplitude x sin(frame angle + phase), with both angles in
                ' degrees scaled by dw1. Example: RPy 2 and Alpy 90 at angle 0 give 2.
                ddz = alphadw + dw1 * Alpy(j)
                Tdisp(j, 1) = RPy(j) * Sin(ddz)
                ddz = alphadw + dw1 * Alpz(j)
                Tdisp(j, 2) = RPz(j) * Sin(ddz)
                ' Holds the largest squared radial displacement; Sqrt after the loop turns it back
                ' into a length for the caption.
                dd = Tdisp(j, 1) ^ 2 + Tdisp(j, 2) ^ 2
                If dd > deltamax Then deltamax = dd
            Next j
            deltamax = Sqrt(deltamax)
            If TimeWait > 0 Then
                ' Spins on Now until more than TimeWait seconds have passed since timekeep;
                ' TimeLap handles a midnight crossing.
                Do
                    timess = Now
                Loop Until TimeLap(timekeep, timess) > TimeWait
            End If

            ' The previous frame's bitmap is released before a new one replaces it.
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)                     ' 消去
            Call DrawExecute2(gr, deltamax)
            gr.Dispose()
        Next i

        Button2.Enabled = True
        Button2.Visible = True
        dmesg = "アニメーションが終了しました！"
        MsgBox(dmesg, , "動作終了")

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' ２：フォームを閉じる
        Me.Close()
    End Sub
    ''' <summary>
    ''' Restores the range 1 to Nelem, marks every element as drawn, and rebuilds with ZRotate 30,
    ''' which drops any zoom selection and Shift rotation.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' ３：全要素の描画
        Dim i As Integer
        KE1 = 1 : KE2 = Nelem
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i
        InitFlag = 0 : KmouseDrag = 0
        KindRot = 0 : KparamChange = 1
        ZRotate = 30 : XRotate = 30
        Call InitDrawExe()                              ' 作画の実行

    End Sub
    ''' <summary>
    ''' InitFlag 2 keeps the transformed model, so only a change that TextInputAll finds in the text
    ''' boxes alters the picture.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' ４：再描画
        InitFlag = 2
        ZRotate = 0
        XRotate = 0
        KmouseDrag = 0
        Call InitDrawExe()                              ' 作画の実行

    End Sub
    ''' <summary>
    ''' Resets DistFactor to 3 and HFactor to 1 and shows them without drawing; DrawExecute reads
    ''' the boxes again, so the values act on the next drawing.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' ５：初期設定
        ' 視点とモデルの距離倍率の設定
        Dim i As Integer
        Dim v(3), vx As Single

        If InitFlag > 0 Then
            v(1) = DistFactor : v(2) = HFactor : v(3) = DispRatio
        End If
        DistFactor = 3 : HFactor = 1
        Call TextDispAll()

        For i = 1 To 3
            Select Case i
                Case 1
                    vx = DistFactor
                Case 2
                    vx = HFactor
                Case 3
                    vx = DispRatio
            End Select
            If vx <> v(i) Then
                KparamChange = 1  ' パラメータの変化
                If i = 3 Then
                    InitFlag = 0
                    ZRotate = 30
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' KfileOK is cleared first and set only by SaveFileDialog1_FileOk, so a cancelled dialog
    ''' leaves Fx unchanged and shows the message.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim fxx As String

        ' ファイル名の設定
        fxx = ""
        Call FileName(Fm, fxx)
        fxx = fxx + ".jpg"

        KfileOK = 0
        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"
        SaveFileDialog1.FilterIndex = 2 ' デフォルトファイルの種類
        SaveFileDialog1.FileName = fxx
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            Fx = SaveFileDialog1.FileName
        Else
            MsgBox("保存ファイル設定が未実施です！", , "ファイル設定エラー")
        End If
    End Sub

    ''' <summary>
    ''' Saves the animation as JPEG files from an off-screen bitmap of the PictureBox1 size; a step
    ''' of 5 writes 73 files, base.jpg and base_0001.jpg to base_0072.jpg. The loop stops when
    ''' SfileName rejects frame 10000. Fx is reset to base.jpg afterwards so a later run starts from
    ''' the same base.
    ''' </summary>
    Private Sub Button7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim bmp As Bitmap
        Dim gr As Graphics
        Dim deltamax As Single
        Dim ud As Integer
        Dim ix, k, i, j As Integer
        Dim fbk, fxi As String
        Dim dd, ddz, dw1, alphadw As Single

        ' 入力された数字を代入
        DOmegat = Val(TextBox7.Text)
        If DOmegat <= 0 Then
            MsgBox("角度刻みが正になっていません！", , "入力エラー")
            Exit Sub
        End If
        ud = 360 / DOmegat
        TimeWait = Val(TextBox3.Text)

        fbk = ""
        fxi = ""
        bmp = New Bitmap(PictureBox1.Width,
                                   PictureBox1.Height)
        gr = Graphics.FromImage(bmp)

        If Fx = "" Then
            MsgBox("保存ファイルが設定されていません！", , "保存ファイルエラー")
            gr.Dispose() : bmp.Dispose()
            Exit Sub
        End If

        Call FileName(Fx, fbk)

        Fx = fbk + ".jpg"

        ix = 0
        Button2.Enabled = False
        Button2.Visible = False
        Label8.Visible = True
        Refresh()
        gr.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)

        ' The file is read only after the input and save-name checks have passed.
        Call CfileInput2U(Fy)


        ' アニメーション開始
        dw1 = Pai / 180 ' 度→ラディアン変換係数
        For i = 0 To ud
            Kstep = i
            AngleN = i * DOmegat
            alphadw = dw1 * AngleN
            deltamax = 0
            For j = 1 To Npoint
                ddz = alphadw + dw1 * Alpy(j)
                Tdisp(j, 1) = RPy(j) * Sin(ddz)
                ddz = alphadw + dw1 * Alpz(j)
                Tdisp(j, 2) = RPz(j) * Sin(ddz)
                dd = Tdisp(j, 1) ^ 2 + Tdisp(j, 2) ^ 2
                If dd > deltamax Then deltamax = dd
            Next j
            deltamax = Sqrt(deltamax)
            gr.Clear(Color.White)                     ' 消去
            Call DrawExecute2(gr, deltamax)
            ' JPEGに出力
            Call SfileName(fbk, fxi, k, ix)
            If k < 0 Then Exit For
            Fx = fxi
            bmp.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)
            ix = ix + 1
        Next i
        Fx = fbk + ".jpg"
        Label8.Visible = False
        Button2.Enabled = True
        Button2.Visible = True

        MsgBox("スライドのファイル保存が終了しました！", , "動作終了")

        gr.Dispose() : bmp.Dispose()

    End Sub
    ''' <summary>
    ''' Toggles Kscreen between a window filling the primary working area and a fixed 816 x 643
    ''' window with a 600 x 450 picture. InitFlag 2 with KparamChange 1 keeps the model and
    ''' orientation but redoes projection and scale for the new size.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If

        Call OptFileOut()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            Me.PictureBox1.Size = New Size(Me.ClientSize.Width - 200,
                                Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 816, 643)
            Me.PictureBox1.Size = New Size(600, 450)
        End If

        InitFlag = 2 : KmouseDrag = 0 : KindRot = 1 : KparamChange = 1
        ZRotate = 0 : XRotate = 0
        Call DrawAreaSet()

        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        Call InitDrawExe()

    End Sub
    ''' <summary>
    ''' Returns to the starting rotation and rebuilds while keeping the current range KE1..KE2.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ZRotate = 30 : XRotate = 30
        InitFlag = 0 : KmouseDrag = 0 : KindRot = 1
        KparamChange = 1
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Only presses strictly inside PictureBox1 are recorded. With Shift, slots 1 and 2 both take
    ''' the press point and MouseUp measures the drag between them; without Shift the press also
    ''' starts a selection.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then ' 視点の回転
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                End If
            Else
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    ' Slot 0 keeps the press point for the whole drag, and a click alone gives an
                    ' empty rectangle.
                    Xmouse(0) = Xmb
                    Ymouse(0) = Ymb
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    KmouseDrag = 1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' With Shift, only slot 2 follows the mouse. Without Shift, a frame already on screen is drawn
    ''' again to erase it; then the rectangle from slot 0 to the cursor is sorted into slots 1 and 2
    ''' and drawn, and KmouseDrag becomes 2.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        If KmouseDrag > 1 Then
                            Call DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmouse(0)
                        Ymouse(1) = Ymouse(0)
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        Dim kch As Integer
                        ' Dragging from (300,200) to (100,250) leaves (100,200) in slot 1 and
                        ' (300,250) in slot 2.
                        If Xmouse(1) > Xmouse(2) Then
                            kch = Xmouse(1)
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = kch
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            kch = Ymouse(1)
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = kch
                        End If
                        XYfocus.X = Xmouse(1)
                        XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)
                        Call DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        End If

    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim Ret As Integer
        Dim Lsum, kx1, ky1, kx2, ky2 As Single
        Dim TmatZ1(4, 4) As Single
        Dim ik1, ik2, j, devx, devy, ikind, Ksure As Integer
        Dim RotAngle As Single
        Dim rotax As Single
        Dim KdrawElemsave() As Integer


        Dim gr As Graphics = PictureBox1.CreateGraphics
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then ' 視点の回転
                KindRot = 1
                InitFlag = 2
                devx = Xmouse(2) - Xmouse(1)
                devy = Ymouse(2) - Ymouse(1)
                ' Drags of 50 dots or less in both directions are ignored.
                If Math.Abs(devx) > 50 Or Math.Abs(devy) > 50 Then
                    kx1 = 0.2 * PictureBox1.Width
                    kx2 = 0.8 * PictureBox1.Width
                    ky1 = 0.2 * PictureBox1.Height
                    ky2 = 0.8 * PictureBox1.Height
                    ' When both ends lie in the top or bottom 20 percent band, the angle goes into
                    ' TmatrixCalD's third argument as 3 x devx / 50, e.g. 100 dots give 6. This
                    ' band is tested first, so a drag inside a corner takes this branch.
                    If (Ymouse(1) < ky1 And Ymouse(2) < ky1) Or _
                        (Ymouse(1) > ky2 And Ymouse(2) > ky2) Then
                        rotax = 3 * devx / 50
                        Call TmatrixCalD(0, 0, rotax, TransMat)
                        ' ModelTrans turns the current model by the same TransMat that
                        ' TmatAcalc(1) folds into TransMatA, so the two stay in step.
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        Call TmatAcalc(1)
                    ElseIf (Xmouse(1) < kx1 And Xmouse(2) < kx1) _
                        Or (Xmouse(1) > kx2 And Xmouse(2) > kx2) Then
                        ' 中心を軸としたx軸周りの回転
                        rotax = 3 * devy / 50
                        Call TmatrixCalD(rotax, 0, 0, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        Call TmatAcalc(1)
                    Else
                        ' The drag midpoint picks a quadrant for RotateCalc: upper right 1, upper
                        ' left 2, lower left 3, lower right 4.
                        Lsum = Xmouse(1) + Xmouse(2)
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If Lsum < PictureBox1.Width Then
                                ikind = 2
                            Else
                                ikind = 1
                            End If
                        Else
                            If Lsum < PictureBox1.Width Then
                                ikind = 3
                            Else
                                ikind = 4
                            End If
                        End If
                        Call RotateCalc(ikind, RotAngle)
                        If ikind > 0 Then
                            ' Eyeh equal to Rlenmodel gives 45. The RotateCalc angle is applied
                            ' between a tilt by 90 - EyeAngle and a tilt by EyeAngle - 90,
                            ' combined through TmatMulti.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180 / Pai
                            Call TmatrixCalE(90 - EyeAngle, 0, 0, TransMat)
                            ' ここで、軸方向をx軸回りの回転に揃える             
                            Call TmatrixCalD(0, 0, RotAngle, TmatZ1)
                            Call TmatMulti(TransMat, TmatZ1)
                            Call TmatrixCalE(EyeAngle - 90, 0, 0, TransMat)
                            Call TmatMulti(TmatZ1, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                            Call TmatAcalc(1)
                        End If
                    End If

                    ' KparamChange 2 redoes the projection without resetting Eyeh, and InitFlag 2
                    ' from above keeps the rotated model.
                    KparamChange = 2
                    Call InitDrawExe()
                    ' The end point becomes the start, so the slots hold no stale drag length.
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If  ' 移動量が50dotより大きいときだけ実行
            Else   ' Shiftが押されていない範囲選択モード
                Ksure = 0
                KindRot = 0
                ' 残っていた矩形を消す
                Call DrawFocusRect(gr)
                kx1 = Xmouse(1) : ky1 = Ymouse(1)
                kx2 = Xmouse(2) : ky2 = Ymouse(2)
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Ret = MsgBox("選択領域を拡大しますか？", _
                        MsgBoxStyle.YesNo, "画像の拡大")
                    If Ret = vbYes Then
                        ' Removes pan and zoom, e.g. kx1 110 with Xmove 10 and DrawRatio 2 gives
                        ' 50.
                        Xmouse(1) = (kx1 - Xmove) / DrawRatio
                        Ymouse(1) = (ky1 - Ymove) / DrawRatio
                        Xmouse(2) = (kx2 - Xmove) / DrawRatio
                        Ymouse(2) = (ky2 - Ymove) / DrawRatio
                        ' 拡大する要素の開始節点、終了節点を求める
                        ' マウスの座標値を小さい物から大きい物へ
                        Call MouseCalc()

                        ' 新キャンバス図にない節点からの要素を作画
                        ' 新キャンバスの要素を検討するか
                        '  ただし、図の大きさは拡大しない
                        ik1 = KE1 : ik2 = KE2
                        ' The draw marks of the current range are saved so they can be restored
                        ' when ElemSearch signals an empty result through KE1 < 1.
                        ReDim KdrawElemsave(Nelem)
                        For j = ik1 To ik2
                            KdrawElemsave(j) = KdrawElem(j)
                        Next j

                        ' マウスで指定した領域に含まれる要素を求める
                        Call ElemSearch(KE1, KE2, Xscreen, Yscreen)
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", , "操作エラー")
                            KE1 = ik1 : KE2 = ik2
                            For j = ik1 To ik2
                                KdrawElem(j) = KdrawElemsave(j)
                            Next j
                        Else
                            Ksure = 1
                        End If
                    End If
                End If
                ' Ksure = 0の時は、部分拡大せず、それ以外は作画実行時に Ksure を不要に
                If Ksure = 0 Then
                    ' Without a confirmed selection, the picture is only redrawn.
                    Call ReDrawExe()
                Else
                    ' KmouseDrag 1 makes DrawExecute skip resetting TransMatA, so the enlarged
                    ' range is rebuilt from Xdata in the current orientation.
                    KmouseDrag = 1
                    ' 作画の実行
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                ' Set back to 0 so that a later rebuild resets the view again.
                KmouseDrag = 0
            End If
        End If
        gr.Dispose()
    End Sub
    Private Sub RotFVPos9_KeyDown(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If
    End Sub
    Private Sub RotFVPos9_KeyUp(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing any key clears the flag, not only Shift.
        KeyShift = 0
    End Sub
    ''' <summary>
    ''' Sizes the window from Kscreen, reads the largest displacement so DispRateAnim can set
    ''' DispRatio, and draws the first view. A read failure shows a message and closes the form
    ''' before anything is drawn.
    ''' </summary>
    Private Sub RotFVPos9_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim k As Integer
        Dim dispmax As Single

        ' Slot 0 holds the press point, and slots 1 and 2 hold the rectangle or drag ends.
        ReDim Xmouse(2), Ymouse(2)


        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            Me.PictureBox1.Size = New Size(Me.ClientSize.Width - 200, Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 816, 643)
            Me.PictureBox1.Size = New Size(600, 450)
        End If

        Label8.Visible = False

        Me.Label1.Text = Title
        ' Defaults: an angle step of 5 and a frame wait of 0.2 seconds.
        TextBox7.Text = "5"
        TextBox3.Text = "0.2"

        k = 0
        Try
            Call CfileDispMaxU(dispmax, Fy)
        Catch ex As Exception
            k = -1
        End Try
        If k < 0 Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", , "データエラー")
            Me.Close()
            Exit Sub
        End If

        Call DispRateAnim(DispRatio, dispmax)
        TextBox6.Text = Str(DispRatio)
        ' 表示部材に使う座標値
        ReDim Xnew(Npoint), Ynew(Npoint), Znew(Npoint)
        ' Zero lets the first DrawExecute take its length reference from the full model.
        Rlenmax = 0
        ' パラメータの初期値
        If DistFactor = 0 Then
            DistFactor = 3 : HFactor = 1
        End If

        Call TextDispAll()

        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        Call DrawAreaSet()

        ' DrawAreaSet and the bitmap both follow the picture size set above.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Once a drawing exists, keeps the window at least 816 x 643, sizes the picture to the client
    ''' area less 200 by 152, and redraws into a new bitmap with the current model; KparamChange 1
    ''' recomputes projection and scale.
    ''' </summary>
    Private Sub RotFVPos9_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        If InitFlag > 0 Then
            If Me.Width < 816 Then Me.Width = 816

            If Me.Height < 643 Then Me.Height = 643

            Me.PictureBox1.Size = New Size(
                Me.ClientSize.Width - 200,
                Me.ClientSize.Height - 152)


            InitFlag = 2 : KparamChange = 1

            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

            PictureBox1.Image = PicImage

            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

            Call DrawAreaSet()

            gr.Clear(Color.White)                     ' 消去

            Call DrawExecute(gr)

            DrawRatio = 1
            Xmove = 0
            Ymove = 0

            gr.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Runs only when the user confirms the dialog; this is how Button6 tells a chosen name from a
    ''' cancel.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
    ''' <summary>
    ''' Each click opens another modeless MouseShift window.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim MouseWin As New MouseShift
        MouseWin.Show()
    End Sub
    ''' <summary>
    ''' Applies the ratio from TextBox6 and rebuilds in the starting orientation; because InitFlag
    ''' is 0, TextInputAll does not compare values during that draw.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        DispRatio = Val(TextBox6.Text)
        KmouseDrag = 0 : InitFlag = 0 : KparamChange = 1 : KindRot = 0
        ZRotate = 30 : KmousePoint = 0
        MsgBox("変位作画の倍率を更新しました。", , "変更実施")
        Call InitDrawExe()
    End Sub

End Class
