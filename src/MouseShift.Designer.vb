<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MouseShift
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 16)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(456, 264)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "［マウスによる操作］" & vbCrLf & vbCrLf & _
            "・マウスドラッグ矩形により部分拡大できます（前の描画で元に戻ります）。" & vbCrLf & _
            "・Shift＋マウスドラッグにより回転できます。" & vbCrLf & _
            "　　図の上端・下端付近のドラッグ：Ｚ軸回りの回転" & vbCrLf & _
            "　　図の左端・右端付近のドラッグ：Ｘ軸回りの回転" & vbCrLf & _
            "　　その他の位置のドラッグ：視線回りの回転" & vbCrLf & _
            "・マウス中ボタンにより移動、ホイールにより拡大・縮小できます" & vbCrLf & _
            "　（変位図、応力図）。" & vbCrLf & _
            "・マウス右クリックで節点の変位値を表示できます" & vbCrLf & _
            "　（変位図、ESCキーで解除）。" & vbCrLf & _
            "・ホームはＺ軸回り、Ｘ軸回り各30°回転の最初の図に戻ります。"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.Location = New System.Drawing.Point(204, 296)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "閉じる"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'MouseShift
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(488, 336)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "MouseShift"
        Me.Text = "マウス操作の説明"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
