<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmMain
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
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem_系统 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Query As System.Windows.Forms.MenuItem
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents MenuItem_About As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents ListView_Info As System.Windows.Forms.ListView
    Friend WithEvents Txt_Info As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Btn_Info As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem_Query = New System.Windows.Forms.MenuItem
        Me.MenuItem_系统 = New System.Windows.Forms.MenuItem
        Me.MenuItem_About = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Exit = New System.Windows.Forms.MenuItem
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Btn_Info = New System.Windows.Forms.Button
        Me.Txt_Info = New System.Windows.Forms.TextBox
        Me.ListView_Info = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem_Query)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem_系统)
        '
        'MenuItem_Query
        '
        Me.MenuItem_Query.Text = "查看"
        '
        'MenuItem_系统
        '
        Me.MenuItem_系统.MenuItems.Add(Me.MenuItem_About)
        Me.MenuItem_系统.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem_系统.MenuItems.Add(Me.MenuItem_Exit)
        Me.MenuItem_系统.Text = "系统"
        '
        'MenuItem_About
        '
        Me.MenuItem_About.Text = "关于系统"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'MenuItem_Exit
        '
        Me.MenuItem_Exit.Text = "退出系统"
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(0, 0)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(240, 0)
        Me.TabPage4.Text = "按线路"
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(0, 0)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(232, 0)
        Me.TabPage5.Text = "按站点"
        '
        'TabPage6
        '
        Me.TabPage6.Location = New System.Drawing.Point(0, 0)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(232, 0)
        Me.TabPage6.Text = "按起止站"
        '
        'Btn_Info
        '
        Me.Btn_Info.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Btn_Info.Location = New System.Drawing.Point(215, 0)
        Me.Btn_Info.Name = "Btn_Info"
        Me.Btn_Info.Size = New System.Drawing.Size(25, 26)
        Me.Btn_Info.TabIndex = 15
        Me.Btn_Info.Text = ">"
        '
        'Txt_Info
        '
        Me.Txt_Info.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Txt_Info.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Txt_Info.Location = New System.Drawing.Point(81, 0)
        Me.Txt_Info.Name = "Txt_Info"
        Me.Txt_Info.Size = New System.Drawing.Size(135, 26)
        Me.Txt_Info.TabIndex = 4
        '
        'ListView_Info
        '
        Me.ListView_Info.Columns.Add(Me.ColumnHeader1)
        Me.ListView_Info.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_Info.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.ListView_Info.FullRowSelect = True
        Me.ListView_Info.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Info.Location = New System.Drawing.Point(0, 0)
        Me.ListView_Info.Name = "ListView_Info"
        Me.ListView_Info.Size = New System.Drawing.Size(240, 268)
        Me.ListView_Info.TabIndex = 5
        Me.ListView_Info.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "我要搜索"
        Me.ColumnHeader1.Width = 213
        '
        'fmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Btn_Info)
        Me.Controls.Add(Me.Txt_Info)
        Me.Controls.Add(Me.ListView_Info)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "fmMain"
        Me.Text = "炒菜技巧"
        Me.ResumeLayout(False)

    End Sub

End Class
