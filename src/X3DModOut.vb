Imports System.Globalization
Imports System.IO

''' <summary>
''' Writes the model as an X3D file: the shaft elements, rigid discs and rigid rings as cylinders
''' about the X axis, placed and sized as RotFVDraw.DataPrep draws them.
''' </summary>
Public Class X3DModOut

    ''' <summary>
    ''' Fz is the output path. It is derived from the model name on load and after choosing a model,
    ''' and it is overwritten by TextBox2 when the file is written.
    ''' </summary>
    Dim Fz As String

    ''' <summary>
    ''' One cylinder centred at x on the X axis. An X3D Cylinder lies along Y, so the Transform
    ''' turns it by -90° about Z onto X.
    ''' </summary>
    Private Sub CylinderOut(ByVal sw As StreamWriter, ByVal x As Single, ByVal length As Single, ByVal dia As Single, ByVal color As String)
        ' InvariantCulture keeps a decimal point in the attribute numbers whatever the locale. The
        ' radius is half the diameter, for example dia 0.3 gives radius 0.15, and 1.5707963 is π/2
        ' in radians.
        sw.WriteLine(String.Format(CultureInfo.InvariantCulture,
            "  <Transform translation='{0} 0 0' rotation='0 0 1 -1.5707963'><Shape>" &
            "<Appearance><Material diffuseColor='{3}'/></Appearance>" &
            "<Cylinder height='{1}' radius='{2}'/></Shape></Transform>", x, length, 0.5F * dia, color))
    End Sub

    Private Sub X3DFileOut()
        Dim N As Integer, k1 As Integer
        Dim sw As New StreamWriter(Fz)
        sw.WriteLine("<?xml version='1.0' encoding='UTF-8'?>")
        sw.WriteLine("<X3D profile='Interchange' version='3.3'>")
        sw.WriteLine(" <Scene>")
        ' 軸要素
        For N = 1 To Nelem
            ' An element is centred midway between its two nodes, and its length is the difference
            ' of their X values. For example, nodes at 0 and 0.3 give centre 0.15 and height 0.3.
            ' The diameter is material column 4.
            CylinderOut(sw, 0.5F * (Xdata(N) + Xdata(N + 1)), Xdata(N + 1) - Xdata(N), DataMat(NumMat(N), 4), "0.6 0.6 0.6")
        Next
        ' 剛性円板
        For N = 1 To Ndisc
            ' A disc is centred on its mounting node. Its height is DiscData column 4 and its
            ' diameter is column 2.
            CylinderOut(sw, Xdata(KPdisc(N)), DiscData(N, 4), DiscData(N, 2), "0 0.6 0")
        Next
        ' 剛性円輪
        For N = 1 To Nwheel
            k1 = KPwheel(N)
            ' The ring centre is shifted from the node by minus column 2 plus half of column 3.
            ' For example, a node at 0.45 with column 2 = 0.01 and column 3 = 0.02 gives centre
            ' 0.45, so the ring spans 0.44 to 0.46.
            CylinderOut(sw, Xdata(k1) - WheelData(N, 2) + 0.5F * WheelData(N, 3), WheelData(N, 3), WheelData(N, 8), "0 0 0.8")
        Next
        sw.WriteLine(" </Scene>")
        sw.WriteLine("</X3D>")
        sw.Close()
    End Sub

    ''' <summary>
    ''' The model is read again from the file named in TextBox1, so the X3D output reflects that
    ''' file rather than any data already in memory. A read failure clears KfileOK, reports the
    ''' error and keeps the form open without writing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        Fz = TextBox2.Text
        Dim IR As Integer = 0
        Try
            Call DfileInputU(Fm)
        Catch ex As Exception
            IR = -1
        End Try
        If IR < 0 Then
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Call X3DFileOut()
        MsgBox("X3Dファイルを出力しました。", MsgBoxStyle.OkOnly, "ファイル保存完了")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim strbuf4 As String = ""
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        ' Accepting a model also proposes an output name, the model name from FileName plus
        ' ".x3d". An empty name stops before that step.
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm = "" Then Exit Sub
            Call FileName(Fm, strbuf4)
            Fz = strbuf4 & ".x3d"
            TextBox2.Text = Fz
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim strbuf3 As String = ""
        ' Fz is rebuilt from the model name before the dialog opens, so the dialog suggests the
        ' model-based name and not one typed into TextBox2.
        If Fm <> "" Then
            Call FileName(Fm, strbuf3)
            Fz = strbuf3 & ".x3d"
        End If
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|X3Dファイル(*.x3d)|*.x3d"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fz
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fz = SaveFileDialog1.FileName
            TextBox2.Text = Fz
        End If
    End Sub

    Private Sub X3DModOut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strbuf3 As String = ""
        ' TmpFileIn is called only when no model is named. With no model at all, the output box is
        ' left empty.
        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
        If Fm <> "" Then
            Call FileName(Fm, strbuf3)
            Fz = strbuf3 & ".x3d"
            TextBox2.Text = Fz
        Else
            TextBox2.Text = ""
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
