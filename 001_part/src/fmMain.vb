Imports GarlaVik.WM.Net

Public Class fmMain
    Dim DT As DataTable
    Dim WaitForm As fmLoadData

    ''' <summary>
    ''' The loading form is shown before InitializeComponent so it stays visible while the main form
    ''' is built and the tips are parsed in Load.
    ''' </summary>
    Public Sub New()
        ScreenHeight = Screen.PrimaryScreen.WorkingArea.Height
        WaitForm = New fmLoadData()
        WaitForm.Show()
        WaitForm.Refresh()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The first record only creates the Title column and never becomes a row; every later record
    ''' becomes one row, its "§"-separated fields trimmed into columns by position, a column added
    ''' for each field beyond those the table has.
    ''' </summary>
    Public Sub GetTable(ByVal DataArray() As String)
        DT = New DataTable()
        Dim i, k As Integer
        Dim TmpColumn As DataColumn
        Dim TmpArray() As String
        Dim TmpRow As DataRow
        Dim TmpSite As Short

        For i = 0 To DataArray.Length - 1
            TmpArray = DataArray(i).Split(New [Char]() {"§"c})
            If i = 0 Then
                TmpColumn = New DataColumn()
                TmpColumn.ColumnName = "Title"
                DT.Columns.Add(TmpColumn)
            Else
                Do While DT.Columns.Count < TmpArray.Length
                    DT.Columns.Add()
                Loop
                TmpRow = DT.NewRow()
                For k = 0 To TmpArray.Length - 1
                    TmpRow(k) = TmpArray(k).Trim()
                Next
                DT.Rows.Add(TmpRow)
            End If
            ' Bar width is the share of records done times the form width less 2; record 5 of 10
            ' on a 240-wide form gives 0.5 × 238 = 119.
            TmpSite = ((i + 1) / DataArray.Length) * (WaitForm.Width - 2)

            ' The bar only grows, so the form repaints only when it widens.
            If TmpSite > WaitForm.Lbl_info.Width Then
                WaitForm.Lbl_info.Width = TmpSite
                WaitForm.Refresh()
            End If
        Next
    End Sub

    Private Sub fmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '加载广告
        AdManager.SetAppInfo("YOUR_APP_ID", "YOUR_APP_SECRET", False, 30000)

        ' Records in the resource text are separated by "☆".
        Me.GetTable(My.Resources.Note.b.Split(New [Char]() {"☆"c}))
        Dim TmpCount As Short
        For TmpCount = 0 To DT.Rows.Count - 1
            Dim TmpItem As ListViewItem = New ListViewItem()
            TmpItem.Text = DT.Rows(TmpCount)(0).ToString().Trim()
            ListView_Info.Items.Add(TmpItem)
        Next
        ' The reader shows tips through DV, so it must be set before the Query menu is used.
        DV = DT.DefaultView
        WaitForm.Close()

    End Sub

    Private Sub Btn_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Info.Click
        Dim TmpCount As Short
        Dim WaitForm As fmLoadData = New fmLoadData()
        WaitForm.Lbl_Title.Text() = "查询中，请稍候..."
        '一下两步很有必要，否则可能导致不出现控件
        WaitForm.Lbl_info.Width = WaitForm.Width - 2
        WaitForm.Show()
        WaitForm.Refresh()
        Try
            ' Doubling single quotes keeps the keyword inside the filter's string literal, and
            ' bracketing *, %, [ and ] makes them letters rather than wildcards; an error here is
            ' ignored and the list is rebuilt from the view as it stands.
            DV.RowFilter = "Title like'%" + System.Text.RegularExpressions.Regex.Replace(Txt_Info.Text.Trim().Replace("'", "''"), "[*%\[\]]", "[$0]") + "%'"
        Catch ex As Exception

        End Try
        ' The list is rebuilt from DV in order, so a list index equals a DV index, which the
        ' reader relies on.
        ListView_Info.Items.Clear()
        For TmpCount = 0 To DV.Count - 1
            Dim TmpItem As ListViewItem = New ListViewItem()
            TmpItem.Text = DV(TmpCount)("Title").ToString().Trim()
            ListView_Info.Items.Add(TmpItem)
        Next
        ' With no matches the Query menu is disabled, so the reader never opens on an empty view.
        If DV.Count() = 0 Then
            MenuItem_Query.Enabled = False
        Else
            MenuItem_Query.Enabled = True
        End If
        WaitForm.Close()
    End Sub


    Private Sub MenuItem_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Query.Click
        Dim FormTmp As fmShowInfo = New fmShowInfo()
        ' With no focused item TmpIndex stays 0, opening the first tip of the current view.
        If ListView_Info.FocusedItem IsNot Nothing Then
            FormTmp.TmpIndex = CShort(ListView_Info.FocusedItem.Index)
        End If
        FormTmp.ShowDialog()
        ' Disposing the reader stops its ad control's threads, which would outlive its window.
        FormTmp.Dispose()
    End Sub

    Private Sub MenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_About.Click
        Dim Form_About As fmAbout = New fmAbout()
        Form_About.ShowDialog()
    End Sub

    Private Sub MenuItem_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub
End Class
