' Draws a side view of a rotor-style model into an off-screen bitmap: element rectangles between
' consecutive X nodes, plus disc and wheel rectangles placed at chosen nodes. On load the form
' sizes its arrays, DataPrep turns the model data into corner coordinates, and InitDrawExe clears
' PicImage and calls DrawExecute, which fits the axes, draws, and records a snapshot of the view
' settings. The left-drag, middle-drag, mouse-wheel and right-click handlers do four jobs: select
' a region to refit the axes to, pan, zoom, and highlight one element. Zoom and pan only change
' how PicImage is painted on the control. Each draw saves its settings into a nine-slot history
' that the "前の描画" button steps back through, and most state lives in shared globals such as KE1,
' KE2, KdrawElem, Xmouse and Ymouse.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Public Class RotFVDraw

    ''' <summary>
    ''' The model is drawn into this bitmap at its own pixel scale; DrawRatio, Xmove and Ymove only
    ''' control how it is copied onto PictureBox1, so a change of zoom or pan needs no new model
    ''' drawing.
    ''' </summary>
    Private PicImage As Bitmap

    ''' <summary>
    ''' 0 makes the next DrawExecute refit XaxisMin..YaxisMax to the visible geometry through
    ''' AxisCheck; 1 keeps the current axis range, so highlight and redraw calls do not move the
    ''' view.
    ''' </summary>
    Private InitFlag As Integer
    Private KdispBound As Integer
    Private KdispENum As Integer
    Private KdispMNum As Integer
    Private KdispPNum As Integer
    ''' <summary>
    ''' Left-drag state: 0 means no drag, 1 means a drag with no frame on screen, and 2 means a
    ''' reversible frame is showing and must be drawn again once to erase it.
    ''' </summary>
    Private KmouseDrag As Integer
    ''' <summary>
    ''' Index of the current history slot, 0 to 8; callers increment it before a draw that should be
    ''' remembered, and DrawExecute shifts the history when it reaches 9.
    ''' </summary>
    Private Nstore As Integer
    ''' <summary>
    ''' The last drag rectangle in picture-box pixels, stored as a top-left corner with a
    ''' non-negative width and height.
    ''' </summary>
    Private XYfocus As Rectangle

    ''' <summary>
    ''' Screen scale of PicImage on the control; 1 after every full redraw, multiplied by 1.1 or 0.9
    ''' per wheel notch.
    ''' </summary>
    Private DrawRatio As Single
    ''' <summary>
    ''' Xm0, Ym0 are the middle-button press point, and Xm1, Ym1 the last point a pan was drawn at,
    ''' the press point until the first.
    ''' </summary>
    Private Xm0 As Single
    Private Ym0 As Single
    Private Xm1 As Single
    Private Ym1 As Single
    ''' <summary>
    ''' Last position handled during a left drag, so a move event at the same pixel is ignored.
    ''' </summary>
    Private Xmb As Single
    Private Ymb As Single
    ''' <summary>
    ''' Pixel offset of PicImage's top-left corner on the control; it changes by zoom about the
    ''' cursor and by middle-button panning.
    ''' </summary>
    Private Xmove As Single
    Private Ymove As Single

    ''' <summary>
    ''' Each store array has rows 0 to 8, one row per history slot, holding the visibility flags and
    ''' display settings that DrawExecute recorded for that draw.
    ''' </summary>
    Private KdiscStore(,) As Integer
    Private KdispBStore(8) As Integer
    Private KdispEStore(8) As Integer
    Private KdispMStore(8) As Integer
    Private KdispPStore(8) As Integer
    ''' <summary>
    ''' Per-disc and per-wheel visibility flags, 1 to draw, indexed from 1; they are only allocated
    ''' when the matching count is positive.
    ''' </summary>
    Private KdrawDisc() As Integer
    Private KdrawStore(,) As Integer
    Private KdrawWheel() As Integer
    Private KE1Store(8) As Integer
    Private KE2Store(8) As Integer
    Private KmouseEStore(8) As Integer
    ''' <summary>
    ''' Per-node flag, 1 when the node appears in Nrest, KPspring or KPdamp; DrawExecute sizes it to
    ''' Nelem+1 nodes and fills it through CondSet.
    ''' </summary>
    Private KpointBound() As Integer
    Private KsizeStore(8) As Integer
    Private KwheelStore(,) As Integer
    ''' <summary>
    ''' Model-space rectangle of each element: corners 1 to 4 go bottom-left, bottom-right,
    ''' top-right, top-left, and index 0 is the label anchor.
    ''' </summary>
    Private X(,) As Single
    Private Y(,) As Single
    ''' <summary>
    ''' Disc rectangles, laid out with the same corner order as X and Y.
    ''' </summary>
    Private XD(,) As Single
    Private YD(,) As Single
    ''' <summary>
    ''' Wheel rectangles, laid out with the same corner order as X and Y.
    ''' </summary>
    Private XW(,) As Single
    Private YW(,) As Single

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Finds the bounding box of every visible element in k1..k2 and of every visible disc and
    ''' wheel, writing it into the ByRef limits. Example: two visible elements spanning x 0..100 and
    ''' y -5..5, with a disc reaching y 20, give xmin 0, xmax 100, ymin -5, ymax 20.
    ''' </summary>
    Public Sub AxisCheck(k1 As Integer, k2 As Integer, ByRef xmin As Single, ByRef xmax As Single,
                         ByRef ymin As Single, ByRef ymax As Single)
        Dim i As Integer, k As Integer, k0 As Integer
        Dim x1 As Single, y1 As Single

        ' k0 marks that the first corner has seeded all four limits; later corners only widen
        ' them.
        k0 = 0
        For k = k1 To k2
            '' 要素計算図形を求める
            If KdrawElem(k) > 0 Then
                For i = 1 To 4
                    x1 = X(k, i) : y1 = Y(k, i)
                    If k0 = 0 Then
                        k0 = 1 : xmin = x1 : xmax = xmin : ymin = y1 : ymax = ymin
                    Else
                        If x1 < xmin Then xmin = x1 Else If x1 > xmax Then xmax = x1
                        If y1 < ymin Then ymin = y1 Else If y1 > ymax Then ymax = y1
                    End If
                Next
            End If
        Next
        ' The disc and wheel corners never seed the limits. If no element in k1..k2 is visible,
        ' they are compared against whatever the limits held on entry.
        If Ndisc > 0 Then '軸円板の表示図形を求める
            For k = 1 To Ndisc
                If KdrawDisc(k) > 0 Then
                    For i = 1 To 4
                        x1 = XD(k, i) : y1 = YD(k, i)
                        If x1 < xmin Then xmin = x1 Else If x1 > xmax Then xmax = x1
                        If y1 < ymin Then ymin = y1 Else If y1 > ymax Then ymax = y1
                    Next
                End If
            Next
        End If
        If Nwheel > 0 Then 'ホィールの表示図形を求める
            For k = 1 To Nwheel
                If KdrawWheel(k) > 0 Then
                    For i = 1 To 4
                        x1 = XW(k, i) : y1 = YW(k, i)
                        If x1 < xmin Then xmin = x1 Else If x1 > xmax Then xmax = x1
                        If y1 < ymin Then ymin = y1 Else If y1 > ymax Then ymax = y1
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the dash-dot centre line at model y = 0. The model origin is passed through XYCalc,
    ''' and the resulting y0 is the pixel row; the line overshoots the plot area by 10 pixels at
    ''' each end.
    ''' </summary>
    Public Sub CenterLine(gr As Graphics)

        Dim y0 As Single, x0 As Single
        Dim dotPen As New Pen(Color.Black)
        dotPen.DashStyle = DashStyle.DashDot

        y0 = 0.0F : x0 = 0.0F
        XYCalc(x0, y0)
        gr.DrawLine(dotPen, Xlower - 10, y0, Xupper + 10, y0)
        dotPen.Dispose()

    End Sub

    ''' <summary>
    ''' Marks every node that is listed as restrained, sprung or damped. A node listed more than
    ''' once simply stays at 1, and the array must already be sized and zeroed, which DrawExecute
    ''' does with its ReDim before the call.
    ''' </summary>
    Private Sub CondSet()
        Dim k2 As Integer, k As Integer

        '' 境界条件 KpointBound : 0=拘束なし
        '''                     1=拘束あり
        If Nbound > 0 Then
            For k = 1 To Nbound
                k2 = Nrest(k)
                KpointBound(k2) = 1
            Next
        End If
        If Nspring > 0 Then
            For k = 1 To Nspring
                k2 = KPspring(k)
                KpointBound(k2) = 1
            Next
        End If
        If Ndamp > 0 Then
            For k = 1 To Ndamp
                k2 = KPdamp(k)
                KpointBound(k2) = 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Converts the model data into corner coordinates for elements, discs and wheels. Elements are
    ''' centred on y = 0 with half-height Ab; Xdata must hold Nelem+1 node positions because element
    ''' N spans Xdata(N) to Xdata(N+1).
    ''' </summary>
    Private Sub DataPrep()

        Dim Ab As Single, A1 As Single
        Dim N As Integer, Z As Single, k1 As Integer, k3 As Integer

        ReDim X(Nelem, 4), Y(Nelem, 4)
        For N = 1 To Nelem
            k1 = NumMat(N) : Ab = 0.5 * DataMat(k1, 4)
            Z = Xdata(N) : X(N, 1) = Z : Y(N, 1) = -Ab : X(N, 4) = Z : Y(N, 4) = Ab
            Z = Xdata(N + 1) : X(N, 2) = Z : Y(N, 2) = -Ab : X(N, 3) = Z : Y(N, 3) = Ab
            ' The element label anchor sits mid-span on the centre line.
            X(N, 0) = 0.5 * (Xdata(N) + Xdata(N + 1)) : Y(N, 0) = 0
        Next
        '' ''軸円板の表示データ
        If Ndisc > 0 Then
            ReDim XD(Ndisc, 4), YD(Ndisc, 4)
            For N = 1 To Ndisc
                ' A disc is centred on node KPdisc(N), with width DiscData(N,4) and height
                ' DiscData(N,2).
                k1 = KPdisc(N) : Ab = 0.5 * DiscData(N, 2)
                A1 = 0.5 * DiscData(N, 4)
                Z = Xdata(k1) - A1 : XD(N, 1) = Z : YD(N, 1) = -Ab : XD(N, 4) = Z : YD(N, 4) = Ab
                Z = Xdata(k1) + A1 : XD(N, 2) = Z : YD(N, 2) = -Ab : XD(N, 3) = Z : YD(N, 3) = Ab
                ' The label is placed 30% of the way across the disc and three quarters of the way
                ' up. Example: corners at x 10 and 14 give 0.7*10 + 0.3*14 = 11.2.
                XD(N, 0) = 0.7 * XD(N, 1) + 0.3 * XD(N, 3) : YD(N, 0) = 0.75 * Ab
            Next
        End If
        '' ''ホィールの表示データ
        If Nwheel > 0 Then
            ReDim XW(Nwheel, 4), YW(Nwheel, 4)
            For N = 1 To Nwheel
                ' A wheel starts WheelData(N,2) to the left of node KPwheel(N) and extends
                ' WheelData(N,3) to the right of that start; its height is WheelData(N,8).
                k3 = KPwheel(N) : Ab = 0.5 * WheelData(N, 8)
                A1 = WheelData(N, 2)
                Z = Xdata(k3) - A1 : XW(N, 1) = Z : YW(N, 1) = -Ab : XW(N, 4) = Z : YW(N, 4) = Ab
                Z = Z + WheelData(N, 3) : XW(N, 2) = Z : YW(N, 2) = -Ab : XW(N, 3) = Z : YW(N, 3) = Ab
                XW(N, 0) = 0.7 * XW(N, 1) + 0.3 * XW(N, 3) : YW(N, 0) = 0.75 * Ab
            Next
        End If
    End Sub
    ''' <summary>
    ''' Leaves a 40-pixel margin on every side of the picture box. Example: a width of 600 gives
    ''' Xlower 40 and Xupper 560.
    ''' </summary>
    Private Sub DrawAreaSet()

        Xlower = 40 : Xupper = PictureBox1.Width - 40
        Ylower = 40 : Yupper = PictureBox1.Height - 40

    End Sub

    ''' <summary>
    ''' Draws the whole model into gr and records the resulting settings in the history. The order
    ''' matters: boundary flags are rebuilt, control values are read, the axes are fitted, DrawScale
    ''' sets the mapping, and only then are the shapes drawn through XYCalc.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)

        Dim meg1 As String, f2 As String
        Dim k1 As Integer, i As Integer, N As Integer, ka As Integer, k2 As Integer
        Dim k3 As Integer, A As Single, A1 As Single
        Dim x0 As Single, y0 As Single, x1 As Single, y1 As Single
        Dim kb(3) As Integer

        ' ReDim zeroes KpointBound before CondSet refills it, so the rebuild happens only when
        ' KmouseDchange asks for it.
        If KmouseDchange > 0 Then
            ReDim KpointBound(Nelem + 1)
            CondSet() : KmouseDchange = 0
        End If
        ParamInp()
        ' An empty or non-numeric size box makes Val return 0, so the size falls back to 8.
        If KnumSize < 1 Then KnumSize = 8
        ' The bold font is 20% larger than the normal one and rounded. Example: 8 * 1.2 + 0.5 =
        ' 10.1, which gives 10.
        KnumSb = CInt(KnumSize * 1.2 + 0.5)
        Dim fnt As Font = New Font("ＭＳ ゴシック", KnumSize)
        Dim fntb As Font = New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim fntt As Font = New Font("ＭＳ ゴシック", 10)
        Dim br0 As Brush = New SolidBrush(Color.Black)
        Dim br1 As Brush = New SolidBrush(Color.Violet)
        Dim br2 As Brush = New SolidBrush(Color.Green)
        Dim br3 As Brush = New SolidBrush(Color.Blue)


        ' When InitFlag is 1 the axis range is kept, so drawing the same data again lands at the
        ' same pixels.
        If InitFlag = 0 Then AxisCheck(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        DrawScale(gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        CenterLine(gr)
        meg1 = "X座標 " & Str(XaxisMin) & "～" & Str(XaxisMax)
        meg1 = meg1 & "    Y座標 " & Str(YaxisMin) & "～" & Str(YaxisMax)
        gr.DrawString(meg1, fntt, br0, 10, 10)

        For k1 = KE1 To KE2
            '' 要素計算図形を描く
            If KdrawElem(k1) > 0 Then
                ' An element's numbers are shown when the matching checkbox is on, or when it is
                ' the right-clicked element KmouseElem, whatever the checkboxes say.
                If KdispPNum > 0 Or k1 = KmouseElem Then kb(1) = 1 Else kb(1) = 0
                If KdispENum > 0 Or k1 = KmouseElem Then kb(2) = 1 Else kb(2) = 0
                If KdispMNum > 0 Or k1 = KmouseElem Then kb(3) = 1 Else kb(3) = 0
                ' The outline starts at corner 4, so the loop draws the edges 4-1, 1-2, 2-3 and
                ' 3-4 and closes the rectangle.
                x0 = X(k1, 4) : y0 = Y(k1, 4) : XYCalc(x0, y0)
                For i = 1 To 4
                    x1 = X(k1, i) : y1 = Y(k1, i) : XYCalc(x1, y1)
                    gr.DrawLine(Pens.Black, x0, y0, x1, y1)
                    x0 = x1 : y0 = y1
                Next
                '''' 境界条件
                If KdispBound > 0 Then
                    ' Each element checks its left node, and only the last element also checks its
                    ' right node, so with all elements visible each node is tested once.
                    If k1 < Nelem Then k3 = 0 Else k3 = 1
                    N = NumMat(k1)
                    For ka = 0 To k3
                        k2 = k1 + ka
                        '' ''拘束モデルの図形
                        If KpointBound(k2) > 0 Then
                            x1 = Xdata(k2) : y1 = 0.0F : XYCalc(x1, y1)
                            A = 6 : A1 = 2 * A : gr.DrawEllipse(Pens.Orange, x1 - A, y1 - A, A1, A1)
                        End If
                    Next
                End If
                ''''' 番号表示
                '節点番号
                If kb(1) > 0 Then
                    ' Both end nodes are labelled, so a node shared by two visible elements gets
                    ' its number drawn twice at the same spot.
                    For ka = 0 To 1
                        k2 = k1 + ka
                        x1 = Xdata(k2) : y1 = 0.0F : XYCalc(x1, y1)
                        gr.DrawString(LTrim(k2), fnt, br0, x1, y1)
                    Next
                End If
                '要素番号と材料番号
                If kb(2) > 0 Or kb(3) > 0 Then
                    x1 = X(k1, 0) : y1 = Y(k1, 0) : XYCalc(x1, y1)
                    '要素番号
                    If kb(2) > 0 Then gr.DrawString(LTrim(k1), fntb, br0, x1, y1)
                    '材料番号
                    If kb(3) > 0 Then
                        ' The material number is drawn 20 pixels above the element number.
                        y1 = y1 - 20
                        gr.DrawString(LTrim(NumMat(k1)), fntb, br1, x1, y1)
                    End If
                End If
            End If
        Next

        '' 軸円板の表示
        If Ndisc > 0 Then
            For k1 = 1 To Ndisc
                If KdrawDisc(k1) > 0 Then
                    x0 = XD(k1, 4) : y0 = YD(k1, 4) : XYCalc(x0, y0)
                    For i = 1 To 4
                        x1 = XD(k1, i) : y1 = YD(k1, i) : XYCalc(x1, y1)
                        gr.DrawLine(Pens.Green, x0, y0, x1, y1) : x0 = x1 : y0 = y1
                    Next
                    '''' 番号表示
                    If KdispENum > 0 Then
                        x1 = XD(k1, 0) : y1 = YD(k1, 0) : XYCalc(x1, y1)
                        f2 = "[" & LTrim(k1) & "]"
                        gr.DrawString(f2, fntb, br2, x1, y1)
                    End If
                End If
            Next
        End If
        ''''' ホィールの表示
        If Nwheel > 0 Then
            For k1 = 1 To Nwheel
                If KdrawWheel(k1) > 0 Then
                    x0 = XW(k1, 4) : y0 = YW(k1, 4) : XYCalc(x0, y0)
                    For i = 1 To 4
                        x1 = XW(k1, i) : y1 = YW(k1, i) : XYCalc(x1, y1)
                        gr.DrawLine(Pens.Blue, x0, y0, x1, y1) : x0 = x1 : y0 = y1
                    Next
                    '''' 番号表示
                    If KdispENum > 0 Then
                        x1 = XW(k1, 0) : y1 = YW(k1, 0) : XYCalc(x1, y1)
                        f2 = "[" & LTrim(k1) & "]"
                        gr.DrawString(f2, fntb, br3, x1, y1)
                    End If
                End If
            Next
        End If
        '' 経過情報の保存
        If Nstore > 8 Then
            Nstore = 8
            For N = 1 To Nstore
                ka = N - 1
                For k2 = 1 To Nelem
                    KdrawStore(ka, k2) = KdrawStore(N, k2)
                Next
                If Ndisc > 0 Then
                    For k2 = 1 To Ndisc
                        KdiscStore(ka, k2) = KdiscStore(N, k2)
                    Next
                End If
                If Nwheel > 0 Then
                    For k2 = 1 To Nwheel
                        KwheelStore(ka, k2) = KwheelStore(N, k2)
                    Next
                End If

                KE1Store(ka) = KE1Store(N) : KE2Store(ka) = KE2Store(N)
                KdispEStore(ka) = KdispEStore(N)
                KdispPStore(ka) = KdispPStore(N)
                KdispMStore(ka) = KdispMStore(N)
                KmouseEStore(ka) = KmouseEStore(N)
                KsizeStore(ka) = KsizeStore(N)
                KdispBStore(ka) = KdispBStore(N)
            Next
        End If
        ' Only KE1..KE2 entries of KdrawStore are written. Entries outside that range keep
        ' whatever an earlier snapshot left in this row.
        For k2 = KE1 To KE2
            KdrawStore(Nstore, k2) = KdrawElem(k2)
        Next
        If Ndisc > 0 Then
            For k2 = 1 To Ndisc : KdiscStore(Nstore, k2) = KdrawDisc(k2) : Next
        End If
        If Nwheel > 0 Then
            For k2 = 1 To Nwheel : KwheelStore(Nstore, k2) = KdrawWheel(k2) : Next
        End If
        KE1Store(Nstore) = KE1 : KE2Store(Nstore) = KE2
        KdispEStore(Nstore) = KdispENum : KdispPStore(Nstore) = KdispPNum : KdispMStore(Nstore) = KdispMNum
        KmouseEStore(Nstore) = KmouseElem : KsizeStore(Nstore) = KnumSize : KdispBStore(Nstore) = KdispBound
        fnt.Dispose() : fntb.Dispose() : fntt.Dispose() : br0.Dispose() : br1.Dispose() : br2.Dispose() : br3.Dispose()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Draws the current drag rectangle as a reversible dashed frame. Drawing the same rectangle a
    ''' second time erases it, which is why the callers track whether a frame is showing.
    ''' </summary>
    Private Sub DrawFocusRect2()

        Dim rec As Rectangle
        Dim p1 As Point
        Dim p2 As Point

        If Xmouse(1) <= Xmouse(2) Then
            p1.X = CInt(Xmouse(1)) : p2.X = CInt(Xmouse(2))
        Else
            p1.X = CInt(Xmouse(2)) : p2.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = CInt(Ymouse(1)) : p2.Y = CInt(Ymouse(2))
        Else
            p1.Y = CInt(Ymouse(2)) : p2.Y = CInt(Ymouse(1))
        End If
        ' DrawReversibleFrame works in screen coordinates, so the normalised client corners are
        ' converted first.
        p1 = PictureBox1.PointToScreen(p1) : p2 = PictureBox1.PointToScreen(p2)
        rec.X = p1.X : rec.Y = p1.Y : rec.Width = p2.X - p1.X : rec.Height = p2.Y - p1.Y
        ControlPaint.DrawReversibleFrame(rec, Color.DarkGray, FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Narrows the view to the elements, discs and wheels whose four corners all lie inside the
    ''' region in Xmouse and Ymouse. Elements outside the region are hidden, and k1 and k2 return
    ''' the lowest and highest index of the elements kept, or 0 and 0 if there are none.
    ''' </summary>
    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer)

        '' 検索対象ドラッグ矩形内の要素

        Dim N As Integer, ka As Integer, rx As Single, A4 As Single, ra As Integer
        ' A copy of the flags, so that an empty selection can undo the hiding done during the
        ' scan.
        Dim kdrawE(Nelem) As Integer


        ra = 0
        k1 = 0 : k2 = 0
        For N = 1 To Nelem
            kdrawE(N) = KdrawElem(N)
            If KdrawElem(N) > 0 Then
                For ka = 1 To 4
                    rx = X(N, ka) - Xmouse(1)
                    ' A corner passes when Xmouse(1) <= x <= Xmouse(2) and Ymouse(2) <= y <=
                    ' Ymouse(1); the first corner that fails hides the element and ends its scan.
                    A4 = X(N, ka) - Xmouse(2) : If rx >= 0 And A4 <= 0 Then
                        rx = Y(N, ka) - Ymouse(2)
                        A4 = Y(N, ka) - Ymouse(1) : If rx >= 0 And A4 <= 0 Then
                            ' An element is kept only after its fourth corner passes, that is,
                            ' when it is fully enclosed.
                            If ka = 4 Then
                                KdrawElem(N) = 1
                                If ra = 0 Then
                                    ra = 1
                                    k2 = N : k1 = N
                                Else
                                    If N < k1 Then
                                        k1 = N
                                    ElseIf N > k2 Then
                                        k2 = N
                                    End If
                                End If
                            End If
                        Else
                            KdrawElem(N) = 0 : Exit For
                        End If
                    Else
                        KdrawElem(N) = 0 : Exit For
                    End If
                Next
            End If
        Next

        ' With no element enclosed, the element flags are restored and the discs and wheels are
        ' left untouched.
        If k1 = 0 Then
            For N = 1 To Nelem : KdrawElem(N) = kdrawE(N) : Next
            Exit Sub
        End If

        '' '軸円板
        If Ndisc > 0 Then
            For N = 1 To Ndisc
                If KdrawDisc(N) > 0 Then
                    For ka = 1 To 4
                        rx = XD(N, ka) - Xmouse(1)
                        A4 = XD(N, ka) - Xmouse(2) : If rx >= 0 And A4 <= 0 Then
                            rx = YD(N, ka) - Ymouse(2)
                            A4 = YD(N, ka) - Ymouse(1) : If rx >= 0 And A4 <= 0 Then
                                ' As with elements, a disc is kept only once all four corners have
                                ' passed.
                                If ka <> 4 Then Continue For
                                KdrawDisc(N) = 1
                            Else
                                KdrawDisc(N) = 0 : Exit For
                            End If
                        Else
                            KdrawDisc(N) = 0 : Exit For
                        End If
                    Next
                End If
            Next
        End If

        ''ホィール
        If Nwheel > 0 Then
            For N = 1 To Nwheel
                If KdrawWheel(N) > 0 Then
                    For ka = 1 To 4
                        rx = XW(N, ka) - Xmouse(1)
                        A4 = XW(N, ka) - Xmouse(2) : If rx >= 0 And A4 <= 0 Then
                            rx = YW(N, ka) - Ymouse(2)
                            A4 = YW(N, ka) - Ymouse(1) : If rx >= 0 And A4 <= 0 Then
                                If ka <> 4 Then Continue For
                                KdrawWheel(N) = 1
                            Else
                                KdrawWheel(N) = 0 : Exit For
                            End If
                        Else
                            KdrawWheel(N) = 0 : Exit For
                        End If
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Makes PicImage the picture box's image, redraws it from scratch and resets zoom and pan.
    ''' InitFlag is set to 1 after the draw, so later redraws keep the axis range that this draw
    ''' fitted.
    ''' </summary>
    Private Sub InitDrawExe()

        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        DrawRatio = 1.0F : InitFlag = 1 : Xmove = 0 : Ymove = 0
        gr.Dispose() : Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Inverts the model-to-pixel mapping, using XYscale, Cfix and the plot limits as they stand.
    ''' Screen y grows downward, hence Yupper - ya. Example with Cfix &lt; 1: Xlower 40, XYscale 2,
    ''' XaxisMin 0 and xa 140 give xb = 50.
    ''' </summary>
    Private Sub MouseCalc2(xa As Single, ByRef xb As Single, ya As Single, ByRef yb As Single)

        '' xa , ya : Screen座標値
        '' xb , yb : モデルの実座標値
        If Cfix < 1.0# Then '横縦比固定
            xb = (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale / Cfix + YaxisMin

        Else
            xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale + YaxisMin
        End If

    End Sub

    ''' <summary>
    ''' Returns in kx the first visible element in k1..k2 whose rectangle contains the model point,
    ''' or 0 if none does. Discs and wheels are not tested.
    ''' </summary>
    Private Sub MouseElemSearch(k1 As Integer, k2 As Integer, ByRef kx As Integer, xb As Single, yb As Single)

        kx = 0 : Dim k3 As Integer = 0
        For N As Integer = k1 To k2
            If KdrawElem(N) > 0 Then
                If xb >= Xdata(N) And xb <= Xdata(N + 1) Then
                    ' The vertical test runs from corner 1 at -Ab to corner 4 at +Ab, as DataPrep
                    ' laid them out.
                    If yb >= Y(N, 1) And yb <= Y(N, 4) Then
                        k3 = 1 : kx = N
                    End If
                End If
                If k3 > 0 Then Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pushes the current display settings into the controls; ParamInp is the reverse and runs at
    ''' the start of every draw.
    ''' </summary>
    Private Sub ParamDisp()

        TextBox1.Text = Str(KnumSize)
        If KdispENum = 0 Then CheckBox1.Checked = False Else CheckBox1.Checked = True
        If KdispPNum = 0 Then CheckBox2.Checked = False Else CheckBox2.Checked = True
        If KdispMNum = 0 Then CheckBox3.Checked = False Else CheckBox3.Checked = True
        If KdispBound = 0 Then CheckBox4.Checked = False Else CheckBox4.Checked = True

    End Sub

    Private Sub ParamInp()

        ' Val reads a leading number and gives 0 for text that does not start with one.
        KnumSize = Val(TextBox1.Text)
        If CheckBox1.Checked = True Then KdispENum = 1 Else KdispENum = 0
        If CheckBox2.Checked = True Then KdispPNum = 1 Else KdispPNum = 0
        If CheckBox3.Checked = True Then KdispMNum = 1 Else KdispMNum = 0
        If CheckBox4.Checked = True Then KdispBound = 1 Else KdispBound = 0

    End Sub

    ''' <summary>
    ''' Redraws the model into PicImage with the current axes, then paints that image straight onto
    ''' the control at the current zoom and pan. That second paint is drawn on the control surface,
    ''' not into its Image.
    ''' </summary>
    Private Sub ReDrawExe()

        Dim wd As Integer, hg As Integer

        Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr1.Clear(Color.White) : DrawExecute(gr1) : gr1.Dispose()
        Dim gr As Graphics = PictureBox1.CreateGraphics()
        wd = CInt(DrawRatio * PicImage.Width) : hg = CInt(DrawRatio * PicImage.Height)
        gr.Clear(Color.White) : gr.DrawImage(PicImage, Xmove, Ymove, wd, hg)
        gr.Dispose() : Application.DoEvents()

    End Sub
    ''' <summary>
    ''' The page is built in PrintDocument1_PrintPage from the current picture-box image.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '' "印刷" ボタン cbutton1
        PrintDocument1.Print() : Application.DoEvents()

    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ''"中止" ボタン cbutton2
        Me.Close()

    End Sub


    ''' <summary>
    ''' Shows every element, disc and wheel again, in a new history slot. InitFlag = 0 makes the
    ''' axes refit to the whole model.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ''"全要素描画" ボタン cbutton3
        '" KE1, KE2
        Dim N As Integer

        KE1 = 1 : KE2 = Nelem
        For N = 1 To Nelem : KdrawElem(N) = 1 : Next
        '軸円板
        If Ndisc > 0 Then
            For N = 1 To Ndisc
                KdrawDisc(N) = 1
            Next
        End If
        If Nwheel > 0 Then
            For N = 1 To Nwheel
                KdrawWheel(N) = 1
            Next
        End If

        Nstore += 1
        InitFlag = 0
        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Redraws in a new history slot with the current settings, and resets zoom and pan.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '"再描画" ボタン cbutton4
        Nstore += 1 : InitDrawExe()

    End Sub

    ''' <summary>
    ''' Steps back one history slot and restores its range, flags and display settings. Slot 0 is
    ''' the oldest, so nothing happens there.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ''"前の描画" ボタン cbutton10
        Dim N2 As Integer
        If Nstore > 0 Then
            Nstore += -1
            KE1 = KE1Store(Nstore) : KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore)
            KdispMNum = KdispMStore(Nstore)
            KmouseElem = KmouseEStore(Nstore)
            KnumSize = KsizeStore(Nstore)
            KdispBound = KdispBStore(Nstore)
            ParamDisp()
            For N2 = KE1 To KE2
                KdrawElem(N2) = KdrawStore(Nstore, N2)
            Next
            If Ndisc > 0 Then
                For N2 = 1 To Ndisc
                    KdrawDisc(N2) = KdiscStore(Nstore, N2)
                Next
            End If
            If Nwheel > 0 Then
                For N2 = 1 To Nwheel
                    KdrawWheel(N2) = KwheelStore(Nstore, N2)
                Next
            End If
            ' The redraw refits the axes and writes the restored settings back into the same slot.
            ' The next remembered draw then overwrites the slots after it.
            InitFlag = 0 : InitDrawExe()

        End If

    End Sub

    ''' <summary>
    ''' Toggles between a window filling the working area and a fixed 784 by 595 window. The bitmap
    ''' is then rebuilt at the new picture size and redrawn.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If Kscreen = 0 Then
            Kscreen = 1
        Else : Kscreen = 0
        End If

        ' Runs after the toggle, so it sees the new Kscreen value.
        OptFileOut() 'optionファイル出力

        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 168, ClientSize.Height - 104)
        Else
            SetDesktopBounds(0, 0, 784, 595)
            PictureBox1.Size = New Size(600, 450)
        End If

        DrawAreaSet() 'クライアント描画領域の設定

        '''描画領域の設定-->描画処理-->PictureBox1へ--> form上に表示
        PicImage.Dispose()
        ' The bitmap must match the new picture-box size, because DrawAreaSet has just set the
        ' plot limits from that size.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Left starts a selection drag, Middle starts a pan, and Right highlights the element under
    ''' the cursor. Only the left and middle presses must be strictly inside the picture box.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown

        Dim xz0 As Single, yz0 As Single, xz As Single, yz As Single
        Dim kx As Integer
        '''マウス中ボタンの押下--> PicImage上の移動

        Select Case e.Button

            Case MouseButtons.Left
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X : Ymb = e.Y
                        ' Slot 0 keeps the press point for the whole drag, and a click alone
                        ' gives an empty rectangle.
                        Xmouse(0) = Xmb : Ymouse(0) = Ymb
                        Xmouse(1) = Xmb : Ymouse(1) = Ymb : Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        KmouseDrag = 1
                    End If
                End If
            Case MouseButtons.Middle
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm0 = e.X : Ym0 = e.Y : Xm1 = e.X : Ym1 = e.Y
                    End If
                End If
            Case MouseButtons.Right
                ' Undoes pan and zoom to get a PicImage pixel. Example: DrawRatio 2, Xmove -50 and
                ' e.X 150 give (150 + 50) / 2 = 100.
                xz0 = (e.X - Xmove) / DrawRatio : yz0 = (e.Y - Ymove) / DrawRatio
                MouseCalc2(xz0, xz, yz0, yz) 'マウスカーソルの位置情報
                MouseElemSearch(KE1, KE2, kx, xz, yz)
                If kx <> 0 Then
                    KmouseElem = kx : Nstore += 1 : ReDrawExe() 'PicImage
                    ' With CheckBox5 checked, a RotFVDraw1 window is opened after the highlight
                    ' redraw.
                    If CheckBox5.Checked = True Then
                        Dim frmchild As RotFVDraw1
                        frmchild = New RotFVDraw1
                        frmchild.Show()
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Gives the picture box focus so that it receives MouseWheel events, which go to the focused
    ''' control.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()

    End Sub

    ''' <summary>
    ''' A left drag redraws the selection frame, and a middle drag previews the pan by painting
    ''' PicImage at a shifted offset.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove

        Dim M As Integer
        If e.Button = MouseButtons.Left Then
            If e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' Erases the frame still showing from the previous move before the new one
                        ' is drawn.
                        If KmouseDrag > 1 Then DrawFocusRect2() : KmouseDrag = 1
                        Xmb = e.X : Ymb = e.Y
                        ' The rectangle is rebuilt from the fixed press point each time and then
                        ' ordered, so slot 1 holds the smaller and slot 2 the larger coordinate in
                        ' each direction.
                        Xmouse(1) = Xmouse(0) : Ymouse(1) = Ymouse(0)
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        If Xmouse(1) > Xmouse(2) Then
                            M = CInt(Xmouse(1))
                            Xmouse(1) = Xmouse(2) : Xmouse(2) = M
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            M = CInt(Ymouse(1))
                            Ymouse(1) = Ymouse(2) : Ymouse(2) = M
                        End If
                        'フォーカスした長方形領域: 左上の座標,幅,高さ
                        XYfocus.X = CInt(Xmouse(1))
                        XYfocus.Y = CInt(Ymouse(1))
                        XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))
                        XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                        DrawFocusRect2() : KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            ' Repaints only after the cursor has moved more than 5 pixels from both the press
            ' point and the last painted point, which limits repaints.
            M = 5
            If (Abs(e.X - Xm0) > M Or Abs(e.Y - Ym0) > M) Then
                If (Abs(e.X - Xm1) > M Or Abs(e.Y - Ym1) > M) Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xm1 = e.X : Ym1 = e.Y
                            Dim wd As Integer, hg As Integer
                            ' Xmove and Ymove stay unchanged during the drag; the offset is only
                            ' committed on MouseUp.
                            Dim xi As Single = Xmove + Xm1 - Xm0
                            Dim yi As Single = Ymove + Ym1 - Ym0
                            Dim gr As Graphics = PictureBox1.CreateGraphics()
                            wd = CInt(DrawRatio * PicImage.Width) : hg = CInt(DrawRatio * PicImage.Height)
                            gr.Clear(Color.White) : gr.DrawImage(PicImage, xi, yi, wd, hg) : gr.Dispose()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ending a left drag erases the frame and offers to zoom to the selected region; ending a
    ''' middle drag commits the pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp

        Dim Kdraw As Integer, N As Integer, k1 As Integer
        Dim k2 As Integer

        If e.Button = MouseButtons.Left Then
            Dim gr As Graphics = PictureBox1.CreateGraphics()
            Kdraw = 0 : DrawFocusRect(gr)

            ' The corners are in picture-box pixels; if the user confirms, they are mapped back to
            ' PicImage pixels before MouseCalc uses them.
            Dim xz0 As Single = Xmouse(1) : Dim yz0 As Single = Ymouse(1)
            Dim xz As Single = Xmouse(2) : Dim yz As Single = Ymouse(2)

            If MsgBox("選択領域を拡大しますか？", vbYesNo, "画像の拡大") = vbYes Then
                Xmouse(1) = (xz0 - Xmove) / DrawRatio : Ymouse(1) = (yz0 - Ymove) / DrawRatio
                Xmouse(2) = (xz - Xmove) / DrawRatio : Ymouse(2) = (yz - Ymove) / DrawRatio

                MouseCalc() 'マウスによる直線座標の計算

                '拡大前処理
                k1 = Rahm3VCom.KE1 : k2 = Rahm3VCom.KE2
                ' Copies of the visibility flags, so that an empty selection can be rolled back.
                Dim KdrawE(Nelem) As Integer, KdrawD(Ndisc) As Integer, KdrawW(Nwheel) As Integer


                For N = k1 To k2 : KdrawE(N) = KdrawElem(N) : Next
                If Ndisc > 0 Then
                    For N = 1 To Ndisc : KdrawD(N) = KdrawDisc(N) : Next
                End If
                If Nwheel > 0 Then
                    For N = 1 To Nwheel : KdrawW(N) = KdrawWheel(N) : Next
                End If
                ' KE1 and KE2 are passed ByRef and become the new visible element range, or 0 if
                ' nothing was enclosed.
                ElemSearch(KE1, KE2)

                '要素範囲の判定
                If KE1 < 1 Then
                    ' Restores the previous range and flags, so the view stays as it was.
                    MsgBox("拡大する要素がありません！", , "操作エラー")
                    KE1 = k1 : KE2 = k2

                    For N = k1 To k2 : KdrawElem(N) = KdrawE(N) : Next
                    If Ndisc > 0 Then
                        For N = 1 To Ndisc : KdrawDisc(N) = KdrawD(N) : Next
                    End If
                    If Nwheel > 0 Then
                        For N = 1 To Nwheel : KdrawWheel(N) = KdrawW(N) : Next
                    End If

                Else : Kdraw = 1
                End If
            End If

            ' Without a zoom, the redraw repaints the current bitmap over the frame. With one, the
            ' view is drawn fresh in a new history slot with InitFlag = 0, so the axes fit the
            ' selected elements.
            If Kdraw = 0 Then
                ReDrawExe() 'PicImateを変化させない
            Else : Nstore += 1 : KmouseDrag = 0 : InitFlag = 0
                PicImage.Dispose()
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                InitDrawExe()
            End If
            KmouseDrag = 0 : gr.Dispose()
        ElseIf e.Button = MouseButtons.Middle Then
            ' Uses the last painted point rather than the release point. Example: Xmove 0, a press
            ' at 100 and a last paint at 130 leave Xmove = 30.
            Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
        End If

    End Sub

    ''' <summary>
    ''' Zooms by 10% per event about the cursor, keeping the PicImage pixel under the cursor fixed.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel

        If e.Delta = 0 Then Exit Sub

        Dim wd As Integer, hg As Integer
        ' The offset into the scaled image is rounded to whole pixels.
        Dim vx0 As Integer = e.X - Xmove : Dim vy0 As Integer = e.Y - Ymove
        Dim gr As Graphics = PictureBox1.CreateGraphics()

        Dim vec As Single
        If e.Delta > 0 Then vec = 1.1 Else vec = 0.9
        ' Example: DrawRatio 1, Xmove 0, e.X 100 and zoom in give DrawRatio 1.1 and Xmove = 100 -
        ' 110 = -10. Pixel 100 then lands at 100 * 1.1 - 10 = 100.
        DrawRatio = vec * DrawRatio : Xmove = e.X - vec * vx0 : Ymove = e.Y - vec * vy0
        wd = CInt(DrawRatio * PicImage.Width) : hg = CInt(DrawRatio * PicImage.Height)
        gr.Clear(Color.White) : gr.DrawImage(PicImage, Xmove, Ymove, wd, hg) : gr.Dispose()

    End Sub

    ''' <summary>
    ''' Prints the title and the current picture-box image, scaled into a fixed 600 by 450 box
    ''' whatever the picture's own size.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim fnt As Font = New Font("ＭＳ ゴシック", 12)
        Dim br0 As Brush = New SolidBrush(Color.Black)
        gr.DrawString(Title, fnt, br0, 20, 20)
        gr.DrawImage(PictureBox1.Image, 20, 40, 600, 450)
        fnt.Dispose() : br0.Dispose()

    End Sub

    ''' <summary>
    ''' A positive KmouseDchange makes the redraw rebuild the boundary flags.
    ''' </summary>
    Private Sub RotFVDraw_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If KmouseDchange > 0 Then ReDrawExe()

    End Sub

    ''' <summary>
    ''' Escape clears the right-click highlight and redraws without changing the axes.
    ''' </summary>
    Private Sub RotFVDraw_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = Chr(Keys.Escape) And KmouseElem > 0 Then KmouseElem = 0 : ReDrawExe() 'PicImage 


    End Sub

    ''' <summary>
    ''' Allocates the visibility and history arrays, shows every part, builds the geometry and draws
    ''' the first view into history slot 0. Disc and wheel arrays are only allocated when their
    ''' count is positive, and every use of them is guarded by the same test.
    ''' </summary>
    Private Sub RotFVDraw_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim N As Integer

        ReDim KdrawElem(Nelem)
        ReDim Xmouse(2), Ymouse(2)
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 168, ClientSize.Height - 104)
        Else
            SetDesktopBounds(0, 0, 784, 595)
            PictureBox1.Size = New Size(600, 450)
        End If
        KE1 = 1 : KE2 = Nelem : KnumDisp = 0 : KnumSize = 8
        For N = KE1 To KE2 : KdrawElem(N) = 1 : Next

        If Ndisc > 0 Then
            ReDim KdrawDisc(Ndisc), KdiscStore(8, Ndisc)
            For N = 1 To Ndisc
                KdrawDisc(N) = 1
            Next
        End If
        If Nwheel > 0 Then
            ReDim KdrawWheel(Nwheel), KwheelStore(8, Nwheel)
            For N = 1 To Nwheel
                KdrawWheel(N) = 1
            Next
        End If

        DataPrep() : Label1.Text = Title
        ' Nine history rows, 0 to 8, and the first draw fills slot 0.
        ParamDisp() : ReDim KdrawStore(8, Nelem) : Nstore = 0
        ' KmouseDchange = 1 forces the first DrawExecute to build KpointBound.
        KmouseDchange = 1 : KmouseElem = 0 : KmouseDrag = 0
        InitFlag = 0 : DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub
    ''' <summary>
    ''' These handlers update the flags at once. DrawExecute reads all four checkboxes again through
    ''' ParamInp, so the flags take effect at the next draw.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If CheckBox1.Checked = True Then KdispENum = 1 Else KdispENum = 0
    End Sub
    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        If CheckBox2.Checked = True Then KdispPNum = 1 Else KdispPNum = 0
    End Sub
    Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
        If CheckBox3.Checked = True Then KdispMNum = 1 Else KdispMNum = 0
    End Sub
    ''' <summary>
    ''' After a user resize, this redraws at the new size. It only runs once a first draw has set
    ''' InitFlag.
    ''' </summary>
    Private Sub RotFVDraw_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Dim gr As Graphics
        If InitFlag > 0 Then
            ' The form is held to at least 784 by 595, the same size as the fixed window mode.
            If Me.Width < 784 Then Me.Width = 784
            If Me.Height < 595 Then Me.Height = 595
            PictureBox1.Size = New Size(ClientSize.Width - 168, ClientSize.Height - 104)
            ' InitFlag = 0 during the draw makes AxisCheck refit the axes to the new plot area;
            ' InitFlag goes back to 1 afterwards.
            InitFlag = 0
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            gr.Clear(Color.White) : DrawExecute(gr)
            DrawRatio = 1.0F : Xmove = 0 : Ymove = 0
            gr.Dispose()

            InitFlag = 1
        End If

    End Sub
End Class
