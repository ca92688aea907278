''' <summary>
''' The tip reader's jobs, through its forms as the program opens them. Each test pumps the
''' messages of its own thread, which the forms and the ad control run on.
''' </summary>
Public Class ReaderTests
    ' The tips as the resource holds them: the first record is the header.
    Private Shared ReadOnly Records() As String = Global.炒菜技巧.My.Resources.Note.b.Split("☆"c)

    ''' <summary>
    ''' Runs this thread's message loop for the given time so that forms, timers and the ad control
    ''' can handle their queued messages; the 10 ms sleep keeps the loop from spinning, and the loop
    ''' body runs once even for zero.
    ''' </summary>
    Private Shared Sub Pump(ByVal milliseconds As Integer)
        Dim ending As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < ending
    End Sub

    ''' <summary>
    ''' Shows a new main form and pumps for 100 ms so that it finishes loading its tips before a
    ''' test reads the list.
    ''' </summary>
    Private Shared Function OpenMain() As fmMain
        Dim main As New fmMain()
        main.Show()
        Pump(100)
        Return main
    End Function

    ''' <summary>
    ''' Opens the dialog of type T with its menu item as the user does, runs action on it from a
    ''' timer of the dialog's own loop and closes it with its 返回 menu; answers whether 返回 closed
    ''' it. A failure inside is thrown once the dialog is closed, so no test waits on an open one.
    ''' </summary>
    Private Shared Function OpenDialog(Of T As Form)(ByVal opener As MenuItem, ByVal action As Action(Of T), ByVal returnItem As Func(Of T, MenuItem)) As Boolean
        ' Both flags are written by the tick handler and read only after the opener's click
        ' returns, which happens once the dialog has closed.
        Dim failure As Exception = Nothing
        Dim closed As Boolean = False
        Dim timer As New Timer()
        timer.Interval = 50
        ' The timer starts before the click because the click returns only when the dialog closes,
        ' so the action can only run from ticks inside the dialog's own loop.
        AddHandler timer.Tick, Sub()
                                   Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   ' The dialog can be in OpenForms before it is shown, so the
                                   ' handler acts only once it is visible.
                                   If dialog IsNot Nothing AndAlso dialog.Visible Then
                                       ' Stopping first keeps a later tick from running the action
                                       ' a second time on the same dialog.
                                       timer.Stop()
                                       Try
                                           action(dialog)
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       returnItem(dialog).PerformClick()
                                       ' This records whether 返回 alone hid the dialog; Close then
                                       ' runs anyway, so the opener's click still returns when 返回
                                       ' fails.
                                       closed = Not dialog.Visible
                                       dialog.Close()
                                   End If
                               End Sub
        timer.Start()
        opener.PerformClick()
        If failure IsNot Nothing Then
            Throw New Exception("In the dialog", failure)
        End If
        Return closed
    End Function

    Private Shared Sub Search(ByVal main As fmMain, ByVal word As String)
        main.Txt_Info.Text = word
        main.Btn_Info.PerformClick()
    End Sub

    Private Shared Function Listed(ByVal main As fmMain) As String()
        Return main.ListView_Info.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    <Fact>
    Public Sub Start_GrowsTheLoadingBar_ThenListsOneLinePerTip()
        ' Creating the main form already shows the loading form, before Show is called.
        Dim main As New fmMain()
        Dim loading As fmLoadData = Application.OpenForms.OfType(Of fmLoadData)().Single()
        Assert.True(loading.Visible)
        Assert.Equal(3, loading.Lbl_info.Width)
        main.Show()
        Pump(100)
        ' Once loading ends, the bar has grown from 3 pixels to 2 pixels short of the loading
        ' form's width.
        Assert.Equal(loading.Width - 2, loading.Lbl_info.Width)
        Assert.False(loading.Visible)
        ' Each record after the header, trimmed, gives one list line, in the resource's order.
        Assert.Equal(Records.Skip(1).Select(Function(tip) tip.Trim()).ToArray(), Listed(main))
        main.Dispose()
    End Sub

    <Fact>
    Public Sub GetTable_HeaderOnlyNamesTheColumn_EveryTipIsTrimmed_FieldsFillColumnsByPosition()
        Dim main As fmMain = OpenMain()
        Assert.Equal("Title", DV.Table.Columns.Cast(Of DataColumn)().Single().ColumnName)
        Assert.Equal(Records.Length - 1, DV.Count)
        Assert.Equal(Records(1).Trim(), DV(0)(0))
        ' The untrimmed record differs from the stored one, which shows that the table holds
        ' trimmed text.
        Assert.NotEqual(Records(1), DV(0)(0))
        ' A tip of more fields than the table has columns gets the columns it needs.
        main.GetTable({"Title", "炒青菜§ 大火快炒 "})
        ' DT is read by reflection because the field is not public.
        Dim table As DataTable = GetType(fmMain).GetField("DT", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main)
        ' The record splits on § into "炒青菜" and " 大火快炒 ", and trimming gives the two expected
        ' cells.
        Assert.Equal({"炒青菜", "大火快炒"}, table.Rows(0).ItemArray.Cast(Of String)())
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Search_KeepsOnlyTheTipsWithTheWord()
        Dim main As fmMain = OpenMain()
        Search(main, "鸡蛋")
        Dim found As String() = Listed(main)
        ' The upper bound, one less than the number of tips, proves that the search dropped at
        ' least one tip.
        Assert.InRange(found.Length, 2, Records.Length - 2)
        Assert.All(found, Sub(tip) Assert.Contains("鸡蛋", tip))
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Search_QuoteIsALetter_NoMatchDisablesQuery_EmptyWordListsAllAgain()
        Dim main As fmMain = OpenMain()
        ' The quote is matched as an ordinary letter: the search raises no error and finds
        ' nothing, because no tip contains this text.
        Search(main, "鸡'蛋")
        Assert.Empty(Listed(main))
        Assert.False(main.MenuItem_Query.Enabled)
        Search(main, "")
        ' An empty word lifts the filter and lists every tip again.
        Assert.Equal(Records.Length - 1, Listed(main).Length)
        Assert.True(main.MenuItem_Query.Enabled)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Query_OpensTheSelectedTip_NextMovesOn_ReturnCloses()
        Dim main As fmMain = OpenMain()
        ' List item 1 is the second tip, which is Records(2), because Records(0) is the header.
        main.ListView_Info.Items(1).Focused = True
        Dim shown As New List(Of String)
        Dim reader As fmShowInfo = Nothing
        Assert.True(OpenDialog(Of fmShowInfo)(main.MenuItem_Query, Sub(dialog)
                                                                         reader = dialog
                                                                         shown.Add(dialog.Txt_Info.Text)
                                                                         dialog.Btn_Next.PerformClick()
                                                                         shown.Add(dialog.Txt_Info.Text)
                                                                     End Sub, Function(dialog) dialog.MenuItem_Return))
        Assert.Equal({Records(2).Trim(), Records(3).Trim()}, shown.ToArray())
        ' Closing with 返回 also disposes the reader.
        Assert.True(reader.IsDisposed)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Reader_OnTheFirstTipWithNoneSelected_WrapsPastTheLastOfTheSearch_SizesItsFont()
        Dim main As fmMain = OpenMain()
        Search(main, "鸡蛋")
        Dim found As String() = Listed(main)
        Dim shown As New List(Of String)
        Dim sizes As New List(Of Single)
        OpenDialog(Of fmShowInfo)(main.MenuItem_Query, Sub(dialog)
                                                           shown.Add(dialog.Txt_Info.Text)
                                                           ' With three tips found, the clicks move to 1, then
                                                           ' 2, then wrap back to 0, so after found.Length
                                                           ' clicks the reader is back on the first tip.
                                                           For i As Integer = 1 To found.Length
                                                               dialog.Btn_Next.PerformClick()
                                                           Next
                                                           shown.Add(dialog.Txt_Info.Text)
                                                           sizes.Add(dialog.Txt_Info.Font.Size)
                                                           ' The last font-size choice is expected to give 20
                                                           ' points, up from the default of 9.
                                                           dialog.Cbo_FontSize.SelectedIndex = dialog.Cbo_FontSize.Items.Count - 1
                                                           sizes.Add(dialog.Txt_Info.Font.Size)
                                                       End Sub, Function(dialog) dialog.MenuItem_Return)
        Assert.Equal({found(0), found(0)}, shown.ToArray())
        Assert.Equal({9.0F, 20.0F}, sizes.ToArray())
        main.Dispose()
    End Sub

    <Fact>
    Public Sub About_ShowsTheAboutText_ReturnCloses()
        Dim main As fmMain = OpenMain()
        Dim text As String = Nothing
        ' The About dialog must close through 返回 and show the program's name.
        Assert.True(OpenDialog(Of fmAbout)(main.MenuItem_About, Sub(dialog) text = dialog.Label1.Text, Function(dialog) dialog.MenuItem_Return))
        Assert.Contains("炒菜技巧", text)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Exit_EndsTheProgram()
        Dim main As New fmMain()
        Dim ticks As Integer = 0
        Dim timer As New Timer()
        timer.Interval = 200
        ' The second tick ends a program that the first did not.
        AddHandler timer.Tick, Sub()
                                   ticks += 1
                                   If ticks = 1 Then main.MenuItem_Exit.PerformClick() Else main.Close()
                               End Sub
        timer.Start()
        ' Run returns only once the main form is closed, so ticks stays at 1 when the Exit menu
        ' ends the program on the first tick.
        Application.Run(main)
        ' Stopping the timer keeps it from ticking during the message pumps of later tests.
        timer.Stop()
        Assert.Equal(1, ticks)
    End Sub
End Class
