''' <summary>
''' A Windows Forms window that, on load, moves to the left edge and centres vertically with integer
''' division, e.g. screen 320, height 100 gives Top 110.
''' </summary>
Public Class fmLoadData

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region

    Private Sub fmLoadData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = 0
        Me.Top = PubClass.ScreenHeight \ 2 - Me.Height \ 2
    End Sub
End Class
