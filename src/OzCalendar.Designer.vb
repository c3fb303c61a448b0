<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OzCalendar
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

    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents PD As System.Drawing.Printing.PrintDocument
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.PD = New System.Drawing.Printing.PrintDocument
        Me.SuspendLayout()
        '
        'PD
        '
        Me.PD.DocumentName = "Calendar"
        '
        'OzCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "OzCalendar"
        Me.Size = New System.Drawing.Size(228, 196)
        Me.ResumeLayout(False)

    End Sub

End Class
