<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The buttons on a shown form, pressed with the pointer and the keys.
''' </summary>
Public Class ButtonTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with an empty log.
    ''' </summary>
    Private log As New List(Of String)

    ''' <summary>
    ''' The method is generic so the caller gets back its own button type and keeps members such as
    ''' PressKeys.
    ''' </summary>
    Private Function Watched(Of T As ClickButton)(ByVal b As T) As T
        AddHandler b.PressDown, Sub(s, e) log.Add("down " & e.MouseClick & " " & e.KeyPress)
        AddHandler b.PressUp, Sub(s, e) log.Add("up")
        AddHandler b.Pressed, Sub(s, e) log.Add("pressed")
        AddHandler b.ArrowKeyPressed, Sub(s, e) log.Add("arrow " & e.KeyCode.ToString)
        Return b
    End Function

    ''' <summary>
    ''' DrawToBitmap paints the control's OnPaint output, so drawing can be checked without showing
    ''' the control.
    ''' </summary>
    Private Shared Function Drawn(ByVal c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
        Return bmp
    End Function

    ''' <summary>The bounds of the pixels of one colour, or with Ink of any other colour.</summary>
    Private Shared Function Bounds(ByVal bmp As Bitmap, ByVal colour As Color, Optional ByVal Ink As Boolean = False) As Rectangle
        Dim r As Rectangle = Rectangle.Empty
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                ' The <> works as an exclusive-or. With Ink False it matches pixels equal to
                ' colour; with Ink True it matches every other pixel.
                If (bmp.GetPixel(x, y).ToArgb = colour.ToArgb) <> Ink Then
                    ' The first pixel is set directly because Union with the empty rectangle at
                    ' (0, 0) would stretch the bounds back to the origin.
                    r = If(r.IsEmpty, New Rectangle(x, y, 1, 1), Rectangle.Union(r, New Rectangle(x, y, 1, 1)))
                End If
            Next
        Next
        ' The result is Empty when nothing matches, and the tests use that to mean "not drawn".
        Return r
    End Function

    <Fact>
    Sub MousePressRaisesDownUpPressedForPressButtonsOnly()
        Dim b = Watched(New HoverButton With {.Text = "Go"})
        Using Ui.Show(b)
            Click(b)
            Assert.Equal({"down True False", "up", "pressed"}, log)
            log.Clear()
            ' A right-button click (button 3) must raise nothing.
            Click(b, 3)
            Assert.Empty(log)
        End Using
    End Sub

    <Fact>
    Sub KeyPressCountsTheKeysThatPressKeysTakes()
        Dim b = Watched(New HoverButton With {.Text = "Go"})
        ' The TextBox gives focus somewhere else to go, so keeping focus on the button is a real
        ' check.
        Using Ui.Show(b, New TextBox)
            b.Focus()
            Xdo("key space")
            Assert.Equal({"down False True", "up", "pressed"}, log)
            log.Clear()
            ' Replacing PressKeys with Return stops Space from pressing the button.
            b.PressKeys = Keys.Return
            Xdo("key space")
            Assert.Empty(log)
            Xdo("key Return")
            Assert.Equal({"down False True", "up", "pressed"}, log)
        End Using
    End Sub

    <Fact>
    Sub ArrowKeyIsRaisedAndKeepsFocus()
        Dim b = Watched(New HoverButton With {.Text = "Go"})
        Using Ui.Show(b, New TextBox)
            b.Focus()
            Xdo("key Down")
            Assert.Equal({"arrow Down"}, log)
            Assert.True(b.Focused)
        End Using
    End Sub

    <Fact>
    Sub PerformMethodsRaiseOneEventEachWithNoModifiers()
        Dim b As New ClickButton
        Dim seen As ClickButtonPressEventArgs = Nothing
        AddHandler b.PressDown, Sub(s, e) seen = e
        AddHandler b.PressUp, Sub(s, e) log.Add("up")
        AddHandler b.Pressed, Sub(s, e) log.Add("pressed")
        b.PerformPressDown()
        Assert.Equal(Keys.None, seen.ModifierKeys)
        ' Or on two Booleans is False only when neither flag is set.
        Assert.False(seen.MouseClick Or seen.KeyPress)
        b.PerformPressed()
        b.PerformPressUp()
        ' The order follows the calls, which shows that each Perform method raises only its own
        ' event.
        Assert.Equal({"pressed", "up"}, log)
    End Sub

    <Fact>
    Sub HoverButtonDrawsTextOrElsePictureCentred()
        Dim pic As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(pic)
            g.Clear(Color.Red)
        End Using
        Dim b As New HoverButton With {.Size = New Size(100, 40), .Picture = pic, .ForeColor = Color.Blue, .Text = "II"}
        Dim text As Rectangle = Bounds(Drawn(b), b.BackColor, True)
        ' When Text is set, the picture is not drawn at all.
        Assert.True(Bounds(Drawn(b), Color.Red).IsEmpty)
        ' In a 100-wide button, the centre of the ink must lie within 5 pixels of 50.
        Assert.InRange((text.Left + text.Right) / 2, 45, 55)
        Assert.InRange((text.Top + text.Bottom) / 2, 15, 25)
        b.Text = ""
        ' A 16x16 picture centred in 100x40 starts at ((100-16)/2, (40-16)/2) = (42, 12).
        Assert.Equal(New Rectangle(42, 12, 16, 16), Bounds(Drawn(b), Color.Red))
    End Sub

    <Fact>
    Sub HoverButtonFramesFocusAndSinksWhilePressed()
        Dim b As New HoverButton With {.Text = "Go"}
        Using Ui.Show(b)
            b.Focus()
            Pump()
            ' The focus frame changes the top-right pixel from the background colour.
            Assert.NotEqual(b.BackColor.ToArgb, Drawn(b).GetPixel(b.Width - 1, 1).ToArgb)
            Xdo("keydown space")
            ' The key is held down, so the border shows sunken: dark on the left, light on the
            ' right. The keyup that follows releases it.
            Assert.Equal(SystemColors.ControlDarkDark.ToArgb, Drawn(b).GetPixel(0, 1).ToArgb)
            Assert.Equal(SystemColors.ControlLightLight.ToArgb, Drawn(b).GetPixel(b.Width - 1, 1).ToArgb)
            Xdo("keyup space")
        End Using
    End Sub

    <Fact>
    Sub ArrowButtonDrawsItsArrowPressedAndEtched()
        Dim b As New ArrowButton With {.Size = New Size(20, 20), .ArrowWidth = 12, .ArrowHeight = -1}
        Dim arrow As Color = SystemColors.ControlText
        ' The pixels whose centres lie inside the triangle from (4, 8) and (16, 8) to (10, 12).
        Assert.Equal(New Rectangle(5, 8, 10, 4), Bounds(Drawn(b), arrow))
        b.PressedDown = True
        ' Pressing shifts the arrow one pixel right and one down, from (5, 8) to (6, 9).
        Assert.Equal(New Rectangle(6, 9, 10, 4), Bounds(Drawn(b), arrow))
        b.PressedDown = False
        b.Enabled = False
        ' When disabled, no ControlText is drawn. The arrow is etched in ControlDark, with
        ' ControlLightLight one step lower.
        Assert.True(Bounds(Drawn(b), arrow).IsEmpty)
        Assert.Equal(SystemColors.ControlDark.ToArgb, Drawn(b).GetPixel(10, 9).ToArgb)
        Assert.Equal(SystemColors.ControlLightLight.ToArgb, Drawn(b).GetPixel(10, 12).ToArgb)
    End Sub

    <Fact>
    Sub ArrowButtonPassesFocusOn()
        Dim b As New ArrowButton With {.Size = New Size(20, 20)}
        Dim other As New TextBox
        Using Ui.Show(New TextBox, b, other)
            b.Focus()
            Pump()
            ' The focus handed to the button passes straight on to the next control in the tab
            ' order.
            Assert.True(other.Focused)
            other.Parent.Controls(0).Focus()
            MoveTo(b, 10, 10)
            Xdo("mousedown 1")
            ' During the mouse press, the default-sized arrow is drawn pressed.
            Assert.Equal(New Rectangle(7, 9, 8, 4), Bounds(Drawn(b), SystemColors.ControlText))
            Xdo("mouseup 1")
            Assert.True(other.Focused)
        End Using
    End Sub

    <Fact>
    Sub HideButtonSwapsDirectionOnEachPress()
        Dim b = Watched(New HideButton With {.NormalDirection = HideButton.ArrowDirection.Left, .DifferentDirection = HideButton.ArrowDirection.Right, .ForeColor = Color.Blue})
        AddHandler b.CurrentDirectionChanged, Sub(s, d) log.Add(d.ToString)
        AddHandler b.NormalDirectionChanged, Sub(s, d) log.Add("normal " & d.ToString)
        Using Ui.Show(b)
            Click(b)
            Assert.Equal(HideButton.ArrowDirection.Right, b.CurrentDirection)
            ' After the swap to Right, the blue arrow's rightmost pixel sits 3 pixels from the
            ' right edge.
            Assert.Equal(b.Width - 3, Bounds(Drawn(b), Color.Blue).Right - 1)
            Click(b)
            ' CurrentDirectionChanged comes between PressUp and Pressed.
            Assert.Equal({"down True False", "up", "Right", "pressed", "down True False", "up", "Left", "pressed"}, log)
            log.Clear()
            ' Assigning the value it already has raises no NormalDirectionChanged.
            b.NormalDirection = HideButton.ArrowDirection.Left
            Assert.Empty(log)
        End Using
    End Sub
End Class
