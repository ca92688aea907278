<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmShowInfo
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
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem_Return As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Cbo_FontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_Next As System.Windows.Forms.Button
    Friend WithEvents Txt_Info As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem_Return = New System.Windows.Forms.MenuItem
        Me.Label2 = New System.Windows.Forms.Label
        Me.Cbo_FontSize = New System.Windows.Forms.ComboBox
        Me.Btn_Next = New System.Windows.Forms.Button
        Me.Txt_Info = New System.Windows.Forms.TextBox
        Me.adControl1 = New GarlaVik.WM.AdControl
        Me.label_Info = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem_Return)
        '
        'MenuItem_Return
        '
        Me.MenuItem_Return.Text = "返回"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 20)
        Me.Label2.Text = "字体大小"
        '
        'Cbo_FontSize
        '
        Me.Cbo_FontSize.Items.Add("9")
        Me.Cbo_FontSize.Items.Add("10")
        Me.Cbo_FontSize.Items.Add("11")
        Me.Cbo_FontSize.Items.Add("12")
        Me.Cbo_FontSize.Items.Add("13")
        Me.Cbo_FontSize.Items.Add("14")
        Me.Cbo_FontSize.Items.Add("15")
        Me.Cbo_FontSize.Items.Add("16")
        Me.Cbo_FontSize.Items.Add("17")
        Me.Cbo_FontSize.Items.Add("18")
        Me.Cbo_FontSize.Items.Add("19")
        Me.Cbo_FontSize.Items.Add("20")
        Me.Cbo_FontSize.Location = New System.Drawing.Point(66, 4)
        Me.Cbo_FontSize.Name = "Cbo_FontSize"
        Me.Cbo_FontSize.Size = New System.Drawing.Size(63, 22)
        Me.Cbo_FontSize.TabIndex = 11
        '
        'Btn_Next
        '
        Me.Btn_Next.Location = New System.Drawing.Point(176, 4)
        Me.Btn_Next.Name = "Btn_Next"
        Me.Btn_Next.Size = New System.Drawing.Size(61, 22)
        Me.Btn_Next.TabIndex = 13
        Me.Btn_Next.Text = "下一个"
        '
        'Txt_Info
        '
        Me.Txt_Info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Txt_Info.ForeColor = System.Drawing.Color.Blue
        Me.Txt_Info.Location = New System.Drawing.Point(3, 80)
        Me.Txt_Info.Multiline = True
        Me.Txt_Info.Name = "Txt_Info"
        Me.Txt_Info.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Txt_Info.Size = New System.Drawing.Size(234, 185)
        Me.Txt_Info.TabIndex = 16
        '
        'adControl1
        '
        Me.adControl1.BackColor = System.Drawing.Color.Gray
        Me.adControl1.ForeColor = System.Drawing.Color.White
        Me.adControl1.Location = New System.Drawing.Point(50, 37)
        Me.adControl1.Name = "adControl1"
        Me.adControl1.Size = New System.Drawing.Size(145, 34)
        Me.adControl1.TabIndex = 97
        Me.adControl1.Text = "adControl1"
        '
        'label_Info
        '
        Me.label_Info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label_Info.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.label_Info.ForeColor = System.Drawing.Color.Blue
        Me.label_Info.Location = New System.Drawing.Point(1, 29)
        Me.label_Info.Name = "label_Info"
        Me.label_Info.Size = New System.Drawing.Size(239, 48)
        Me.label_Info.Text = "更多精彩/商务合作" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "请加技术与服务QQ群:12345" & _
            "678" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.label_Info.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fmShowInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.adControl1)
        Me.Controls.Add(Me.label_Info)
        Me.Controls.Add(Me.Txt_Info)
        Me.Controls.Add(Me.Btn_Next)
        Me.Controls.Add(Me.Cbo_FontSize)
        Me.Controls.Add(Me.Label2)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "fmShowInfo"
        Me.Text = "炒菜技巧"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents adControl1 As GarlaVik.WM.AdControl
    Private WithEvents label_Info As System.Windows.Forms.Label
End Class
