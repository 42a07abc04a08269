' Toggle button that draws a chevron pointing in CurrentDirection and flips it between
' NormalDirection and DifferentDirection each time ClickButton raises Pressed. Each of the three
' direction properties raises its own change event only when the value really changes. Pressed is
' raised from inside ClickButton.OnPaint, which this class's OnPaint calls first, so the toggle
' happens within the same paint and the arrow drawn just after already shows the new direction.
' Around the arrow it draws a hatched outer frame that depends on focus and an inner ring that
' shows hover and press.
#Region "Hide Button Element"
Public Class HideButton : Inherits ClickButton

    ''' <summary>
    ''' Values run 0 to 3; all three direction properties default to Left, so until NormalDirection
    ''' and DifferentDirection differ, pressing changes nothing.
    ''' </summary>
    Enum ArrowDirection As Integer
        Left = 0
        Up = 1
        Right = 2
        Down = 3
    End Enum

    Event NormalDirectionChanged(ByVal sender As Object, _
                                 ByVal Direction As ArrowDirection)

    Protected m_adNormalDirection As ArrowDirection = ArrowDirection.Left
    Public Property NormalDirection() As ArrowDirection
        Get
            Return m_adNormalDirection
        End Get
        Set(ByVal Value As ArrowDirection)
            If (Value <> m_adNormalDirection) Then
                m_adNormalDirection = Value
                RaiseEvent NormalDirectionChanged(Me, Value)
            End If
        End Set
    End Property

    Event DifferentDirectionChanged(ByVal sender As Object, _
                                    ByVal Direction As ArrowDirection)
    Protected m_adDifferentDirection As ArrowDirection = ArrowDirection.Left
    Public Property DifferentDirection() As ArrowDirection
        Get
            Return m_adDifferentDirection
        End Get
        Set(ByVal Value As ArrowDirection)
            If (Value <> m_adDifferentDirection) Then
                m_adDifferentDirection = Value
                RaiseEvent DifferentDirectionChanged(Me, Value)
            End If
        End Set
    End Property

    Event CurrentDirectionChanged(ByVal sender As Object, _
                                  ByVal Direction As ArrowDirection)
    Protected m_adCurrentDirection As ArrowDirection = ArrowDirection.Left
    Public Property CurrentDirection() As ArrowDirection
        Get
            Return m_adCurrentDirection
        End Get
        Set(ByVal Value As ArrowDirection)
            ' Raises CurrentDirectionChanged but does not repaint; a change made from Pressed is
            ' drawn by the paint already under way.
            If (Value <> m_adCurrentDirection) Then
                m_adCurrentDirection = Value
                RaiseEvent CurrentDirectionChanged(Me, Value)
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Must come first: ClickButton.OnPaint may raise Pressed here, and HideButton_Pressed then
        ' changes CurrentDirection before the Select Case reads it.
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics
        Dim lsbBackground As New SolidBrush(MyBase.BackColor)
        Dim lsbText As SolidBrush
        Dim lhb As Drawing2D.HatchBrush
        Dim lRect As Rectangle
        ' Fills all but a 2-pixel border, which the outer frame and inner ring below paint.
        lRect = New Rectangle(2, 2, Width - 4, Height - 4)
        g.FillRectangle(lsbBackground, lRect)
        lsbBackground.Dispose()

        lsbText = New SolidBrush(MyBase.ForeColor)
        Dim lpText As New Pen(lsbText)
        ' Each case draws two lines from an apex 2 or 3 pixels in from the pointing edge,
        ' spreading sideways by as much as the arrow is deep, giving a right-angled chevron; / is
        ' floating-point division, so an odd size puts the apex on a half pixel.
        Select Case Me.CurrentDirection
            ' With Width 20 and Height 12 the apex is (10, 9) and the arms end at (17, 2) and (3,
            ' 2).
            Case ArrowDirection.Down
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width / 2, _
                        Me.Height - 3), _
                                    New PointF(Me.Width / 2 + Me.Height - 5, 2))
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width / 2, _
                        Me.Height - 3), _
                        New PointF(Me.Width / 2 - (Me.Height - 5), 2))
            ' Horizontal arrows take their depth from Width: with Width 12 and Height 20 the apex
            ' is (2, 10) and the arms end at (9, 17) and (9, 3).
            Case ArrowDirection.Left
                e.Graphics.DrawLine(lpText, _
                    New PointF(2, _
                        Me.Height / 2), _
                                    New PointF(Me.Width - 3, Me.Height / 2 + (Me.Width - 5)))
                e.Graphics.DrawLine(lpText, _
                    New PointF(2, _
                        Me.Height / 2), _
                        New PointF(Me.Width - 3, _
                                   Me.Height / 2 - (Me.Width - 5)))
            Case ArrowDirection.Right
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width - 3, _
                        Me.Height / 2), _
                                    New PointF(2, Me.Height / 2 + (Me.Width - 5)))
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width - 3, _
                        Me.Height / 2), _
                        New PointF(2, _
                                   Me.Height / 2 - (Me.Width - 5)))
            Case ArrowDirection.Up
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width / 2, _
                        2), _
                                    New PointF(Me.Width / 2 + Me.Height - 5, Me.Height - 3))
                e.Graphics.DrawLine(lpText, _
                    New PointF(Me.Width / 2, _
                        2), _
                        New PointF(Me.Width / 2 - (Me.Height - 5), _
                                   Me.Height - 3))
        End Select
        lpText.Dispose()
        lsbText.Dispose()

        ' ContainsFocus picks the outer frame: Highlight over ControlDark when focused, BackColor
        ' over ControlLight otherwise; the -1 keeps the pen's right and bottom edges inside the
        ' client area.
        If Me.ContainsFocus Then
            lhb = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, SystemColors.Highlight, System.Drawing.SystemColors.ControlDark)
            Using lpFrame As New Pen(lhb)
                g.DrawRectangle(lpFrame, New Rectangle(0, 0, Width - 1, Height - 1))
            End Using
            lhb.Dispose()
        Else
            lhb = New Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, BackColor, SystemColors.ControlLight)
            Using lpFrame As New Pen(lhb)
                g.DrawRectangle(lpFrame, New Rectangle(0, 0, Width - 1, Height - 1))
            End Using
            lhb.Dispose()
        End If

        ' Inner ring at 1 pixel: sunken (dark top-left, light bottom-right) while a key or mouse
        ' press is held with the cursor over the control, raised while only hovered, and a hatched
        ' Control/GrayText rectangle otherwise, so a press with the cursor moved away looks
        ' unpressed.
        If (m_blnKeyDown Or m_blnMouseDown) And m_blnMouseOver Then
            e.Graphics.DrawLine(SystemPens.ControlDarkDark, _
                                New Point(1, 1), _
                                New Point(Width - 2, 1))
            e.Graphics.DrawLine(SystemPens.ControlDarkDark, _
                                New Point(1, 1), _
                                New Point(1, Me.Height - 2))
            e.Graphics.DrawLine(SystemPens.ControlLightLight, _
                                New Point(Me.Width - 2, 2), _
                                New Point(Me.Width - 2, Me.Height - 2))
            e.Graphics.DrawLine(SystemPens.ControlLightLight, _
                                New Point(2, Me.Height - 2), _
                                New Point(Me.Width - 2, Me.Height - 2))
        ElseIf m_blnMouseOver Then
            e.Graphics.DrawLine(SystemPens.ControlLight, _
                                New Point(1, 1), _
                                New Point(Width - 2, 1))
            e.Graphics.DrawLine(SystemPens.ControlLight, _
                                New Point(1, 1), _
                                New Point(1, Me.Height - 2))
            e.Graphics.DrawLine(SystemPens.ControlDark, _
                                New Point(Me.Width - 2, 2), _
                                New Point(Me.Width - 2, Me.Height - 2))
            e.Graphics.DrawLine(SystemPens.ControlDark, _
                                New Point(2, Me.Height - 2), _
                                New Point(Me.Width - 2, Me.Height - 2))
        Else
            lhb = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, _
                                           SystemColors.Control, _
                                           SystemColors.GrayText)
            Using lpFrame As New Pen(lhb)
                e.Graphics.DrawRectangle(lpFrame, New Rectangle(1, 1, Width - 3, Height - 3))
            End Using
            lhb.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Runs once both key and mouse are released: Normal Left, Different Right, Current Left gives
    ''' Right, then Left again; if Current is neither, the first press sets it to NormalDirection.
    ''' </summary>
    Private Sub HideButton_Pressed(ByVal Sender As Object, _
                                   ByVal e As ClickButtonPressEventArgs) Handles Me.Pressed
        If Me.CurrentDirection = NormalDirection Then
            Me.CurrentDirection = DifferentDirection
        Else
            Me.CurrentDirection = NormalDirection
        End If
    End Sub

End Class
#End Region
