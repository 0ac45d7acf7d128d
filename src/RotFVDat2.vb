''' <summary>
''' Every stage of this form shares the same grid, so these fields carry state between stages:
''' DataBuf is the pre-paste snapshot, indexed (column, row). Inum and Jnum are the row and column
''' where the last paste started, and each Disp method scrolls back to them. Kchange is set by any
''' key or mouse-up in the grid. KStage is the current input stage (0 to 8), and KStageP is the
''' stage that was active at the last paste. Dtx is the table bound to the grid, and the Store
''' methods read it back.
''' </summary>
Public Class RotFVDat2
    Dim DataBuf(,) As String
    Dim Inum As Integer
    Dim Jnum As Integer
    Dim Kchange As Integer
    Dim KStage As Integer
    Dim KStageP As Integer
    Dim Dtx As New DataTable

    Private Sub BDatDisp()
        Dim i, j As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "拘束節点データの入力"
        Label2.Text = "［拘束区分］0:自由、1:固定（変位0）"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nbound
        DataTable1.Columns.Add("拘束番号", GetType(String))
        DataTable1.Columns.Add("節点番号", GetType(String))
        DataTable1.Columns.Add("Ｙ拘束", GetType(String))
        DataTable1.Columns.Add("Ｚ拘束", GetType(String))
        For i = 1 To Nbound
            Dim myRow As DataRow = DataTable1.NewRow()
            ' Str puts a leading space before non-negative numbers, so Str(3) gives " 3". Val
            ' ignores that space when the Store methods read the text back.
            myRow(0) = Str(i)
            myRow(1) = Str(Nrest(i))
            For j = 1 To 2
                myRow(j + 1) = Str(Jdirect(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        ' The columns of the previously bound table are cleared before Dtx is pointed at the new
        ' table and the grid is rebound to it.
        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        ' Button1 resets Inum and Jnum to 0 before showing a new stage, so only a redisplay after
        ' a paste lands away from the top-left corner.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub BDatStore()
        '表のデータを配列に格納
        Dim i, j, k, m As Integer
        Dim Nrestb() As Integer
        Dim Jdirectb(,) As Integer
        Dim counter As Integer = 0
        For i = 1 To Nbound
            k = i - 1
            ' DataTable rows are 0-based while the arrays are used from index 1, hence k = i - 1.
            ' A row counts as kept when Val of its node column is zero or more, and blank or
            ' non-numeric text gives 0.
            Nrest(i) = Val(Dtx.Rows(k).Item(1))
            If Nrest(i) >= 0 Then counter += 1
            For j = 1 To 2
                Jdirect(i, j) = Val(Dtx.Rows(k).Item(j + 1))
            Next
        Next

        'データ数が変化した時の処理
        If counter < Nbound Then
            ' Copies go into temporary arrays first because ReDim without Preserve discards the
            ' old contents of Nrest and Jdirect.
            ReDim Nrestb(Nbound)
            ReDim Jdirectb(Nbound, 2)
            For i = 1 To Nbound
                Nrestb(i) = Nrest(i)
                For j = 1 To 2
                    Jdirectb(i, j) = Jdirect(i, j)
                Next
            Next
            ReDim Nrest(counter)
            ReDim Jdirect(counter, 2)
            counter = 0
            For i = 1 To Nbound
                If Nrestb(i) >= 0 Then
                    counter += 1
                    Nrest(counter) = Nrestb(i)
                    For m = 1 To 2
                        Jdirect(counter, m) = Jdirectb(i, m)
                    Next
                End If
            Next
            Nbound = counter
            ' Nboundb is kept equal to the compacted count as well.
            Nboundb = counter
        End If
    End Sub

    Private Sub ButtonDisp(ByVal kind As Integer)
        ' Kind 0 hides and disables the copy, paste and cancel buttons, and any other value shows
        ' and enables all three. Only the node stage passes 0.
        If kind = 0 Then
            Button4.Visible = False
            Button4.Enabled = False
            Button5.Visible = False
            Button5.Enabled = False
            Button6.Visible = False
            Button6.Enabled = False
        Else
            Button4.Visible = True
            Button4.Enabled = True
            Button5.Visible = True
            Button5.Enabled = True
            Button6.Visible = True
            Button6.Enabled = True
        End If
    End Sub

    Private Sub CancelTreat()
        ' A restore is refused once the user has moved to another stage since the paste, because
        ' DataBuf has the other stage's shape.
        If KStage <> KStageP Then
            MsgBox("貼り付けたデータ種類が異なります！", vbOKOnly, "操作エラー")
            Exit Sub
        End If

        Dim i, j, n1, n2 As Integer
        ' n2 must equal numc in PasteTreat for the same stage, and n1 must match the row count at
        ' paste time, or the loop goes outside DataBuf.
        Select Case KStage
            Case 0 '要素データ
                n1 = Nelem - 1
                n2 = 7
            Case 2 '剛性円板要素
                n1 = Ndisc - 1
                n2 = 9
            Case 3 '剛性円輪要素
                n1 = Nwheel - 1
                n2 = 18
            Case 4 '材料データ
                n1 = Nmat - 1
                n2 = Mprop
            Case 5 '拘束節点数
                n1 = Nbound - 1
                n2 = 3
            Case 6 'バネ支持節点数
                n1 = Nspring - 1
                n2 = 3
            Case 7 '減衰節点数
                n1 = Ndamp - 1
                n2 = 3
        End Select
        ' Column 0, the row-number column, is never restored because it is never saved or pasted.
        ' In stage 1 no case matches, so n2 stays 0 and nothing is copied.
        For i = 0 To n1
            For j = 1 To n2
                DataGrid1.Item(j, i).Value = DataBuf(j, i)
            Next
        Next

        ' The current cell goes back to where the paste started.
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    Private Sub DampDatDisp()
        Dim i, j As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "減衰節点データの入力"
        ' The grid still shows the old rows until the next redisplay, even after DampDatStore
        ' compacts the arrays.
        Label2.Text = "［Ｃy等］減衰係数（正の値）"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Ndamp
        DataTable1.Columns.Add("番号", GetType(String))
        DataTable1.Columns.Add("節点番号", GetType(String))
        DataTable1.Columns.Add("Ｃy", GetType(String))
        DataTable1.Columns.Add("Ｃz", GetType(String))
        For i = 1 To Ndamp
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            myRow(1) = Str(KPdamp(i))
            For j = 1 To 2
                myRow(j + 1) = Str(Cdamp(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub DampDatStore()
        '表のデータを配列に格納
        Dim i, j, k, m As Integer
        Dim KPdampb() As Integer
        Dim Cdampb(,) As Single
        Dim counter As Integer = 0
        For i = 1 To Ndamp
            k = i - 1
            ' This follows the same read-and-compact rule as BDatStore: a negative node number
            ' removes the row, and the damping values move with it.
            KPdamp(i) = Val(Dtx.Rows(k).Item(1))
            If KPdamp(i) >= 0 Then counter += 1
            For j = 1 To 2
                Cdamp(i, j) = Val(Dtx.Rows(k).Item(j + 1))
            Next
        Next

        'データ数が変化した時の処理
        If counter < Ndamp Then
            ReDim KPdampb(Ndamp)
            ReDim Cdampb(Ndamp, 2)
            For i = 1 To Ndamp
                KPdampb(i) = KPdamp(i)
                For j = 1 To 2
                    Cdampb(i, j) = Cdamp(i, j)
                Next
            Next
            ReDim KPdamp(counter)
            ReDim Cdamp(counter, 2)
            counter = 0
            For i = 1 To Ndamp
                If KPdampb(i) >= 0 Then
                    counter += 1
                    KPdamp(counter) = KPdampb(i)
                    For m = 1 To 2
                        Cdamp(counter, m) = Cdampb(i, m)
                    Next
                End If
            Next
            Ndamp = counter
            ' Ndampb is set to the compacted count together with Ndamp.
            Ndampb = counter
        End If
    End Sub

    Private Sub DiscDatDisp()
        Dim i, j As Integer
        Dim c As String
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "剛性円板データの入力"
        c = "e:偏心距離、φ:偏心断面角度(°)、ψ:慣性主軸ずれ角度(°)、"
        Label2.Text = c & "φi:慣性主軸断面角度(°)"
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Ndisc
        DataTable1.Columns.Add("円板番号", GetType(String))
        DataTable1.Columns.Add("取付節点番号", GetType(String))
        DataTable1.Columns.Add("密度", GetType(String))
        DataTable1.Columns.Add("外径", GetType(String))
        DataTable1.Columns.Add("内径", GetType(String))
        DataTable1.Columns.Add("厚さ", GetType(String))
        DataTable1.Columns.Add("e", GetType(String))
        DataTable1.Columns.Add("φ", GetType(String))
        DataTable1.Columns.Add("ψ", GetType(String))
        DataTable1.Columns.Add("φi", GetType(String))
        For i = 1 To Ndisc
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            myRow(1) = Str(KPdisc(i))
            ' Columns 2 to 9 hold DiscData(i, 1..8). Column 0 is only the row number.
            For j = 1 To 8
                myRow(j + 1) = Str(DiscData(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' This store has no deletion step, so a negative mounting node number is stored as is and the
    ''' row count never changes.
    ''' </summary>
    Private Sub DiscDatStore()
        '表のデータを配列に格納
        Dim i, j, k As Integer
        For i = 1 To Ndisc
            k = i - 1
            KPdisc(i) = Val(Dtx.Rows(k).Item(1))
            For j = 1 To 8
                DiscData(i, j) = Val(Dtx.Rows(k).Item(j + 1))
            Next
        Next
    End Sub

    Private Sub EDatDisp()
        Dim i, j As Integer
        Dim c As String
        Dim DataTable1 As New DataTable
        c = ""
        ' The element table is the first stage and is shown on load, so the stage is set
        ' explicitly here.
        KStage = 0

        '表の見出し、ボタンの表示など
        Label1.Text = "要素データの入力"
        Label3.Text = "節点番号は固定"
        c = "e:偏心距離、φ:偏心断面角度(°)、ψ:慣性主軸ずれ角度(°)、"
        Label2.Text = c & "φi:慣性主軸断面角度(°)"
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nelem
        DataTable1.Columns.Add("要素番号", GetType(String))
        DataTable1.Columns.Add("材料番号", GetType(String))
        For j = 1 To 2
            c = "節点順" + Str(j)
            DataTable1.Columns.Add(c, GetType(String))
        Next
        DataTable1.Columns.Add("e", GetType(String))
        DataTable1.Columns.Add("φ", GetType(String))
        DataTable1.Columns.Add("ψ", GetType(String))
        DataTable1.Columns.Add("φi", GetType(String))
        For i = 1 To Nelem
            Dim myRow As DataRow = DataTable1.NewRow()
            For j = 0 To 7 'データセット
                Select Case j
                    Case 0
                        c = Str(i)
                    Case 1
                        ' A material number of 0 is replaced by 1 in NumMat itself, not only in
                        ' the displayed text.
                        If NumMat(i) = 0 Then NumMat(i) = 1
                        c = Str(NumMat(i))
                    ' The two node columns are generated as i and i + 1 every time, and EDatStore
                    ' never reads them back, so edits to them are lost.
                    Case 2
                        c = Str(i)
                    Case 3
                        c = Str(i + 1)
                    Case Else
                        ' Columns 4 to 7 map to DataElem(i, 1..4) through j - 3. For example,
                        ' column 5 shows DataElem(i, 2).
                        c = Str(DataElem(i, j - 3))
                End Select
                myRow(j) = c
            Next
            DataTable1.Rows.Add(myRow)
        Next

        ' Unlike the other Disp methods, this one does not clear the previous table's columns
        ' before replacing Dtx.
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub EDatStore()
        '表のデータを配列に格納
        Dim i, j, k As Integer
        For i = 1 To Nelem
            k = i - 1
            ' Only column 1 and columns 4 to 7 are read back, matching what EDatDisp lets the user
            ' change.
            NumMat(i) = Val(Dtx.Rows(k).Item(1))
            For j = 1 To 4
                DataElem(i, j) = Val(Dtx.Rows(k).Item(j + 3))
            Next
        Next
    End Sub

    Private Sub MDatDisp()
        Dim i, j As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "材料データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nmat
        DataTable1.Columns.Add("材料番号", GetType(String))
        DataTable1.Columns.Add("ヤング率", GetType(String))
        DataTable1.Columns.Add("ポアソン比", GetType(String))
        DataTable1.Columns.Add("密度", GetType(String))
        DataTable1.Columns.Add("直径", GetType(String))
        DataTable1.Columns.Add("穴径", GetType(String))
        For i = 1 To Nmat
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            ' Columns 1 to Mprop hold DataMat(i, 1..Mprop) directly, with no offset, because there
            ' is no node column in this stage.
            For j = 1 To Mprop
                myRow(j) = Str(DataMat(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub MDatStore()
        '表のデータを配列に格納
        Dim i, j, k As Integer
        For i = 1 To Nmat
            k = i - 1
            ' Column j maps straight to property j, mirroring MDatDisp.
            For j = 1 To Mprop
                DataMat(i, j) = Val(Dtx.Rows(k).Item(j))
            Next
        Next
    End Sub

    Private Sub PasteTreat()
        ' Rows are split on CR after LF is removed, so both CRLF and bare CR line endings work.
        ' Cells are split on tab or comma.
        Dim c() As Char = {ControlChars.Cr}
        Dim d() As Char = {ControlChars.Tab, ","c}

        'エラー処理
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", vbOKOnly, "データエラー")
            Exit Sub
        End If

        'クリップボードから情報の取得、配列へ読み込み
        Dim strArray() As String
        ' For example, "1<Tab>2" CRLF "3<Tab>4" CRLF becomes "1<Tab>2", "3<Tab>4" and "". The
        ' trailing empty element is then dropped, leaving dim1 = 2.
        strArray = Clipboard.GetText.Replace(vbLf, "").Split(c)
        Dim dim1 As Integer = strArray.Length
        ' Empty clipboard text splits to one empty string, so dim1 becomes 0 and no rows are
        ' pasted.
        If strArray(dim1 - 1) = "" Then dim1 -= 1

        'コピー貼り付け開始点
        Dim n1 As Integer = DataGrid1.CurrentCell.ColumnIndex
        Dim n2 As Integer = DataGrid1.CurrentCell.RowIndex
        ' The start cell is remembered so that CancelTreat and the next redisplay can return to
        ' it.
        Inum = n2
        Jnum = n1

        ' The stage is recorded so CancelTreat can tell whether DataBuf still matches the
        ' displayed table.
        KStageP = KStage

        '現在表示されているデータの保存
        Dim numr, numc, i, j, a, b As Integer
        Dim itemSplit() As String
        ' The current grid contents are stored into the arrays first, and numr is taken after
        ' that. For the constraint, spring and damping stages, the store may have compacted rows,
        ' so the count reflects that. In stage 1 no case matches: numr and numc stay 0, DataBuf is
        ' 1 by 1, and the paste loop changes nothing.
        Select Case KStage
            Case 0
                EDatStore()
                numr = Nelem - 1
                numc = 7
            Case 2 '剛性円板要素
                DiscDatStore()
                numr = Ndisc - 1
                numc = 9
            Case 3 '剛性円輪要素
                WheelDatStore()
                numr = Nwheel - 1
                numc = 18
            Case 4 '材料データ
                MDatStore()
                numr = Nmat - 1
                numc = Mprop
            Case 5 '拘束節点数
                BDatStore()
                numr = Nbound - 1
                numc = 3
            Case 6 'バネ支持節点数
                SDatStore()
                numr = Nspring - 1
                numc = 3
            Case 7 '減衰節点数
                DampDatStore()
                numr = Ndamp - 1
                numc = 3
        End Select
        ' The snapshot covers columns 1 to numc and rows 0 to numr, the same range CancelTreat
        ' writes back.
        ReDim DataBuf(numc, numr)
        For i = 0 To numr
            For j = 1 To numc
                DataBuf(j, i) = CStr(DataGrid1.Item(j, i).Value)
            Next j
        Next i

        'データの代入
        For i = 0 To dim1 - 1
            a = n2 + i
            ' Pasting stops at the last data row, so clipboard rows beyond the table are ignored
            ' rather than adding rows.
            If a > numr Then Exit For
            itemSplit = strArray(i).Split(d)
            For j = 0 To itemSplit.Length - 1
                b = n1 + j
                ' Column 0 is never overwritten, and cells past numc are dropped. For example,
                ' pasting "5<Tab>6<Tab>7" at column 2 of the constraint table (numc 3) sets
                ' columns 2 and 3 to 5 and 6, and discards 7.
                If b <= numc And b > 0 Then
                    ' Pasted text goes into the grid only. The arrays pick it up at the next Store
                    ' call.
                    DataGrid1.Item(b, a).Value = itemSplit(j)
                End If
            Next j
        Next i

        'CurrentCell設定
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    Private Sub PDatDisp()
        Dim i As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "節点データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Call ButtonDisp(0)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nelem + 1
        DataTable1.Columns.Add("節点番号", GetType(String))
        DataTable1.Columns.Add("Ｘ座標", GetType(String))
        For i = 1 To Nelem + 1
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            myRow(1) = Str(Xdata(i))
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        ' This stage sets no scroll position, and paste does nothing here.
        DataGrid1.DataSource = Dtx
    End Sub

    Private Sub PDatStore()
        '表のデータを配列に格納
        Dim i As Integer
        Dim itemIn As String
        For i = 1 To Nelem + 1
            ' Column 1 is read as a string and converted with Val, so non-numeric text becomes 0.
            itemIn = Dtx.Rows(i - 1).Item(1)
            Xdata(i) = Val(itemIn)
        Next
    End Sub

    Private Sub SDatDisp()
        Dim i, j As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "バネ支持節点データの入力"
        ' The label asks for negative spring constants, but SDatDisp and SDatStore do not check
        ' the sign.
        Label2.Text = "［Ｋsy等］バネ定数（負の値）"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nspring
        DataTable1.Columns.Add("番号", GetType(String))
        DataTable1.Columns.Add("節点番号", GetType(String))
        DataTable1.Columns.Add("Ｋsy", GetType(String))
        DataTable1.Columns.Add("Ｋsz", GetType(String))
        For i = 1 To Nspring
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            myRow(1) = Str(KPspring(i))
            For j = 1 To 2
                myRow(j + 1) = Str(Cspring(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub SDatStore()
        '表のデータを配列に格納
        Dim i, j, k, m As Integer
        Dim KPspringb() As Integer
        Dim Cspringb(,) As Single
        Dim counter As Integer = 0
        For i = 1 To Nspring
            k = i - 1
            ' A negative node number marks the row for deletion, as in BDatStore, and the spring
            ' constants move with it.
            KPspring(i) = Val(Dtx.Rows(k).Item(1))
            If KPspring(i) >= 0 Then counter += 1
            For j = 1 To 2
                Cspring(i, j) = Val(Dtx.Rows(k).Item(j + 1))
            Next
        Next

        'データ数が変化した時の処理
        If counter < Nspring Then
            ReDim KPspringb(Nspring)
            ReDim Cspringb(Nspring, 2)
            For i = 1 To Nspring
                KPspringb(i) = KPspring(i)
                For j = 1 To 2
                    Cspringb(i, j) = Cspring(i, j)
                Next
            Next
            ReDim KPspring(counter)
            ReDim Cspring(counter, 2)
            counter = 0
            For i = 1 To Nspring
                If KPspringb(i) >= 0 Then
                    counter += 1
                    KPspring(counter) = KPspringb(i)
                    For m = 1 To 2
                        Cspring(counter, m) = Cspringb(i, m)
                    Next
                End If
            Next
            Nspring = counter
            ' Nspringb follows the compacted count too.
            Nspringb = counter
        End If
    End Sub

    Private Sub WheelDatDisp()
        Dim i, j As Integer
        Dim DataTable1 As New DataTable

        '表の見出し、ボタンの表示など
        Label1.Text = "剛性円輪データの入力"
        Label2.Text = "各項目記号の意味は説明書を参照のこと。"
        Label3.Text = ""
        Call ButtonDisp(1)

        'データテーブルの作成
        DataTable1.MinimumCapacity = Nwheel
        DataTable1.Columns.Add("円輪番号", GetType(String))
        DataTable1.Columns.Add("取付節点番号", GetType(String))
        DataTable1.Columns.Add("密度", GetType(String))
        DataTable1.Columns.Add("Ｌx", GetType(String))
        DataTable1.Columns.Add("Ｈ", GetType(String))
        DataTable1.Columns.Add("Ｈb1", GetType(String))
        DataTable1.Columns.Add("Ｈb2", GetType(String))
        DataTable1.Columns.Add("Ｈc1", GetType(String))
        DataTable1.Columns.Add("Ｈc2", GetType(String))
        DataTable1.Columns.Add("Ｄ1", GetType(String))
        DataTable1.Columns.Add("Ｄ2", GetType(String))
        DataTable1.Columns.Add("Ｄb1", GetType(String))
        DataTable1.Columns.Add("Ｄb2", GetType(String))
        DataTable1.Columns.Add("Ｄc1", GetType(String))
        DataTable1.Columns.Add("Ｄc2", GetType(String))
        DataTable1.Columns.Add("e", GetType(String))
        DataTable1.Columns.Add("φ", GetType(String))
        DataTable1.Columns.Add("ψ", GetType(String))
        DataTable1.Columns.Add("φi", GetType(String))
        For i = 1 To Nwheel
            Dim myRow As DataRow = DataTable1.NewRow()
            myRow(0) = Str(i)
            myRow(1) = Str(KPwheel(i))
            ' Columns 2 to 18 hold WheelData(i, 1..17). The wide layout for this stage is set in
            ' Button1_Click.
            For j = 1 To 17
                myRow(j + 1) = Str(WheelData(i, j))
            Next
            DataTable1.Rows.Add(myRow)
        Next

        Dtx.Columns.Clear() '古い列定義を消して
        Dtx = DataTable1 '新しい列定義を追加
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub WheelDatStore()
        '表のデータを配列に格納
        Dim i, j, k As Integer
        For i = 1 To Nwheel
            k = i - 1
            ' There is no row deletion for rings: every row is stored back, whatever its node
            ' number.
            KPwheel(i) = Val(Dtx.Rows(k).Item(1))
            For j = 1 To 17
                WheelData(i, j) = Val(Dtx.Rows(k).Item(j + 1))
            Next
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer

        '前の段階の操作
        If Kchange > 0 Then
            Select Case KStage
                Case 0
                    Call EDatStore()
                Case 1
                    Call PDatStore()
                Case 2
                    Call DiscDatStore()
                Case 3
                    Call WheelDatStore()
                Case 4
                    Call MDatStore()
                Case 5
                    Call BDatStore()
                Case 6
                    Call SDatStore()
                Case 7
                    Call DampDatStore()
            End Select
        End If

        '次の段階の操作
        KStage += 1
        i = 0
        ' Stages with zero items are skipped. For example, from stage 1 with Ndisc 0 and Nwheel 2,
        ' KStage goes to 2, then to 3, and stops there. Stages 1 and 4 are never skipped.
        Do
            Select Case KStage
                Case 2 '剛性円板要素
                    If Ndisc = 0 Then
                        KStage += 1
                    Else
                        i = 1
                    End If
                Case 3 '剛性円輪要素
                    If Nwheel = 0 Then
                        KStage += 1
                    Else
                        i = 1
                    End If
                Case 5 '拘束節点数
                    If Nbound = 0 Then
                        KStage += 1
                    Else
                        i = 1
                    End If
                Case 6 'バネ支持節点数
                    If Nspring = 0 Then
                        KStage += 1
                    Else
                        i = 1
                    End If
                Case 7 '減衰節点数
                    ' When Ndamp is 0, the stage moves straight to 8 and the loop still ends,
                    ' because i is set either way.
                    If Ndamp = 0 Then KStage += 1
                    i = 1
                Case Else
                    i = 1
            End Select
        Loop While i = 0

        ' Stage 3 needs a wide form for its 19 columns, and stages 4 to 7 shrink it back. Stages 1
        ' and 2 keep the current width.
        If KStage < 8 Then
            If KStage = 3 Then
                Me.Width = 1050
                DataGrid1.Width = 1002
            ElseIf KStage > 3 Then
                Me.Width = 640
                DataGrid1.Width = 592
            End If
        End If
        ' The position is reset so the new table opens at its top-left corner, and Kchange is
        ' cleared so an untouched table is not stored on the next click.
        Inum = 0
        Jnum = 0
        Kchange = 0

        Select Case KStage
            Case 1
                Call PDatDisp()
            Case 2
                Call DiscDatDisp()
            Case 3
                Call WheelDatDisp()
            Case 4
                Call MDatDisp()
            Case 5
                Call BDatDisp()
            Case 6
                Call SDatDisp()
            Case 7
                Call DampDatDisp()
            ' After the last stage, RotFVDat1 is opened and this form closes.
            Case 8
                Dim f2 = New RotFVDat1
                f2.Show()
                Me.Close()
        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' This returns to RotFVDat1 without storing the table currently shown.
        Dim f2 = New RotFVDat1
        f2.Show()
        Me.Close()
    End Sub

    Private Sub RotFVDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call EDatDisp()
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Any key, not only an edit, marks the data as changed. Ctrl+V pastes first.
        If (e.Modifiers And Keys.Control) = Keys.Control AndAlso e.KeyCode = Keys.V Then
            Call PasteTreat()
        End If
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        ' A mouse-up also counts as a change, so simply clicking a cell makes Button1 store the
        ' table.
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Only the selected cells are copied, in the grid's own clipboard format, which PasteTreat
        ' can read back because it splits on tabs.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call PasteTreat()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Call CancelTreat()
    End Sub
End Class
