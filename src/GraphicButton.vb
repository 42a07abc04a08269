''' <summary>
''' Base for owner-drawn buttons: it draws nothing itself but records, in protected flags, hover, a
''' held configured mouse button or key, and focus, repainting on changes. Subclasses read the flags
''' in their own OnPaint, and since background painting is suppressed each paint must cover the
''' whole surface. Press starts call Invalidate plus Update, so that paint, and anything a subclass
''' raises during it, runs before the input handler returns. Arrow keys bypass the press logic and
''' are reported through ArrowKeyPressed.
''' </summary>
Public Class GraphicButton
    Inherits Control

    Event ArrowKeyPressed(ByVal sender As Object, ByVal e As KeyEventArgs)

    Public Sub New()
        MyBase.New()
        Me.Name = "GraphicButton"
        ' UserPaint with AllPaintingInWmPaint and the empty OnPaintBackground below leaves every
        ' pixel to OnPaint; Selectable lets the control take focus and key input.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.Selectable _
            Or ControlStyles.OptimizedDoubleBuffer _
            Or ControlStyles.CacheText _
            Or ControlStyles.UserPaint, True)
    End Sub

#Region "Properties"
    Protected m_blnMouseOver As Boolean = False
    Protected m_blnMouseDown As Boolean = False
    Protected m_blnKeyDown As Boolean = False

    Protected m_PressKeys As Keys = Keys.Return Or Keys.Space
    Property PressKeys() As Keys
        Get
            Return m_PressKeys
        End Get
        Set(ByVal Value As Keys)
            m_PressKeys = Value
        End Set
    End Property

    Protected m_PressMouseButtons As MouseButtons = MouseButtons.Left
    Property PressMouseButtons() As MouseButtons
        Get
            Return m_PressMouseButtons
        End Get
        Set(ByVal Value As MouseButtons)
            m_PressMouseButtons = Value
        End Set
    End Property

    Protected BetweenFocusEvents As Boolean = False

#End Region

#Region "Events"

#Region "Mouse"
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)

        m_blnMouseOver = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)

        m_blnMouseOver = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lblnMouseButtonDownLeft As Boolean
        Dim lblnMouseButtonDownMiddle As Boolean
        Dim lblnMouseButtonDownRight As Boolean
        Dim lblnMouseButtonDownXButton1 As Boolean
        Dim lblnMouseButtonDownXButton2 As Boolean

        Dim lblnPressMouseButtonLeft As Boolean
        Dim lblnPressMouseButtonMiddle As Boolean
        Dim lblnPressMouseButtonRight As Boolean
        Dim lblnPressMouseButtonXButton1 As Boolean
        Dim lblnPressMouseButtonXButton2 As Boolean

        MyBase.OnMouseDown(e)

        ' Control.MouseButtons is the live state of every button, not just e.Button, so a press
        ' counts if any button in PressMouseButtons is held: with the default Left, pressing Right
        ' while Left is held still sets the flag, while Right alone does not.
        lblnMouseButtonDownLeft = (Control.MouseButtons And MouseButtons.Left) <> 0
        lblnMouseButtonDownMiddle = (Control.MouseButtons And MouseButtons.Middle) <> 0
        lblnMouseButtonDownRight = (Control.MouseButtons And MouseButtons.Right) <> 0
        lblnMouseButtonDownXButton1 = (Control.MouseButtons And MouseButtons.XButton1) <> 0
        lblnMouseButtonDownXButton2 = (Control.MouseButtons And MouseButtons.XButton2) <> 0

        lblnPressMouseButtonLeft = (Me.m_PressMouseButtons And MouseButtons.Left) <> 0
        lblnPressMouseButtonMiddle = (Me.m_PressMouseButtons And MouseButtons.Middle) <> 0
        lblnPressMouseButtonRight = (Me.m_PressMouseButtons And MouseButtons.Right) <> 0
        lblnPressMouseButtonXButton1 = (Me.m_PressMouseButtons And MouseButtons.XButton1) <> 0
        lblnPressMouseButtonXButton2 = (Me.m_PressMouseButtons And MouseButtons.XButton2) <> 0

        ' The flag is set only while the control holds the mouse capture.
        If ((lblnMouseButtonDownLeft And lblnPressMouseButtonLeft) _
                    Or (lblnMouseButtonDownMiddle And lblnPressMouseButtonMiddle) _
                    Or (lblnMouseButtonDownRight And lblnPressMouseButtonRight) _
                    Or (lblnMouseButtonDownXButton1 And lblnPressMouseButtonXButton1) _
                    Or (lblnMouseButtonDownXButton2 And lblnPressMouseButtonXButton2)) _
                     AndAlso Me.Capture Then

            m_blnMouseDown = True

            ' Update runs subclass painting, and any handler it raises, synchronously here; an
            ' exception from it is discarded.
            Try
                Me.Invalidate()
                Me.Update()
            Catch
            End Try
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        ' Releasing a button outside the mask leaves the press in place; a matching release clears
        ' it even with the cursor outside the control.
        If (e.Button And Me.m_PressMouseButtons) = 0 Then Return

        m_blnMouseDown = False

        Me.Invalidate()
        Me.Update()

    End Sub
#End Region

#Region "Keyboard"
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' MyBase.OnKeyDown still runs below, so KeyDown subscribers see arrow keys with Handled
        ' already True.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then
            RaiseEvent ArrowKeyPressed(Me, e)
            e.Handled = True
        End If
        ' PressKeys is a mask, as PressMouseButtons is.
        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Space) AndAlso (e.KeyCode And m_PressKeys) <> 0 Then
            ' Keys.Return is 0x0D and Keys.Space is 0x20, so with PressKeys = Keys.Space, Return
            ' gives 0x0D And 0x20 = 0 and is ignored while Space sets the flag.
            m_blnKeyDown = True
            ' Update paints at once, so ClickButton raises PressDown before this method returns.
            Me.Invalidate()
            Me.Update()
        End If
        MyBase.OnKeyDown(e)

    End Sub

    ''' <summary>
    ''' The arrow keys are input keys, so Windows Forms hands them to OnKeyDown instead of moving focus.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' keyData carries modifier bits, so Shift+Up fails these equality tests and is left to the
        ' base class.
        If keyData = Keys.Down Or keyData = Keys.Up Or keyData = Keys.Left Or keyData = Keys.Right Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)

        ' Any release of Return or Space clears the flag, whatever PressKeys holds; only
        ' Invalidate is called, so the repaint, and ClickButton's PressUp, come later from the
        ' message loop.
        If e.KeyCode <> Keys.Return And e.KeyCode <> Keys.Space Then Return

        m_blnKeyDown = False

        Me.Invalidate()
        e.Handled = True
    End Sub
#End Region

#Region "Graphics"
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
#End Region

#Region "System"
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)

        ' Stays True from focus gain to focus loss; HoverButton reads it to draw its focus frame.
        BetweenFocusEvents = True
        If ShowFocusCues Then Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)

        BetweenFocusEvents = False
        If ShowFocusCues Then Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Subclasses paint with SystemColors and SystemPens, so a colour change needs a repaint.
    ''' </summary>
    Protected Overrides Sub OnSystemColorsChanged(ByVal e As System.EventArgs)
        MyBase.OnSystemColorsChanged(e)
        Me.Invalidate()
    End Sub
#End Region

#Region "Class"
    ''' <summary>
    ''' Synchronous repaint so subclasses redraw their enabled look at once; ClickButton's OnPaint
    ''' also checks Enabled.
    ''' </summary>
    Private Sub GraphicButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        Me.Invalidate()
        Me.Update()
    End Sub

#End Region

#End Region

#Region "Drawing"

#End Region

End Class
