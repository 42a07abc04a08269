''' <summary>
''' One of each control on a form; each event they raise is written to the console.
''' </summary>
Module Program
    Sub Main()
        Dim hover As New HoverButton With {.Text = "Hover", .Location = New Point(10, 10), .Size = New Size(80, 30)}
        Dim arrow As New ArrowButton With {.Location = New Point(100, 10), .Size = New Size(20, 30)}
        ' The HideButton starts pointing Left, and each press swaps its arrow between
        ' NormalDirection and DifferentDirection.
        Dim hide As New HideButton With {.NormalDirection = HideButton.ArrowDirection.Left, .DifferentDirection = HideButton.ArrowDirection.Right,
                                         .Location = New Point(130, 10), .Size = New Size(30, 30)}
        Dim sizes As New SizeDropDown With {.Location = New Point(170, 14)}
        Dim text As New ComboTextBox With {.Location = New Point(255, 14)}

        ' All three buttons share ClickButton's four events, so one loop subscribes them all. The
        ' HideButton's direction event is added separately after the loop.
        For Each button As ClickButton In New ClickButton() {hover, arrow, hide}
            ' MouseClick and KeyPress show whether the pointer or a key caused the press. Both are
            ' False when code raises the press through a Perform method.
            AddHandler button.PressDown, Sub(s, e) Console.WriteLine(s.GetType.Name & " PressDown MouseClick=" & e.MouseClick & " KeyPress=" & e.KeyPress)
            AddHandler button.PressUp, Sub(s, e) Console.WriteLine(s.GetType.Name & " PressUp MouseClick=" & e.MouseClick & " KeyPress=" & e.KeyPress)
            AddHandler button.Pressed, Sub(s, e) Console.WriteLine(s.GetType.Name & " Pressed MouseClick=" & e.MouseClick & " KeyPress=" & e.KeyPress)
            AddHandler button.ArrowKeyPressed, Sub(s, e) Console.WriteLine(s.GetType.Name & " ArrowKeyPressed " & e.KeyCode.ToString)
        Next
        AddHandler hide.CurrentDirectionChanged, Sub(s, d) Console.WriteLine("HideButton CurrentDirectionChanged " & d.ToString)
        ' The Set events fire on every commit, even when the size is unchanged, while the Changed
        ' events fire only when the size differs. ByClick covers list picks and typed text;
        ' ByProperty covers assignments to SelectedFontSize.
        AddHandler sizes.SelectedSizeSetByClick, Sub(s, v) Console.WriteLine("SizeDropDown SelectedSizeSetByClick " & v)
        AddHandler sizes.SelectedSizeChangedByClick, Sub(s, v) Console.WriteLine("SizeDropDown SelectedSizeChangedByClick " & v)
        AddHandler sizes.SelectedSizeSetByProperty, Sub(s, v) Console.WriteLine("SizeDropDown SelectedSizeSetByProperty " & v)
        AddHandler sizes.SelectedSizeChangedByProperty, Sub(s, v) Console.WriteLine("SizeDropDown SelectedSizeChangedByProperty " & v)

        Dim form As New Form With {.Text = "UIElements example", .ClientSize = New Size(370, 50)}
        form.Controls.AddRange(New Control() {hover, arrow, hide, sizes, text})
        ' Application.Run blocks until the form is closed, and events are printed as they arrive.
        Application.Run(form)
    End Sub
End Module
