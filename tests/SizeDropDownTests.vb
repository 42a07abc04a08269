''' <summary>
''' A SizeDropDown on a shown form, picked from, typed into and left.
''' </summary>
Public Class SizeDropDownTests
    Private log As New List(Of String)
    Private sizes As New SizeDropDown
    ''' <summary>
    ''' The combo is the control's first child; the tests read its items and text directly.
    ''' </summary>
    Private combo As ComboBox = CType(sizes.Controls(0), ComboBox)

    ''' <summary>
    ''' Subscribing in the constructor means every test sees all four events.
    ''' </summary>
    Public Sub New()
        AddHandler sizes.SelectedSizeSetByClick, Sub(s, v) log.Add("set by click " & v)
        AddHandler sizes.SelectedSizeChangedByClick, Sub(s, v) log.Add("changed by click " & v)
        AddHandler sizes.SelectedSizeSetByProperty, Sub(s, v) log.Add("set by property " & v)
        AddHandler sizes.SelectedSizeChangedByProperty, Sub(s, v) log.Add("changed by property " & v)
    End Sub

    ''' <summary>Replaces the text in the focused combo with what xdotool types.</summary>
    Private Function Typed(ByVal keys As String) As List(Of String)
        log.Clear()
        Xdo("key ctrl+a " & keys)
        ' The same list is returned, not a copy, so later assertions on log also see events raised
        ' after this call.
        Return log
    End Function

    <Fact>
    Sub ListHoldsWholeStepsThenSpacedSizesAndRebuildsKeepingText()
        ' By default, whole steps run from 2 to 12 (indices 0 to 10), then steps of 2 from 14 to
        ' 72 (30 more), making 41 items.
        Assert.Equal(41, combo.Items.Count)
        Assert.Equal({2.0F, 3.0F, 12.0F, 14.0F, 16.0F, 72.0F}, {combo.Items(0), combo.Items(1), combo.Items(10), combo.Items(11), combo.Items(12), combo.Items(40)})
        sizes.SizeIncrement = 0
        sizes.SizeEnd = -4
        sizes.SizeStart = 0
        ' After an increment of 0, a negative end and a start of 0, the list still holds its 41
        ' items.
        Assert.Equal(41, combo.Items.Count)
        sizes.SelectedFontSize = 30
        sizes.SizeStart = 10
        sizes.SizeEnd = 20
        sizes.SizeIncrement = 5
        ' With start 10, end 20 and increment 5, the list is 10, 11, 12, then 15 and 20. The typed
        ' 30 stays in the text even though it is not listed.
        Assert.Equal({10.0F, 11.0F, 12.0F, 15.0F, 20.0F}, combo.Items.Cast(Of Single))
        Assert.Equal("30", combo.Text)
    End Sub

    <Fact>
    Sub PickingFromTheListCommitsTheSize()
        Using Ui.Show(sizes)
            Click(sizes)
            ' Clicking near the right edge hits the drop-down arrow and opens the list.
            MoveTo(sizes, sizes.Width - 5, sizes.Height \ 2)
            Xdo("click 1")
            ' The fourth item of the list that drops below the combo: 5.
            MoveTo(sizes, 20, sizes.Height + 3 * combo.ItemHeight + combo.ItemHeight \ 2 + 1)
            Xdo("click 1")
            Assert.Equal({"set by click 5", "changed by click 5"}, log)
            Assert.Equal(5.0F, sizes.SelectedFontSize)
        End Using
    End Sub

    <Fact>
    Sub TypedSizeIsCommittedOnEnterOrLeavingAndBadTextReverts()
        Dim other As New TextBox
        Using Ui.Show(sizes, other)
            Click(sizes)
            Assert.Equal({"set by click 20", "changed by click 20"}, Typed("2 0 Return"))
            ' "020" parses to the current 20, so only the Set event fires, and the text is
            ' normalised to "20".
            Assert.Equal({"set by click 20"}, Typed("0 2 0 Return"))
            Assert.Equal("20", combo.Text)
            ' Non-numeric text raises nothing and leaves SelectedFontSize at 20.
            Assert.Empty(Typed("a b c"))
            Assert.Equal(20.0F, sizes.SelectedFontSize)
            Xdo("key Return")
            ' On Enter, the bad text reverts to 20 and only the Set event fires again.
            Assert.Equal({"set by click 20"}, log)
            Assert.Equal("20", combo.Text)
            ' Leaving with Tab commits the typed size just as Enter does.
            Typed("3 3 Tab")
            Assert.True(other.Focused)
            Assert.Equal({"set by click 33", "changed by click 33"}, log)
        End Using
    End Sub

    <Fact>
    Sub SelectedFontSizeShowsTheSizeAndRaisesTheByPropertyEvents()
        Using Ui.Show(sizes)
            log.Clear()
            sizes.SelectedFontSize = 30
            Assert.Equal({"set by property 30", "changed by property 30"}, log)
            Assert.Equal("30", combo.Text)
            log.Clear()
            sizes.SelectedFontSize = 30
            sizes.SelectedFontSize = -1
            ' Setting the same 30 again raises only the Set event. The -1 raises nothing and is
            ' not taken.
            Assert.Equal({"set by property 30"}, log)
            Assert.Equal(30.0F, sizes.SelectedFontSize)
        End Using
    End Sub

    <Fact>
    Sub SimpleDropDownAndMaxDropDownItemsInItsRange()
        sizes.SimpleDropDown = True
        Assert.Equal(ComboBoxStyle.Simple, combo.DropDownStyle)
        Assert.True(sizes.SimpleDropDown)
        sizes.SimpleDropDown = False
        Assert.Equal(ComboBoxStyle.DropDown, combo.DropDownStyle)
        sizes.MaxDropDownItems = 100
        sizes.MaxDropDownItems = 0
        sizes.MaxDropDownItems = 101
        ' Both 0 and 101 are refused, so the last accepted value, 100, remains; 1 is accepted and
        ' passed on to the combo.
        Assert.Equal(100, sizes.MaxDropDownItems)
        sizes.MaxDropDownItems = 1
        Assert.Equal(1, combo.MaxDropDownItems)
    End Sub

    ''' <summary>
    ''' Runs a HandleError call while a timer reads its box (Mono keeps the message in msgbox_text)
    ''' and answers it with Return, again on each tick until the box is gone.
    ''' </summary>
    Private Function Answered(ByVal handle As Func(Of DialogResult), ByRef text As String) As DialogResult
        Dim shown As String = Nothing
        ' A Windows Forms timer ticks on the UI thread, so it keeps running inside the modal loop
        ' of the message box that handle() blocks in.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' The newest open form is taken to be the message box.
                                   Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                   ' The caption and message are read only on the first tick,
                                   ' joined by "|".
                                   If shown Is Nothing Then shown = box.Text & "|" & CStr(box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                   ' The key press is not awaited; if the box is still open, the
                                   ' next tick sends another Return.
                                   Process.Start("xdotool", "key Return")
                               End Sub
        timer.Start()
        Answered = handle()
        timer.Dispose()
        text = shown
    End Function

    <Fact>
    Sub HandleErrorShowsMessageDataAndErrorAndReturnsTheButton()
        Using Ui.Show(sizes)
            Dim text As String = Nothing
            ' The test host has no entry assembly, so Mono names the product of the one that asks.
            Dim title As String = "UIElements|"
            ' The default button of YesNoCancel here is Button2, No, so Return answers No.
            Assert.Equal(DialogResult.No, Answered(Function() sizes.HandleError("Failed", New InvalidOperationException("boom"), "the data", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2), text))
            ' The message is the text, then a line with the data in quotes, then a line starting
            ' with the quoted error text.
            Assert.StartsWith(title & "Failed" & vbNewLine & "Data: ""the data""" & vbNewLine & "Error: """, text)
            Assert.Contains("System.InvalidOperationException: boom", text)
            Try
                Throw New ArgumentException("from err")
            Catch
                ' Err is passed and the data is left out, so the message has no Data line.
                Answered(Function() sizes.HandleError("Err", Err, , MessageBoxButtons.OK), text)
            End Try
            Assert.StartsWith(title & "Err" & vbNewLine & "Error: """, text)
            Assert.Contains("System.ArgumentException: from err", text)
            Assert.Equal(DialogResult.OK, Answered(Function() sizes.HandleError("Plain", "data", MessageBoxButtons.OK), text))
            ' With this overload, the message box shows only the message text.
            Assert.Equal(title & "Plain", text)
        End Using
    End Sub
End Class
