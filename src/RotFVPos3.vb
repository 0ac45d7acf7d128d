' Loads one stress component per element end from a result file, keeps the largest value at each
' node, and draws the frame model in perspective. At each node it draws a circle whose radius
' grows with the stress magnitude, red for positive and blue otherwise. Loading copies the
' selected component into a temporary file and then reduces it per node into Tu and Kelem. Every
' full draw goes through InitDrawExe and DrawExecute into the PicImage bitmap, and the mouse
' handlers pan, zoom, rotate or zoom into a region of that picture. The flags InitFlag,
' KparamChange, KindRot and KmouseDrag decide how much a redraw recomputes, and the *Store arrays
' form an undo stack of up to nine view states indexed by Nstore. The Load handler must run first
' because it sizes the arrays and creates the bitmap.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Public Class RotFVPos3
    ''' <summary>
    ''' Off-screen picture that all full draws render into. PictureBox1.Image is set to it, and it
    ''' is disposed and recreated whenever the drawing area changes size or a region zoom starts.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Fy2 is the temporary file path, written by CfileInput1U and read back by CfileInput2U.
    ''' LabBuf keeps the last caption line so printing can reuse it.
    ''' </summary>
    Dim Fy2, LabBuf As String
    ''' <summary>
    ''' InitFlag 0 makes DrawExecute recenter and retransform the model; InitDrawExe sets it to 2
    ''' after every draw. Kbackward is -1 only during an undo, which stops that draw from saving a
    ''' new state.
    ''' </summary>
    Dim InitFlag, Kbackward, KdispENum, KdispPNum As Integer
    ''' <summary>
    ''' KeyShift is 1 while Shift is held and turns a left drag into a rotation. A nonzero KindRot
    ''' stops DrawExecute from saving state. KmouseDrag is 1 once a region drag has started and 2
    ''' once its frame is on screen. KparamChange 1 recomputes the eye height, and 2 reprojects
    ''' while keeping it.
    ''' </summary>
    Dim KeyShift, KindRot, KmouseDrag, KparamChange, KstressDisp As Integer, Nstore As Integer
    ''' <summary>
    ''' DrawRatio and Xmove/Ymove are the zoom factor and pixel offset used to show PicImage.
    ''' Xm0/Ym0 hold the middle-button press point, Xm1/Ym1 its last repaint point, and Xmb/Ymb the
    ''' last accepted left-button position.
    ''' </summary>
    Dim DispFactor, DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    Dim XYfocus As Rectangle

    ''' <summary>
    ''' Undo slots 0 to 8, indexed by Nstore. KdrawStore is sized (8, Nelem) in Load and holds the
    ''' draw flag of each element for each slot.
    ''' </summary>
    Dim KdispEStore(8), KdispPStore(8), KdrawStore(,) As Integer
    ''' <summary>
    ''' Kelem(node) is the element whose value won the per-node maximum in CfileInput2U. DispDraw
    ''' draws a node's circle only for that element.
    ''' </summary>
    Dim KE1Store(8), KE2Store(8), Kelem() As Integer
    Dim KMDragStore(8), KsizeStore(8), KstdispStore(8) As Integer
    ''' <summary>
    ''' Tu(node) is the largest selected stress found at that node over the drawn elements.
    ''' </summary>
    Dim DispFStore(8), DistFStore(8), HFactStore(8), Tu() As Single

    '----    double click  -----
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Output is produced by PrintDocument1_PrintPage.
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Shows every element again and returns to the default 3D view at a 30 degree turn. Nstore
        ' is raised first so DrawExecute saves this view in a new undo slot instead of overwriting
        ' the current one.
        KE1 = 1
        KE2 = Nelem
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next
        Nstore += 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30
        InitDrawExe()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Redraws with the current transform (InitFlag 2) and pushes the result as a new undo
        ' slot.
        InitFlag = 2
        ZRotate = 0
        Nstore += 1
        KmouseDrag = 0
        InitDrawExe()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim fx As Single
        Dim Spara(3) As Single

        ' The old values are captured only after a first draw. When InitFlag is 0, Spara stays
        ' zero, so any nonzero default counts as a change.
        If InitFlag > 0 Then
            Spara(1) = DistFactor
            Spara(2) = HFactor
            Spara(3) = DispFactor
        End If
        ' Only the text boxes are reset here and nothing is redrawn. The flags set below take
        ' effect at the next draw, which reads these boxes back through ParamInp.
        DistFactor = 3
        HFactor = 1
        KnumSize = 8
        DispFactor = 1
        TextDispAll()
        For i = 1 To 3
            Select Case i
                Case 1
                    fx = DistFactor
                Case 2
                    fx = HFactor
                Case 3
                    fx = DispFactor
            End Select
            If fx <> Spara(i) Then
                KparamChange = 1
                ' A change of the circle scale DispFactor also resets the view to the default 3D
                ' orientation.
                If i = 3 Then
                    InitFlag = 0
                    ZRotate = 30
                End If
            End If
        Next
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim i As Integer, kd As Integer
        ' Undo. KMDragStore(Nstore) belongs to the state being discarded, and the state below it
        ' is restored. At Nstore 0 nothing happens.
        If Nstore > 0 Then
            Kbackward = -1
            kd = KMDragStore(Nstore)
            Nstore -= 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore)
            KnumSize = KsizeStore(Nstore)
            KstressDisp = KstdispStore(Nstore)

            DispFactor = DispFStore(Nstore)
            DistFactor = DistFStore(Nstore)
            HFactor = HFactStore(Nstore)
            ' The restored values must be written into the controls before drawing, because
            ' DrawExecute starts with ParamInp and would otherwise read back the discarded values.
            ParamDisp()
            For i = KE1 To KE2
                KdrawElem(i) = KdrawStore(Nstore, i)
            Next
            KmouseDrag = 0
            KindRot = 0
            ' If the discarded state came from a region zoom (its stored KmouseDrag was 1), the
            ' model is recentered and the view rebuilt from the 30 degree default. Otherwise the
            ' current transform is kept.
            If kd > 0 Then
                InitFlag = 0
                ZRotate = 30
            Else
                InitFlag = 2
                ZRotate = 0
            End If
            KparamChange = 1
            InitDrawExe()
            ' With Kbackward at -1 during InitDrawExe, the restored state is not saved again and
            ' Nstore keeps its decremented value.
            Kbackward = 0 ' free
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        ' Toggles between the full working area (Kscreen 0) and a fixed 792 by 651 window.
        ' OptFileOut is called after the toggle, so it sees the new value.
        If Kscreen = 0 Then Kscreen = 1 Else Kscreen = 0
        OptFileOut()
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
        Else
            Me.SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0
        DrawAreaSet()
        ' The bitmap must match the new PictureBox size, so it is replaced before drawing. KindRot
        ' 1 keeps this redraw off the undo stack.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Resets the rotation to the default 3D view without changing the undo stack (KindRot 1).
        ZRotate = 30
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        InitDrawExe()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Opens the window non-modally, so this form stays usable.
        Dim MouseWin As New MouseShift
        MouseWin.Show()
    End Sub

    '----    public & private procedures  -----
    Private Sub CfileInput1U(ByVal fxx As String, ByVal fyy As String)
        Dim fdata As String
        Dim jarr() As String
        Dim iel, ip, k1, k2, kk As Integer
        Dim sx1 As Single, Sig(8) As Single
        Dim TS As IO.StreamReader
        Dim TS2 As IO.StreamWriter

        ' Both streams are closed in Finally. A read error propagates to the Load handler, which
        ' reports it and closes the form.
        TS = New System.IO.StreamReader(fxx)
        TS2 = New System.IO.StreamWriter(fyy)
        Try
            fdata = "対象の応力ファイル"
            TS2.WriteLine(fdata)
            fdata = "要素No.、節点No.、応力"
            TS2.WriteLine(fdata)

            ' Skips lines until one whose first comma field is the fixed label and whose second
            ' field equals KmeshDisp. At end of file ReadLine returns Nothing, and Split on it
            ' throws.
            Do
                fdata = TS.ReadLine()
                jarr = fdata.Split(","c)
            Loop While jarr(0) <> "回転数のメッシュ番号" OrElse CInt(jarr(1)) <> KmeshDisp
            ' Advances to the fixed marker line. This loop also stops at end of file.
            Do
                fdata = TS.ReadLine()
            Loop While fdata <> "＊＊ 最大変位時の出力 ＊＊" And fdata IsNot Nothing
            ' After the marker come four header lines, one line per node (Npoint), and three more
            ' header lines before the element rows. Their contents are not used.
            fdata = TS.ReadLine()
            fdata = TS.ReadLine()
            fdata = TS.ReadLine()
            fdata = TS.ReadLine()
            For ip = 1 To Npoint
                fdata = TS.ReadLine()
            Next ip
            fdata = TS.ReadLine()
            fdata = TS.ReadLine()
            fdata = TS.ReadLine()

            ' Each element has exactly two rows, one per end. Every row holds element number, node
            ' number and eight values.
            For iel = 1 To Nelem
                For k1 = 1 To 2
                    fdata = TS.ReadLine()
                    jarr = fdata.Split(","c)
                    k2 = CInt(jarr(0))
                    ip = CInt(jarr(1))
                    For kk = 1 To 8
                        Sig(kk) = CSng(jarr(kk + 1))
                    Next kk
                    ' Kvalue 1 to 4 selects the fifth to eighth value. Any other Kvalue leaves sx1
                    ' at its previous value, which is 0 on the first row.
                    Select Case Kvalue
                        Case 1
                            sx1 = Sig(5)
                        Case 2
                            sx1 = Sig(6)
                        Case 3
                            sx1 = Sig(7)
                        Case 4
                            sx1 = Sig(8)
                    End Select
                    ' Str puts a leading space before non-negative numbers. CInt in CfileInput2U
                    ' accepts that padding.
                    fdata = Str(k2) + ",  " + Str(ip) + ",  " + Str(sx1)
                    TS2.WriteLine(fdata)
                Next k1
            Next iel
        Finally
            TS.Close()
            TS2.Close()
        End Try
    End Sub

    Private Sub CfileInput2U(ByVal fxx As String)
        Dim fdata As String
        Dim jarr() As String
        Dim iel, ipwk, k1, k2 As Integer
        ' kel marks nodes that already hold a value, so the first value at a node is taken even if
        ' it is negative.
        Dim kel(Npoint) As Integer
        Dim sx1 As Single
        Dim TS As IO.StreamReader

        TS = New System.IO.StreamReader(fxx)
        Try
            ' Skips the two header lines written by CfileInput1U.
            fdata = TS.ReadLine()

            fdata = TS.ReadLine()
            ' The element index comes from the loop counter, not from the file, so the file must
            ' hold exactly two rows per element in element order.
            For iel = 1 To Nelem
                For k1 = 1 To 2
                    fdata = TS.ReadLine()
                    jarr = fdata.Split(","c)
                    k2 = CInt(jarr(0))
                    ipwk = CInt(jarr(1))
                    sx1 = CSng(jarr(2))
                    ' Only elements with KdrawElem set at load time count. Each node keeps the
                    ' largest value and the element it came from. For example, -3 from element 4
                    ' and 2 from element 5 at node 5 give Tu(5) = 2 and Kelem(5) = 5.
                    If KdrawElem(iel) > 0 Then
                        If kel(ipwk) = 0 Then
                            Tu(ipwk) = sx1
                            Kelem(ipwk) = iel
                            kel(ipwk) = 1
                        ElseIf sx1 > Tu(ipwk) Then
                            Tu(ipwk) = sx1
                            Kelem(ipwk) = iel
                        End If
                    End If
                Next k1
            Next iel
        Finally
            TS.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Draws the stress circles and returns the largest and smallest drawn values in smax and smin.
    ''' If no node qualifies, both keep the values passed in.
    ''' </summary>
    Private Sub DispDraw(ByVal gr As Graphics, ByRef smax As Single, ByRef smin As Single, ByVal ratiodraw As Single)
        Dim fdata As String
        Dim ip, k1, krc, il, ifc, ie, iel As Integer, je(2), jp(2) As Integer
        Dim Rdraw, x0, y0, xel, yel, Ee, Eedraw, xwk1, ywk1 As Single, Se As Single
        Dim pen As New Pen(Color.LightGreen, 3)
        Dim pen2 As New Pen(Color.Black)
        If KnumSize < 1 Then KnumSize = 8
        Dim Fnt As System.Drawing.Font = New Font("ＭＳ ゴシック", KnumSize)
        Dim redBrush As Brush = New SolidBrush(Color.Red)
        Dim blueBrush As Brush = New SolidBrush(Color.Blue)

        krc = 0  'free
        ' Element ie joins nodes ie and ie+1. The check on Kelem draws each node once, under the
        ' element that supplied its value.
        For ie = KE1 To KE2
            If KdrawElem(ie) > 0 Then
                For iel = 1 To 2
                    If iel = 1 Then
                        il = ie
                    Else
                        il = ie + 1
                    End If
                    ' je/jp remember which element and node hold the maximum (index 1) and the
                    ' minimum (index 2), so the labels at the end can be placed there.
                    If ie = Kelem(il) Then
                        Se = Tu(il)
                        If krc = 0 Then
                            smax = Se
                            smin = Se
                            je(1) = ie
                            je(2) = ie
                            jp(1) = il
                            jp(2) = il
                            krc = 1
                        Else
                            If Se > smax Then
                                smax = Se
                                je(1) = ie
                                jp(1) = il
                            ElseIf Se < smin Then
                                smin = Se
                                je(2) = ie
                                jp(2) = il
                            End If
                        End If
                        ' ratiodraw comes from DispScale. At ratio 0.08, a stress of 100 gives an
                        ' 8 pixel radius.
                        Rdraw = Math.Abs(Se) * ratiodraw
                        xel = Xscreen(il)
                        yel = Yscreen(il)
                        If iel = 1 Then
                            ifc = ie + 1
                        Else
                            ifc = ie
                        End If
                        ' A short green stroke runs from the node 8% of the way toward the
                        ' element's other end. It shows which of the two elements meeting at the
                        ' node the circle belongs to.
                        Eedraw = 0.92 * xel + 0.08 * Xscreen(ifc)
                        ywk1 = 0.92 * yel + 0.08 * Yscreen(ifc)
                        ' XYCalc maps both points from screen-projection space to picture
                        ' coordinates in place.
                        XYCalc(xel, yel)
                        XYCalc(Eedraw, ywk1)
                        Call gr.DrawLine(pen, xel, yel, Eedraw, ywk1)
                        x0 = xel - Rdraw
                        y0 = yel - Rdraw
                        Ee = 2 * Rdraw
                        ' Zero stress takes the blue branch and draws a circle of zero size.
                        If Se > 0 Then
                            gr.DrawEllipse(Pens.Red, x0, y0, Ee, Ee)
                        Else
                            gr.DrawEllipse(Pens.Blue, x0, y0, Ee, Ee)
                        End If
                        If KstressDisp > 0 Then
                            fdata = Str(Se)
                            ' Moves the text left about 3 pixels per character to roughly center
                            ' it, and 15 pixels above the circle's top.
                            xel -= 3 * Len(fdata)
                            yel = yel - Rdraw - 15
                            xwk1 = xel - 1
                            ywk1 = yel
                            ' Four white copies offset by one pixel form an outline, so the
                            ' colored text stays readable over lines.
                            gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                            xwk1 = xel + 1
                            gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                            xwk1 = xel
                            ywk1 = yel - 1
                            gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                            ywk1 = yel + 1
                            gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                            If Se > 0 Then
                                gr.DrawString(fdata, Fnt, redBrush, xel, yel)
                            Else
                                gr.DrawString(fdata, Fnt, blueBrush, xel, yel)
                            End If
                        End If
                    End If
                Next iel
            End If
        Next ie
        pen2.Width = 2
        ' Nodes listed in KPdisc (green) and KPwheel (blue) get fixed 6 pixel circles. The node
        ' number is compared against the element range KE1 to KE2.
        If Ndisc > 0 Then
            pen2.Color = Color.Green
            For i = 1 To Ndisc
                ip = KPdisc(i)
                If ip >= KE1 And ip <= KE2 Then
                    x0 = Xscreen(ip)
                    y0 = Yscreen(ip)
                    XYCalc(x0, y0)
                    Rdraw = 6
                    xel = x0 - Rdraw
                    yel = y0 - Rdraw
                    Ee = 2 * Rdraw
                    gr.DrawEllipse(pen2, xel, yel, Ee, Ee)
                End If
            Next i
        End If
        If Nwheel > 0 Then
            pen2.Color = Color.Blue
            For i = 1 To Nwheel
                ip = KPwheel(i)
                If ip >= KE1 And ip <= KE2 Then
                    x0 = Xscreen(ip)
                    y0 = Yscreen(ip)
                    XYCalc(x0, y0)
                    Rdraw = 6
                    xel = x0 - Rdraw
                    yel = y0 - Rdraw
                    Ee = 2 * Rdraw
                    gr.DrawEllipse(pen2, xel, yel, Ee, Ee)
                End If
            Next i
        End If

        ' When per-node labels are off, only the maximum and minimum are labelled, at the nodes
        ' recorded in jp.
        If KstressDisp = 0 Then
            For k1 = 1 To 2
                ie = je(k1)
                ifc = jp(k1)
                If k1 = 1 Then
                    Se = smax
                Else
                    Se = smin
                End If
                fdata = Str(Se)
                Rdraw = Math.Abs(Se) * ratiodraw
                xel = Xscreen(ifc)
                yel = Yscreen(ifc)
                XYCalc(xel, yel)
                xel -= 3 * Len(fdata)
                yel = yel - Rdraw - 15
                xwk1 = xel - 1
                ywk1 = yel
                gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                xwk1 = xel + 1
                gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                xwk1 = xel
                ywk1 = yel - 1
                gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                ywk1 = yel + 1
                gr.DrawString(fdata, Fnt, Brushes.White, xwk1, ywk1)
                If Se > 0 Then
                    gr.DrawString(fdata, Fnt, redBrush, xel, yel)
                Else
                    gr.DrawString(fdata, Fnt, blueBrush, xel, yel)
                End If
            Next k1
        End If
        pen.Dispose() : pen2.Dispose() : Fnt.Dispose() : redBrush.Dispose() : blueBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the largest absolute Tu over both end nodes of the drawn elements in k1 to k2 and
    ''' scales it to dmax pixels. For example, dmax 20 and a peak of 250 give 0.08. If all values
    ''' are zero, ratio is 0 and every circle collapses.
    ''' </summary>
    Private Sub DispScale(ByVal k1 As Integer, ByVal k2 As Integer, ByVal dmax As Single, ByRef ratio As Single)
        Dim ie, ip, k As Integer
        Dim Se, smax As Single

        smax = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For k = 1 To 2
                    If k = 1 Then
                        ip = ie
                    Else
                        ip = ie + 1
                    End If
                    Se = Math.Abs(Tu(ip))
                    If Se > smax Then smax = Se
                Next k
            End If
        Next
        If smax > 0 Then
            ratio = dmax / smax
        Else
            ratio = 0
        End If
    End Sub

    Private Sub DrawAreaSet()
        ' Keeps a 40 pixel margin on each side of the picture for the fitted drawing.
        Xlower = 40 ' free
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim ton As String = ""
        Dim fdata As String
        Dim is1, ip, kk As Integer
        Dim LXmodel, Rmax, smax, smin, Ratio As Single
        Dim dpi_x As Single = gr.DpiX
        Dim dpi_y As Single = gr.DpiY
        Dim Lsc As Single
        Dim Lwidd As Single = Xupper - Xlower
        Dim Lhigd As Single = Yupper - Ylower

        ' Reading the controls first can itself set InitFlag to 0 and KparamChange to 1 when a
        ' factor was edited.
        ParamInp()
        If InitFlag = 0 Then '3D
            ' AxisCheck measures the displayed elements. Rlenmax is set only on the first draw
            ' after Load, so the eye distance stays the same through later region zooms.
            AxisCheck(KE1, KE2, LXmodel, Xnew, Ynew, Znew)
            If Rlenmax = 0 Then Rlenmax = LXmodel
            For is1 = 1 To 3
                CenterPos(is1) = 0.5 * (AxisMin(is1) + AxisMax(is1))
            Next is1
            ' Moves the bounding-box center of the displayed part to the origin before the view
            ' transform is applied.
            For ip = 1 To Npoint
                Xmodel(ip) = Xnew(ip) - CenterPos(1)
                Ymodel(ip) = Ynew(ip) - CenterPos(2)
                Zmodel(ip) = Znew(ip) - CenterPos(3)
            Next ip
            ' A region zoom sets KmouseDrag to 1 and keeps the current rotation. Otherwise the
            ' transform is rebuilt from the eye height and ZRotate.
            If KmouseDrag = 0 Then
                Eyeh = Rlenmax * HFactor
                TmatrixCalc(Eyeh, 0.0!, ZRotate)  'free
            End If
            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
        End If

        If KparamChange > 0 Then 'parameter change
            ' KparamChange 2 comes from a Shift rotation and keeps the eye height set earlier.
            If KparamChange = 1 Then
                Eyeh = Rlenmax * HFactor
            End If
            Rlenmodel = Rlenmax * DistFactor
            CoordiChange(Rlenmodel)

            '------ Dist2d calc  ------
            Lsc = 0.8 * Rlenmax
            ' Projects the displayed elements, measures their screen extent, and sets the scale
            ' that fits them into the area from DrawAreaSet.
            PerspecCalc(KE1, KE2, Lsc, Xview, Yview, Zview, Xscreen, Yscreen)
            AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            DrawScale(dpi_x, dpi_y, Lwidd, Lhigd, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        End If

        InitialDraw(gr)
        ' The largest stress circle gets a radius of 20 times DispFactor pixels.
        Rmax = 20 * DispFactor
        DispScale(KE1, KE2, Rmax, Ratio)
        DispDraw(gr, smax, smin, Ratio)
        Select Case Kvalue
            Case 1
                ton = "τy"
            Case 2
                ton = "τz"
            Case 3
                ton = "σby"
            Case 4
                ton = "σbz"
        End Select
        fdata = "応力図  " + ton
        fdata = fdata + "　　回転数" + Str(RevDisp)
        fdata = fdata + "    作画範囲の値＝" + Str(smin)
        fdata = fdata + "～" + Str(smax)
        LabBuf = fdata

        Label1.Text = Title + vbCrLf + LabBuf
        ' Saves the view as undo slot Nstore unless the draw came from a rotation, resize or undo.
        ' Without a prior increment, the current slot is overwritten.
        If KindRot = 0 And Kbackward = 0 Then
            ' Slots run 0 to 8. If Nstore reached 9, slots 1 to 8 shift down by one, the oldest is
            ' dropped, and the state goes into slot 8.
            If Nstore > 8 Then
                Nstore = 8
                For i = 1 To Nstore
                    kk = i - 1
                    For ie = 1 To Nelem
                        KdrawStore(kk, ie) = KdrawStore(i, ie)
                    Next
                    KE1Store(kk) = KE1Store(i)
                    KE2Store(kk) = KE2Store(i)
                    KdispEStore(kk) = KdispEStore(i)
                    KdispPStore(kk) = KdispPStore(i)
                    KMDragStore(kk) = KMDragStore(i)
                    KsizeStore(kk) = KsizeStore(i)
                    KstdispStore(kk) = KstdispStore(i)

                    DispFStore(kk) = DispFStore(i)
                    DistFStore(kk) = DistFStore(i)
                    HFactStore(kk) = HFactStore(i)
                Next
            End If
            ' Only the element range being shown is saved, and Button6 restores only that range.
            For ie = KE1 To KE2
                KdrawStore(Nstore, ie) = KdrawElem(ie)
            Next
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KdispEStore(Nstore) = KdispENum
            KdispPStore(Nstore) = KdispPNum
            KMDragStore(Nstore) = KmouseDrag
            KsizeStore(Nstore) = KnumSize
            KstdispStore(Nstore) = KstressDisp

            DispFStore(Nstore) = DispFactor
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
        End If
        ' Both flags are cleared so the next draw neither reprojects nor skips saving unless a
        ' caller sets them again.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Normalizes the two corners and converts them to screen coordinates. DrawReversibleFrame
    ''' inverts the screen, so drawing the same rectangle twice erases it.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim ScrRect As Rectangle
        Dim LeftTopWindowPos, RightBottomWindowPos As Point

        If Xmouse(1) <= Xmouse(2) Then
            LeftTopWindowPos.X = Xmouse(1)
            RightBottomWindowPos.X = Xmouse(2)
        Else
            LeftTopWindowPos.X = Xmouse(2)
            RightBottomWindowPos.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            LeftTopWindowPos.Y = Ymouse(1)
            RightBottomWindowPos.Y = Ymouse(2)
        Else
            LeftTopWindowPos.Y = Ymouse(2)
            RightBottomWindowPos.Y = Ymouse(1)
        End If

        LeftTopWindowPos = PictureBox1.PointToScreen(LeftTopWindowPos)
        RightBottomWindowPos = PictureBox1.PointToScreen(RightBottomWindowPos)
        ScrRect.X = LeftTopWindowPos.X
        ScrRect.Y = LeftTopWindowPos.Y
        ScrRect.Width = RightBottomWindowPos.X - LeftTopWindowPos.X
        ScrRect.Height = RightBottomWindowPos.Y - LeftTopWindowPos.Y
        ControlPaint.DrawReversibleFrame(ScrRect, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' A new full draw shows the bitmap unscaled, so the zoom and pan are reset. InitFlag 2 makes
    ''' later draws keep the transform until something resets it.
    ''' </summary>
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        DrawRatio = 1
        InitFlag = 2
        Xmove = 0
        Ymove = 0
        gr.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws each displayed element as a thick line colored by its material through ColorSet, with
    ''' optional node and element numbers. A node shared by two elements is labelled twice at the
    ''' same spot.
    ''' </summary>
    Private Sub InitialDraw(ByVal gr As Graphics)
        Dim fdata As String
        Dim ie, i, if1 As Integer
        Dim xel, yel, xmid, ymid, x0, y0 As Single
        Dim xe(2), ye(2) As Single
        If KnumSize < 1 Then KnumSize = 8
        ' Element numbers use a bold font 1.2 times the node font, rounded; size 8 gives
        ' CInt(10.1) = 10.
        KnumSb = CInt(KnumSize * 1.2 + 0.5)
        Dim font2 As Font = New Font("ＭＳ ゴシック", KnumSize)
        Dim font3 As Font = New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim fcol As Color
        Dim pen2 As New Pen(Color.Black, 4)

        For ie = KE1 To KE2
            If KdrawElem(ie) > 0 Then
                For i = 1 To 2

                    If i = 1 Then if1 = ie Else if1 = ie + 1
                    xel = Xscreen(if1)
                    yel = Yscreen(if1)
                    XYCalc(xel, yel)
                    xe(i) = xel : ye(i) = yel
                    If KdispPNum > 0 Then '<- position 
                        fdata = LTrim(Str(if1))
                        x0 = xel - 1
                        y0 = yel
                        gr.DrawString(fdata, font2, Brushes.White, x0, y0)
                        x0 = xel + 1
                        gr.DrawString(fdata, font2, Brushes.White, x0, y0)
                        x0 = xel
                        y0 = yel - 1
                        gr.DrawString(fdata, font2, Brushes.White, x0, y0)
                        y0 = yel + 1
                        gr.DrawString(fdata, font2, Brushes.White, x0, y0)
                        gr.DrawString(fdata, font2, Brushes.Black, xel, yel)
                    End If
                Next
                ColorSet(NumMat(ie), fcol)
                pen2.Color = fcol
                Call gr.DrawLine(pen2, xe(1), ye(1), xe(2), ye(2))
                If KdispENum > 0 Then
                    xmid = 0.5 * (xe(1) + xe(2))
                    ymid = 0.5 * (ye(1) + ye(2))
                    fdata = LTrim(Str(ie))
                    x0 = xmid - 1
                    y0 = ymid
                    gr.DrawString(fdata, font3, Brushes.White, x0, y0)
                    x0 = xmid + 1
                    gr.DrawString(fdata, font3, Brushes.White, x0, y0)
                    x0 = xmid
                    y0 = ymid - 1
                    gr.DrawString(fdata, font3, Brushes.White, x0, y0)
                    y0 = ymid + 1
                    gr.DrawString(fdata, font3, Brushes.White, x0, y0)
                    gr.DrawString(fdata, font3, Brushes.Black, xmid, ymid)
                End If
            End If
        Next
        font2.Dispose() : font3.Dispose() : pen2.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the current factors and display flags into the controls. ParamInp below reads them
    ''' back.
    ''' </summary>
    Private Sub ParamDisp()
        TextDispAll()
        If KstressDisp = 0 Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispENum = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox3.Checked = False
        Else
            CheckBox3.Checked = True
        End If
    End Sub

    Private Sub ParamInp()
        TextInputAll()
        If CheckBox1.Checked Then
            KstressDisp = 1
        Else
            KstressDisp = 0
        End If
        If CheckBox2.Checked Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If CheckBox3.Checked Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
    End Sub

    ''' <summary>
    ''' Redraws into the bitmap with the current transform. It then paints that bitmap straight onto
    ''' the control with the current zoom and pan, which PictureBox1.Image alone would show
    ''' unscaled.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()

        Dim gr1 As Graphics = PictureBox1.CreateGraphics
        Dim ix = PicImage.Width
        Dim ixs = CInt(DrawRatio * ix)
        Dim iy = PicImage.Height
        Dim iys = CInt(DrawRatio * iy)
        gr1.Clear(Color.White)
        gr1.DrawImage(PicImage, Xmove, Ymove, ixs, iys)
        gr1.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox5.Text = LTrim(Str(KnumSize))
        TextBox6.Text = LTrim(Str(DispFactor))
    End Sub

    Private Sub TextInputAll()
        Dim fy As Single
        Dim Spara(3) As Single
        ' Old values are compared only after a first draw, as in Button5.
        If InitFlag > 0 Then
            Spara(1) = DistFactor
            Spara(2) = HFactor
            Spara(3) = DispFactor
        End If
        ' Val returns 0 for text it cannot read. KnumSize is an Integer, so a fractional entry is
        ' rounded, and values below 1 become 8 when drawing.
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        KnumSize = Val(TextBox5.Text)  'KnumSize is integer
        DispFactor = Val(TextBox6.Text)
        If InitFlag > 0 Then
            For i = 1 To 3
                Select Case i
                    Case 1
                        fy = DistFactor
                    Case 2
                        fy = HFactor
                    Case 3
                        fy = DispFactor
                End Select
                If fy <> Spara(i) Then
                    KparamChange = 1
                    If i = 3 Then
                        InitFlag = 0 ' static
                        ZRotate = 30
                    End If
                End If
            Next
        End If
    End Sub

    '----    public & private procedures  -----
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' Left with Shift starts a rotation gesture, plain left starts a region selection, and
        ' middle starts a pan. Presses on the border pixels or outside the box are ignored.
        If e.Button = MouseButtons.Left Then
            If KeyShift > 0 Then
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
        ElseIf e.Button = MouseButtons.Middle Then
            If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X
                Ym0 = e.Y
                Xm1 = e.X
                Ym1 = e.Y
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        ' Giving the picture box focus lets it receive mouse wheel events.
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        Dim kch As Integer
        If e.Button = MouseButtons.Left Then
            ' During a rotation gesture only the end point is tracked. Nothing is drawn until the
            ' button is released.
            If KeyShift > 0 Then
                If e.X = Xmb And e.Y = Ymb Then
                    'do nothing
                ElseIf e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                End If
            Else
                If e.X = Xmb And e.Y = Ymb Then
                    'do nothing
                ElseIf e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' Erases the frame drawn by the previous move before a new one is drawn, since
                    ' drawing the same rectangle again inverts it back.
                    If KmouseDrag > 1 Then
                        DrawFocusRect2()
                        KmouseDrag = 1
                    End If
                    Xmb = e.X
                    Ymb = e.Y
                    ' Rebuilds the rectangle from the fixed press point in slot 0 and the current
                    ' point, then swaps so slot 1 is the top-left corner.
                    Xmouse(1) = Xmouse(0)
                    Ymouse(1) = Ymouse(0)
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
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
                    DrawFocusRect2()
                    KmouseDrag = 2
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            ' The pan preview repaints only after the cursor has moved more than 5 pixels from
            ' both the press point and the last repaint. Xmove/Ymove stay unchanged until the
            ' button is released.
            kch = 5
            If Math.Abs(e.X - Xm0) > kch Or Math.Abs(e.Y - Ym0) > kch Then
                If Math.Abs(e.X - Xm1) > kch Or Math.Abs(e.Y - Ym1) > kch Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X
                        Ym1 = e.Y
                        Dim gr1 As Graphics = PictureBox1.CreateGraphics
                        Dim xe As Single = Xmove + Xm1 - Xm0
                        Dim ye As Single = Ymove + Ym1 - Ym0

                        Dim ix = PicImage.Width
                        Dim ixs = CInt(DrawRatio * ix)
                        Dim iy = PicImage.Height
                        Dim iys = CInt(DrawRatio * iy)
                        gr1.Clear(Color.White)
                        gr1.DrawImage(PicImage, xe, ye, ixs, iys)
                        gr1.Dispose()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim kdx, kdy, Kdef, L1, L2, L3, KE1s As Integer
        Dim Lsum, L0, Xt As Single, Lsx(4, 4) As Single
        Dim Xl1, Yu1, Xl2, Yu2 As Single
        Dim gr1 As Graphics = PictureBox1.CreateGraphics
        If e.Button = MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1
                InitFlag = 2
                ' Drags shorter than 51 pixels in both directions do nothing. Otherwise where the
                ' drag lies picks the rotation.
                kdx = Xmouse(2) - Xmouse(1)
                kdy = Ymouse(2) - Ymouse(1)
                If Math.Abs(kdx) > 50 Or Math.Abs(kdy) > 50 Then
                    Xl1 = 0.2 * PictureBox1.Width
                    Xl2 = 0.8 * PictureBox1.Width
                    Yu1 = 0.2 * PictureBox1.Height
                    Yu2 = 0.8 * PictureBox1.Height
                    ' Both ends in the top or bottom 20% band turn the model about one axis by 3
                    ' degrees per 50 pixels of horizontal drag. For example, kdx 100 gives 6
                    ' degrees.
                    If (Ymouse(1) < Yu1 And Ymouse(2) < Yu1) Or (Ymouse(1) > Yu2 And Ymouse(2) > Yu2) Then
                        L0 = 3 * kdx / 50
                        TmatrixCalD(0, 0, L0, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    ElseIf (Xmouse(1) < Xl1 And Xmouse(2) < Xl1) Or (Xmouse(1) > Xl2 And Xmouse(2) > Xl2) Then
                        L0 = 3 * kdy / 50
                        TmatrixCalD(L0, 0, 0, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    Else
                        ' Otherwise the drag's midpoint, compared with the box center, picks a
                        ' quadrant code Kdef from 1 to 4, which RotateCalc turns into the angle
                        ' Xt.
                        Lsum = Xmouse(1) + Xmouse(2)
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then

                            If Lsum < PictureBox1.Width Then
                                Kdef = 2   ' xmin, ymax -> 2
                            Else
                                Kdef = 1   ' xmax, ymax -> 1
                            End If
                        Else
                            If Lsum < PictureBox1.Width Then
                                Kdef = 3   ' xmin, ymin -> 3
                            Else
                                Kdef = 4   ' xmax, ymin -> 4
                            End If
                        End If
                        RotateCalc(Kdef, Xt)
                        If Kdef > 0 Then  ' 3 dimension eye -> model  
                            ' EyeAngle is the eye's elevation in degrees; Eyeh equal to Rlenmodel
                            ' gives 45. The turn Xt is placed between a tilt of 90 minus EyeAngle
                            ' and the reverse tilt, and the product is applied to the model.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180 / PI
                            TmatrixCalE(90 - EyeAngle, 0, 0, TransMat)
                            TmatrixCalD(0, 0, Xt, Lsx)
                            TmatMulti(TransMat, Lsx)
                            TmatrixCalE(EyeAngle - 90, 0, 0, TransMat)
                            TmatMulti(Lsx, TransMat)
                            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        End If
                    End If
                    ' Reprojects while keeping the eye height. KindRot 1 keeps the rotation off
                    ' the undo stack, and the end point becomes the start of the next gesture.
                    KparamChange = 2
                    InitDrawExe()
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                KE1s = 0
                KindRot = 0
                DrawFocusRect(gr1)
                Xl1 = Xmouse(1)
                Yu1 = Ymouse(1)
                Xl2 = Xmouse(2)
                Yu2 = Ymouse(2)
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    kdy = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If kdy = vbYes Then
                        ' Converts the rectangle from displayed coordinates back to bitmap
                        ' coordinates by undoing pan and zoom. For example, x 130 with Xmove 30
                        ' and DrawRatio 2 gives 50.
                        Xmouse(1) = (Xl1 - Xmove) / DrawRatio
                        Ymouse(1) = (Yu1 - Ymove) / DrawRatio
                        Xmouse(2) = (Xl2 - Xmove) / DrawRatio
                        Ymouse(2) = (Yu2 - Ymove) / DrawRatio
                        MouseCalc()
                        ' Keeps the current range and draw flags so they can be restored if
                        ' ElemSearch finds no element inside the rectangle.
                        L1 = KE1    '    copy elem no-draw flag
                        L2 = KE2
                        Dim Joint(Nelem) As Integer
                        For L3 = L1 To L2
                            Joint(L3) = KdrawElem(L3)
                        Next L3
                        ElemSearch(KE1, KE2, Xscreen, Yscreen)
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", vbOKOnly, "操作エラー")
                            KE1 = L1
                            KE2 = L2
                            For L3 = L1 To L2
                                KdrawElem(L3) = Joint(L3)
                            Next L3
                        Else
                            KE1s = 1
                        End If
                    End If
                End If
                ' A declined or empty selection just repaints, which also clears the frame. A
                ' successful one pushes a new undo slot and redraws with a fresh bitmap,
                ' recentered but keeping the current rotation.
                If KE1s = 0 Then
                    ReDrawExe()
                Else
                    Nstore += 1 ' backup store
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            KindRot = 0
            ' Commits the pan shown by MouseMove.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
        gr1.Dispose()
    End Sub

    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim ix, ixs, iy, iys, kxsave, kysave As Integer

        If e.Delta <> 0 Then
            ' Zooms by 10% per wheel notch around the cursor. Keeping the cursor's offset into the
            ' image proportional leaves the point under it fixed. For example, e.X 200 with Xmove
            ' 0 and ratio 1.1 gives Xmove -20, and image point 200 lands at -20 + 220 = 200.
            kxsave = e.X - Xmove
            kysave = e.Y - Ymove
            Dim gr1 As Graphics = PictureBox1.CreateGraphics
            Dim ratiowk As Single
            If e.Delta > 0 Then
                ratiowk = 1.1
            Else
                ratiowk = 0.9
            End If
            DrawRatio = ratiowk * DrawRatio
            Xmove = e.X - ratiowk * kxsave
            Ymove = e.Y - ratiowk * kysave
            ix = PicImage.Width
            ixs = CInt(DrawRatio * ix)
            iy = PicImage.Height
            iys = CInt(DrawRatio * iy)
            ' This paints directly on the control and does not redraw the bitmap, so enlarged
            ' lines and text are scaled pixels.
            gr1.Clear(Color.White)
            gr1.DrawImage(PicImage, Xmove, Ymove, ixs, iys)
            gr1.Dispose()
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim ton As String
        Dim font20 As New Font("ＭＳ ゴシック", 12)
        Dim font10 As New Font("ＭＳ ゴシック", 10)
        Dim blackBrush As Brush = New SolidBrush(Color.Black)
        gr.DrawString(Title, font20, blackBrush, 20, 20)
        gr.DrawString(LabBuf, font10, blackBrush, 20, 40)
        ton = "    視点とモデルの距離倍率＝"
        ton = ton + Str(DistFactor)
        gr.DrawString(ton, font10, blackBrush, 20, 60)
        ton = "    視点の高さ倍率＝"
        ton = ton + Str(HFactor)
        gr.DrawString(ton, font10, blackBrush, 20, 80)
        ton = "変位作画の倍率" + Str(DispRatio)
        gr.DrawString(ton, font10, blackBrush, 20, 100)

        ' The image is stretched to 600 by 450 whatever the picture box's size.
        gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)
        font20.Dispose() : font10.Dispose() : blackBrush.Dispose()
    End Sub

    Private Sub RotFVPos3_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then KeyShift = 1
    End Sub

    Private Sub RotFVPos3_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing any key ends Shift mode.
        KeyShift = 0
    End Sub

    Private Sub RotFVPos3_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim kerror As Integer

        ' Slot 0 of Xmouse/Ymouse is the drag anchor, and slots 1 and 2 are the rectangle corners.
        ' Tu and Kelem are indexed by node number.
        ReDim Xmouse(2), Ymouse(2)
        ReDim Kelem(Npoint)
        ReDim Tu(Npoint)
        Fy2 = DirOpen + "\RotFV3Pos3.tmp"
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
        Else
            Me.SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)
        End If

        kerror = 0
        ' Only the temporary file extraction and CfileDispU are inside the error trap. A failure
        ' here reports an error and closes the form before anything is drawn.
        Try
            CfileInput1U(Fy, Fy2)
            CfileDispU(Fy)
        Catch ex As Exception
            kerror = -1
        End Try
        If kerror < 0 Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", vbOKOnly, "データエラー")
            Me.Close()
            Exit Sub
        End If
        CfileInput2U(Fy2)
        Label1.Text = Title
        ' Zero makes the first DrawExecute take its distance reference from the model size.
        Rlenmax = 0
        ' Distance and height factors carry over between openings unless they are still zero. The
        ' circle scale always starts at 1.
        If DistFactor = 0 Then
            DistFactor = 3
            HFactor = 1
        End If
        DispFactor = 1
        ParamDisp()
        ' The first draw sees Nstore 0 and saves the opening view in slot 0.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        DispRateSet(DispRatio, Tdisp)
        TextBox3.Text = Str(DispRatio)
        ' Xnew/Ynew/Znew must exist before AxisSet fills them from DispRatio and Tdisp.
        ' DrawExecute centers and projects these coordinates.
        ReDim Xnew(Npoint), Ynew(Npoint), Znew(Npoint)
        AxisSet(DispRatio, Tdisp)  'shidou hensituuri
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub RotFVPos3_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' A resize draws directly into a bitmap of the new size. KindRot 1 keeps that draw off the
        ' undo stack and the zoom and pan are reset.
        If InitFlag > 0 Then 'if screen size change, rescreen all
            ' The window is held at no less than 792 by 651.
            If Me.Width < 792 Then Me.Width = 792
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            gr.Clear(Color.White)
            DrawExecute(gr)
            DrawRatio = 1
            Xmove = 0
            Ymove = 0
            gr.Dispose()
        End If
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Rebuilds the deformed coordinates with the new ratio and redraws in the default 3D view.
        ' The result overwrites the current undo slot, since Nstore is not advanced.
        DispRatio = Val(TextBox3.Text)
        AxisSet(DispRatio, Tdisp)  'shidou hensituuri
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        KmousePoint = 0
        InitDrawExe()
    End Sub
End Class
