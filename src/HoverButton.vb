' Flat button that shows its Text or, when Text is empty, its Picture, with no border until the
' cursor or focus reaches it. It clears and redraws the whole surface itself, then reads
' GraphicButton's hover, press and focus flags to choose a sunken edge or a hatched frame. During
' paint, the ClickButton press events come from the MyBase.OnPaint call at the end, so their
' handlers run after this paint has been drawn.
#Region "Hover Button Element"
Public Class HoverButton : Inherits ClickButton

    Sub New()
        MyBase.New()
        Me.Name = "HoverButton"
    End Sub

    ''' <summary>
    ''' Only the reference is kept; nothing here disposes the image.
    ''' </summary>
    Private m_picPicture As Image
    Property Picture() As Image
        Get
            Return m_picPicture
        End Get
        Set(ByVal Value As Image)
            m_picPicture = Value
            Me.Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Background painting is suppressed, so this Clear is what erases the previous frame.
        e.Graphics.Clear(MyBase.BackColor)

        If Me.Text.Length > 0 Then
            Dim sf As New StringFormat
            Dim lsbText As New SolidBrush(MyBase.ForeColor)
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(Me.Text, _
                                  MyBase.Font, _
                                  lsbText, _
                                  New RectangleF(1, 1, _
                                                 Me.Width - 1, _
                                                 Me.Height - 1), _
                                                 sf)
            lsbText.Dispose()
            sf.Dispose()
        ElseIf Not (m_picPicture Is Nothing) Then
            ' Centred by PhysicalDimension: a 16-pixel-wide bitmap in a 24-pixel-wide button lands
            ' at x = (24 - 16) / 2 = 4.
            e.Graphics.DrawImage(m_picPicture, (Me.Width - m_picPicture.PhysicalDimension.Width) / 2, (Me.Height - m_picPicture.PhysicalDimension.Height) / 2)
        End If

        ' And binds tighter than Or, so a held key shows the sunken edge wherever the cursor is,
        ' while a mouse press shows it only with the cursor over the button.
        If m_blnKeyDown Or m_blnMouseDown And m_blnMouseOver Then
            e.Graphics.DrawLine(SystemPens.ControlDarkDark, _
                                New Point(0, 0), _
                                New Point(Width - 1, 0))
            e.Graphics.DrawLine(SystemPens.ControlDarkDark, _
                                New Point(0, 0), _
                                New Point(0, Me.Height - 1))
            e.Graphics.DrawLine(SystemPens.ControlLightLight, _
                                New Point(Me.Width - 1, 1), _
                                New Point(Me.Width - 1, Me.Height - 1))
            e.Graphics.DrawLine(SystemPens.ControlLightLight, _
                                New Point(1, Me.Height - 1), _
                                New Point(Me.Width - 1, Me.Height - 1))
        Else
            Dim lhb As Drawing2D.HatchBrush
            ' With no press: a solid ControlDarkDark frame when hovered and focused (both hatch
            ' colours match), dotted when only hovered, Highlight over ControlDark when focused
            ' but not hovered, and nothing otherwise.
            If (m_blnMouseOver) And Me.ContainsFocus Then
                lhb = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, SystemColors.ControlDarkDark, SystemColors.ControlDarkDark)
                Using lpFrame As New Pen(lhb)
                    e.Graphics.DrawRectangle(lpFrame, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using
                lhb.Dispose()
            ElseIf m_blnMouseOver Then
                lhb = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, SystemColors.ControlDarkDark, SystemColors.ControlLightLight)
                Using lpFrame As New Pen(lhb)
                    e.Graphics.DrawRectangle(lpFrame, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using
                lhb.Dispose()
            ElseIf Me.BetweenFocusEvents Then
                lhb = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, SystemColors.Highlight, System.Drawing.SystemColors.ControlDark)
                Using lpFrame As New Pen(lhb)
                    e.Graphics.DrawRectangle(lpFrame, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using
                lhb.Dispose()
            End If
        End If

        MyBase.OnPaint(e)
        ' Also this is workaround for !"%$)!! bug 
        ' when stepping through the code mouse and key events
        ' sometimes are disapear

    End Sub

End Class
#End Region
