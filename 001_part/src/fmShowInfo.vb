''' <summary>
''' Shows one row of the DV view that fmMain fills and filters, starting at TmpIndex, which the
''' caller sets before ShowDialog; the Next button walks the view and wraps around, and the combo
''' box sets the text's font size.
''' </summary>
Public Class fmShowInfo

    Public TmpIndex As Short = 0
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub fmShowInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '加载广告
        label_Info.BackColor = System.Drawing.Color.White
        ' The ad control takes the label's position and size.
        adControl1.Location = label_Info.Location
        adControl1.Size = label_Info.Size

        Cbo_FontSize.Text = 9
        ShowInfo(TmpIndex)
    End Sub

    Private Sub Cbo_FontSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_FontSize.SelectedIndexChanged
        Txt_Info.Font = New Font("Tahoma", CSng(Cbo_FontSize.Text()), FontStyle.Regular)
    End Sub

    Public Sub ShowInfo(ByVal myIndex As Short)
        Txt_Info.Text() = DV(myIndex)(0).ToString().Trim()
    End Sub
    Private Sub Btn_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Next.Click
        TmpIndex = TmpIndex + 1
        ' Wraps past the last row: with 3 rows, index 2 becomes 3, then 0.
        If TmpIndex = DV.Count() Then
            TmpIndex = 0
        End If
        ShowInfo(TmpIndex)
    End Sub

    Private Sub MenuItem_Return_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Return.Click
        Me.Close()
    End Sub
End Class
