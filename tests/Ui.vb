''' <summary>
''' Puts controls on a shown form and drives them with real X input from xdotool, as a user does.
''' </summary>
Module Ui
    Function Show(ByVal ParamArray controls() As Control) As Form
        Dim f As New Form
        f.StartPosition = FormStartPosition.Manual
        f.Location = New Point(50, 50)
        f.ClientSize = New Size(400, 200)
        Dim x As Integer = 10
        For Each c As Control In controls
            c.Location = New Point(x, 10)
            If c.Size.IsEmpty Then c.Size = New Size(60, 30)
            x += c.Width + 20
            f.Controls.Add(c)
        Next
        f.Show()
        Xdo("windowfocus --sync " & f.Handle.ToInt64)
        Return f
    End Function

    ''' <summary>Runs the message loop that a host runs, for a while.</summary>
    Sub Pump(Optional ByVal ms As Integer = 300)
        Dim loopContext As New ApplicationContext
        Dim timer As New Timer With {.Interval = ms}
        AddHandler timer.Tick, Sub() loopContext.ExitThread()
        timer.Start()
        Application.Run(loopContext)
        timer.Dispose()
    End Sub

    Sub Xdo(ByVal args As String)
        Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False}).WaitForExit()
        Pump()
    End Sub

    ''' <summary>Moves the pointer over a point of the control.</summary>
    Sub MoveTo(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        Dim p As Point = c.PointToScreen(New Point(x, y))
        Xdo("mousemove " & p.X & " " & p.Y)
    End Sub

    Sub Click(ByVal c As Control, Optional ByVal button As Integer = 1)
        MoveTo(c, c.Width \ 2, c.Height \ 2)
        Xdo("click " & button)
    End Sub
End Module
