<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmLoadData
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lbl_info = New System.Windows.Forms.Label()
        Me.Lbl_Title = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lbl_info
        '
        Me.Lbl_info.BackColor = System.Drawing.Color.Blue
        Me.Lbl_info.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Lbl_info.ForeColor = System.Drawing.Color.Blue
        Me.Lbl_info.Location() = New System.Drawing.Point(1, 1)
        Me.Lbl_info.Name = "Lbl_info"
        Me.Lbl_info.Size() = New System.Drawing.Size(3, 32)
        Me.Lbl_info.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Lbl_Title
        '
        Me.Lbl_Title.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Lbl_Title.ForeColor = System.Drawing.Color.Black
        Me.Lbl_Title.Location() = New System.Drawing.Point(31, 7)
        Me.Lbl_Title.Name = "Lbl_Title"
        Me.Lbl_Title.Size() = New System.Drawing.Size(185, 22)
        Me.Lbl_Title.Text = "正在加载数据..."
        Me.Lbl_Title.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fmLoadData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 35)
        Me.Controls.Add(Me.Lbl_Title)
        Me.Controls.Add(Me.Lbl_info)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimizeBox = False
        Me.Name = "fmLoadData"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lbl_info As System.Windows.Forms.Label
    Friend WithEvents Lbl_Title As System.Windows.Forms.Label
End Class
