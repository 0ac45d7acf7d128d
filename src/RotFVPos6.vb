' Shows a perspective view of a line-element model inside PictureBox1, with a base shape built
' from Xdata and a second shape from Xnew, Ynew and Znew. Every picture is rendered into the
' off-screen bitmap PicImage and then shown, either as is or scaled and shifted by a zoom ratio
' and pan offset. Form load reads the result file, sizes the arrays and calls InitDrawExe, which
' runs DrawExecute. DrawExecute recenters the model when InitFlag is 0, projects both shapes when
' KparamChange is nonzero, draws them and may record the view in a nine-slot undo store. Mouse,
' key and button handlers set the shared flags InitFlag, KparamChange, KindRot, KmouseDrag and
' Nstore before each draw, and those settings decide which steps DrawExecute repeats.
Option Explicit On
Imports System.IO  '2015/11/30 Windows10対応

Public Class RotFVPos6
    ''' <summary>
    ''' Off-screen image that every draw renders into. Resizing creates a new one, while wheel zoom
    ''' and middle-button pan only change how it is copied onto the control.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Keeps the second line of the caption so that PrintPage can print it again without
    ''' recomputing it.
    ''' </summary>
    Dim LabBuf As String
    ''' <summary>
    ''' While InitFlag is 0, the next DrawExecute recomputes the centre and extents and may reset
    ''' the view matrix; InitDrawExe then sets it to 2, and ResizeEnd does nothing while it is 0.
    ''' Button6 sets Kbackward to -1 only for its own redraw, so the restored view is not stored
    ''' again.
    ''' </summary>
    Dim InitFlag, Kbackward, KdispENum, KdispPNum As Integer
    ''' <summary>
    ''' KeyShift is 1 while Shift is held and turns a left drag into a rotation. When KindRot is
    ''' nonzero, DrawExecute skips the undo store. KmouseDrag is 1 after a left press or while a
    ''' zoomed view is drawn, and 2 while a selection frame is on screen. A KparamChange of 1
    ''' re-projects and resets the eye height; 2 re-projects and keeps it.
    ''' </summary>
    Dim KeyShift, KindRot, KmouseDrag, KparamChange As Integer
    ''' <summary>
    ''' When Kstruct is nonzero, PictDraw overlays the base shape. Nstore is the undo slot that the
    ''' next stored view is written to, kept between 0 and 8.
    ''' </summary>
    Dim Kstruct, LineWidth, Nstore As Integer
    ''' <summary>
    ''' DrawRatio and Xmove/Ymove are the scale and offset used to copy PicImage onto the control.
    ''' Xm0/Ym0 hold the middle-button press point and Xm1/Ym1 its last accepted position. Xmb/Ymb
    ''' hold the last left-button position.
    ''' </summary>
    Dim DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb As Single
    Dim Xmove, Ymove As Single
    ''' <summary>
    ''' Selection rectangle in control coordinates, with corners sorted so that its width and height
    ''' are never negative.
    ''' </summary>
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Each undo array holds slots 0 to 8, one entry per stored view, all written together at index
    ''' Nstore.
    ''' </summary>
    Dim KdispEStore(8), KdispPStore(8) As Integer
    ''' <summary>
    ''' Element draw flags per undo slot, indexed (slot, element) and sized (8, Nelem) in the load
    ''' handler.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8), KE2Store(8), KMDragStore(8), KsizeStore(8) As Integer
    Dim LineWStore(8) As Integer
    Dim DistFStore(8), HFactStore(8) As Single
    ''' <summary>
    ''' Arrays for the second shape, mirroring the base-shape arrays through the model, view and
    ''' screen stages. They are indexed 1 to Npoint and sized in the load handler.
    ''' </summary>
    Dim Xmodel2(), Ymodel2(), Zmodel2(), Xscreen2(), Yscreen2() As Single
    Dim Xview2(), Yview2(), Zview2() As Single

    ''' <summary>
    ''' Builds the bounding box over both end nodes of each flagged element from k1 to k2, covering
    ''' the Xdata positions and the Xnew, Ynew, Znew positions, and returns the longest side in
    ''' rlenmaxb. The first node seeds Y and Z with 0 because the base shape lies at Y=0 and Z=0
    ''' (see DrawExecute). Example: X spanning 0 to 10 and Z spanning -1 to 2 give rlenmaxb 10.
    ''' </summary>
    Private Sub AxisDoubleCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmaxb As Single)
        Dim i, j, k, l, ksign As Integer
        Dim aa As Single

        ksign = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For k = 1 To 2
                    ' Element i joins nodes i and i+1, so a node shared by neighbouring elements
                    ' is visited twice; this does not change the box.
                    j = i + k - 1
                    If ksign = 0 Then
                        ksign = 1
                        AxisMin(1) = Xdata(j)
                        AxisMin(2) = 0.0F
                        AxisMin(3) = 0.0F
                        For l = 1 To 3
                            AxisMax(l) = AxisMin(l)
                        Next l
                    Else
                        aa = Xdata(j)
                        If aa < AxisMin(1) Then
                            AxisMin(1) = aa
                        ElseIf aa > AxisMax(1) Then
                            AxisMax(1) = aa
                        End If
                    End If
                    For l = 1 To 3
                        Select Case l
                            Case 1
                                aa = Xnew(j)
                            Case 2
                                aa = Ynew(j)
                            Case 3
                                aa = Znew(j)
                        End Select
                        If aa < AxisMin(l) Then
                            AxisMin(l) = aa
                        ElseIf aa > AxisMax(l) Then
                            AxisMax(l) = aa
                        End If
                    Next l
                Next k
            End If
        Next i

        ' If no element in the range is flagged, the box is never seeded and the AxisMin/AxisMax
        ' values from before are used.
        rlenmaxb = AxisMax(1) - AxisMin(1)
        For j = 2 To 3
            aa = AxisMax(j) - AxisMin(j)
            If aa > rlenmaxb Then rlenmaxb = aa
        Next j

    End Sub
    ''' <summary>
    ''' Maps model axes to view axes for the second shape. Model Z becomes view Y, and model Y
    ''' becomes view Z offset by rlenb. Example: Rlenmax 10 and DistFactor 3 give rlenb 30, so a
    ''' node at model Y=2 gets view Z 32.
    ''' </summary>
    Private Sub CoordiChange2(ByVal rlenb As Single)
        Dim i As Integer
        For i = 1 To Npoint
            Xview2(i) = Xmodel2(i)
            Yview2(i) = Zmodel2(i)
            Zview2(i) = Ymodel2(i) + rlenb
        Next i
    End Sub
    ''' <summary>
    ''' Draws the flagged second-shape elements in blue from Xscreen2 through XYCalc, optionally
    ''' labels node and element numbers, then draws circles at disc and wheel nodes.
    ''' </summary>
    Private Sub DispDraw(ByRef gr As Graphics)
        Dim linebuf As String
        Dim j, k, l As Integer
        Dim a, b, rr As Single
        Dim Xsc(2), Ysc(2) As Single
        Dim Xscbuf, Yscbuf As Single
        ' A size below 1, as from blank or non-numeric text, falls back to 8. Element numbers use
        ' a bold font about 20 percent larger: 8 gives 8 * 1.2 + 0.5 = 10.1 before the variable's
        ' own conversion.
        If KnumSize < 1 Then KnumSize = 8
        KnumSb = KnumSize * 1.2 + 0.5
        '文字の設定
        Dim numff1 As New Font("ＭＳ ゴシック", KnumSize)
        Dim numff2 As New Font("ＭＳ ゴシック", KnumSb, System.Drawing.FontStyle.Bold)
        Dim p1 As New Pen(Color.Black)
        p1.Width = LineWidth

        '要素の計算、線表示
        For k = KE1 To KE2
            ' Only elements whose KdrawElem flag is positive are drawn; element k runs from node k
            ' to node k+1.
            If KdrawElem(k) > 0 Then
                p1.Color = Color.Blue
                For j = 1 To 2
                    If j = 1 Then
                        l = k
                    Else
                        l = k + 1
                    End If

                    a = Xscreen2(l)
                    b = Yscreen2(l)
                    Call XYCalc(a, b)
                    Xsc(j) = a
                    Ysc(j) = b
                    ' Four white copies offset by one pixel, with the black text drawn last on
                    ' top, give each number a halo so it stays readable over lines. An interior
                    ' node is labelled once by each element it belongs to, at the same spot.
                    If KdispPNum > 0 Then
                        linebuf = LTrim(Str(l))
                        Xscbuf = a - 1.0F
                        Yscbuf = b
                        gr.DrawString(linebuf, numff1, Brushes.White, Xscbuf, Yscbuf)
                        Xscbuf = a + 1.0F
                        gr.DrawString(linebuf, numff1, Brushes.White, Xscbuf, Yscbuf)
                        Xscbuf = a
                        Yscbuf = b - 1.0F
                        gr.DrawString(linebuf, numff1, Brushes.White, Xscbuf, Yscbuf)
                        Yscbuf = b + 1.0F
                        gr.DrawString(linebuf, numff1, Brushes.White, Xscbuf, Yscbuf)
                        gr.DrawString(linebuf, numff1, Brushes.Black, a, b)
                    End If
                Next j
                '線表示
                gr.DrawLine(p1, Xsc(1), Ysc(1), Xsc(2), Ysc(2))
                '要素番号
                If KdispENum > 0 Then
                    ' The element number sits at the midpoint of the projected end points, not at
                    ' a projected 3D midpoint.
                    a = 0.5 * (Xsc(1) + Xsc(2))
                    b = 0.5 * (Ysc(1) + Ysc(2))
                    linebuf = LTrim(Str(k))
                    Xscbuf = a - 1.0F
                    Yscbuf = b
                    gr.DrawString(linebuf, numff2, Brushes.White, Xscbuf, Yscbuf)
                    Xscbuf = a + 1.0F
                    gr.DrawString(linebuf, numff2, Brushes.White, Xscbuf, Yscbuf)
                    Xscbuf = a
                    Yscbuf = b - 1.0F
                    gr.DrawString(linebuf, numff2, Brushes.White, Xscbuf, Yscbuf)
                    Yscbuf = b + 1.0F
                    gr.DrawString(linebuf, numff2, Brushes.White, Xscbuf, Yscbuf)
                    gr.DrawString(linebuf, numff2, Brushes.Black, a, b)
                End If
            End If
        Next k

        ' Markers use a fixed 2-pixel pen regardless of LineWidth.
        p1.Width = 2.0F
        '剛性円板
        If Ndisc > 0 Then
            p1.Color = Color.Green
            ' A marker is drawn only when its node index falls in KE1..KE2. The circle has a
            ' 6-pixel radius around the node: green for discs, blue for wheels.
            For k = 1 To Ndisc
                l = KPdisc(k)
                If l >= KE1 And l <= KE2 Then
                    a = Xscreen2(l)
                    b = Yscreen2(l)
                    Call XYCalc(a, b)
                    rr = 6.0F
                    Xscbuf = a - rr
                    Yscbuf = b - rr
                    gr.DrawEllipse(p1, Xscbuf, Yscbuf, 2.0F * rr, 2.0F * rr)
                End If
            Next k
        End If
        '剛性円輪
        If Nwheel > 0 Then
            p1.Color = Color.Blue
            For k = 1 To Nwheel
                l = KPwheel(k)
                If l >= KE1 And l <= KE2 Then
                    a = Xscreen2(l)
                    b = Yscreen2(l)
                    Call XYCalc(a, b)
                    rr = 6.0F
                    Xscbuf = a - rr
                    Yscbuf = b - rr
                    gr.DrawEllipse(p1, Xscbuf, Yscbuf, 2.0F * rr, 2.0F * rr)
                End If
            Next k
        End If
        numff1.Dispose() : numff2.Dispose() : p1.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the largest displacement size over the end nodes of flagged elements, using the
    ''' first two Tdisp columns. Squared sizes are compared and a single square root is taken at the
    ''' end. Example: a node with (3, 4) gives 5. With nothing flagged the result is 0.
    ''' </summary>
    Private Sub DispRange(ByVal k1 As Integer, ByVal k2 As Integer, ByRef deltamax As Single)
        Dim i, j, k, l As Integer
        Dim aa As Single
        deltamax = 0.0F
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For k = 1 To 2
                    If k = 1 Then
                        j = i
                    Else
                        j = i + 1
                    End If
                    aa = 0.0F
                    For l = 1 To 2
                        aa = aa + Tdisp(j, l) ^ 2
                    Next l
                    If aa > deltamax Then deltamax = aa
                Next k
            End If
        Next i
        deltamax = Math.Sqrt(deltamax)
    End Sub
    Private Sub DrawAreaSet()
        '2010/7/17 Wendous Vista対応

        '変位図相当の描画サイズを設定
        Xlower = 40
        ' Keeps a 40-pixel margin on every side. Call this after PictureBox1 is resized:
        ' DrawExecute passes the inner width and height to DrawScale, and MousePointDisp keeps
        ' labels inside Xupper and Yupper.
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    ''' <summary>
    ''' Renders one frame into gr. It reads the controls, recenters when InitFlag is 0, re-projects
    ''' both shapes when KparamChange is set, draws the overlay, the second shape and any node
    ''' label, and then stores the view for undo.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim i, k, l, j As Integer
        Dim aa, bb, dpx, dpy, dmax As Single
        Dim xmin2, xmax2, ymin2, ymax2 As Single
        Dim rlenmaxb, rlenmodel2 As Single
        Dim linebuf As String

        linebuf = ""

        ' The device resolution is passed on to DrawScale together with the drawing-area size.
        dpx = gr.DpiX ' DrawScale内には使われて居るが作画に因るのか？？？
        dpy = gr.DpiY '  　　 "

        aa = Xupper - Xlower
        bb = Yupper - Ylower

        ' Reading the controls first lets edited distance or height factors set KparamChange
        ' before the projection step tests it.
        Call ParamInp()

        ' The centre is recomputed only on a full reset or a zoom; rotations, resizes and plain
        ' redraws reuse it.
        If InitFlag = 0 Then
            '要素を作画する座標軸の最小、最大
            Call AxisDoubleCheck(KE1, KE2, rlenmaxb)
            ' Rlenmax is taken from the first extent and never replaced inside this form.
            ' Recentering on a zoom region therefore moves the centre but keeps the viewing
            ' distance and eye height scale.
            If Rlenmax = 0.0F Then Rlenmax = rlenmaxb
            For l = 1 To 3
                ' The centre is the middle of the box on each axis. Example: X from 0 to 10 gives
                ' centre 5.
                CenterPos(l) = 0.5 * (AxisMin(l) + AxisMax(l))
            Next l

            '　モデルの重心座標
            For i = 1 To Npoint
                ' The base shape lies on the X axis, so its Y and Z become just minus the centre.
                Xmodel(i) = Xdata(i) - CenterPos(1)
                Ymodel(i) = -CenterPos(2)
                Zmodel(i) = -CenterPos(3)
            Next i

            ' The caption reports the largest displacement within the current element range, not
            ' over the whole model.
            Call DispRange(KE1, KE2, dmax)
            linebuf = "変位図" & "    " & "回転数" & Str(RevDisp)
            linebuf = linebuf & "    " & "作画範囲の最大変位量＝" & Str(dmax)
            LabBuf = linebuf
            Label1.Text = Title & vbCrLf & LabBuf

            '節点座標の移動
            For i = 1 To Npoint
                ' The second shape is shifted by the same centre so that both shapes overlay
                ' exactly.
                Xmodel2(i) = Xnew(i) - CenterPos(1)
                Ymodel2(i) = Ynew(i) - CenterPos(2)
                Zmodel2(i) = Znew(i) - CenterPos(3)
            Next i

            ' After a zoom (KmouseDrag 1) the current orientation is kept. Otherwise the matrix is
            ' rebuilt from the eye height and ZRotate; example: Rlenmax 10 and HFactor 1 give Eyeh
            ' 10.
            If KmouseDrag = 0 Then
                Eyeh = Rlenmax * HFactor
                Call TmatrixCalc(Eyeh, 0.0F, ZRotate)
            End If
            ' Both shapes go through the same transform so they stay aligned.
            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
        End If

        '座標軸の値更新
        If KparamChange > 0 Then
            ' Value 1 also recomputes Eyeh, so an edited height factor applies; the value 2 used
            ' after a rotation keeps it.
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            Call CoordiChange2(Rlenmodel)
            ' The value handed to PerspecCalc is 0.8 times the model length; example: Rlenmax 10
            ' gives 8.
            rlenmodel2 = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, rlenmodel2, Xview, Yview, Zview, Xscreen, Yscreen)
            Call PerspecCalc(KE1, KE2, rlenmodel2, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
            ' The screen extents of both shapes are merged so the scale fits both. Example: X
            ' minimums of -5 and -7 give XaxisMin -7.
            Call AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            Call AxisCheckS(KE1, KE2, xmin2, xmax2, ymin2, ymax2, Xscreen2, Yscreen2)
            If xmin2 < XaxisMin Then XaxisMin = xmin2
            If xmax2 > XaxisMax Then XaxisMax = xmax2
            If ymin2 < YaxisMin Then YaxisMin = ymin2
            If ymax2 > YaxisMax Then YaxisMax = ymax2
            Call DrawScale(dpx, dpy, _
                               aa, bb, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        End If

        ' The base shape is drawn first so that the second shape and its numbers appear on top of
        ' it.
        If Kstruct > 0 Then
            Call PictDraw(gr)
        End If
        Call DispDraw(gr)

        If KmousePoint > 0 Then
            Call MousePointDisp(gr)
        End If

        ' Views are stored only when none of these is set: a rotation or view reset (KindRot), a
        ' Button6 redraw (Kbackward), or a node label (KmousePoint).
        If KindRot = 0 And Kbackward = 0 And KmousePoint = 0 Then
            ' When Nstore reaches 9, slots 1..8 move down one place and the oldest slot is
            ' dropped. The new view then goes into slot 8. Example: Nstore 9 copies slot 1 to 0,
            ' and so on through slot 8 to 7.
            If Nstore > 8 Then
                Nstore = 8
                For i = 1 To Nstore
                    j = i - 1
                    For k = 1 To Nelem
                        KdrawStore(j, k) = KdrawStore(i, k)
                    Next k
                    KE1Store(j) = KE1Store(i)
                    KE2Store(j) = KE2Store(i)
                    KdispEStore(j) = KdispEStore(i)
                    KdispPStore(j) = KdispPStore(i)
                    KMDragStore(j) = KMDragStore(i)
                    KsizeStore(j) = KsizeStore(i)
                    DistFStore(j) = DistFStore(i)
                    HFactStore(j) = HFactStore(i)
                    LineWStore(j) = LineWStore(i)
                Next i
            End If
            ' Only flags inside KE1..KE2 are saved, and Button6 restores the same range.
            For k = KE1 To KE2
                KdrawStore(Nstore, k) = KdrawElem(k)
            Next k
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KdispEStore(Nstore) = KdispENum
            KdispPStore(Nstore) = KdispPNum
            KMDragStore(Nstore) = KmouseDrag
            KsizeStore(Nstore) = KnumSize
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
            LineWStore(Nstore) = LineWidth
        End If

        ' Clearing this lets later redraws such as ReDrawExe reuse the screen coordinates without
        ' projecting again.
        KparamChange = 0

        '2010/7/17 Wendous Vista対応
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Sorts the two corners and converts them to screen coordinates, because
    ''' ControlPaint.DrawReversibleFrame works in screen space. Drawing the same frame again
    ''' restores the pixels, which MouseMove relies on to erase the previous frame.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rect As Rectangle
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
        ' The conversion is relative to PictureBox1, so the frame follows the control if the form
        ' moves.
        pt1 = PictureBox1.PointToScreen(pt1)
        pt2 = PictureBox1.PointToScreen(pt2)

        rect.X = pt1.X
        rect.Y = pt1.Y
        rect.Width = pt2.X - pt1.X
        rect.Height = pt2.Y - pt1.Y
        ControlPaint.DrawReversibleFrame(rect, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    ''' <summary>
    ''' Makes PicImage the control's image, clears it and draws. Zoom and pan are then reset to
    ''' identity because the new image matches the control. InitFlag becomes 2 so later draws reuse
    ''' the centre and matrix until a handler sets it to 0.
    ''' </summary>
    Private Sub InitDrawExe()
        Dim gr As Graphics

        '初期設定して作画
        PictureBox1.Image = PicImage
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)

        DrawRatio = 1.0F
        InitFlag = 2
        Xmove = 0.0F
        Ymove = 0.0F

        gr.Dispose()
        '2010/7/17 Wendous Vista対応
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Marks node KmousePoint on the second shape with a purple circle of radius 8. Next to it, a
    ''' three-line label shows the total, Y and Z displacement from Tdisp columns 1 and 2.
    ''' </summary>
    Private Sub MousePointDisp(ByRef gr As Graphics)
        Dim linebuf As String
        Dim k, j, j1, j2 As Integer
        Dim a, rr, Dmax, displ As Single
        Dim Xsc, Ysc As Single
        Dim Xscbuf, Yscbuf As Single
        Dim Disp As Single
        Dim Dispv(2) As Single

        '軸ラインの設定
        Dim GridPen As New Pen(Color.Purple)
        '文字の設定
        Dim NumFont As New Font("ＭＳ ゴシック", 10, System.Drawing.FontStyle.Bold)
        GridPen.Width = 3.0F

        '節点マーク
        k = KmousePoint
        ' The node index comes from MousePointSearch in the right-click handler.
        For j = 1 To 2
            Dispv(j) = Tdisp(k, j)
        Next j
        Xsc = Xscreen2(k)
        Ysc = Yscreen2(k)
        Call XYCalc(Xsc, Ysc)
        rr = 8.0F
        Dmax = 2.0F * rr
        GridPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        gr.DrawEllipse(GridPen, Xsc - rr, Ysc - rr, Dmax, Dmax)

        '数値の表示
        Xsc = Xsc - rr
        ' Near the right edge, the label width is estimated as 7 pixels per character plus 3
        ' characters. Example: a 10-character longest value gives 91, so the label starts no later
        ' than Xupper - 91.
        If Xupper - Xsc < 121.0F Then
            j1 = Len(Str(Dispv(1)))
            j2 = Len(Str(Dispv(2)))
            If j2 > j1 Then j1 = j2
            a = Xupper - (3 + j1) * 7
            If a < Xsc Then Xsc = a
        End If
        ' The label goes above the circle (54 pixels up) when the node lies above the screen
        ' centre of the plotted range, and below otherwise. It flips side if it would come within
        ' 10 pixels of the top or run past Yupper.
        a = 0.5 * (XaxisMax + XaxisMin)
        displ = 0.5 * (YaxisMax + YaxisMin)
        Call XYCalc(a, displ)
        a = Ysc
        If Ysc < displ Then
            Ysc = a - rr - 54.0F
            If Ysc < 10.0F Then Ysc = a + rr + 5.0F
        Else
            Ysc = a + rr + 5.0F
            If Yupper < Ysc + 50.0F Then Ysc = a - rr - 54.0F
        End If
        '変位の計算
        Disp = Math.Sqrt((Dispv(1) ^ 2) + (Dispv(2) ^ 2))
        ' The total is sqrt(dY^2 + dZ^2); example: 0.3 and 0.4 give 0.5.
        linebuf = "全δ" & Str(Disp) & vbCrLf
        linebuf = linebuf & "δY " & Str(Dispv(1)) & vbCrLf
        linebuf = linebuf & "δZ " & Str(Dispv(2))

        Xscbuf = Xsc - 1.0F
        Yscbuf = Ysc
        gr.DrawString(linebuf, NumFont, Brushes.White, Xscbuf, Yscbuf)
        Xscbuf = Xsc + 1.0F
        gr.DrawString(linebuf, NumFont, Brushes.White, Xscbuf, Yscbuf)
        Xscbuf = Xsc
        Yscbuf = Ysc - 1.0F
        gr.DrawString(linebuf, NumFont, Brushes.White, Xscbuf, Yscbuf)
        Yscbuf = Ysc + 1.0F
        gr.DrawString(linebuf, NumFont, Brushes.White, Xscbuf, Yscbuf)
        gr.DrawString(linebuf, NumFont, Brushes.Purple, Xsc, Ysc)
        GridPen.Dispose() : NumFont.Dispose()

    End Sub
    ''' <summary>
    ''' Pushes the current factors and number switches into the controls. The load handler and undo
    ''' call it so that the next ParamInp reads back the same state.
    ''' </summary>
    Private Sub ParamDisp()
        Call TextDispAll()

        If KdispENum = 0 Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the controls into the factors and the node/element number switches. DrawExecute calls
    ''' it at the start of every draw.
    ''' </summary>
    Private Sub ParamInp()
        Call TextInputAll()
        If CheckBox1.Checked = True Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If CheckBox2.Checked = True Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
    End Sub
    ''' <summary>
    ''' Draws the base shape from Xscreen, coloured per element by its material through ColorSet. It
    ''' uses LineWidth, and element k joins nodes k and k+1.
    ''' </summary>
    Private Sub PictDraw(ByRef gr As Graphics)
        Dim j, k, l3 As Integer
        Dim a, b As Single
        Dim Xsc(2), Ysc(2) As Single '2010/7/18 Wendous Vista対応 As integerだった
        Dim gb As System.Drawing.Color

        Dim ElemPen As New Pen(Color.Black, 4.0F)
        ElemPen.Width = LineWidth

        '要素の計算、線表示
        For k = KE1 To KE2
            If KdrawElem(k) > 0 Then

                For j = 1 To 2
                    If j = 1 Then
                        l3 = k
                    Else
                        l3 = k + 1
                    End If

                    a = Xscreen(l3)
                    b = Yscreen(l3)
                    Call XYCalc(a, b)
                    Xsc(j) = a
                    Ysc(j) = b

                Next j
                Call ColorSet(NumMat(k), gb)
                ElemPen.Color = gb
                '２点間の線
                gr.DrawLine(ElemPen, Xsc(1), Ysc(1), Xsc(2), Ysc(2))

            End If
        Next k
        ElemPen.Dispose()
    End Sub
    ''' <summary>
    ''' Redraws without resetting zoom or pan. The scene is rendered into the bitmap, then the
    ''' bitmap is copied onto the control at the current scale and offset.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim gr As Graphics, w, h As Integer

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        gr.Dispose()

        gr = PictureBox1.CreateGraphics
        ' Example: DrawRatio 1.21 on a 600-pixel-wide image gives a copy 726 pixels wide.
        w = DrawRatio * PicImage.Width
        h = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, w, h)
        gr.Dispose()
        '2010/7/17 Wendous Vista対応
        Application.DoEvents()

    End Sub
    Private Sub TextDispAll()

        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
        TextBox5.Text = LTrim(Str(KnumSize))
    End Sub
    ''' <summary>
    ''' Reads the text boxes into the factors. KparamChange becomes 1 only when DistFactor or
    ''' HFactor differ from their previous values.
    ''' </summary>
    Private Sub TextInputAll()
        Dim i As Integer
        Dim aa As Single
        Dim OldValue(2) As Single

        ' Before the first completed draw, InitFlag is 0, so no comparison is made. Every caller
        ' that sets InitFlag to 0 also sets KparamChange itself.
        If InitFlag > 0 Then '（StackOverFlow防止のためOldValueの配列数字は2で一定化）
            OldValue(1) = DistFactor
            OldValue(2) = HFactor
        End If
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        ' Val turns non-numeric text into 0 and the Integer rounds it, so "2.6" becomes 3. The
        ' clamp then keeps the width between 1 and 3; for example, 0 becomes 1.
        LineWidth = Val(TextBox3.Text)
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If
        ' The font size is not clamped here; DispDraw replaces values below 1 with 8.
        KnumSize = Val(TextBox5.Text)

        If InitFlag > 0 Then
            For i = 1 To 2 '（StackOverFlow防止のためOldValueの配列数字は2で一定化）
                Select Case i

                    Case 1
                        aa = DistFactor
                    Case 2
                        aa = HFactor

                End Select
                If aa <> OldValue(i) Then
                    KparamChange = 1
                End If
            Next i
        End If
    End Sub


    ''' <summary>
    ''' Printing goes through PrintDocument1_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()

        '2010/7/17 Wendous Vista対応
        Application.DoEvents()


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the whole model again. All elements are flagged, the range becomes 1..Nelem, the next
    ''' undo slot is reserved and the next draw recenters with ZRotate 30. KindRot 0 lets this view
    ''' be stored.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i As Integer

        KE1 = 1
        KE2 = Nelem
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i

        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0F
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Reserves a new undo slot and redraws. With InitFlag 2 the current centre and view matrix are
    ''' kept; ZRotate 0 applies only to a later reset.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        InitFlag = 2
        ZRotate = 0.0F
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Restores the default factors and font and line sizes without redrawing. KparamChange is
    ''' flagged when the factors changed, so the next draw re-projects. Before the first draw the
    ''' old values are 0, so any change is flagged.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim i As Integer
        Dim aa As Single
        Dim OldValue(2) As Single

        If InitFlag > 0 Then
            OldValue(1) = DistFactor
            OldValue(2) = HFactor
        End If
        DistFactor = 3.0F
        HFactor = 1.0F
        KnumSize = 8
        LineWidth = 2
        Call TextDispAll()


        For i = 1 To 2
            Select Case i
                Case 1
                    aa = DistFactor
                Case 2
                    aa = HFactor
            End Select
            If aa <> OldValue(i) Then
                KparamChange = 1
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Undo. It works only when Nstore is above 0, so slot 0 (the first view after load) is the
    ''' oldest view it can return to.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim kdrag, i As Integer

        If Nstore > 0 Then
            Kbackward = -1
            ' The drag flag of the view being left decides the reset. If that view came from a
            ' zoom, the earlier view needs recentering (InitFlag 0); otherwise the centre is kept.
            ' Example: Nstore 3 reads slot 3's flag and restores slot 2.
            kdrag = KMDragStore(Nstore)
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore)
            KnumSize = KsizeStore(Nstore)
            DistFactor = DistFStore(Nstore)
            HFactor = HFactStore(Nstore)
            LineWidth = LineWStore(Nstore)
            Call ParamDisp()
            ' Only the stored range is restored; flags outside KE1..KE2 keep their current values.
            For i = KE1 To KE2
                KdrawElem(i) = KdrawStore(Nstore, i)
            Next i
            ' KmouseDrag 0 means a recentering redraw also rebuilds the view matrix with ZRotate
            ' 30.
            KmouseDrag = 0
            KindRot = 0
            If kdrag > 0 Then
                InitFlag = 0
                ZRotate = 30.0F
            Else
                InitFlag = 2
                ZRotate = 0.0F
            End If
            KparamChange = 1
            Call InitDrawExe()
            Kbackward = 0
        End If


    End Sub

    ''' <summary>
    ''' Switches between filling the working area and a fixed 792 x 656 window with a 600 x 450
    ''' picture. The choice is passed to OptFileOut after the toggle, and the bitmap is recreated at
    ''' the new size.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()

        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 168)
        Else
            SetDesktopBounds(0, 0, 792, 656)
            PictureBox1.Size = New Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        '変位図相当の描画サイズを設定
        ZRotate = 0.0F
        Call DrawAreaSet()
        ' The old bitmap is disposed before the replacement is assigned in InitDrawExe.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Rebuilds the view matrix and recenters on the current element range. KindRot 1 keeps this
    ''' view out of the undo store.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        ZRotate = 30.0F
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()

    End Sub


    ''' <summary>
    ''' Left press starts a rotation (with Shift) or a zoom selection. Middle press starts a pan.
    ''' Right press looks up a node to label. Presses on the outermost pixel row or column are
    ''' ignored by the strict bounds tests.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim kp As Integer
        Dim xx, yy, xxg, yyg As Single

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left '2010/7/17 Wendous Vista対応
                ' For a rotation only the two corners are tracked. No frame is drawn and
                ' KmouseDrag stays unchanged.
                If KeyShift > 0 Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xmb = e.X
                            Ymb = e.Y
                            Xmouse(1) = Xmb
                            Ymouse(1) = Ymb
                            Xmouse(2) = Xmb
                            Ymouse(2) = Ymb
                        End If
                    End If
                Else
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xmb = e.X
                            Ymb = e.Y
                            ' Slot 0 keeps the press point for the whole drag, and a click alone
                            ' gives an empty rectangle.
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
            ' Both the press point and the last accepted point start at the cursor, so MouseMove's
            ' 5-pixel threshold is measured from here.
            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm0 = e.X
                        Ym0 = e.Y
                        Xm1 = e.X
                        Ym1 = e.Y
                    End If
                End If
            ' Removes pan and zoom to get bitmap coordinates. Example: e.X 300, Xmove 100 and
            ' DrawRatio 2 give 100.
            Case Windows.Forms.MouseButtons.Right
                xxg = (e.X - Xmove) / DrawRatio
                yyg = (e.Y - Ymove) / DrawRatio
                Call MouseCalcS(xxg, xx, yyg, yy)
                Call MousePointSearch(KE1, KE2, kp, xx, yy, Xscreen2, Yscreen2)
                KmousePoint = kp
                Call ReDrawExe()
        End Select


    End Sub



    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        '2010/7/17 Wendous Vista対応
        PictureBox1.Select()
    End Sub

    ''' <summary>
    ''' With the left button down, the end point is tracked; without Shift, the dashed selection
    ''' frame is redrawn. With the middle button down, the panned bitmap is previewed live.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim i As Integer
        Dim xtg, ytg As Single

        If e.Button = Windows.Forms.MouseButtons.Left Then

            If KeyShift > 0 Then
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xmb = e.X
                            Ymb = e.Y
                            Xmouse(2) = Xmb
                            Ymouse(2) = Ymb

                        End If
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            ' A frame from the previous move is drawn again to erase it before the
                            ' new one is drawn.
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
                            If Xmouse(1) > Xmouse(2) Then
                                i = Xmouse(1)
                                Xmouse(1) = Xmouse(2)
                                Xmouse(2) = i
                            End If
                            If Ymouse(1) > Ymouse(2) Then
                                i = Ymouse(1)
                                Ymouse(1) = Ymouse(2)
                                Ymouse(2) = i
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

        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan preview waits until the cursor is more than 5 pixels from both the press
            ' point and the last accepted point. This limits repaints.
            i = 5
            If Math.Abs(e.X - Xm0) > i Or Math.Abs(e.Y - Ym0) > i Then
                If Math.Abs(e.X - Xm1) > i Or Math.Abs(e.Y - Ym1) > i Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xm1 = e.X
                            Ym1 = e.Y

                            Dim w, h As Integer
                            ' The preview offset is not stored here; MouseUp adds the same
                            ' difference to Xmove and Ymove.
                            xtg = Xmove + Xm1 - Xm0
                            ytg = Ymove + Ym1 - Ym0

                            Dim gr As Graphics = PictureBox1.CreateGraphics
                            w = DrawRatio * PicImage.Width
                            h = DrawRatio * PicImage.Height
                            gr.Clear(Color.White)
                            gr.DrawImage(PicImage, xtg, ytg, w, h)
                            gr.Dispose()

                        End If
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Finishes the gesture started in MouseDown: rotation with Shift, zoom selection without it,
    ''' or committing the middle-button pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim krot, li, lj, mx, my As Integer
        Dim a, vrot, x1, x2, y1, y2, yc1, yc2 As Single
        Dim TW(4, 4) As Single

        Dim gr As Graphics = PictureBox1.CreateGraphics

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1
                InitFlag = 2
                ' Drags no longer than 50 pixels on either axis do nothing, so a Shift click does
                ' not rotate.
                li = Xmouse(2) - Xmouse(1)
                lj = Ymouse(2) - Ymouse(1)
                If Math.Abs(li) > 50 Or Math.Abs(lj) > 50 Then
                    ' The outer 20 percent bands choose the axis. A drag entirely in the top or
                    ' bottom band is handled here. Its horizontal length sets the third
                    ' TmatrixCalD argument at 3 per 50 pixels; example: 100 pixels give 6.
                    x1 = 0.2 * PictureBox1.Width
                    x2 = 0.8 * PictureBox1.Width
                    yc1 = 0.2 * PictureBox1.Height
                    yc2 = 0.8 * PictureBox1.Height
                    If (Ymouse(1) < yc1 And Ymouse(2) < yc1) _
                        Or (Ymouse(1) > yc2 And Ymouse(2) > yc2) Then '視角の回転
                        'ＹＺ平面内の平行移動　+TransMat　 +が修正点
                        a = 3.0 * li / 50.0F
                        Call TmatrixCalD(0.0F, 0.0F, a, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    ElseIf (Xmouse(1) < x1 And Xmouse(2) < x1) _
                      Or (Xmouse(1) > x2 And Xmouse(2) > x2) Then
                        ' A drag entirely in the left or right band uses its vertical length, on
                        ' the same 3-per-50-pixel scale, as the first argument.
                        a = 3.0 * lj / 50.0F
                        Call TmatrixCalD(a, 0.0F, 0.0F, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    Else
                        'Ｙ軸の回転 　+TransMat　これは－ある
                        a = Xmouse(1) + Xmouse(2)
                        ' Any other drag picks a quadrant from its midpoint: 2 top-left, 1
                        ' top-right, 3 bottom-left, 4 bottom-right. RotateCalc returns vrot and
                        ' may change krot, and the rotation is applied only if krot stays above 0.
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If a < PictureBox1.Width Then
                                krot = 2
                            Else
                                krot = 1
                            End If
                        Else
                            If a < PictureBox1.Width Then
                                krot = 3
                            Else
                                krot = 4
                            End If
                        End If
                        Call RotateCalc(krot, vrot)
                        If krot > 0 Then
                            ' EyeAngle is the eye's elevation in degrees. Example: Eyeh 10 and
                            ' Rlenmodel 30 give about 18.4, so the tilt is about 71.6 before vrot
                            ' and -71.6 after. The matrices are chained with TmatMulti and applied
                            ' to both shapes.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180.0 / Pai
                            Call TmatrixCalE(90.0F - EyeAngle, 0.0F, 0.0F, TransMat)
                            Call TmatrixCalD(0.0F, 0.0F, vrot, TW)
                            Call TmatMulti(TransMat, TW)
                            Call TmatrixCalE(EyeAngle - 90.0F, 0.0F, 0.0F, TransMat)
                            Call TmatMulti(TW, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                            Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                        End If
                    End If
                    ' The draw re-projects and keeps Eyeh, with InitFlag 2 and KindRot 1 already
                    ' set above.
                    KparamChange = 2
                    Call InitDrawExe()

                    ' The start point moves to the end point, so any further rotation is measured
                    ' from here.
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                ' lj becomes 1 only when a zoom is confirmed and elements are found. Otherwise
                ' ReDrawExe restores the current view.
                lj = 0
                KindRot = 0
                Call DrawFocusRect(gr)
                yc1 = Xmouse(1)
                yc2 = Ymouse(1)
                y1 = Xmouse(2)
                y2 = Ymouse(2)
                If e.Button = Windows.Forms.MouseButtons.Left Then '2010/7/17 Wendous Vista対応
                    li = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If li = MsgBoxResult.Yes Then
                        ' Corners are converted to bitmap coordinates the same way as a right
                        ' click.
                        Xmouse(1) = (yc1 - Xmove) / DrawRatio
                        Ymouse(1) = (yc2 - Ymove) / DrawRatio
                        Xmouse(2) = (y1 - Xmove) / DrawRatio
                        Ymouse(2) = (y2 - Ymove) / DrawRatio
                        Call MouseCalc()

                        mx = KE1
                        my = KE2
                        ' The flags are saved so that a selection with no elements (KE1 below 1
                        ' after ElemSearch) can put the range and flags back.
                        Dim kdsv(Nelem) As Integer
                        For li = mx To my
                            kdsv(li) = KdrawElem(li)
                        Next li

                        Call ElemSearch(KE1, KE2, Xscreen2, Yscreen2)
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = mx
                            KE2 = my
                            For li = mx To my
                                KdrawElem(li) = kdsv(li)
                            Next li


                        Else


                            lj = 1
                        End If
                    End If
                End If
                If lj = 0 Then
                    Call ReDrawExe()
                Else
                    ' A confirmed zoom takes a new undo slot. KmouseDrag 1 keeps the orientation
                    ' while InitFlag 0 recenters on the chosen elements; KmouseDrag is cleared
                    ' again after the draw.
                    Nstore = Nstore + 1
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' Commits the pan previewed in MouseMove. Example: Xmove 0 with press at 100 and last
            ' accepted point at 160 gives 60.
            KindRot = 0
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If

        gr.Dispose()


    End Sub

    ''' <summary>
    ''' Each wheel notch scales the shown bitmap by 1.1 or 0.9 about the cursor, without
    ''' re-rendering the scene.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim i, j, w, h As Integer
        Dim c As Single

        If e.Delta <> 0 Then
            If e.Delta > 0 Then
                c = 1.1F
            Else
                c = 0.9F
            End If
            ' i and j are the cursor's offset into the scaled image. Choosing the new offset as
            ' e.X - c*i keeps the same image point under the cursor. Example: e.X 200, Xmove 0, c
            ' 1.1 give Xmove -20, and 200 * 1.1 - 20 = 200.
            i = e.X - Xmove
            j = e.Y - Ymove
            Dim gr As Graphics = PictureBox1.CreateGraphics

            DrawRatio = c * DrawRatio
            Xmove = e.X - c * i
            Ymove = e.Y - c * j
            '平行移動量の計算をし直し　cは描画領域の縮小率 e/Delは画面の縮小

            w = DrawRatio * PicImage.Width
            h = DrawRatio * PicImage.Height

            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, w, h)

            gr.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Prints the title, caption, distance and height factors and displacement ratio, then the
    ''' bitmap. The bitmap is printed unzoomed and stretched to 600 x 450 at (20, 120).
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim linebuf As String
        '文字の設定
        Dim g1 As New Font("ＭＳ ゴシック", 12)
        Dim g2 As New Font("ＭＳ ゴシック", 10)
        Dim myBrush As Brush = New SolidBrush(Color.Black)

        gr.DrawString(Title, g1, myBrush, 20, 20)
        gr.DrawString(LabBuf, g2, myBrush, 20, 40)
        linebuf = "    視点とモデルの距離倍率＝"
        linebuf = linebuf & Str(DistFactor)
        gr.DrawString(linebuf, g2, myBrush, 20, 60)
        linebuf = "    視点の高さ倍率＝"
        linebuf = linebuf & Str(HFactor)
        gr.DrawString(linebuf, g2, myBrush, 20, 80)
        linebuf = "変位作画の倍率" & Str(DispRatio)
        gr.DrawString(linebuf, g2, myBrush, 20, 100)
        ' The print uses PictureBox1.Image, not the zoomed or panned screen view.
        gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)
        g1.Dispose() : g2.Dispose() : myBrush.Dispose()
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        KnumDisp = 0
    End Sub

    Private Sub RadioButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        KnumDisp = 1
    End Sub


    ''' <summary>
    ''' Shift turns a left drag into a rotation.
    ''' </summary>
    Private Sub RotFVPos6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If

    End Sub

    Private Sub RotFVPos6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape removes the node label and redraws, keeping the current zoom and pan.
        If e.KeyChar = Chr(Keys.Escape) And KmousePoint > 0 Then
            KmousePoint = 0
            Call ReDrawExe()
        End If


    End Sub

    Private Sub RotFVPos6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Any key release clears the flag, even if Shift is still held.
        KeyShift = 0

    End Sub

    ''' <summary>
    ''' Sizes the arrays, lays out the window and reads the result file (closing on failure). It
    ''' then sets default factors, computes the displacement ratio and the second-shape coordinates,
    ''' and performs the first full draw.
    ''' </summary>
    Private Sub RotFVPos6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ierr As Integer
        ' Slot 0 holds the left-press point; slots 1 and 2 hold the sorted corners.
        ReDim Xmouse(2)
        ReDim Ymouse(2)
        ' Arrays run 0..Npoint, and all loops use 1..Npoint.
        ReDim Xmodel2(Npoint), Ymodel2(Npoint), Zmodel2(Npoint)
        ReDim Xscreen2(Npoint), Yscreen2(Npoint)
        ReDim Xview2(Npoint), Yview2(Npoint), Zview2(Npoint)

        ' Mode 0 fills the working area and leaves 176 by 168 pixels for the controls around the
        ' picture box.
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 168)
        Else
            SetDesktopBounds(0, 0, 792, 656)
            PictureBox1.Size = New Size(600, 450)
        End If
        ierr = 0
        ' Any exception while reading the result file closes the form before anything is drawn.
        Try
            Call CfileDispU(Fy)
        Catch ex As Exception
            ierr = -1
        End Try
        If ierr < 0 Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", MsgBoxStyle.OkOnly, "データエラー")
            Me.Close()
            Exit Sub
        End If
        ' A DistFactor of 0 is treated as unset, and both factors get their defaults.
        If DistFactor = 0.0F Then
            DistFactor = 3.0F
            HFactor = 1.0F
        End If
        LineWidth = 2
        Call ParamDisp()
        ' Nstore 0 stores the first view in slot 0.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        '全変位での倍率を計算
        Call DispRateSet(DispRatio, Tdisp)
        ' The computed ratio is shown for editing; Button11 reads it back and recomputes the
        ' shape.
        TextBox6.Text = Str(DispRatio)

        ' Xnew, Ynew and Znew are sized before AxisSet is called with the ratio and displacements.
        ' DrawExecute reads them as the second shape.
        ReDim Xnew(Npoint), Ynew(Npoint), Znew(Npoint)
        Call AxisSet(DispRatio, Tdisp)

        ' These settings request a full reset draw: recentering, rebuilding the matrix with
        ' ZRotate 30, projecting and storing the view.
        Kstruct = 1
        Button12.Text = "構造図消去"
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F
        KmousePoint = 0
        '変位図相当の描画サイズを設定
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub

    ''' <summary>
    ''' Rebuilds the bitmap at the new size and redraws with zoom and pan reset. The window is kept
    ''' at least 792 x 656. KindRot 1 keeps the resized view out of the undo store.
    ''' </summary>
    Private Sub RotFVPos6_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim gr As Graphics

        '2010/7/17 Wendous Vista対応
        If InitFlag > 0 Then
            ' These minimums match the fixed window size used by Button7 and the load handler.
            If Me.Width < 792 Then Me.Width = 792
            If Me.Height < 656 Then Me.Height = 656
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 168)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr.Clear(Color.White)
            Call DrawExecute(gr)
            DrawRatio = 1.0F
            Xmove = 0.0F
            Ymove = 0.0F
            gr.Dispose()

        End If


    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim MouseWin As MouseShift

        MouseWin = New MouseShift
        MouseWin.Show()
    End Sub

    ''' <summary>
    ''' Applies the ratio typed in TextBox6. Only the second shape is recomputed, followed by a full
    ''' reset draw with the node label cleared.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        DispRatio = Val(TextBox6.Text)
        Call AxisSet(DispRatio, Tdisp)
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F
        KmousePoint = 0
        Call InitDrawExe()
    End Sub

    ''' <summary>
    ''' Toggles the base-shape overlay and its button caption, then performs a full reset draw with
    ''' the node label cleared.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If Kstruct = 0 Then
            Kstruct = 1
            Button12.Text = "構造図消去"
        Else
            Kstruct = 0
            Button12.Text = "構造図作画"
        End If
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F
        KmousePoint = 0
        Call InitDrawExe()
    End Sub

End Class
