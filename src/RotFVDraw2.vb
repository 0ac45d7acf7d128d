' Loads one of four editing tables into a grid when the form opens, chosen by KmouseDset, and
' writes the grid back into module-level model arrays when Button1 is pressed. For restraints,
' springs and dampers, a check routine first collects the indices of entries whose node is
' KmouseElem or KmouseElem+1 into KDset. The display routine then builds one row per collected
' index plus a blank row for appending. The store routine writes rows back by those indices,
' appends the blank row if its node is positive, and then drops every entry whose node is
' negative. The element table is a single row keyed directly by KmouseElem, and Button2 closes
' without writing anything back.
Option Explicit On
''' <summary>
''' This dialog edits the element picked by KmouseElem, or the restraint, spring or damper entries
''' on its two nodes. Edits go directly into the shared model arrays.
''' </summary>
Public Class RotFVDraw2

    ''' <summary>
    ''' Count of existing entries on the element's two nodes; it is also the zero-based row index of
    ''' the blank append row in Dtx.
    ''' </summary>
    Private Ndata As Integer
    ''' <summary>
    ''' One-based list: KDset(k) is the model-array index shown in grid row k-1, so the display and
    ''' store routines must walk it in the same order.
    ''' </summary>
    Private KDset() As Integer
    ''' <summary>
    ''' Table bound to DataGrid1; the store routines read user edits from this table, not from the
    ''' grid control.
    ''' </summary>
    Private Dtx As New Data.DataTable

    ''' <summary>
    ''' Builds the restraint table with one row per KDset entry (index, node, two restraint flags),
    ''' then a blank row numbered Nbound+1 with node 0. BsetCheck must have filled Ndata and KDset
    ''' first.
    ''' </summary>
    Private Sub BDatDisp()
        Dim i, j, k As Integer
        Dim dtT As New Data.DataTable
        Dim dr, drBlank As Data.DataRow

        Me.Label1.Text = "拘束節点データの入力"
        Me.Label2.Text = "［拘束区分］0:自由、1:固定（変位0）"
        Me.Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Me.Label4.Visible = True
        dtT.MinimumCapacity = Ndata + 1
        dtT.Columns.Add("拘束番号", GetType(String))
        dtT.Columns.Add("節点番号", GetType(String))
        dtT.Columns.Add("Ｙ拘束", GetType(String))
        dtT.Columns.Add("Ｚ拘束", GetType(String))

        If Ndata > 0 Then
            For k = 1 To Ndata
                dr = dtT.NewRow
                i = KDset(k)
                dr(0) = Str(i)
                dr(1) = Str(Nrest(i))
                For j = 1 To 2
                    dr(j + 1) = Str(Jdirect(i, j))
                Next j
                dtT.Rows.Add(dr)
            Next k
        End If
        'blank line
        drBlank = dtT.NewRow()
        ' The blank row's index only shows where an appended entry would land; BDatStore ignores
        ' column 0 and computes Nbound+1 itself.
        i = Nbound + 1
        drBlank(0) = Str(i)
        drBlank(1) = Str(0)
        For j = 1 To 2
            drBlank(j + 1) = Str(0)
        Next j
        dtT.Rows.Add(drBlank)

        Me.Dtx = dtT
        Me.DataGrid1.DataSource = Me.Dtx
    End Sub
    ''' <summary>
    ''' Runs three passes in order: overwrite existing entries, optionally append one, then compact
    ''' out negatives. Compaction runs last so that a -1 typed into an existing row, written back in
    ''' the first pass, is removed.
    ''' </summary>
    Private Sub BDatStore()
        Dim i, j, k As Integer

        If Ndata > 0 Then
            For k = 1 To Ndata
                j = k - 1
                i = KDset(k)
                ' Val returns 0 for text without a leading number, so a cleared cell becomes 0
                ' instead of raising an error; a node of -1 marks the entry for removal below.
                Nrest(i) = Val(Dtx.Rows(j).Item(1))
                For m As Integer = 1 To 2
                    Jdirect(i, m) = Val(Dtx.Rows(j).Item(m + 1))
                Next m
            Next k
        End If
        'blank line
        k = Val(Dtx.Rows(Ndata).Item(1))
        If k > 0 Then
            ' ReDim without Preserve clears the arrays, so the old contents are copied out first
            ' and copied back after the resize.
            Dim Nrest_old(Nbound), Jdirect_old(Nbound, 2) As Integer
            For i = 1 To Nbound
                Nrest_old(i) = Nrest(i)
                For m As Integer = 1 To 2
                    Jdirect_old(i, m) = Jdirect(i, m)
                Next m
            Next i
            j = Nbound + 1
            ReDim Nrest(j)
            ReDim Jdirect(j, 2)
            For i = 1 To Nbound
                Nrest(i) = Nrest_old(i)
                For m As Integer = 1 To 2
                    Jdirect(i, m) = Jdirect_old(i, m)
                Next m
            Next i
            Nrest(j) = k
            For m As Integer = 1 To 2
                Jdirect(j, m) = Val(Dtx.Rows(Ndata).Item(m + 1))
            Next m
            ' Nboundb is kept equal to Nbound after every size change.
            Nbound = j
            Nboundb = j
        End If

        ' Counts entries with node >= 0. Example: Nrest = {5, -1, 7} with Nbound 3 gives j = 2,
        ' and the rebuild yields Nrest = {5, 7}, Jdirect rows shifted to match, and Nbound 2.
        j = 0
        For i = 1 To Nbound
            If Nrest(i) >= 0 Then j = j + 1
        Next i
        If j < Nbound Then
            Dim Nrest_old(Nbound), Jdirect_old(Nbound, 2) As Integer
            For i = 1 To Nbound
                Nrest_old(i) = Nrest(i)
                For m As Integer = 1 To 2
                    Jdirect_old(i, m) = Jdirect(i, m)
                Next m
            Next i
            ReDim Nrest(j)
            ReDim Jdirect(j, 2)
            j = 0
            For i = 1 To Nbound
                If Nrest_old(i) >= 0 Then
                    j = j + 1
                    Nrest(j) = Nrest_old(i)
                    For m As Integer = 1 To 2
                        Jdirect(j, m) = Jdirect_old(i, m)
                    Next m
                End If
            Next i
            Nbound = j
            Nboundb = j
        End If
    End Sub
    ''' <summary>
    ''' Makes two passes over the restraints. The first counts those whose node equals KmouseElem or
    ''' KmouseElem+1; the second sizes KDset to that count and records their indices in array order.
    ''' Exit For leaves only the inner loop, so each entry is counted once. Example: KmouseElem 4
    ''' and Nrest = {1, 4, 5, 9} gives Ndata 2 and KDset = {2, 3}.
    ''' </summary>
    Private Sub BsetCheck() 'Set data
        Dim i, j, k As Integer

        k = 0
        If Nbound > 0 Then
            For i = 1 To Nbound
                For j = 0 To 1
                    If KmouseElem + j = Nrest(i) Then
                        k = k + 1
                        Exit For
                    End If
                Next j
            Next i
        End If
        Ndata = k 'Number of Dset

        ' With no match KDset keeps its earlier contents; the display and store loops do not read
        ' it when Ndata is 0.
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            k = 0
            For i = 1 To Nbound
                For j = 0 To 1
                    If KmouseElem + j = Nrest(i) Then
                        k = k + 1
                        KDset(k) = i
                        Exit For
                    End If
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Uses the same layout as BDatDisp for dampers: the node comes from KPdamp and the two
    ''' coefficients from Cdamp, and the blank row is numbered Ndamp+1.
    ''' </summary>
    Private Sub DampDatDisp()
        Dim i, j, k As Integer
        Dim dtT As New Data.DataTable
        Dim dr, drBlank As Data.DataRow

        Me.Label1.Text = "減衰節点データの入力"
        Me.Label2.Text = "［Ｃy等］減衰係数（正の値）"
        Me.Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        dtT.MinimumCapacity = Ndamp
        dtT.Columns.Add("番号", GetType(String))
        dtT.Columns.Add("節点番号", GetType(String))
        dtT.Columns.Add("Ｃy", GetType(String))
        dtT.Columns.Add("Ｃz", GetType(String))

        If Ndata > 0 Then
            For k = 1 To Ndata
                dr = dtT.NewRow
                i = KDset(k)
                dr(0) = Str(i)
                dr(1) = Str(KPdamp(i))
                For j = 1 To 2
                    dr(j + 1) = Str(Cdamp(i, j))
                Next j
                dtT.Rows.Add(dr)
            Next k
        End If
        'blank line
        drBlank = dtT.NewRow()
        i = Ndamp + 1
        drBlank(0) = Str(i)
        drBlank(1) = Str(0)
        For j = 1 To 2
            drBlank(j + 1) = Str(0)
        Next j
        dtT.Rows.Add(drBlank)

        Me.Dtx = dtT
        Me.DataGrid1.DataSource = Me.Dtx
    End Sub
    ''' <summary>
    ''' Follows BDatStore's three passes over KPdamp and Cdamp, keeping Ndampb equal to Ndamp.
    ''' Coefficients are stored as Single, so fractional values typed into the grid are kept, while
    ''' node numbers from Val are converted to Integer.
    ''' </summary>
    Private Sub DampDatStore()
        Dim i, j, k, m As Integer

        If Ndata > 0 Then
            For k = 1 To Ndata
                j = k - 1
                i = KDset(k)
                KPdamp(i) = Val(Dtx.Rows(j).Item(1))
                For m = 1 To 2
                    Cdamp(i, m) = Val(Dtx.Rows(j).Item(m + 1))
                Next m
            Next k
        End If
        'blank line
        k = Val(Dtx.Rows(Ndata).Item(1))
        If k > 0 Then
            Dim KPdamp_old(Ndamp) As Integer
            Dim Cdamp_old(Ndamp, 2) As Single
            For i = 1 To Ndamp
                KPdamp_old(i) = KPdamp(i)
                For m = 1 To 2
                    Cdamp_old(i, m) = Cdamp(i, m)
                Next m
            Next i
            j = Ndamp + 1
            ReDim KPdamp(j)
            ReDim Cdamp(j, 2)
            For i = 1 To Ndamp
                KPdamp(i) = KPdamp_old(i)
                For m = 1 To 2
                    Cdamp(i, m) = Cdamp_old(i, m)
                Next m
            Next i
            KPdamp(j) = k
            For m = 1 To 2
                Cdamp(j, m) = Val(Dtx.Rows(Ndata).Item(m + 1))
            Next m
            Ndamp = j
            Ndampb = j
        End If

        j = 0
        For i = 1 To Ndamp
            If KPdamp(i) >= 0 Then j = j + 1
        Next i
        If j < Ndamp Then
            Dim KPdamp_old(Ndamp) As Integer
            Dim Cdamp_old(Ndamp, 2) As Single
            For i = 1 To Ndamp
                KPdamp_old(i) = KPdamp(i)
                For m = 1 To 2
                    Cdamp_old(i, m) = Cdamp(i, m)
                Next m
            Next i
            ReDim KPdamp(j)
            ReDim Cdamp(j, 2)
            j = 0
            For i = 1 To Ndamp
                If KPdamp_old(i) >= 0 Then
                    j = j + 1
                    KPdamp(j) = KPdamp_old(i)
                    For m = 1 To 2
                        Cdamp(j, m) = Cdamp_old(i, m)
                    Next m
                End If
            Next i
            Ndamp = j
            Ndampb = j
        End If
    End Sub
    ''' <summary>
    ''' Same two-pass match as BsetCheck, run over KPdamp up to Ndamp.
    ''' </summary>
    Private Sub DsetCheck() 'Set data
        Dim i, j, k As Integer

        k = 0
        If Ndamp > 0 Then
            For i = 1 To Ndamp
                For j = 0 To 1
                    If KmouseElem + j = KPdamp(i) Then
                        k = k + 1
                        Exit For
                    End If
                Next j
            Next i
        End If
        Ndata = k 'Number of Dset

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            k = 0
            For i = 1 To Ndamp
                For j = 0 To 1
                    If KmouseElem + j = KPdamp(i) Then
                        k = k + 1
                        KDset(k) = i
                        Exit For
                    End If
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Builds one row for element KmouseElem: its number, its material, its two nodes, then four
    ''' values from DataElem columns 1 to 4. The nodes are shown as KmouseElem and KmouseElem+1, the
    ''' same pairing the check routines match against.
    ''' </summary>
    Private Sub EDatDisp()
        Dim i, j As Integer, sMsg As String
        Dim dtT As New Data.DataTable
        Dim dr As Data.DataRow
        Dim iMat As Integer

        sMsg = ""

        Me.Label1.Text = "要素の材料番号の入力"
        Me.Label2.Text = "節点番号は固定"
        Me.Label3.Text = ""
        Me.Label4.Visible = False

        dtT.MinimumCapacity = 1
        dtT.Columns.Add("要素番号", GetType(String))
        dtT.Columns.Add("材料番号", GetType(String))
        For j = 1 To 2
            sMsg = "節点順" & Str(j)
            dtT.Columns.Add(sMsg, GetType(String))
        Next j
        For j = 1 To 4
            Select Case j
                Case 1
                    sMsg = "e"
                Case 2
                    sMsg = "φ"
                Case 3
                    sMsg = "ψ"
                Case 4
                    sMsg = "φi"
            End Select
            dtT.Columns.Add(sMsg, GetType(String))
        Next j

        dr = dtT.NewRow()
        i = KmouseElem
        For j = 0 To 7
            Select Case j
                Case 0
                    sMsg = Str(i)
                Case 1
                    iMat = NumMat(i)
                    ' A material number of 0 is shown as 1, so storing without editing writes 1
                    ' back into NumMat.
                    If iMat = 0 Then iMat = 1
                    sMsg = Str(iMat)
                Case 2
                    sMsg = Str(i)
                Case 3
                    sMsg = Str(i + 1)
                Case Else
                    ' Grid columns 4 to 7 map to DataElem columns 1 to 4.
                    sMsg = Str(DataElem(i, j - 3))
            End Select
            dr(j) = sMsg
        Next j
        dtT.Rows.Add(dr)

        Dtx = dtT
        Me.DataGrid1.DataSource = Me.Dtx
    End Sub
    ''' <summary>
    ''' Reads only row 0: column 1 goes into NumMat and columns 4 to 7 into DataElem. The node
    ''' columns are display-only and are never written back.
    ''' </summary>
    Private Sub EDatStore()
        Dim i, j As Integer

        i = KmouseElem
        NumMat(i) = Val(Dtx.Rows(0).Item(1))
        For j = 1 To 4
            DataElem(i, j) = Val(Dtx.Rows(0).Item(j + 3))
        Next j
    End Sub

    ''' <summary>
    ''' Uses the same layout as BDatDisp for springs, reading KPspring and Cspring, with the blank
    ''' row numbered Nspring+1.
    ''' </summary>
    Private Sub SDatDisp()
        Dim i, j, k As Integer
        Dim dtT As New Data.DataTable
        Dim dr, drBlank As Data.DataRow

        Me.Label1.Text = "バネ支持節点データの入力"
        Me.Label2.Text = "［Ｋsy等］バネ定数（負の値）"
        Me.Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        dtT.MinimumCapacity = Ndata + 1
        dtT.Columns.Add("番号", GetType(String))
        dtT.Columns.Add("節点番号", GetType(String))
        dtT.Columns.Add("Ｋsy", GetType(String))
        dtT.Columns.Add("Ｋsz", GetType(String))

        If Ndata > 0 Then
            For k = 1 To Ndata
                dr = dtT.NewRow
                i = KDset(k)
                dr(0) = Str(i)
                dr(1) = Str(KPspring(i))
                For j = 1 To 2
                    dr(j + 1) = Str(Cspring(i, j))
                Next j
                dtT.Rows.Add(dr)
            Next k
        End If
        'blank line
        drBlank = dtT.NewRow()
        i = Nspring + 1
        drBlank(0) = Str(i)
        drBlank(1) = Str(0)
        For j = 1 To 2
            drBlank(j + 1) = Str(0)
        Next j
        dtT.Rows.Add(drBlank)

        Me.Dtx = dtT
        Me.DataGrid1.DataSource = Me.Dtx
    End Sub
    ''' <summary>
    ''' Runs the same three passes as BDatStore over KPspring and Cspring; Nspringb is kept equal to
    ''' Nspring after each size change.
    ''' </summary>
    Private Sub SDatStore()
        Dim i, j, k, m As Integer

        If Ndata > 0 Then
            For k = 1 To Ndata
                j = k - 1
                i = KDset(k)
                KPspring(i) = Val(Dtx.Rows(j).Item(1))
                For m = 1 To 2
                    Cspring(i, m) = Val(Dtx.Rows(j).Item(m + 1))
                Next m
            Next k
        End If
        'blank line
        k = Val(Dtx.Rows(Ndata).Item(1))
        If k > 0 Then
            Dim KPspring_old(Nspring) As Integer
            Dim Cspring_old(Nspring, 2) As Single
            For i = 1 To Nspring
                KPspring_old(i) = KPspring(i)
                For m = 1 To 2
                    Cspring_old(i, m) = Cspring(i, m)
                Next m
            Next i
            j = Nspring + 1
            ReDim KPspring(j)
            ReDim Cspring(j, 2)
            For i = 1 To Nspring
                KPspring(i) = KPspring_old(i)
                For m = 1 To 2
                    Cspring(i, m) = Cspring_old(i, m)
                Next m
            Next i
            KPspring(j) = k
            For m = 1 To 2
                Cspring(j, m) = Val(Dtx.Rows(Ndata).Item(m + 1))
            Next m
            Nspringb = j
            Nspring = j
        End If

        j = 0
        For i = 1 To Nspring
            If KPspring(i) >= 0 Then j = j + 1
        Next i
        If j < Nspring Then
            Dim KPspring_old(Nspring) As Integer
            Dim Cspring_old(Nspring, 2) As Single
            For i = 1 To Nspring
                KPspring_old(i) = KPspring(i)
                For m = 1 To 2
                    Cspring_old(i, m) = Cspring(i, m)
                Next m
            Next i
            ReDim KPspring(j)
            ReDim Cspring(j, 2)
            j = 0
            For i = 1 To Nspring
                If KPspring_old(i) >= 0 Then
                    j = j + 1
                    KPspring(j) = KPspring_old(i)
                    For m = 1 To 2
                        Cspring(j, m) = Cspring_old(i, m)
                    Next m
                End If
            Next i
            Nspringb = j
            Nspring = j
        End If
    End Sub
    ''' <summary>
    ''' Same two-pass match as BsetCheck, run over KPspring up to Nspring.
    ''' </summary>
    Private Sub SsetCheck() 'Set data
        Dim i, j, k As Integer

        k = 0
        If Nspring > 0 Then
            For i = 1 To Nspring
                For j = 0 To 1
                    If KmouseElem + j = KPspring(i) Then
                        k = k + 1
                        Exit For
                    End If
                Next j
            Next i
        End If
        Ndata = k 'Number of Dset

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            k = 0
            For i = 1 To Nspring
                For j = 0 To 1
                    If KmouseElem + j = KPspring(i) Then
                        k = k + 1
                        KDset(k) = i
                        Exit For
                    End If
                Next j
            Next i
        End If
    End Sub

    '${b}[ボタン類]
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' KmouseDset picks the table: 1 is the element, 2 is restraints, 3 is springs, 4 is
        ' dampers. Any other value stores nothing.
        Select Case KmouseDset
            Case 1
                Call EDatStore()
            Case 2
                Call BDatStore()
            Case 3
                Call SDatStore()
            Case 4
                Call DampDatStore()
        End Select
        ' KmouseDchange is set even when KmouseDset matched no case and nothing was stored.
        KmouseDchange = 1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without storing; grid edits live only in Dtx, so the model arrays stay as they were.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    '${b}[Form_Load]
    Private Sub RotFVDraw2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each check routine must run before its display routine, because the display reads Ndata
        ' and KDset. Any other KmouseDset value leaves the grid unbound.
        Select Case KmouseDset
            Case 1
                Call EDatDisp()
            Case 2
                Call BsetCheck()
                Call BDatDisp()
            Case 3
                Call SsetCheck()
                Call SDatDisp()
            Case 4
                Call DsetCheck()
                Call DampDatDisp()
        End Select
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        ' Set on every mouse release over the grid, whether or not a cell value changed.
        KdataChange = 1
    End Sub
End Class
