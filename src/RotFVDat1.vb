''' <summary>
''' A form for editing the model title and the element, disc, wheel, material, boundary, spring and
''' damper counts held in shared variables. On load it copies those values into the text boxes and
''' records each count as a backup. SpecSet reads the boxes back and sets KdataChange to 1 when the
''' title or any count differs from its backup. It then enlarges each shared array whose count grew,
''' keeping existing rows, and finally refreshes the backups. Button1 and Button3 apply SpecSet
''' before moving on, while Button2 closes without applying anything.
''' </summary>
Public Class RotFVDat1

    ''' <summary>
    ''' These hold the counts as of load or the last SpecSet. SpecSet compares against them to
    ''' detect changes and to know how many old rows to carry over.
    ''' </summary>
    Private Nelemb, Ndiscb, Nwheelb, Nmatb As Integer  'BackUp

    ''' <summary>
    ''' Called only when Nbound exceeds Nboundb, so reading rows 1 to Nboundb never runs past the
    ''' old arrays. For example, with Nboundb = 3 and Nbound = 5, rows 1 to 3 are kept and rows 4
    ''' and 5 start at zero.
    ''' </summary>
    Private Sub BDatSet()
        ' -----  Bパラメータの配列確保
        Dim BackInt(Nboundb) As Integer, Ncom As Integer
        Dim BackInt2(Nboundb, 2) As Integer
        For Ncom = 1 To Nboundb
            BackInt(Ncom) = Nrest(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                BackInt2(Ncom, Jc) = Jdirect(Ncom, Jc)
            Next Jc
        Next Ncom
        ' ReDim without Preserve clears the arrays, which is why rows are copied to locals first.
        ' Preserve would not work here anyway, because only the last dimension of a
        ' multi-dimensional array may change.
        ReDim Nrest(Nbound), Jdirect(Nbound, 2)
        For Ncom = 1 To Nboundb
            Nrest(Ncom) = BackInt(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                Jdirect(Ncom, Jc) = BackInt2(Ncom, Jc)
            Next Jc
        Next Ncom
    End Sub   'End of BDatSet

    Private Sub DampDatSet()  'P36-1341
        '----- Dampパラメータの配列確保
        Dim BackInt(Ndampb) As Integer, Ncom As Integer
        Dim BackSing2(Ndampb, 2) As Single
        For Ncom = 1 To Ndampb
            BackInt(Ncom) = KPdamp(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                BackSing2(Ncom, Jc) = Cdamp(Ncom, Jc)
            Next Jc
        Next Ncom
        ' Same backup, ReDim and restore pattern as BDatSet, with single-precision values in
        ' Cdamp.
        ReDim KPdamp(Ndamp), Cdamp(Ndamp, 2)
        For Ncom = 1 To Ndampb
            KPdamp(Ncom) = BackInt(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                Cdamp(Ncom, Jc) = BackSing2(Ncom, Jc)
            Next Jc
        Next Ncom
    End Sub   'End of DampDatSet

    Private Sub DiscDatSet()
        ' -----  Discパラメータの配列確保
        Dim BackInt(Ndiscb) As Integer, Ncom As Integer
        Dim BackSing2(Ndiscb, 8) As Single
        For Ncom = 1 To Ndiscb
            BackInt(Ncom) = KPdisc(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 8
                BackSing2(Ncom, Jc) = DiscData(Ncom, Jc)
            Next Jc
        Next Ncom
        ReDim KPdisc(Ndisc), DiscData(Ndisc, 8)
        For Ncom = 1 To Ndiscb
            KPdisc(Ncom) = BackInt(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 8
                DiscData(Ncom, Jc) = BackSing2(Ncom, Jc)
            Next Jc
        Next Ncom
    End Sub   'End of DiscDatSet

    Private Sub EDatSet()
        '----- Eパラメータの配列確保
        Dim BackInt(Nelemb) As Integer, Ncom As Integer
        ' BackSing1 has one more slot than the element count because Xdata carries Nelem + 1
        ' entries.
        Dim BackSing2(Nelemb, 4) As Single, BackSing1(Nelemb + 1) As Single

        ' With no earlier elements there is nothing to back up, and Xdata is not read at all.
        If Nelemb > 0 Then
            For Ncom = 1 To Nelemb
                BackInt(Ncom) = NumMat(Ncom)
                BackSing1(Ncom) = Xdata(Ncom)
                Dim Jc As Integer
                For Jc = 1 To 4
                    BackSing2(Ncom, Jc) = DataElem(Ncom, Jc)
                Next Jc
            Next Ncom
            BackSing1(Nelemb + 1) = Xdata(Nelemb + 1)
        End If
        ReDim NumMat(Nelem), DataElem(Nelem, 4), Xdata(Nelem + 1)
        For Ncom = 1 To Nelemb
            NumMat(Ncom) = BackInt(Ncom)
            Xdata(Ncom) = BackSing1(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 4
                DataElem(Ncom, Jc) = BackSing2(Ncom, Jc)
            Next Jc
        Next Ncom
        ' The old last Xdata entry moves to the new last slot. With Nelemb = 3 and Nelem = 5, old
        ' Xdata(4) lands in Xdata(6), and Xdata(4) and Xdata(5) are zero.
        Xdata(Nelem + 1) = BackSing1(Nelemb + 1)
    End Sub   'End of EDatSet

    Private Sub MDatSet()
        ' ----- Mパラメータの配列設定
        Dim BackSing2(Nmatb, Mprop) As Single, Ncom As Integer, Jcom As Integer
        For Ncom = 1 To Nmatb
            For Jcom = 1 To Mprop
                BackSing2(Ncom, Jcom) = DataMat(Ncom, Jcom)
            Next Jcom
        Next Ncom

        ReDim DataMat(Nmat, Mprop)
        For Ncom = 1 To Nmatb
            For Jcom = 1 To Mprop
                DataMat(Ncom, Jcom) = BackSing2(Ncom, Jcom)
            Next Jcom
        Next Ncom
    End Sub  'End of MDatSet

    Private Sub SDatSet()
        ' -----  Sパラメータの配列確保
        Dim BackInt(Nspringb) As Integer, Ncom As Integer
        Dim BackSing2(Nspringb, 2) As Single
        For Ncom = 1 To Nspringb
            BackInt(Ncom) = KPspring(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                BackSing2(Ncom, Jc) = Cspring(Ncom, Jc)
            Next Jc
        Next Ncom
        ReDim KPspring(Nspring), Cspring(Nspring, 2)
        For Ncom = 1 To Nspringb
            KPspring(Ncom) = BackInt(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 2
                Cspring(Ncom, Jc) = BackSing2(Ncom, Jc)
            Next Jc
        Next Ncom
    End Sub   'End of SDatSet

    Private Sub SpecSet()

        ' The old title is kept so that a text edit alone also marks the data as changed.
        Dim Cha As String = Title
        Title = TextBox1.Text
        If Cha <> Title Then
            KdataChange = 1
        End If

        ' Val returns 0 for non-numeric text and reads only the leading number, so "12ab" gives
        ' 12.
        Nelem = Val(TextBox2.Text)
        Ndisc = Val(TextBox3.Text)

        If Nelemb <> Nelem Or Ndiscb <> Ndisc Then
            KdataChange = 1
        End If

        Nwheel = Val(TextBox4.Text)
        Nmat = Val(TextBox5.Text)

        If Nwheelb <> Nwheel Or Nmatb <> Nmat Then
            KdataChange = 1
        End If

        Nbound = Val(TextBox6.Text)
        Nspring = Val(TextBox7.Text)

        If Nboundb <> Nbound Or Nspringb <> Nspring Then
            KdataChange = 1
        End If

        Ndamp = Val(TextBox8.Text)
        If Ndampb <> Ndamp Then
            KdataChange = 1
        End If

        ' Arrays are only ever enlarged. A smaller count leaves the array at its old size, with
        ' rows beyond the count still holding earlier values.
        If Nelem > Nelemb Then
            Call EDatSet()
        End If
        If Ndisc > Ndiscb Then
            Call DiscDatSet()
        End If
        If Nwheel > Nwheelb Then
            Call WheelDatSet()
        End If

        If Nmat > Nmatb Then
            Call MDatSet()
        End If
        If Nbound > Nboundb Then
            Call BDatSet()
        End If
        If Nspring > Nspringb Then
            Call SDatSet()
        End If
        If Ndamp > Ndampb Then
            Call DampDatSet()
        End If

        ' The backups are updated only after the arrays are resized, so the next SpecSet copies
        ' the correct number of rows.
        Nelemb = Nelem
        Ndiscb = Ndisc
        Nwheelb = Nwheel     'V1.5
        Nmatb = Nmat
        Nboundb = Nbound
        Nspringb = Nspring
        Ndampb = Ndamp
    End Sub

    Private Sub WheelDatSet()
        ' -----  Wheel Dataの配列確保 (V2.0)
        Dim BackInt(Nwheelb) As Integer, Ncom As Integer
        Dim BackSing2(Nwheelb, 17) As Single
        For Ncom = 1 To Nwheelb
            BackInt(Ncom) = KPwheel(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 17
                BackSing2(Ncom, Jc) = WheelData(Ncom, Jc)
            Next Jc
        Next Ncom

        ReDim KPwheel(Nwheel), WheelData(Nwheel, 17)
        For Ncom = 1 To Nwheelb
            KPwheel(Ncom) = BackInt(Ncom)
            Dim Jc As Integer
            For Jc = 1 To 17
                WheelData(Ncom, Jc) = BackSing2(Ncom, Jc)
            Next Jc
        Next Ncom
    End Sub   'End of WheelDatSet

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The counts are applied and the arrays resized before RotFVDat2 opens.
        Call SpecSet()
        Dim RD2 As New RotFVDat2
        RD2.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without calling SpecSet, so the shared title and counts keep their previous values.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' SpecSet runs before the question, so edits are applied even when the user answers No and
        ' the form stays open.
        Call SpecSet()
        If MsgBox("ファイルへ保存しますか？", MsgBoxStyle.YesNo, "ファイル保存") = MsgBoxResult.Yes Then
            ' InOut is set to 1 before AnalDat6 is shown.
            InOut = 1
            Dim AD6 As New AnalDat6
            AD6.Show()
            Me.Close()
        End If
    End Sub

    Private Sub RotFVDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        TextBox2.Text = LTrim(Str(Nelem))
        TextBox3.Text = LTrim(Str(Ndisc))
        TextBox4.Text = LTrim(Str(Nwheel))   'V1.5
        TextBox5.Text = LTrim(Str(Nmat))
        TextBox6.Text = LTrim(Str(Nbound))
        TextBox7.Text = LTrim(Str(Nspring))
        TextBox8.Text = LTrim(Str(Ndamp))
        ' The backups are seeded from the loaded counts, so the first SpecSet compares against the
        ' values shown when the form opened.
        Nelemb = Nelem : Ndiscb = Ndisc : Nwheelb = Nwheel : Nmatb = Nmat 'V1.5
        Nboundb = Nbound : Nspringb = Nspring : Ndampb = Ndamp
    End Sub

End Class
