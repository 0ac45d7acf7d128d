' Lets the user pick a data file in a dialog. Depending on the shared mode InOut, it then loads
' the file (0), writes the current model to it (1) or imports a RotatVib file (2), all from the
' form's Load event, and then the form closes itself. Load first resets the shared flag KfileOK to
' 0, and the dialogs' FileOk handlers set it to 1, so a cancelled dialog skips all file work; the
' loaders set it back to 0 on failure. After a successful step the chosen name is added to the
' recent-file list unless it equals UFileA(1), and TmpFileOut is called. RotatVibFileInU reads the
' import file's header counts, resizes the shared model arrays and fills them section by section.
Option Explicit On
Public Class AnalDat6

    ''' <summary>
    ''' A failure in DfileInputU sets KfileOK to 0, which makes Load skip the recent-file update,
    ''' and then closes the form. KdataChange is cleared only when the read succeeds.
    ''' </summary>
    Private Sub DfileIn()

        Dim fx1, fxx As String

        fx1 = ""

        If (KdataBackup > 0) Then 'バックアップファイルの処理
            Call FileName(Fm, fx1)
            fx1 = fx1 + ".bak"
            ' An older backup is deleted first because File.Copy without the overwrite argument
            ' throws when the target already exists.
            If (System.IO.File.Exists(fx1) = True) Then
                System.IO.File.Delete(fx1)
            End If
            System.IO.File.Copy(Fm, fx1)
        End If

        Dim kk As Integer = 0
        Try
            Call DfileInputU(Fm)
            KdataChange = 0
        Catch ex As Exception
            kk = -1
        End Try
        If (kk < 0) Then
            KfileOK = 0
            fxx = "入力データファイルを読み込めません！"
            MsgBox(fxx, MsgBoxStyle.OkOnly, "ファイルエラー")
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Imports through RotatVibFileInU, then on success sets KdataChange to 1, unlike DfileIn. It
    ''' also points Fm at the FileName result plus "FV.dat", so the recent-file entry added by Load
    ''' and later saves use that name, not the file that was read.
    ''' </summary>
    Private Sub DfileIn2()
        Dim fx1, fxx As String

        fx1 = ""

        Call FileName(Fm, fx1)

        Dim kk As Integer = 0
        Try
            Call RotatVibFileInU(Fm)
            KdataChange = 1
            Fm = fx1 + "FV.dat"
        Catch ex As Exception
            kk = -1
        End Try
        If (kk < 0) Then
            KfileOK = 0
            fxx = "入力データファイルを読み込めません！"
            MsgBox(fxx, MsgBoxStyle.OkOnly, "ファイルエラー")
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Reads a comma-separated RotatVib file: a signature line, the title, nine count lines whose
    ''' value is in field 1, then one section per item type with one item per line. The disc, wheel,
    ''' boundary, spring and damper sections have a header line only when their count is above zero;
    ''' the element, coordinate and material sections always have one. A missing line makes Split
    ''' fail on Nothing, and a non-numeric field makes CInt or CSng throw; either exception reaches
    ''' DfileIn2's handler.
    ''' </summary>
    Private Sub RotatVibFileInU(ByVal fxx As String)

        Dim sr As System.IO.StreamReader
        Dim strData As String
        Dim strarr() As String

        Dim i, j, k, mpropb As Integer

        'ファイルストリーム作成
        sr = New System.IO.StreamReader(fxx)

        Try
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            ' On a wrong first or second field, the reader is closed and the sub throws with no
            ' counts or arrays changed, so the caller neither renames Fm nor lists the file.
            If (strarr(0) <> "プログラム名") Then
                MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
                sr.Close()
                Throw New System.IO.InvalidDataException(strarr(0))
            End If

            If (strarr(1) <> "RotatVib") Then
                MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
                sr.Close()
                Throw New System.IO.InvalidDataException(strarr(1))
            End If

            strData = sr.ReadLine
            Title = strData
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Nelem = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Ndisc = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Nwheel = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Nmat = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Nbound = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Nspring = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Ndamp = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            Ndim = CInt(strarr(1))
            strData = sr.ReadLine
            strarr = strData.Split(New Char() {","c})
            mpropb = CInt(strarr(1))
            ' As in DfileInputU, Mprop is always 5; the file's count only decides how many material
            ' columns are read.
            Mprop = 5

            ' ReDim replaces the previous model's arrays with zeroed ones used from index 1. A
            ' failure after this point leaves counts and arrays partly from the new file.
            ReDim NumMat(Nelem)
            ReDim DataElem(Nelem, 4)
            ReDim Xdata(Nelem + 1)
            ReDim KPdisc(Ndisc)
            ReDim DiscData(Ndisc, 8)
            ReDim KPwheel(Nwheel)
            ReDim WheelData(Nwheel, 17)
            ReDim DataMat(Nmat, Mprop)
            ReDim Nrest(Nbound)
            ReDim Jdirect(Nbound, 2)
            ReDim KPspring(Nspring)
            ReDim Cspring(Nspring, 2)
            ReDim KPdamp(Ndamp)
            ReDim Cdamp(Ndamp, 2)

            strData = sr.ReadLine 'ヘッダーのスキップ
            For i = 1 To Nelem
                strData = sr.ReadLine
                strarr = strData.Split(New Char() {","c})
                NumMat(i) = CInt(strarr(1))
            Next i
            strData = sr.ReadLine 'ヘッダーのスキップ
            ' There is one more coordinate than there are elements: with Nelem 3, four rows fill
            ' Xdata(1) to Xdata(4).
            For i = 1 To Nelem + 1
                strData = sr.ReadLine
                strarr = strData.Split(New Char() {","c})
                Xdata(i) = CSng(strarr(1))
            Next i
            If (Ndisc > 0) Then
                strData = sr.ReadLine 'ヘッダーのスキップ
                For j = 1 To Ndisc
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    KPdisc(j) = CInt(strarr(1))
                    ' Fields 2 to 5 fill DiscData columns 1 to 4; columns 5 to 8 stay zero from
                    ' the ReDim.
                    For i = 1 To 4
                        DiscData(j, i) = CSng(strarr(i + 1))
                    Next i
                Next j
            End If
            If (Nwheel > 0) Then
                strData = sr.ReadLine 'ヘッダーのスキップ
                ' Each wheel takes five lines: a line with the node number in field 3, then a
                ' header and a row of seven values (from field 0) for columns 1 to 7, then a
                ' header and a row of six values for columns 8 to 13. Columns 14 to 17 stay zero.
                For j = 1 To Nwheel
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    KPwheel(j) = CInt(strarr(3))
                    strData = sr.ReadLine 'ヘッダーのスキップ
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    For i = 1 To 7
                        WheelData(j, i) = CSng(strarr(i - 1))
                    Next i
                    strData = sr.ReadLine 'ヘッダーのスキップ
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    For i = 8 To 13
                        WheelData(j, i) = CSng(strarr(i - 8))
                    Next i
                Next j
            End If
            strData = sr.ReadLine 'ヘッダーのスキップ
            For j = 1 To Nmat
                strData = sr.ReadLine
                strarr = strData.Split(New Char() {","c})
                ' The file's count mpropb sets how many fields, from field 1, are read per
                ' material: with mpropb 3, DataMat(j,1) to DataMat(j,3) are filled and columns 4
                ' and 5 stay zero.
                For i = 1 To mpropb
                    DataMat(j, i) = CSng(strarr(i))
                Next i
            Next j

            If (Nbound > 0) Then
                strData = sr.ReadLine 'ヘッダーのスキップ
                For j = 1 To Nbound
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    ' Field 1 is the restrained node, and fields 2 and 3 are its two direction
                    ' values.
                    Nrest(j) = CInt(strarr(1))
                    Jdirect(j, 1) = CInt(strarr(2))
                    Jdirect(j, 2) = CInt(strarr(3))
                Next j
            End If
            If (Nspring > 0) Then
                strData = sr.ReadLine 'ヘッダーのスキップ
                For k = 1 To Nspring
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    KPspring(k) = CInt(strarr(1))
                    Cspring(k, 1) = CSng(strarr(2))
                    Cspring(k, 2) = CSng(strarr(3))
                Next k
            End If
            If (Ndamp > 0) Then
                strData = sr.ReadLine 'ヘッダーのスキップ
                For k = 1 To Ndamp
                    strData = sr.ReadLine
                    strarr = strData.Split(New Char() {","c})
                    KPdamp(k) = CInt(strarr(1))
                    Cdamp(k, 1) = CSng(strarr(2))
                    Cdamp(k, 2) = CSng(strarr(3))
                Next k
            End If
        Finally
            ' Runs on every path, including after the signature checks and any conversion
            ' exception, so the file is never left open.
            sr.Close()
        End Try

        ' The Ndim read from the header is replaced by 8 once reading ends.
        Ndim = 8

    End Sub
    ''' <summary>
    ''' Runs only when the user confirms a file; cancelling leaves KfileOK at the 0 set in Load. The
    ''' save dialog's handler works the same way.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim fxx As String

        ' With no current name, TmpFileIn is called before either dialog uses Fm as its initial
        ' file name.
        If (Fm = "") Then
            Call TmpFileIn()
        End If
        KfileOK = 0
        If (InOut = 0 Or InOut = 2) Then 'データファイル確認
            fxx = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            With OpenFileDialog1
                .Filter = fxx
                .FilterIndex = 2
                .FileName = Fm
            End With
            OpenFileDialog1.ShowDialog()
            If (KfileOK > 0) Then
                Fm = OpenFileDialog1.FileName
                Try
                    ' Opening and closing a reader checks that the file can be read before any
                    ' parsing. On failure KfileOK becomes 0, so the branch below is skipped.
                    Dim fr As New System.IO.StreamReader(Fm)
                    fr.Close()
                Catch ex As Exception
                    KfileOK = 0
                    fxx = "指定されたデータファイルが開けません！"
                    MsgBox(fxx, MsgBoxStyle.OkOnly, "オープンエラー")
                    Me.Close()
                End Try
            End If
        Else 'あらたなデータファイル作成
            fxx = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            With SaveFileDialog1
                .Filter = fxx
                .FilterIndex = 2
                .FileName = Fm
                .CreatePrompt = True        'ファイルが存在しないときに、作成するか尋ねるメッセージボックス
                .OverwritePrompt = True     '既に存在するファイル名を指定したときに警告メッセージを表示
            End With
            SaveFileDialog1.ShowDialog()
            If (KfileOK > 0) Then
                Fm = SaveFileDialog1.FileName
            End If
        End If
        If (KfileOK > 0) Then    'データファイル種別により分岐
            Select Case InOut
                Case 0 'データ入力
                    DfileIn()
                Case 1 'データ出力
                    ' After writing, the model matches the file, so KdataChange is cleared.
                    DfileOutU(Fm)
                    KdataChange = 0
                Case 2 'データ入力
                    Call DfileIn2()
            End Select
            ' UFileA(0) carries the new name into UFileAddA. A file equal to UFileA(1), or one
            ' that failed to load (KfileOK 0), skips the update.
            If (KfileOK > 0 And Fm <> UFileA(1)) Then
                UFileA(0) = Fm
                Call UFileAddA()
                KnewUFileA = 1
            End If
            Fy = ""
            Call TmpFileOut()
        End If
        ' The form closes on every path, whether the dialog was confirmed, cancelled or failed.
        Me.Close()

    End Sub

End Class
