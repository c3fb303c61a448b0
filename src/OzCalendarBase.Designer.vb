<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OzCalendarBase
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Ttl = New System.Windows.Forms.Label
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MI_m12 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m11 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m10 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m09 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m08 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m07 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m06 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m05 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m04 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m03 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m02 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_m01 = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.MI_p01 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p02 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p03 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p04 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p05 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p06 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p07 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p08 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p09 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p10 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p11 = New System.Windows.Forms.ToolStripMenuItem
        Me.MI_p12 = New System.Windows.Forms.ToolStripMenuItem
        Me.B_Prv = New System.Windows.Forms.Button
        Me.B_Nxt = New System.Windows.Forms.Button
        Me.PB = New System.Windows.Forms.PictureBox
        Me.L_Mes = New System.Windows.Forms.Label
        Me.L_Mes2 = New System.Windows.Forms.Label
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.PD = New System.Drawing.Printing.PrintDocument
        Me.CMS.SuspendLayout()
        CType(Me.PB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Ttl
        '
        Me.Ttl.AllowDrop = True
        Me.Ttl.BackColor = System.Drawing.Color.Blue
        Me.Ttl.ContextMenuStrip = Me.CMS
        Me.Ttl.Dock = System.Windows.Forms.DockStyle.Top
        Me.Ttl.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Ttl.ForeColor = System.Drawing.Color.White
        Me.Ttl.Location = New System.Drawing.Point(0, 0)
        Me.Ttl.Margin = New System.Windows.Forms.Padding(0)
        Me.Ttl.Name = "Ttl"
        Me.Ttl.Size = New System.Drawing.Size(150, 21)
        Me.Ttl.TabIndex = 0
        Me.Ttl.Text = "2000年00月"
        Me.Ttl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CMS
        '
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MI_m12, Me.MI_m11, Me.MI_m10, Me.MI_m09, Me.MI_m08, Me.MI_m07, Me.MI_m06, Me.MI_m05, Me.MI_m04, Me.MI_m03, Me.MI_m02, Me.MI_m01, Me.Sep1, Me.MI_p01, Me.MI_p02, Me.MI_p03, Me.MI_p04, Me.MI_p05, Me.MI_p06, Me.MI_p07, Me.MI_p08, Me.MI_p09, Me.MI_p10, Me.MI_p11, Me.MI_p12})
        Me.CMS.Name = "_CMS"
        Me.CMS.Size = New System.Drawing.Size(83, 538)
        '
        'MI_m12
        '
        Me.MI_m12.Name = "MI_m12"
        Me.MI_m12.Size = New System.Drawing.Size(82, 22)
        Me.MI_m12.Text = "1"
        '
        'MI_m11
        '
        Me.MI_m11.Name = "MI_m11"
        Me.MI_m11.Size = New System.Drawing.Size(82, 22)
        Me.MI_m11.Text = "2"
        '
        'MI_m10
        '
        Me.MI_m10.Name = "MI_m10"
        Me.MI_m10.Size = New System.Drawing.Size(82, 22)
        Me.MI_m10.Text = "3"
        '
        'MI_m09
        '
        Me.MI_m09.Name = "MI_m09"
        Me.MI_m09.Size = New System.Drawing.Size(82, 22)
        Me.MI_m09.Text = "4"
        '
        'MI_m08
        '
        Me.MI_m08.Name = "MI_m08"
        Me.MI_m08.Size = New System.Drawing.Size(82, 22)
        Me.MI_m08.Text = "5"
        '
        'MI_m07
        '
        Me.MI_m07.Name = "MI_m07"
        Me.MI_m07.Size = New System.Drawing.Size(82, 22)
        Me.MI_m07.Text = "6"
        '
        'MI_m06
        '
        Me.MI_m06.Name = "MI_m06"
        Me.MI_m06.Size = New System.Drawing.Size(82, 22)
        Me.MI_m06.Text = "7"
        '
        'MI_m05
        '
        Me.MI_m05.Name = "MI_m05"
        Me.MI_m05.Size = New System.Drawing.Size(82, 22)
        Me.MI_m05.Text = "8"
        '
        'MI_m04
        '
        Me.MI_m04.Name = "MI_m04"
        Me.MI_m04.Size = New System.Drawing.Size(82, 22)
        Me.MI_m04.Text = "9"
        '
        'MI_m03
        '
        Me.MI_m03.Name = "MI_m03"
        Me.MI_m03.Size = New System.Drawing.Size(82, 22)
        Me.MI_m03.Text = "10"
        '
        'MI_m02
        '
        Me.MI_m02.Name = "MI_m02"
        Me.MI_m02.Size = New System.Drawing.Size(82, 22)
        Me.MI_m02.Text = "11"
        '
        'MI_m01
        '
        Me.MI_m01.Name = "MI_m01"
        Me.MI_m01.Size = New System.Drawing.Size(82, 22)
        Me.MI_m01.Text = "12"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(79, 6)
        '
        'MI_p01
        '
        Me.MI_p01.Name = "MI_p01"
        Me.MI_p01.Size = New System.Drawing.Size(82, 22)
        Me.MI_p01.Text = "1"
        '
        'MI_p02
        '
        Me.MI_p02.Name = "MI_p02"
        Me.MI_p02.Size = New System.Drawing.Size(82, 22)
        Me.MI_p02.Text = "2"
        '
        'MI_p03
        '
        Me.MI_p03.Name = "MI_p03"
        Me.MI_p03.Size = New System.Drawing.Size(82, 22)
        Me.MI_p03.Text = "3"
        '
        'MI_p04
        '
        Me.MI_p04.Name = "MI_p04"
        Me.MI_p04.Size = New System.Drawing.Size(82, 22)
        Me.MI_p04.Text = "4"
        '
        'MI_p05
        '
        Me.MI_p05.Name = "MI_p05"
        Me.MI_p05.Size = New System.Drawing.Size(82, 22)
        Me.MI_p05.Text = "5"
        '
        'MI_p06
        '
        Me.MI_p06.Name = "MI_p06"
        Me.MI_p06.Size = New System.Drawing.Size(82, 22)
        Me.MI_p06.Text = "6"
        '
        'MI_p07
        '
        Me.MI_p07.Name = "MI_p07"
        Me.MI_p07.Size = New System.Drawing.Size(82, 22)
        Me.MI_p07.Text = "7"
        '
        'MI_p08
        '
        Me.MI_p08.Name = "MI_p08"
        Me.MI_p08.Size = New System.Drawing.Size(82, 22)
        Me.MI_p08.Text = "8"
        '
        'MI_p09
        '
        Me.MI_p09.Name = "MI_p09"
        Me.MI_p09.Size = New System.Drawing.Size(82, 22)
        Me.MI_p09.Text = "9"
        '
        'MI_p10
        '
        Me.MI_p10.Name = "MI_p10"
        Me.MI_p10.Size = New System.Drawing.Size(82, 22)
        Me.MI_p10.Text = "10"
        '
        'MI_p11
        '
        Me.MI_p11.Name = "MI_p11"
        Me.MI_p11.Size = New System.Drawing.Size(82, 22)
        Me.MI_p11.Text = "11"
        '
        'MI_p12
        '
        Me.MI_p12.Name = "MI_p12"
        Me.MI_p12.Size = New System.Drawing.Size(82, 22)
        Me.MI_p12.Text = "12"
        '
        'B_Prv
        '
        Me.B_Prv.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.B_Prv.Location = New System.Drawing.Point(4, 3)
        Me.B_Prv.Name = "B_Prv"
        Me.B_Prv.Size = New System.Drawing.Size(17, 16)
        Me.B_Prv.TabIndex = 9
        Me.B_Prv.TabStop = False
        Me.B_Prv.Text = "<"
        Me.TT.SetToolTip(Me.B_Prv, "前の月")
        Me.B_Prv.UseVisualStyleBackColor = True
        '
        'B_Nxt
        '
        Me.B_Nxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Nxt.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.B_Nxt.Location = New System.Drawing.Point(131, 3)
        Me.B_Nxt.Name = "B_Nxt"
        Me.B_Nxt.Size = New System.Drawing.Size(17, 16)
        Me.B_Nxt.TabIndex = 10
        Me.B_Nxt.TabStop = False
        Me.B_Nxt.Text = ">"
        Me.TT.SetToolTip(Me.B_Nxt, "次の月")
        Me.B_Nxt.UseVisualStyleBackColor = True
        '
        'PB
        '
        Me.PB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB.Location = New System.Drawing.Point(0, 21)
        Me.PB.Margin = New System.Windows.Forms.Padding(0)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(150, 129)
        Me.PB.TabIndex = 11
        Me.PB.TabStop = False
        '
        'L_Mes
        '
        Me.L_Mes.AutoSize = True
        Me.L_Mes.Location = New System.Drawing.Point(46, 79)
        Me.L_Mes.Margin = New System.Windows.Forms.Padding(0)
        Me.L_Mes.Name = "L_Mes"
        Me.L_Mes.Padding = New System.Windows.Forms.Padding(1)
        Me.L_Mes.Size = New System.Drawing.Size(13, 14)
        Me.L_Mes.TabIndex = 12
        Me.L_Mes.Text = "L"
        Me.L_Mes.Visible = False
        '
        'L_Mes2
        '
        Me.L_Mes2.AutoSize = True
        Me.L_Mes2.Location = New System.Drawing.Point(70, 69)
        Me.L_Mes2.Margin = New System.Windows.Forms.Padding(0)
        Me.L_Mes2.Name = "L_Mes2"
        Me.L_Mes2.Padding = New System.Windows.Forms.Padding(1)
        Me.L_Mes2.Size = New System.Drawing.Size(13, 14)
        Me.L_Mes2.TabIndex = 13
        Me.L_Mes2.Text = "L"
        Me.L_Mes2.Visible = False
        '
        'PD
        '
        Me.PD.DocumentName = "Calendar"
        '
        'OzCalendarBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.L_Mes2)
        Me.Controls.Add(Me.L_Mes)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.B_Nxt)
        Me.Controls.Add(Me.B_Prv)
        Me.Controls.Add(Me.Ttl)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "OzCalendarBase"
        Me.CMS.ResumeLayout(False)
        CType(Me.PB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Ttl As System.Windows.Forms.Label
    Friend WithEvents B_Prv As System.Windows.Forms.Button
    Friend WithEvents B_Nxt As System.Windows.Forms.Button
    Friend WithEvents PB As System.Windows.Forms.PictureBox
    Friend WithEvents L_Mes As System.Windows.Forms.Label
    Friend WithEvents L_Mes2 As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MI_m12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m09 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m08 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m07 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_m01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MI_p01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p07 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p08 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p09 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MI_p12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PD As System.Drawing.Printing.PrintDocument
End Class
