''' <summary>
''' Draws a flat push-button with a small downward-pointing filled triangle centred on it, and keeps
''' keyboard focus from resting on it. OnPaint picks one of three looks: a flat pressed face with
''' the arrow shifted one pixel down-right, a raised two-pixel bevel with a solid arrow, or the
''' raised bevel with an embossed grey arrow when disabled. It uses press and hover flags inherited
''' from ClickButton. The ArrowWidth and ArrowHeight setters repaint at once, so a size change shows
''' immediately.
''' </summary>
Public Class ArrowButton
    Inherits ClickButton

    Protected p_intArrowWidth As Integer = 8
    Protected p_intArrowHeight As Integer = 4


    Public Sub New()
        Me.TabStop = False
    End Sub

    Public Property ArrowWidth() As Integer
        Get
            Return Me.p_intArrowWidth
        End Get
        Set(ByVal Value As Integer)
            ' Negative sizes are ignored and keep the old value. Zero is accepted and draws a
            ' zero-width or flat triangle.
            If (Value >= 0) Then
                Me.p_intArrowWidth = Value
                Me.Refresh()
            End If
        End Set
    End Property
    Public Property ArrowHeight() As Integer
        Get
            Return Me.p_intArrowHeight
        End Get
        Set(ByVal Value As Integer)
            If (Value >= 0) Then
                Me.p_intArrowHeight = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The pressed look needs a key or mouse button held while the pointer is over the control,
        ' or PressedDown set. Holding the mouse and dragging off the button shows the raised look
        ' again.
        If ((Me.m_blnKeyDown Or Me.m_blnMouseDown) And Me.m_blnMouseOver) Or Me.PressedDown Then
            ' The pressed face is a one-pixel dark frame. Its interior is then refilled with the
            ' back colour to clear the previous frame's drawing.
            e.Graphics.DrawRectangle(System.Drawing.SystemPens.ControlDark, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
            Using myBackBrush As New System.Drawing.SolidBrush(Me.BackColor)
                e.Graphics.FillRectangle(myBackBrush, New Rectangle(1, 1, Me.Width - 2, Me.Height - 2))
            End Using

            ' Points 0 and 1 form the top edge and point 2 is the bottom tip, so the arrow points
            ' down. With Width 20, Height 12 and the default 8 by 4 arrow, the points are (7,5),
            ' (15,5) and (11,9), each one pixel further than the unpressed arrow.
            Dim myArrowPoints(2) As PointF
            myArrowPoints(0).X = CSng((Me.Width - Me.ArrowWidth) / 2 + 1)
            myArrowPoints(1).X = CSng((Me.Width + Me.ArrowWidth) / 2 + 1)
            myArrowPoints(2).X = CSng((Me.Width) / 2 + 1)
            myArrowPoints(0).Y = CSng((Me.Height - Me.ArrowHeight) / 2 + 1)
            myArrowPoints(1).Y = CSng((Me.Height - Me.ArrowHeight) / 2 + 1)
            myArrowPoints(2).Y = CSng((Me.Height + Me.ArrowHeight) / 2 + 1)

            Using myArrowBrush As New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlText)
                e.Graphics.FillPolygon(myArrowBrush, myArrowPoints)
            End Using
        Else
            ' The raised bevel uses light lines on the top and left and dark lines on the bottom
            ' and right, two pixels deep.
            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 1, 1, Me.Width - 2, 1)
            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 1, 1, 1, Me.Height - 2)

            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDark, Me.Width - 2, 2, Me.Width - 2, Me.Height - 2)
            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDark, 2, Me.Height - 2, Me.Width - 2, Me.Height - 2)

            e.Graphics.DrawLine(System.Drawing.SystemPens.Control, 0, 0, Me.Width - 1, 0)
            e.Graphics.DrawLine(System.Drawing.SystemPens.Control, 0, 0, 0, Me.Height - 1)
            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDarkDark, Me.Width - 1, 1, Me.Width - 1, Me.Height - 1)
            e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDarkDark, 1, Me.Height - 1, Me.Width - 1, Me.Height - 1)

            Using myBackBrush As New System.Drawing.SolidBrush(Me.BackColor)
                ' The fill starts inside the two-pixel bevel so it does not overwrite it.
                e.Graphics.FillRectangle(myBackBrush, New Rectangle(2, 2, Me.Width - 4, Me.Height - 4))
            End Using

            If (Me.Enabled = False) Then
                Dim myArrowHighlightPoints(2) As PointF
                Dim myArrowShadowPoints(2) As PointF

                myArrowHighlightPoints(0).X = CSng((Me.Width - Me.ArrowWidth) / 2 + 1)
                myArrowHighlightPoints(1).X = CSng((Me.Width + Me.ArrowWidth) / 2 + 1)
                myArrowHighlightPoints(2).X = CSng((Me.Width) / 2 + 1)
                myArrowHighlightPoints(0).Y = CSng((Me.Height - Me.ArrowHeight) / 2 + 1)
                myArrowHighlightPoints(1).Y = CSng((Me.Height - Me.ArrowHeight) / 2 + 1)
                myArrowHighlightPoints(2).Y = CSng((Me.Height + Me.ArrowHeight) / 2 + 1)

                myArrowShadowPoints(0).X = CSng((Me.Width - Me.ArrowWidth) / 2)
                myArrowShadowPoints(1).X = CSng((Me.Width + Me.ArrowWidth) / 2)
                myArrowShadowPoints(2).X = CSng((Me.Width) / 2)
                myArrowShadowPoints(0).Y = CSng((Me.Height - Me.ArrowHeight) / 2)
                myArrowShadowPoints(1).Y = CSng((Me.Height - Me.ArrowHeight) / 2)
                myArrowShadowPoints(2).Y = CSng((Me.Height + Me.ArrowHeight) / 2)

                ' The highlight copy sits one pixel down-right and is drawn first. The shadow copy
                ' is painted over it, leaving a light edge that gives the etched disabled arrow.
                e.Graphics.FillPolygon(System.Drawing.SystemBrushes.ControlLightLight, myArrowHighlightPoints)
                e.Graphics.FillPolygon(System.Drawing.SystemBrushes.ControlDark, myArrowShadowPoints)

            Else ' Render arrow
                Dim myArrowPoints(2) As PointF
                myArrowPoints(0).X = CSng((Me.Width - Me.ArrowWidth) / 2)
                myArrowPoints(1).X = CSng((Me.Width + Me.ArrowWidth) / 2)
                myArrowPoints(2).X = CSng((Me.Width) / 2)
                myArrowPoints(0).Y = CSng((Me.Height - Me.ArrowHeight) / 2)
                myArrowPoints(1).Y = CSng((Me.Height - Me.ArrowHeight) / 2)
                myArrowPoints(2).Y = CSng((Me.Height + Me.ArrowHeight) / 2)

                Using myArrowBrush As New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlText)
                    e.Graphics.FillPolygon(myArrowBrush, myArrowPoints)
                End Using
            End If
        End If

    End Sub

    Private Sub ArrowButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Whenever the button gains focus, focus moves to the next tab-stop control in the parent.
        ' Nested containers are searched, and the search wraps past the end. Together with TabStop
        ' = False, this keeps the button from holding focus.
        Me.Parent.SelectNextControl(Me, True, True, True, True)
    End Sub
End Class
