' Holds the shared state of a rotating-shaft model and the routines that read, check, save, scale
' and draw it. Counts such as Nelem and Nmat are read first, and the data arrays are sized from
' them. Elements and nodes are chained, so element i always joins node i and node i+1 and there
' are Nelem+1 nodes. Elem3DPrep must run before the drawing routines, because it sizes the view
' arrays from Npoint and sets the KdrawElem flags. AxisCheck, DispMax, ElemSearch,
' MousePointSearch and PerspecCalc then visit only elements flagged above zero. Screen and model
' coordinates are converted through Cfix and XYscale, which DrawScale sets.
Imports System.Math

Module Rahm3VCom
    '
    Public InOut As Integer          '1:入力、２：出力

    Public Fm As String         'メインファイル名
    Public Fy As String         '結果ファイル名
    Public Fgraph As String     'グラフ作成用ファイル名
    Public CalcRes As String    '解析結果
    Public DirOpen As String    '使用フォルダー
    Public Cr As String         'chr$(13) + chr$(10)
    Public Timst As Date        '計算開始

    Public KdataChange As Integer          '0:保存後データ変更無し 0<：データ変更あり
    Public KfileOK As Integer          '0：ファイルが選択されていない 0<選択されている
    Public KnewUFileA As Integer

    Public Kvalue As Integer          'Display:0,Hardcopy:1
    Public KvalueG As Integer          'PrintTitle:0,Hardcopy:1

    '
    Public Nall As Integer          '全自由度
    Public Nvar As Integer          '未知変数の数
    Public Norder As Integer          'バンド幅
    ''' <summary>
    ''' Both constants are Single and so are rounded. The rotation-matrix routines below use Pai to
    ''' turn degrees into radians.
    ''' </summary>
    Public Const Dpai As Single = 6.283185       ' 2πの定義
    Public Const Pai As Single = 3.141593       '  πの定義
    '
    Public Title As String

    Public Ndim As Integer            '１節点当り変数の数
    Public Npoint As Integer          '節点数
    Public Nelem As Integer            '要素数
    Public Ndisc As Integer             '剛性円板数
    Public Nwheel As Integer          '剛性円輪数
    Public Nbound As Integer          '連続命令、拘束節点数
    Public Nboundb As Integer
    Public Nspring As Integer          'ばね支持節点数150623
    Public Ndamp As Integer          '集中減衰節点数150622
    Public Mprop As Integer           '材料値の数
    Public Nmat As Integer            '材料データ数
    '
    Public DataElem(,) As Single        '要素データ(le,ae....)
    Public DataMat(,) As Single        '材料データ(E,Alp,膜密度)
    ''' <summary>
    ''' Indexed 1 to Nelem+1. DataCheck requires the values to rise strictly with node number.
    ''' </summary>
    Public Xdata() As Single           '節点座標(X)
    Public DiscData(,) As Single       '円板データ
    Public WheelData(,) As Single      '円輪データ
    Public NumMat() As Integer         '材料番号
    Public KPdisc() As Integer         '剛性円板節点番号
    Public KPwheel() As Integer        '剛性円輪節点番号
    '
    Public Nrest() As Integer          '拘束された節点番号
    Public Jdirect(,) As Integer       '拘束方向
    '
    Public Cspring(,) As Single        'ばね支持節150623
    Public KPspring() As Integer       'ばね支持節点番号150623
    Public Cdamp(,) As Single          '集中減衰150622
    Public KPdamp() As Integer         '減衰節点番号150622
    '
    Public KdispMatR() As Integer
    Public NodeMatR() As Integer
    Public NPrefer() As Integer
    '
    Public XaxisMin As Single     ' Ｘ軸の最小値
    Public XaxisMax As Single     ' Ｘ軸の最大値
    Public YaxisMin As Single     ' Ｙ軸の最小値
    Public YaxisMax As Single     ' Ｙ軸の最大値
    Public RevMin As Single     ' １）の最小値
    Public RevMax As Single     ' １）の最大値
    '
    Public MeshRev As Integer          '回転数のメッシュ幅
    Public NumLmax As Integer          'Ｌ配列数
    Public NKmax As Integer          'Ｋ配列数
    '

    '描画用データ
    Public NPgraph As Integer                   'グラフに描く節点数
    Public KPgraph(0 To 20) As Integer          'グラフに描く節点番号
    Public Xmodel() As Single       ' 図形の幾何学座標
    Public Ymodel() As Single       ' 図形の幾何学座標
    Public Zmodel() As Single       ' 図形の幾何学座標
    Public Xnew() As Single
    Public Ynew() As Single
    Public Znew() As Single
    'シミュレーション結果
    Public Nodemb() As Integer      ' モデリング箇所の節点番号
    Public Nspringb As Integer      ' ばねを示す節点番号
    Public Ndampb As Integer        ' 減衰を示す節点番号

    Public DispRatio As Single      ' 振動応答の変位と図形寸法の比率
    '
    Public RevDisp As Single        '表示回転数
    Public Xupper As Single         '描画部の左上座標
    Public Xlower As Single         '描画部の左下座標
    Public Yupper As Single         '描画部の左上座標
    Public Ylower As Single         '描画部の左下座標
    Public Rlenmodel As Single      '図形の最大寸法
    Public Cfix As Single           '縦横比
    Public XYscale As Single        '拡大率
    Public Eyeh As Single           '視点位置  750107追加
    Public DOmegat As Single        '回転上昇角度の増分  750107追加
    Public DistFactor As Single     '離隔係数   750107追加
    Public XRotate As Single        'x軸回転角度   750111追加
    Public YRotate As Single        'y軸回転角度   750111追加
    Public ZRotate As Single        'z軸回転角度   750111追加
    ''' <summary>
    ''' Only indices 1 to 4 are used. Rows 1 to 3 act on a point in ModelTrans, and column 4 adds
    ''' the shift.
    ''' </summary>
    Public TransMat(0 To 4, 0 To 4) As Single    '変換行列  750107追加
    Public Rlenmax As Single        'X、Y、Z軸の最大長さ  750107追加
    ''' <summary>
    ''' Index 1 is the start and index 2 the end of a mouse drag. MouseCalc turns both from screen
    ''' into model units in place, so each pair must be converted only once.
    ''' </summary>
    Public Xmouse(0 To 2) As Single '画面上のマウス座標
    Public Ymouse(0 To 2) As Single '画面上のマウス座標
    Public KmousePoint As Integer   'マウスのクリック後の処理  760219追加
    '0：何もしていない　1：節点処理済（部品移動）　2：長さ処理済（距離、角度、寸法）
    Public Xscreen() As Single      '画面座標
    Public Yscreen() As Single     '画面座標
    Public Xview() As Single        '視点座標
    Public Yview() As Single       '視点座標
    Public Zview() As Single       '視点座標
    Public Alpz() As Single         '位置や変位のZ座標の回転角度rad.
    Public Alpy() As Single         '位置や変位のY座標の回転角度rad.
    '
    Public RPz() As Single          '位置や変位のZ軸方向長さ及び変位
    Public RPy() As Single          '位置や変位のY軸方向長さ及び変位
    Public Tu() As Single           '固有モード及び振動応答における円振動数
    Public Tdisp(,) As Single      ' 固有ベクトル
    '
    Public DirFileU As String
    Public KdataBackup As Integer

    Public KnumSize As Integer
    Public UFileA(0 To 6) As String
    Public KmeshDisp As Integer
    Public KmouseElem As Integer         'マウスで選択されたKE1
    Public KmouseDset As Integer         '節点変位計算済かの表示
    Public KmouseDchange As Integer      '節点変位データの変更
    Public Kscreen As Integer            '画面の大きさを保持
    ''' <summary>
    ''' Indexed by element. A value above zero means the element and its two nodes take part in
    ''' extents, selection, picking and projection. Elem3DPrep sets every flag to 1, and ElemSearch
    ''' clears the ones outside a box.
    ''' </summary>
    Public KdrawElem() As Integer        '作図可能フラッグ
    Public KE1 As Integer    '振動モード等で選択された要素番号
    Public KE2 As Integer    '振動モード等で選択された要素番号
    Public KnumDisp As Integer  '選択要素の数
    Public KindPost As Integer    '0：選択されていない　1：選択済　2：イメージ図作成済み

    Public KindGraph As Integer
    Public KnumSb As Integer
    '
    Public EpsCalc As Single                   '計算精度の調整
    Public EyeAngle As Single
    Public HFactor As Single
    Public CenterPos(0 To 3) As Single        '立体生成の中央座標(1:X,2:Y,3:Z)
    Public AxisMin(0 To 3) As Single          '３軸の最小値
    ''' <summary>
    ''' AxisCheck and AxisCheckX overwrite these, using indices 1 to 3 for X, Y and Z. DispRateSet
    ''' and DispRateAnim call AxisCheck, so they replace these values as a side effect.
    ''' </summary>
    Public AxisMax(0 To 3) As Single          '３軸の最大値
    ''' <summary>
    ''' Turns a displacement-to-length ratio into a magnification factor. The factor is chosen so
    ''' that the largest displacement is drawn at about 5% of the model length, rounded down to two
    ''' significant digits.
    ''' </summary>
    Public Sub AdjustRatio(ByRef ratio As Single)
        Dim m As Integer
        Dim ra As Single
        ra = 0.05 / ratio
        ' If the displacement already exceeds 5% of the length, or there is none (ratio 0 makes ra
        ' infinite), the multiplier stays 1 and nothing is magnified.
        If ra < 1.0 Or ratio = 0 Then
            ratio = 1
        Else
            ' A factor below 10 keeps one decimal place. Example: ratio 0.02 gives ra 2.5, then
            ' 25, so the factor is Int(25)/10 = 2.5.
            If ra < 10 Then
                ra = ra * 10
                ratio = Int(ra) / 10.0
            Else
                ' Divides by 10 until ra is below 10 and counts the steps in m, then keeps two
                ' digits and scales back by 10^(m-1). Example: ratio 0.0017 gives ra 29.41, then
                ' 2.941 with m=1, so the factor is Int(29.41) = 29. Example: ratio 0.0001 gives ra
                ' 500, then 5 with m=2, so the factor is 50*10 = 500.
                m = 0
                Do
                    ra = ra / 10
                    m = m + 1
                Loop Until ra < 10
                ra = Int(ra * 10)
                If m < 2 Then
                    ratio = ra
                Else
                    ratio = ra * 10 ^ (m - 1)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans only elements k1 to k2 whose KdrawElem flag is above zero, and looks at both end nodes
    ''' of each. If no element in the range is flagged, AxisMin and AxisMax keep their previous
    ''' contents and rlenmaxb is computed from them.
    ''' </summary>
    Public Sub AxisCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmaxb As Single, ByRef xd() As Single, ByRef yd() As Single, ByRef zd() As Single)
        '   要素Ｋ１～Ｋ２に使用される座標の最大値、最小値、長さを求める。
        Dim n As Integer, ne As Integer, i As Integer, j As Integer
        Dim rb As Single
        Dim kfirst As Integer
        ' Ｘ、Ｙ、Ｚ方向の寸法

        kfirst = 0
        For i = k1 To k2                        '要素が対象
            If KdrawElem(i) > 0 Then
                For n = 1 To 2                  '2節点の処理
                    ne = i + n - 1
                    If kfirst = 0 Then            '最初か
                        kfirst = 1
                        AxisMin(1) = xd(ne)
                        AxisMin(2) = yd(ne)
                        AxisMin(3) = zd(ne)
                        For j = 1 To 3
                            AxisMax(j) = AxisMin(j)
                        Next
                    Else
                        For j = 1 To 3
                            Select Case j
                                Case 1
                                    rb = xd(ne)
                                Case 2
                                    rb = yd(ne)
                                Case 3
                                    rb = zd(ne)
                            End Select
                            If rb < AxisMin(j) Then
                                AxisMin(j) = rb
                            ElseIf rb > AxisMax(j) Then
                                AxisMax(j) = rb
                            End If
                        Next
                    End If
                Next
            End If
        Next
        '
        rlenmaxb = AxisMax(1) - AxisMin(1)
        For i = 2 To 3
            rb = AxisMax(i) - AxisMin(i)
            If rb > rlenmaxb Then rlenmaxb = rb
        Next
    End Sub
    ''' <summary>
    ''' Works like AxisCheck but for two arrays, and returns the extents through the ByRef arguments
    ''' instead of AxisMin and AxisMax. If no element in k1 to k2 is flagged, xmin, xmax, ymin and
    ''' ymax are left as the caller passed them. k2 is ByRef but is never changed.
    ''' </summary>
    Public Sub AxisCheckS(ByVal k1 As Integer, ByRef k2 As Integer, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single, ByRef xdb() As Single, ByRef ydb() As Single)
        ' モデルＹ、Ｚ軸の最小値、最大値を求める。
        Dim n As Integer, ne As Integer, i As Integer
        Dim kfst As Integer

        kfst = 0
        For i = k1 To k2                        '要素が対象の時
            If KdrawElem(i) > 0 Then
                For n = 1 To 2
                    ne = i + n - 1                '2節点の処理
                    If kfst = 0 Then
                        kfst = 1
                        xmin = xdb(ne)
                        xmax = xmin
                        ymin = ydb(ne)
                        ymax = ymin
                    Else
                        If xdb(ne) < xmin Then
                            xmin = xdb(ne)
                        ElseIf xdb(ne) > xmax Then
                            xmax = xdb(ne)
                        End If
                        If ydb(ne) < ymin Then
                            ymin = ydb(ne)
                        ElseIf ydb(ne) > ymax Then
                            ymax = ydb(ne)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' The X-only form of AxisCheck. It writes only AxisMin(1) and AxisMax(1), and rlenmaxb is
    ''' their difference.
    ''' </summary>
    Public Sub AxisCheckX(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmaxb As Single, ByRef xd() As Single)
        Dim n As Integer, ne As Integer, i As Integer
        Dim kfirst As Integer

        kfirst = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For n = 1 To 2
                    ne = i + n - 1
                    If kfirst = 0 Then
                        kfirst = 1
                        AxisMin(1) = xd(ne)
                        AxisMax(1) = AxisMin(1)
                    Else
                        If xd(ne) < AxisMin(1) Then
                            AxisMin(1) = xd(ne)
                        ElseIf xd(ne) > AxisMax(1) Then
                            AxisMax(1) = xd(ne)
                        End If
                    End If
                Next
            End If
        Next
        rlenmaxb = AxisMax(1) - AxisMin(1)
    End Sub
    ''' <summary>
    ''' Builds the deformed shape for drawing. X is the undeformed node position, and Y and Z are
    ''' columns 1 and 2 of the mode or response table scaled by dispc. Xnew, Ynew and Znew must
    ''' already hold at least Npoint+1 entries.
    ''' </summary>
    Public Sub AxisSet(ByVal dispc As Single, ByRef tdb(,) As Single)
        Dim i As Integer
        '
        For i = 1 To Npoint
            Xnew(i) = Xdata(i)
            Ynew(i) = dispc * tdb(i, 1)
            Znew(i) = dispc * tdb(i, 2)
        Next
    End Sub
    ''' <summary>
    ''' Loads one set of node displacements from a result file into Tdisp. It first finds the line
    ''' whose first field is the mesh-number label and whose second field equals KmeshDisp. It then
    ''' finds the maximum-displacement heading, skips four lines and reads Npoint rows. Tdisp must
    ''' already be sized to at least (Npoint, 2).
    ''' </summary>
    Public Sub CfileDispU(ByVal fxx As String)
        Dim bufa As String, buf() As String, i As Integer
        Dim sr As New System.IO.StreamReader(fxx)
        Try
            ' This loop has no end-of-file exit of its own: at the end, Split on Nothing throws and
            ' so does the row read after the next loop.
            Do
                bufa = sr.ReadLine()
                buf = bufa.Split(",")
                If buf(0) = "回転数のメッシュ番号" Then
                    If CInt(buf(1)) = KmeshDisp Then
                        Exit Do
                    End If
                End If
            Loop
            ' The search for the heading starts right after the matching mesh line. A heading that
            ' belongs to an earlier mesh number is therefore never used.
            Do
                bufa = sr.ReadLine()
                If bufa = "＊＊ 最大変位時の出力 ＊＊" Or bufa Is Nothing Then
                    Exit Do
                End If
            Loop
            ' Four lines are skipped between the heading and the first node row.
            bufa = sr.ReadLine()
            bufa = sr.ReadLine()
            bufa = sr.ReadLine()
            bufa = sr.ReadLine()
            ' 固有値、固有ベクトルの読み込み
            For i = 1 To Npoint
                bufa = sr.ReadLine()                     ' 固有ベクトル
                buf = bufa.Split(",")
                Tdisp(i, 1) = CSng(buf(1))
                Tdisp(i, 2) = CSng(buf(2))
            Next
        Finally
            sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Chooses a colour from a 24-entry palette by a number that starts at 1. Numbers repeat every
    ''' 24, so kb=25 gives black again.
    ''' </summary>
    Public Sub ColorSet(ByVal kb As Integer, ByRef colorx As System.Drawing.Color)
        Dim k As Integer
        ' For kb of 0 or below, k is negative after Mod, no Case matches, and colorx keeps
        ' whatever the caller passed in.
        k = kb - 1
        k = k Mod 24
        Select Case k
            Case 0
                colorx = Drawing.Color.Black
            Case 1
                colorx = Drawing.Color.Green
            Case 2
                colorx = Drawing.Color.DarkOrange
            Case 3
                colorx = Drawing.Color.FromArgb(0, 0, 128)
            Case 4
                colorx = Drawing.Color.FromArgb(128, 0, 0)
            Case 5
                colorx = Drawing.Color.FromArgb(192, 99, 0)
            Case 6
                colorx = Drawing.Color.Violet
            Case 7
                colorx = Drawing.Color.DarkBlue
            Case 8
                colorx = Drawing.Color.FromArgb(90, 90, 90)
            Case 9
                colorx = Drawing.Color.DarkGreen
            Case 10
                colorx = Drawing.Color.DarkRed
            Case 11
                colorx = Drawing.Color.Brown
            Case 12
                colorx = Drawing.Color.FromArgb(0, 128, 99)
            Case 13
                colorx = Drawing.Color.FromArgb(192, 99, 99)
            Case 14
                colorx = Drawing.Color.LimeGreen
            Case 15
                colorx = Drawing.Color.Purple
            Case 16
                colorx = Drawing.Color.Gray
            Case 17
                colorx = Drawing.Color.FromArgb(99, 99, 192)
            Case 18
                colorx = Drawing.Color.FromArgb(160, 128, 0)
            Case 19
                colorx = Drawing.Color.FromArgb(160, 128, 99)
            Case 20
                colorx = Drawing.Color.BurlyWood
            Case 21
                colorx = Drawing.Color.DarkSeaGreen
            Case 22
                colorx = Drawing.Color.DarkKhaki
            Case 23 ''146522
                colorx = Drawing.Color.DarkOrchid

        End Select
    End Sub
    ''' <summary>
    ''' Moves model coordinates into the viewer's frame. X is kept, the model's Z becomes the view
    ''' Y, and the model's Y becomes the depth, pushed away by rlenb. PerspecCalc divides by this
    ''' depth, so rlenb must keep every Zview nonzero.
    ''' </summary>
    Public Sub CoordiChange(ByVal rlenb As Single)
        Dim i As Integer
        '
        For i = 1 To Npoint
            Xview(i) = Xmodel(i)
            Yview(i) = Zmodel(i)
            Zview(i) = Ymodel(i) + rlenb
        Next
    End Sub
    ''' <summary>
    ''' Checks the model data in a fixed order. Each problem is collected as a line in abuf(1..10),
    ''' and num returns the count. As soon as the tenth problem is found, the lines are shown with
    ''' an "aborted" note and the routine returns. Only the first three checks and the final
    ''' unbalance check add a line without testing for 10. So num is at most 9 before the final
    ''' check and at most 10 after it, which fits abuf.
    ''' </summary>
    Public Sub DataCheck(ByVal kdisp As Integer, ByRef num As Integer)
        Dim buf As String, buf1 As String, buf2 As String
        Dim i As Integer, ie As Integer, j As Integer, lev As Integer
        Dim k As Integer, kf As Integer
        Dim ab As Single
        '  次のデータをチェツクする
        Dim abuf(0 To 10) As String

        buf = ""
        buf1 = ""
        buf2 = "になっています！"
        ' kf becomes 1 once any unbalance is found. That is element column 1 or 3, disc column 5
        ' or 7, or wheel column 14 or 16 being nonzero. With none found, the model is reported as
        ' having no unbalance.
        kf = 0
        num = 0
        ' 要素数、拘束節点数等をチェック
        If (Nelem < 1) Then
            num = num + 1
            buf1 = "Error" + LTrim(Str(num))
            abuf(num) = buf1 + "  要素数が" & Str(Nelem) + buf2
        End If

        ' A model with spring supports may have no fixed nodes, because the springs then hold it.
        If (Nbound < 1) And Nspring = 0 Then
            num = num + 1
            buf1 = "Error" + LTrim(Str(num))
            abuf(num) = buf1 + "  拘束節点数が" & Str(Nbound) + buf2
        End If

        If (Nmat < 1) Then
            num = num + 1
            buf1 = "Error" + LTrim(Str(num))
            abuf(num) = buf1 + "  材料データ数が" & Str(Nmat) + buf2
        End If
        ' 要素
        For ie = 1 To Nelem                                   ' 材料データ
            k = NumMat(ie)
            If (k < 1) Or (k > Nmat) Then
                num = num + 1
                buf1 = "Error" + LTrim(Str(num))
                buf1 = buf1 + "  要素番号" + Str(ie) + "で"
                abuf(num) = buf1 + " 材料番号が" & Str(k) + buf2
                If num = 10 Then
                    ErrorDisp(1, num, abuf)
                    Exit Sub
                End If
            End If
            ' An element with material number 0 still counts toward kf, because this test runs
            ' whether or not the material check failed.
            If DataElem(ie, 1) <> 0 Or DataElem(ie, 3) <> 0 Then kf = 1
        Next
        ' Compares every pair of nodes, not just neighbours, so X must rise strictly. Example: X =
        ' 0, 100, 100 flags nodes 2 and 3. A single node placed out of order can produce several
        ' messages and reach the limit of 10.
        For i = 1 To Nelem                                    ' 節点座標
            For j = i + 1 To Nelem + 1
                ab = Xdata(i) - Xdata(j)                    ' Ｘ軸座標値の比較
                If ab >= 0 Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  節点番号" + Str(i) + "、" + Str(j) + "の"
                    abuf(num) = buf1 + " 座標関係が間違っています！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        Next
        ' 剛性円板
        If Ndisc > 0 Then
            For ie = 1 To Ndisc
                k = KPdisc(ie)
                If (k < 1) Or (k > Nelem + 1) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  剛性円板の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 取付節点番号が" & Str(k) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' Columns 1 to 4 must all be above zero. Per the file heading these are density,
                ' outer diameter, inner diameter and thickness. Columns 5 to 8 are not
                ' range-checked here.
                For j = 1 To 4
                    ab = DiscData(ie, j)
                    If ab <= 0 Then
                        Select Case j
                            Case 1
                                buf = " 密度が"
                            Case 2
                                buf = " 外径が"
                            Case 3
                                buf = " 内径が"
                            Case 4
                                buf = " 厚さが"
                        End Select
                        num = num + 1
                        buf1 = "Error" + LTrim(Str(num))
                        buf1 = buf1 + "  剛性円板の番号" + Str(ie) + "で" + buf
                        abuf(num) = buf1 & Str(ab) + buf2
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                Next
                If DiscData(ie, 5) <> 0 Or DiscData(ie, 7) <> 0 Then kf = 1
            Next
        End If
        ' 剛性円輪
        If Nwheel > 0 Then
            For ie = 1 To Nwheel
                k = KPwheel(ie)
                If (k < 1) Or (k > Nelem + 1) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  剛性円輪の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 取付節点番号が" & Str(k) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ab = WheelData(ie, 1)                 ' 密度のチエック
                If ab <= 0 Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  剛性円輪の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + "密度が" & Str(ab) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                For j = 2 To 13                       ' ２ー13成分
                    ab = WheelData(ie, j)
                    If ab < 0 Then
                        num = num + 1
                        buf1 = "Error" + LTrim(Str(num))
                        buf1 = buf1 + "  剛性円輪の番号" + Str(ie) + "で"
                        abuf(num) = buf1 & "負の寸法があります！"
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                Next
                ' Per the file heading, columns 6 and 7 are Hc1 and Hc2 and column 3 is H. Their
                ' sum may not exceed H, and the 0.9999 factor lets a sum exactly equal to H, or a
                ' hair above it from rounding, pass. Example: H=10, Hc1=4, Hc2=6 gives 9.999,
                ' which is accepted.
                ab = (WheelData(ie, 6) + WheelData(ie, 7)) * 0.9999   '750208
                If ab > WheelData(ie, 3) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  剛性円輪の番号" + Str(ie) + "で"
                    abuf(num) = buf1 & "厚さが間違っています！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                If WheelData(ie, 14) <> 0 Or WheelData(ie, 16) <> 0 Then kf = 1
            Next
        End If
        For ie = 1 To Nmat                                    ' 材料データ
            For j = 1 To Mprop
                ab = DataMat(ie, j)
                If ab <= 0 Then
                    ' Columns 2 and 5, the Poisson ratio and hole diameter in the file heading,
                    ' may be zero or negative. Only columns 1, 3 and 4 must be above zero.
                    If j = 2 Or j = 5 Then GoTo Next1
                    Select Case j
                        Case 1
                            buf = " ヤング率が"
                        Case 3
                            buf = " 密度が"
                        Case 4
                            buf = " 直径が"
                    End Select
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  材料番号" + Str(ie) + "で" + buf
                    abuf(num) = buf1 + Str(ab) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
Next1:
            Next
        Next
        If Nbound > 0 Then                                          ' 節点拘束
            For ie = 1 To Nbound
                k = Nrest(ie)
                If (k < 1) Or (k > Nelem + 1) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  拘束番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 節点番号が" & Str(k) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' Compares this entry only with later entries, so each duplicate pair is reported
                ' once.
                For j = ie + 1 To Nbound
                    If k = Nrest(j) Then
                        num = num + 1
                        buf1 = "Error" + LTrim(Str(num))
                        buf1 = buf1 + "  拘束番号" + Str(ie) + "、" + Str(j) + "で"
                        abuf(num) = buf1 + " 節点番号" & Str(k) + "が重複しています！"
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                Next
                lev = 0
                For j = 1 To 2
                    If Jdirect(ie, j) > 0 Then
                        lev = 1
                        Exit For
                    End If
                Next
                If lev = 0 Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  拘束番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 拘束がありません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        End If
        'ばね支持150623
        If Nspring > 0 Then
            For ie = 1 To Nspring
                k = KPspring(ie)
                If (k < 1) Or (k > Nelem + 1) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  バネ支持の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 節点番号が" & Str(k) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' Spring constants must be entered as negative numbers. A positive value is an
                ' error, and so is a row with both values zero. Example: (-1000, 0) passes, (1000,
                ' 0) fails, and (0, 0) fails.
                lev = 0
                For j = 1 To 2
                    ab = Cspring(ie, j)
                    If ab > 0 Then
                        lev = 1
                        num = num + 1
                        buf1 = "Error" + LTrim(Str(num))
                        buf1 = buf1 + "  バネ支持の番号" + Str(ie) + "で"
                        abuf(num) = buf1 & " バネ定数が正" + buf2
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    ElseIf ab < 0 Then
                        lev = 1
                    End If
                Next
                If lev = 0 Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  バネ支持の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " バネ定数が設定されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        End If
        If Ndamp > 0 Then                                         '集中減衰150622
            For ie = 1 To Ndamp
                k = KPdamp(ie)
                If (k < 1) Or (k > Nelem + 1) Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  減衰の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 節点番号が" & Str(k) + buf2
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' For damping the sign rule is the reverse of the springs. Negative is an error,
                ' positive is accepted, and a row with both values zero is an error.
                lev = 0
                For j = 1 To 2
                    ab = Cdamp(ie, j)
                    If ab < 0 Then
                        lev = 1
                        num = num + 1
                        buf1 = "Error" + LTrim(Str(num))
                        buf1 = buf1 + "  減衰の番号" + Str(ie) + "で"
                        abuf(num) = buf1 & " 減衰係数が負" + buf2
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    ElseIf ab > 0 Then
                        lev = 1
                    End If
                Next
                If lev = 0 Then
                    num = num + 1
                    buf1 = "Error" + LTrim(Str(num))
                    buf1 = buf1 + "  減衰の番号" + Str(ie) + "で"
                    abuf(num) = buf1 + " 減衰係数が設定されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        End If
        '
        If kf = 0 Then
            num = num + 1
            buf1 = "Error" + LTrim(Str(num))
            abuf(num) = buf1 + "  不釣合いが設定されていません！"
        End If
        ' With no errors, the confirmation box appears only when kdisp is 1. Any other kdisp lets
        ' the caller check silently through num.
        If num = 0 Then
            If kdisp = 1 Then
                buf = "データのエラーチェックが終了しました！"
                MsgBox(buf, , "データＯＫ")
            End If
        Else
            ErrorDisp(0, num, abuf)
        End If
    End Sub
    ''' <summary>
    ''' ix returns 0 when there are no unsaved edits. Otherwise it returns the Yes/No answer from
    ''' the message box. Only a Yes clears KdataChange, so a No leaves the data marked as changed.
    ''' </summary>
    Public Sub DataStoreCheck(ByRef ix As Integer)
        Dim buf As String

        ix = 0
        If KdataChange > 0 Then ' データ編集後のの保存無し
            buf = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(buf, vbYesNo, "データ変更の警告")
            If ix = vbYes Then KdataChange = 0
        End If
    End Sub
    ''' <summary>
    ''' Reads a model file in the exact line order that DfileOutU writes. It checks the two header
    ''' fields, reads nine count lines using field 1 of each, sizes every data array from those
    ''' counts and then reads each section. Index 0 of every array is unused. Sections for discs,
    ''' wheels, restraints, springs and dampers are present only when their count is above zero,
    ''' just as the writer emits them. Npoint is not set here.
    ''' </summary>
    Public Sub DfileInputU(ByVal fxx As String)
        ' モデルファイルの入力、処理
        Dim j As Integer, i As Integer, mpropb As Integer
        Dim bufa As String, buf() As String
        '
        Dim sr As New IO.StreamReader(fxx)
        Try
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            ' A file with the wrong first line is rejected before any global is changed, and the
            ' caller is told by the exception.
            If buf(0) <> "プログラム名" Then
                MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
                sr.Close()
                Throw New IO.InvalidDataException(buf(0))
            End If
            If buf(1) <> "RotatForceVib" Then
                MsgBox("データファイルが違います！", , "データエラー")
                sr.Close()
                Throw New IO.InvalidDataException(buf(1))
            End If
            ' The title is taken as one whole line, without splitting on commas.
            Title = sr.ReadLine()
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Nelem = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Ndisc = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Nwheel = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Nmat = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Nbound = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Nspring = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Ndamp = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            Ndim = CInt(buf(1))
            bufa = sr.ReadLine()
            buf = bufa.Split(",")
            mpropb = CInt(buf(1))
            ' The file's column count is used only to read the material rows. The arrays are
            ' always sized with five material columns.
            Mprop = 5
            '
            ReDim NumMat(0 To Nelem)
            ReDim DataElem(0 To Nelem, 0 To 4)
            ReDim Xdata(0 To Nelem + 1)
            ReDim KPdisc(0 To Ndisc)
            ReDim DiscData(0 To Ndisc, 0 To 8)
            ReDim KPwheel(0 To Nwheel)
            ReDim WheelData(0 To Nwheel, 0 To 17)              ' 750216
            ReDim DataMat(0 To Nmat, 0 To Mprop)        ' Ｅ，Ａ，ρ，ｇ
            ReDim Nrest(0 To Nbound)
            ReDim Jdirect(0 To Nbound, 0 To 2)
            ReDim KPspring(0 To Nspring)
            ReDim Cspring(0 To Nspring, 0 To 2)
            ReDim KPdamp(0 To Ndamp)
            ReDim Cdamp(0 To Ndamp, 0 To 2)

            ' 要素データ
            bufa = sr.ReadLine()
            ' The heading line is skipped before each section. In an element row, field 1 is the
            ' material and fields 4 to 7 are the element values. Fields 2 and 3 are the node
            ' numbers that DfileOutU writes, and they are ignored because nodes always follow from
            ' the element index.
            For i = 1 To Nelem
                bufa = sr.ReadLine()
                buf = bufa.Split(",")
                NumMat(i) = CInt(buf(1))
                For j = 0 To 3
                    DataElem(i, j + 1) = CSng(buf(j + 4))
                Next
            Next
            ' 節点座標
            bufa = sr.ReadLine()
            For i = 1 To Nelem + 1
                bufa = sr.ReadLine()
                buf = bufa.Split(",")
                Xdata(i) = CSng(buf(1))
            Next
            ' 剛性円盤
            If Ndisc > 0 Then
                bufa = sr.ReadLine()
                For i = 1 To Ndisc
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    KPdisc(i) = CInt(buf(1))
                    For j = 0 To 7
                        DiscData(i, j + 1) = CSng(buf(j + 2))
                    Next
                Next
            End If
            ' 剛性円輪の入力
            If Nwheel > 0 Then                                         ' #1 742508
                ' Each wheel takes five lines. The first is a label line whose field 3 is the node
                ' number. It is followed by a heading, a line of seven values for columns 1 to 7,
                ' another heading, and a line of ten values for columns 8 to 17.
                bufa = sr.ReadLine()
                For i = 1 To Nwheel
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    KPwheel(i) = CInt(buf(3))
                    bufa = sr.ReadLine()
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    For j = 0 To 6
                        WheelData(i, j + 1) = CSng(buf(j))
                    Next
                    bufa = sr.ReadLine()
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    For j = 7 To 16
                        WheelData(i, j + 1) = CSng(buf(j - 7))
                    Next
                Next
            End If
            ' 材料データ
            bufa = sr.ReadLine()
            For i = 1 To Nmat
                bufa = sr.ReadLine()
                buf = bufa.Split(",")
                ' mpropb is the count stated in the file, so each material row is read up to that
                ' column.
                For j = 1 To mpropb
                    DataMat(i, j) = CSng(buf(j))
                Next
            Next
            ' 節点拘束(境界条件)
            If Nbound > 0 Then
                bufa = sr.ReadLine()
                For i = 1 To Nbound
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    Nrest(i) = CInt(buf(1))
                    Jdirect(i, 1) = CInt(buf(2))
                    Jdirect(i, 2) = CInt(buf(3))
                Next
            End If
            'バネ支持の入力
            If Nspring > 0 Then
                bufa = sr.ReadLine()
                For i = 1 To Nspring
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    KPspring(i) = CInt(buf(1))
                    Cspring(i, 1) = CSng(buf(2))
                    Cspring(i, 2) = CSng(buf(3))
                Next
            End If
            ' 減衰の入力     150622
            If Ndamp > 0 Then
                bufa = sr.ReadLine()
                For i = 1 To Ndamp
                    bufa = sr.ReadLine()
                    buf = bufa.Split(",")
                    KPdamp(i) = CInt(buf(1))
                    Cdamp(i, 1) = CSng(buf(2))
                    Cdamp(i, 2) = CSng(buf(3))
                Next
            End If
        Finally
            sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the model in the layout that DfileInputU reads back. Numbers go through Str, which
    ''' puts a leading space in front of non-negative values; CInt and CSng accept that space on
    ''' reading. The message box appears only after the writer is closed.
    ''' </summary>
    Public Sub DfileOutU(ByVal fxx As String)
        ' モデルデータファイルの出力、処理
        Dim abuf As String
        Dim i As Integer, j As Integer, k As Integer, le As Integer
        Dim sw As New System.IO.StreamWriter(fxx)
        abuf = "プログラム名,RotatForceVib"
        sw.WriteLine(abuf)
        sw.WriteLine(Title)
        ' Each count line is a label, a comma and the value, so the reader always takes field 1.
        abuf = "要素数," + Str(Nelem)
        sw.WriteLine(abuf)
        abuf = "剛性円板数," + Str(Ndisc)
        sw.WriteLine(abuf)
        abuf = "剛性円輪数," + Str(Nwheel)
        sw.WriteLine(abuf)
        abuf = "材料データ数," + Str(Nmat)
        sw.WriteLine(abuf)
        abuf = "拘束節点数," + Str(Nbound)
        sw.WriteLine(abuf)
        abuf = "バネ支持節点数," + Str(Nspring)
        sw.WriteLine(abuf)
        abuf = "減衰節点数," + Str(Ndamp)
        sw.WriteLine(abuf)
        abuf = "１節点当り変数の数," + Str(Ndim)
        sw.WriteLine(abuf)
        abuf = "材料データの成分数," + Str(Mprop)
        sw.WriteLine(abuf)
        ' 要素データ
        sw.WriteLine("要素データ (要素番号、材料番号、2節点番号、e、φe、ψ、φi)")
        For i = 1 To Nelem
            ' The node numbers i and i+1 are written for the reader's eyes only. DfileInputU skips
            ' them.
            abuf = Str(i) + ",  " + Str(NumMat(i))
            For j = 1 To 2
                If j = 1 Then
                    le = i
                Else
                    le = i + 1
                End If
                abuf = abuf + ",  " + Str(le)
            Next
            For j = 1 To 4
                abuf = abuf + "," + Str(DataElem(i, j))
            Next
            sw.WriteLine(abuf)
        Next
        ' 節点座標
        abuf = "節点データ（節点番号、X）"
        sw.WriteLine(abuf)
        For i = 1 To Nelem + 1
            abuf = Str(i) + ",  " + Str(Xdata(i))
            sw.WriteLine(abuf)
        Next
        ' 剛性円盤
        If Ndisc > 0 Then
            abuf = "剛性円板データ（円板番号、取付節点番号、密度、外径、内径、厚さ、e、φe、ψ、φi）"
            sw.WriteLine(abuf)
            For i = 1 To Ndisc
                abuf = Str(i)
                abuf = abuf + ",  " + Str(KPdisc(i))
                For j = 1 To 8
                    abuf = abuf + ",  " + Str(DiscData(i, j))
                Next
                sw.WriteLine(abuf)
            Next
        End If
        ' 剛性円輪 750504
        If Nwheel > 0 Then
            abuf = "剛性円輪データ"
            sw.WriteLine(abuf)
            For i = 1 To Nwheel
                abuf = "円輪番号=," + Str(i)
                abuf = abuf + ",   取付節点番号=," + Str(KPwheel(i))
                sw.WriteLine(abuf)
                abuf = "  密度、Lx、H、Hb1、Hb2、Hc1、Hc2"
                sw.WriteLine(abuf)
                ' The first value of each wheel line is assigned straight to the string, without
                ' Str and so without a leading space. The remaining values follow with commas.
                abuf = WheelData(i, 1)
                For j = 2 To 7
                    abuf = abuf + ",  " + Str(WheelData(i, j))
                Next
                sw.WriteLine(abuf)
                abuf = "  D1、D2、Db1、Db2、Dc1、Dc2、e、φe、ψ、φi"
                sw.WriteLine(abuf)
                abuf = WheelData(i, 8)
                For j = 9 To 17
                    abuf = abuf + ",  " + Str(WheelData(i, j))
                Next
                sw.WriteLine(abuf)
            Next
        End If
        ' 材料データ
        abuf = "材料データ (材料番号、ヤング率、ポアソン比、密度、直径、穴径）"
        sw.WriteLine(abuf)
        For i = 1 To Nmat
            abuf = Str(i)
            For j = 1 To Mprop
                abuf = abuf + ",  " + Str(DataMat(i, j))
            Next
            sw.WriteLine(abuf)
        Next
        ' 節点拘束
        If Nbound > 0 Then
            abuf = "拘束節点データ（拘束番号、節点番号、Y拘束、Z拘束）"
            sw.WriteLine(abuf)
            For i = 1 To Nbound
                abuf = Str(i) + ",  " + Str(Nrest(i))
                For j = 1 To 2
                    abuf = abuf + ",  " + Str(Jdirect(i, j))
                Next
                sw.WriteLine(abuf)
            Next
        End If
        'ばね支持の入力
        If Nspring > 0 Then
            abuf = "バネ支持節点 (番号､節点番号､Ｋsy、Ｋsz）"
            sw.WriteLine(abuf)
            For k = 1 To Nspring
                abuf = Str(k) + ",  " + Str(KPspring(k))
                For j = 1 To 2
                    abuf = abuf + ",  " + Str(Cspring(k, j))
                Next
                sw.WriteLine(abuf)
            Next
        End If
        '集中減衰150622
        If Ndamp > 0 Then
            abuf = "減衰節点 (番号､節点番号､Ｃy、Ｃz）"
            sw.WriteLine(abuf)
            For k = 1 To Ndamp
                abuf = Str(k) + ",  " + Str(KPdamp(k))
                For j = 1 To 2
                    abuf = abuf + ",  " + Str(Cdamp(k, j))
                Next
                sw.WriteLine(abuf)
            Next
        End If



        sw.Close()
        abuf = "データをファイルへ保存しました。"
        MsgBox(abuf, , "ファイル保存完了")
    End Sub
    ''' <summary>
    ''' Returns the largest absolute Y or Z value in tdb over the nodes of flagged elements k1 to
    ''' k2. It returns 0 when nothing is flagged. Shared nodes are looked at twice, which does not
    ''' change the maximum.
    ''' </summary>
    Public Function DispMax(ByVal k1 As Integer, ByRef k2 As Integer, ByRef tdb(,) As Single) As Single
        Dim bufa As Single
        Dim i As Integer, ie As Integer, j As Integer, k As Integer
        '
        DispMax = 0
        For i = k1 To k2                        '要素が対象
            If KdrawElem(i) > 0 Then
                For j = 1 To 2
                    ie = i + j - 1
                    For k = 1 To 2
                        bufa = Math.Abs(tdb(ie, k))
                        If bufa > DispMax Then DispMax = bufa
                    Next
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Sets a drawing magnification for a fixed displacement size rlen2, instead of one taken from
    ''' a table.
    ''' </summary>
    Public Sub DispRateAnim(ByRef ratio As Single, ByVal rlen2 As Single)
        Dim rlen As Single
        '
        AxisCheck(KE1, KE2, rlen, Xdata, Xdata, Xdata)
        ' Xdata is passed for all three axes, so rlen is the X span of the flagged elements.
        ' Example: a span of 1000 and rlen2 = 2 give ratio 0.002, and AdjustRatio turns that into
        ' 25, so 2 is drawn as 50, which is 5% of 1000.
        ratio = rlen2 / rlen
        AdjustRatio(ratio)
    End Sub
    ''' <summary>
    ''' Like DispRateAnim, but the displacement is the largest Y or Z value that DispMax finds in
    ''' tfdb over elements KE1 to KE2.
    ''' </summary>
    Public Sub DispRateSet(ByRef ratio As Single, ByVal tfdb(,) As Single)
        ' 図化寸法と変位のグラフ化の比率
        Dim rlen As Single, ar As Single
        '
        AxisCheck(KE1, KE2, rlen, Xdata, Xdata, Xdata)
        ' A zero displacement gives ratio 0, and AdjustRatio then returns 1.
        ar = DispMax(KE1, KE2, tfdb)
        ratio = ar / rlen
        AdjustRatio(ratio)
    End Sub
    ''' <summary>
    ''' Sorts the two drag corners so that the rectangle always has a top-left origin and a width
    ''' and height that are not negative, whichever way the drag went. Single values are turned into
    ''' integer pixels when they are assigned to the Point fields.
    ''' </summary>
    Public Sub DrawFocusRect(ByRef gr As Drawing.Graphics)
        Dim rt As Drawing.Rectangle
        Dim pt1 As Drawing.Point, pt2 As Drawing.Point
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
        rt.X = pt1.X
        rt.Y = pt1.Y
        rt.Width = pt2.X - pt1.X
        rt.Height = pt2.Y - pt1.Y
        gr.DrawRectangle(Drawing.Pens.DarkGray, rt)  '131107修正
    End Sub
    ''' <summary>
    ''' Sets Cfix, the pixel-density ratio, and XYscale, the pixels per model unit, so that a range
    ''' xmin to xmax by ymin to ymax fits in xlen by ylen pixels. Cfix stretches one axis so that a
    ''' model unit looks equally long in X and Y on devices with unequal DPI.
    ''' </summary>
    Public Sub DrawScale(ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)
        Dim xlenm As Single, ylenm As Single
        Dim xs As Single, ys As Single
        Cfix = dpiyb / dpixb              ' X/Y比率
        xlenm = xmax - xmin                          ' x軸長さ
        ylenm = ymax - ymin                          ' y軸長さ
        If Cfix < 1.0 Then
            If xlenm <> 0.0 Then xs = xlen / xlenm
            If ylenm <> 0.0 Then ys = ylen / ylenm / Cfix
        Else
            If xlenm <> 0.0 Then xs = Cfix * xlen / xlenm
            If ylenm <> 0.0 Then ys = ylen / ylenm
        End If
        ' The smaller scale wins so that both axes fit, and a zero-length axis defers to the
        ' other. Example: Cfix 1, 400 pixels over 200 units gives 2, and 300 pixels over 50 units
        ' gives 6, so XYscale is 2. If both spans are zero, XYscale becomes 0.
        If xlenm = 0.0 Then
            XYscale = ys
        ElseIf ylenm = 0.0 Then
            XYscale = xs
        ElseIf ys < xs Then
            XYscale = ys
        Else
            XYscale = xs
        End If
    End Sub
    ''' <summary>
    ''' Must run after Npoint and Nelem are known and before any drawing routine. Because element i
    ''' uses nodes i and i+1, Npoint must be at least Nelem+1. All elements are flagged for drawing
    ''' and KE1 to KE2 covers every element.
    ''' </summary>
    Public Sub Elem3DPrep()
        Dim i As Integer
        ReDim KdrawElem(0 To Nelem)
        ReDim Xmodel(0 To Npoint)                            ' X-Y-z平面上の表示X座標
        ReDim Ymodel(0 To Npoint)                            ' X-Y-z平面上の表示Y座標
        ReDim Zmodel(0 To Npoint)
        ReDim Xscreen(0 To Npoint)                            ' 画面の表示X座標
        ReDim Yscreen(0 To Npoint)                            ' 画面の表示Y座標
        ReDim Xview(0 To Npoint)                             ' 視点座標X
        ReDim Yview(0 To Npoint)                             ' 視点座標Y
        ReDim Zview(0 To Npoint)                             ' 視点座標Z
        KE1 = 1
        KE2 = Nelem
        KnumDisp = 0            '全要素数節点数
        KnumSize = 8
        For i = KE1 To KE2
            KdrawElem(i) = 1          '非選択-1
        Next
        Rlenmax = 0
        DistFactor = 0
    End Sub
    ''' <summary>
    ''' Keeps an element flagged only if both of its nodes, taken from xsb and ysb, lie in the box
    ''' from (Xmouse(1), Ymouse(2)) to (Xmouse(2), Ymouse(1)) inclusive. It returns the lowest and
    ''' highest kept element in k1 and k2. The test needs Xmouse(1) ≤ Xmouse(2) and Ymouse(2) ≤
    ''' Ymouse(1); with the corners the other way round, nothing is selected.
    ''' </summary>
    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xsb() As Single, ByRef ysb() As Single)
        Dim i As Integer, ie As Integer, j As Integer
        Dim bufa As Single, ke1c As Integer, ke2c As Integer
        Dim kdrawE(0 To Nelem) As Integer, kdraw As Integer
        '
        For i = 1 To Nelem
            kdrawE(i) = KdrawElem(i)
        Next
        kdraw = 0
        ' Only elements that are already flagged are tested, so repeated boxes can only narrow the
        ' selection.
        For i = 1 To Nelem
            If KdrawElem(i) > 0 Then
                For j = 1 To 2
                    ie = i + j - 1
                    ' When node 1 is inside, Continue For goes on to node 2. When node 2 is also
                    ' inside, the element is kept and its index widens ke1c to ke2c. Any node
                    ' outside clears the flag and ends the inner loop.
                    bufa = xsb(ie) - Xmouse(1)
                    If bufa >= 0 Then
                        bufa = xsb(ie) - Xmouse(2)
                        If bufa <= 0 Then
                            bufa = ysb(ie) - Ymouse(2)
                            If bufa >= 0 Then
                                bufa = ysb(ie) - Ymouse(1)
                                If bufa <= 0 Then
                                    If j = 2 Then
                                        KdrawElem(i) = 1
                                        If kdraw = 0 Then
                                            kdraw = 1
                                            ke1c = i
                                            ke2c = i
                                        Else
                                            If i < ke1c Then
                                                ke1c = i
                                            ElseIf i > ke2c Then
                                                ke2c = i
                                            End If
                                        End If
                                    End If
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    KdrawElem(i) = 0
                    Exit For
                Next
            End If
        Next
        k1 = ke1c
        k2 = ke2c
        ' If nothing was selected, ke1c keeps its default of 0. The flags saved in kdrawE are then
        ' restored, so an empty box leaves the view unchanged, and k1 and k2 come back as 0.
        If k1 = 0 Then
            For i = 1 To Nelem
                KdrawElem(i) = kdrawE(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Joins abuf(1) to abuf(num) into one message, one line each. A kind above zero adds the note
    ''' that checking stopped at the limit.
    ''' </summary>
    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)
        Dim buf As String, i As Integer
        buf = ""
        For i = 1 To num
            buf = buf & abuf(i) + vbCrLf
        Next
        If kind > 0 Then
            buf = buf + "データチェックを打切りました！！"
        End If
        MsgBox(buf, , "データエラー")
    End Sub
    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)                ' ファイル名のドットから左側を示す。
        Dim i As Integer
        ' Cuts at the last dot of the file name itself, so a dot in a folder name is kept.
        i = InStrRev(fxx, ".")
        ' Examples: "C:\data\m.csv" gives "C:\data\m", while "C:\a.b\model" has its only dot
        ' before the last backslash and is returned unchanged.
        If i > InStrRev(fxx, "\") And i > InStrRev(fxx, "/") Then
            fxb = Left(fxx, i - 1)
        Else
            fxb = fxx
        End If
    End Sub
    ''' <summary>
    ''' Applies TransMat to points 1 to nb in place. Each point is multiplied by the 3-by-3 rotation
    ''' part, and the column-4 shift is then added.
    ''' </summary>
    Public Sub ModelTrans(ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single,
        ByRef zbuf() As Single)
        ' NB 個のＸ，Ｙ，Ｚ値を回転変換する。
        Dim i As Integer, k As Integer, j As Integer
        Dim bufa As Single
        Dim ab(0 To 3) As Single
        ' ふりわけと変換
        For i = 1 To nb
            ab(1) = xbuf(i)
            ab(2) = ybuf(i)
            ab(3) = zbuf(i)
            For k = 1 To 3                            ' 次元
                bufa = 0
                For j = 1 To 3
                    bufa = bufa + TransMat(k, j) * ab(j)
                Next
                bufa = bufa + TransMat(k, 4)
                Select Case k
                    Case 1
                        xbuf(i) = bufa
                    Case 2
                        ybuf(i) = bufa
                    Case 3
                        zbuf(i) = bufa
                End Select
            Next
        Next
    End Sub
    ''' <summary>
    ''' Converts both drag points in place from screen pixels to model units, using the inverse of
    ''' XYCalc. Calling it twice on the same pair would convert it twice.
    ''' </summary>
    Public Sub MouseCalc()
        ''770120追加
        Dim ityp As Integer
        Dim xx As Single, xxb As Single, yy As Single, yyb As Single
        '
        For ityp = 1 To 2                           ' ポインタの座標処理
            xx = Xmouse(ityp)
            yy = Ymouse(ityp)
            If Cfix < 1.0 Then
                xxb = (xx - Xlower) / XYscale + XaxisMin
                yyb = (Yupper - yy) / XYscale / Cfix + YaxisMin
            Else
                xxb = Cfix * (xx - Xlower) / XYscale + XaxisMin
                yyb = (Yupper - yy) / XYscale + YaxisMin
            End If
            Xmouse(ityp) = xxb
            Ymouse(ityp) = yyb
        Next
    End Sub
    ''' <summary>
    ''' Converts one screen point to model units without touching Xmouse or Ymouse. It undoes XYCalc
    ''' exactly. Example: Cfix 1, XYscale 2, Xlower 10, XaxisMin 0 and a pixel x of 110 give a model
    ''' x of 50.
    ''' </summary>
    Public Sub MouseCalcS(ByVal xa As Single, ByRef xb As Single,
         ByVal ya As Single, ByRef yb As Single)
        If Cfix < 1.0 Then
            xb = (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
        Else
            xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale + YaxisMin
        End If
    End Sub
    ''' <summary>
    ''' Finds the node of a flagged element in k1 to k2 that lies nearest to (xb, yb) by squared
    ''' distance. kp returns 0 when nothing is flagged.
    ''' </summary>
    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single, ByRef xmb() As Single, ByRef ymb() As Single)
        ' マウスポインターの節点座標を求める。
        Dim i As Integer, j As Integer, n As Integer
        Dim a1 As Single, b1 As Single, r2 As Single, r2b As Single
        Dim kps(0 To Npoint) As Integer                    ' 処理済か
        '
        kp = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For j = 1 To 2
                    n = i + j - 1
                    If kps(n) = 0 Then
                        kps(n) = 1
                        a1 = xmb(n) - xb
                        b1 = ymb(n) - yb
                        r2 = a1 * a1 + b1 * b1
                        ' The first node tested always seeds the search. The strict less-than
                        ' keeps the earlier node when two are equally near. kps stops a node
                        ' shared by two elements from being tested twice.
                        If kp = 0 Or r2 < r2b Then
                            kp = n
                            r2b = r2
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    '
    Public Sub OptFileIn()
        Dim buf As String
        '
        buf = DirOpen + "\RotFVMenu.tmp"
        Try
            Dim sr As New System.IO.StreamReader(buf)
            KdataBackup = Val(sr.ReadLine())
            Kscreen = Val(sr.ReadLine())
            sr.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes the two option values in the order that OptFileIn reads them.
    ''' </summary>
    Public Sub OptFileOut()
        Dim buf As String, sw As System.IO.StreamWriter
        buf = DirOpen + "\RotFVMenu.tmp"
        sw = New System.IO.StreamWriter(buf)
        sw.WriteLine(KdataBackup)
        sw.WriteLine(Kscreen)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Projects view coordinates onto the screen plane for the nodes of flagged elements. Each
    ''' coordinate is scaled by rlenscreen over the node's depth, and Y is first measured from the
    ''' eye height Eyeh.
    ''' </summary>
    Public Sub PerspecCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single, ByRef xvbuf() As Single, ByRef yvbuf() As Single, ByRef zvbuf() As Single, ByRef xsbuf() As Single, ByRef ysbuf() As Single)
        ' ccc サブ名：1 視点座標系の座標値を画面座標に変換する。
        ' ccc           座標データの順序2.視点座標系での１節点の座標値を視点−スクリーン間長さ
        ' ccc           SCRLEN、視点座標XB、YB、ZBを座標の原点とする座標系ＸＳ，ＹＳに変換する。
        Dim n As Integer, ne As Integer, i As Integer
        Dim ikd(0 To Npoint) As Integer
        Dim bufa As Single
        '
        For i = k1 To k2
            If KdrawElem(i) > 0 Then                       '要素が選択された
                For n = 1 To 2
                    ne = i + n - 1
                    If ikd(ne) = 0 Then
                        ' Example: rlenscreen 500, depth 1000, x 200 and y - Eyeh = 60 give a
                        ' screen point of (100, 30). A depth of zero would divide by zero, so the
                        ' depth shift set in CoordiChange must keep every node away from the eye
                        ' plane. ikd makes each shared node be projected only once.
                        bufa = rlenscreen / zvbuf(ne)
                        xsbuf(ne) = bufa * xvbuf(ne)      'ビュー座標系でのデータ
                        ysbuf(ne) = bufa * (yvbuf(ne) - Eyeh)
                        ikd(ne) = 1
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Turns the current drag into a rotation angle. kind chooses which pair of opposite drag
    ''' quadrants turns one way or the other. A drag in the other two quadrants, or a kind outside 1
    ''' to 4, leaves rotate at 0, so theta is 0.
    ''' </summary>
    Public Sub RotateCalc(ByVal kind As Integer, ByRef theta As Single)
        ' マウスによる回転処理
        Dim rotate As Integer, x1 As Integer, y1 As Integer
        Dim rlen As Single
        '回転角度
        x1 = Xmouse(2) - Xmouse(1)
        y1 = Ymouse(2) - Ymouse(1)
        Select Case kind
            ' XY回転	    750304
            Case 1
                ' x1 and y1 are Integer, so the model-unit drag is rounded first. Example: kind 1
                ' with a drag of (30, 40) gives rotate -1 and rlen 50, so theta = -1*3*50/50 = -3.
                If x1 > 0 Then
                    If y1 >= 0 Then
                        rotate = -1
                    Else
                        kind = 0
                    End If
                Else
                    If y1 >= 0 Then
                        kind = 0
                    Else
                        rotate = 1
                    End If
                End If
            Case 2
                If x1 > 0 Then
                    If y1 >= 0 Then
                        kind = 0
                    Else
                        rotate = -1
                    End If
                Else
                    If y1 >= 0 Then
                        rotate = 1
                    Else
                        kind = 0
                    End If
                End If
            Case 3
                If x1 > 0 Then
                    If y1 >= 0 Then
                        rotate = 1
                    Else
                        kind = 0
                    End If
                Else
                    If y1 >= 0 Then
                        kind = 0
                    Else
                        rotate = -1
                    End If
                End If
            Case 4
                If x1 > 0 Then
                    If y1 >= 0 Then
                        kind = 0
                    Else
                        rotate = 1
                    End If
                Else
                    If y1 >= 0 Then
                        rotate = -1
                    Else
                        kind = 0
                    End If
                End If
        End Select
        rlen = Sqrt(x1 * x1 + y1 * y1)
        theta = rotate * 3.0 * rlen / 50
    End Sub
    ''' <summary>
    ''' Replaces tr2buf with the product tr2buf times tr1buf, so repeated calls pile each new
    ''' transform on the right. The copy into tr0buf is needed because tr2buf is read and
    ''' overwritten in the same loop.
    ''' </summary>
    Public Sub TmatMulti(ByRef tr1buf(,) As Single, ByRef tr2buf(,) As Single)
        ' 変換行列の次々かけ算
        Dim tr0buf(0 To 4, 0 To 4) As Single
        Dim i As Integer, j As Integer, k As Integer
        Dim ab As Single
        '
        For i = 1 To 4
            For j = 1 To 4
                tr0buf(i, j) = tr2buf(i, j)
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                ab = 0
                For k = 1 To 4
                    ab = ab + tr0buf(i, k) * tr1buf(k, j)
                Next
                tr2buf(i, j) = ab
            Next
        Next
    End Sub
    '770609追加
    Public Sub TimCal(ByRef ktim As Integer, ByRef timn As String)
        ' A ktim of 0 or less only records the start time in Timst. A ktim above zero formats the
        ' seconds since Timst. Example: 3725 s gives " 1h 2min 5s", and Str puts the spaces before
        ' each number.
        Dim timp As Date, time As Single, th As Single, thh As Single, thm As Single
        timp = Now
        If ktim > 0 Then                          ' 計算時間の書き込み
            time = DateDiff(DateInterval.Second, Timst, timp)
            thh = Int(time / 3600)
            time = time - thh * 3600
            thm = Int(time / 60)
            th = Int(time - thm * 60)
            timn = Str(thh) + "h" + Str(thm) + "min" + Str(th) + "s"
        Else
            Timst = timp
        End If
    End Sub
    ''' <summary>
    ''' Builds TransMat as the X rotation by xrot times the Z rotation by zrot, with both angles in
    ''' degrees. It then shifts depth by the eyeh argument. Inside the routine, eyeh is the
    ''' parameter, which hides the module field of the same name.
    ''' </summary>
    Public Sub TmatrixCalc(ByRef eyeh As Single, ByRef xrot As Single, ByRef zrot As Single)
        ' eyeh:Y軸正方向への視点の移動、xrot:X-Y平面上のY軸の回転角度、zrot:X-Y平面上のX軸の回転角度
        Dim i As Integer, j As Integer, k As Integer
        Dim bufa As Single, bufb As Single
        Dim a As Single, c As Single
        Dim ArrayA(0 To 4, 0 To 4) As Single
        Dim ArrayB(0 To 4, 0 To 4) As Single
        ' ReDim clears TransMat, so every entry not set below, including the translation column,
        ' starts at zero.
        ReDim TransMat(0 To 4, 0 To 4)
        bufa = Pai / 180
        a = xrot * bufa
        c = zrot * bufa
        ' 回転変換行列
        bufa = Cos(c)
        bufb = Sin(c)
        ArrayA(1, 1) = bufa
        ArrayA(1, 2) = -bufb
        ArrayA(2, 1) = bufb
        ArrayA(2, 2) = bufa
        ArrayA(3, 3) = 1
        ArrayA(4, 4) = 1
        bufa = Cos(a)
        bufb = Sin(a)
        ArrayB(1, 1) = 1
        ArrayB(2, 2) = bufa
        ArrayB(2, 3) = -bufb
        ArrayB(3, 2) = bufb
        ArrayB(3, 3) = bufa
        ArrayB(4, 4) = 1
        ' 回転行列の作成
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + ArrayB(i, k) * ArrayA(k, j)
                Next
                TransMat(i, j) = bufa
            Next
        Next
        '視点座標系(4行4列マトリックスの計算)
        For j = 1 To 4
            TransMat(3, j) = TransMat(3, j) - eyeh * TransMat(4, j)
        Next
    End Sub
    ''' <summary>
    ''' Writes into trbuf the product of the rotations about X, Y and Z, taken in that order, with
    ''' angles in degrees. trbuf must be sized at least (4, 4) by the caller.
    ''' </summary>
    Public Sub TmatrixCalD(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single,
        ByRef trbuf(,) As Single)
        ' 一般空間xyz座標の全体座標への変換行列(x/y/zの順)
        ' r:回転角度をdegreeで入れる。
        Dim arrayA(0 To 4, 0 To 4) As Single
        Dim arrayB(0 To 4, 0 To 4) As Single
        Dim arrayC(0 To 4, 0 To 4) As Single
        Dim arrayD(0 To 4, 0 To 4) As Single
        Dim i As Integer, j As Integer, k As Integer
        Dim bufa As Single, bufb As Single
        Dim a As Single, b As Single, c As Single
        bufa = Pai / 180
        a = xr * bufa
        b = yr * bufa
        c = zr * bufa
        ' arrayA starts as the identity, so the first product only copies the X rotation into
        ' trbuf. The later products then use arrayA and trbuf as alternating buffers.
        For i = 1 To 4                          '対角行列
            arrayA(i, i) = 1
        Next
        ' 回転変換行列
        bufa = Cos(a)
        bufb = Sin(a)
        arrayB(1, 1) = 1
        arrayB(2, 2) = bufa
        arrayB(2, 3) = -bufb
        arrayB(3, 2) = bufb
        arrayB(3, 3) = bufa
        arrayB(4, 4) = 1
        bufa = Cos(b)
        bufb = Sin(b)
        arrayC(1, 1) = bufa
        arrayC(1, 3) = bufb
        arrayC(2, 2) = 1
        arrayC(3, 1) = -bufb
        arrayC(3, 3) = bufa
        arrayC(4, 4) = 1
        bufa = Cos(c)
        bufb = Sin(c)
        arrayD(1, 1) = bufa
        arrayD(1, 2) = -bufb
        arrayD(2, 1) = bufb
        arrayD(2, 2) = bufa
        arrayD(3, 3) = 1
        arrayD(4, 4) = 1
        ' x/y/zの順で回転
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + arrayA(i, k) * arrayB(k, j)
                Next
                trbuf(i, j) = bufa
            Next
        Next
        '
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + trbuf(i, k) * arrayC(k, j)
                Next
                arrayA(i, j) = bufa
            Next
        Next
        '
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + arrayA(i, k) * arrayD(k, j)
                Next
                trbuf(i, j) = bufa
            Next
        Next
    End Sub
    ''' <summary>
    ''' Has the same structure as TmatrixCalD, and the product is still taken in the order arrayB
    ''' (xr), arrayC (yr), arrayD (zr). Each matrix has its sine signs reversed, which makes it the
    ''' transpose of the one in TmatrixCalD. So the result is the inverse of the Z·Y·X product of
    ''' those matrices.
    ''' </summary>
    Public Sub TmatrixCalE(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single,
        ByRef trbuf(,) As Single)
        '330980（2版）一般空間のＸyz座標の変換行列(x/z/yの順)
        ' r:回転角度をdegreeで入れる。
        Dim arrayA(0 To 4, 0 To 4) As Single
        Dim arrayB(0 To 4, 0 To 4) As Single
        Dim arrayC(0 To 4, 0 To 4) As Single
        Dim arrayD(0 To 4, 0 To 4) As Single
        Dim i As Integer, j As Integer, k As Integer
        Dim bufa As Single, bufb As Single
        Dim a As Single, b As Single, c As Single
        bufa = Pai / 180
        a = xr * bufa
        b = yr * bufa
        c = zr * bufa
        For i = 1 To 4                          '対角行列
            arrayA(i, i) = 1
        Next
        ' 回転変換行列
        bufa = Cos(a)
        bufb = Sin(a)
        arrayB(1, 1) = 1
        arrayB(2, 2) = bufa
        arrayB(2, 3) = bufb
        arrayB(3, 2) = -bufb
        arrayB(3, 3) = bufa
        arrayB(4, 4) = 1
        bufa = Cos(b)
        bufb = Sin(b)
        arrayC(1, 1) = bufa
        arrayC(1, 3) = -bufb
        arrayC(2, 2) = 1
        arrayC(3, 1) = bufb
        arrayC(3, 3) = bufa
        arrayC(4, 4) = 1
        bufa = Cos(c)
        bufb = Sin(c)
        arrayD(1, 1) = bufa
        arrayD(1, 2) = bufb
        arrayD(2, 1) = -bufb
        arrayD(2, 2) = bufa
        arrayD(3, 3) = 1
        arrayD(4, 4) = 1
        ' xzyの順で回転
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + arrayA(i, k) * arrayB(k, j)
                Next
                trbuf(i, j) = bufa
            Next
        Next
        '
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + trbuf(i, k) * arrayC(k, j)
                Next
                arrayA(i, j) = bufa
            Next
        Next
        '
        For i = 1 To 4
            For j = 1 To 4
                bufa = 0
                For k = 1 To 4
                    bufa = bufa + arrayA(i, k) * arrayD(k, j)
                Next
                trbuf(i, j) = bufa
            Next
        Next
    End Sub
    ''' <summary>
    ''' Restores the main and result file names. A missing or unreadable file leaves Fm and Fy
    ''' unchanged.
    ''' </summary>
    Public Sub TmpFileIn()
        Dim buf As String
        '
        buf = DirOpen + "\RotatForceVib.tmp"
        Try
            Dim sr As New System.IO.StreamReader(buf)
            Fm = sr.ReadLine()
            Fy = sr.ReadLine()
            sr.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes Fm and Fy in the order that TmpFileIn reads them.
    ''' </summary>
    Public Sub TmpFileOut()
        Dim buf As String, sw As System.IO.StreamWriter
        buf = DirOpen + "\RotatForceVib.tmp"
        sw = New IO.StreamWriter(buf)
        sw.WriteLine(Fm)
        sw.WriteLine(Fy)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Keeps a list of up to six recent files, with the newest in slot 1. The caller puts the new
    ''' name in UFileA(0), and the updated list is saved at once.
    ''' </summary>
    Public Sub UFileAddA()
        Dim i As Integer, j As Integer, KF As Integer

        KF = 0

        ' A name already in the list moves to the top, and the entries above it shift down one.
        ' Example: [A, B, C] with C added becomes [C, A, B].
        For i = 1 To 6           '前回と同じfileなら１行前へ
            If UFileA(i) = UFileA(0) Then
                For j = i - 1 To 0 Step -1
                    UFileA(j + 1) = UFileA(j)
                Next
                KF = 1
                Exit For
            End If
        Next

        ' A new name pushes every entry down one, and the entry in slot 6 is dropped.
        If KF = 0 Then             '新しいfileなら下に追加
            For i = 5 To 0 Step -1
                UFileA(i + 1) = UFileA(i)
            Next
        End If

        Call UseFileAOut()
    End Sub
    ''' <summary>
    ''' Reads the saved list into slots 1 onward. Any exception ends the read silently and keeps the
    ''' entries already read.
    ''' </summary>
    Public Sub UseFileAIn()
        Dim buf As String, i As Integer
        '
        buf = DirOpen + "\RotVUFileA.tmp"
        Try
            Dim sr As New System.IO.StreamReader(buf)
            i = 0
            Do While sr.Peek <> -1
                i = i + 1
                UFileA(i) = sr.ReadLine()
            Loop
            sr.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Stops at the first empty slot, so the list on disk never has gaps.
    ''' </summary>
    Public Sub UseFileAOut()
        Dim buf As String, i As Integer, sw As System.IO.StreamWriter
        buf = DirOpen + "\RotVUFileA.tmp"
        sw = New System.IO.StreamWriter(buf)
        For i = 1 To 6
            If UFileA(i) = "" Then Exit For
            sw.WriteLine(UFileA(i))
        Next
        sw.Close()
    End Sub
    ''' <summary>
    ''' Converts a model-plane point to screen pixels in place. It is the inverse of MouseCalcS and
    ''' uses the scale from DrawScale. Screen Y grows downward, so Y is measured down from Yupper.
    ''' </summary>
    Public Sub XYCalc(ByRef xb As Single, ByRef yb As Single)
        '  XYb平面上の座標値を代入するとスクリーン座標値を返す。
        Dim xx As Single, yy As Single
        xx = xb - XaxisMin
        yy = yb - YaxisMin
        If Cfix < 1.0 Then
            xb = xx * XYscale + Xlower
            yb = Yupper - yy * XYscale * Cfix
        Else
            xb = xx * XYscale / Cfix + Xlower
            yb = Yupper - yy * XYscale
        End If
    End Sub
End Module
