' Turns the press state tracked by GraphicButton into press events, raised from inside OnPaint
' rather than from the input handlers. A paint that finds the control pressed raises PressDown,
' and the first paint after both key and mouse are released raises PressUp and then Pressed while
' the control is enabled. Two flags make each press give one down and one up notification however
' many paints come in between. So events arrive only when something repaints the control, which
' GraphicButton triggers on each state change.
#Region "Click Button Element"

<Serializable()> _
Public Class ClickButtonPressEventArgs : Inherits EventArgs

    Public Sub New(ByVal ModifierKeys As Keys, ByVal MouseClick As Boolean, ByVal KeyPress As Boolean)
        Me.ModifierKeys = ModifierKeys
        Me.MouseClick = MouseClick
        Me.KeyPress = KeyPress
    End Sub

    Public ModifierKeys As Keys
    Public MouseClick As Boolean
    Public KeyPress As Boolean
End Class

Public Class ClickButton : Inherits GraphicButton
    Event PressDown(ByVal Sender As Object, ByVal e As ClickButtonPressEventArgs)
    Event PressUp(ByVal Sender As Object, ByVal e As ClickButtonPressEventArgs)
    Event Pressed(ByVal Sender As Object, ByVal e As ClickButtonPressEventArgs)

    ''' <summary>
    ''' These start as not-down and already-up, so a paint with nothing pressed raises nothing until
    ''' the first PressDown has gone out.
    ''' </summary>
    Protected m_blnDownEventSent As Boolean = False
    Protected m_blnUpEventSent As Boolean = True

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If m_blnKeyDown Or m_blnMouseDown And Me.Enabled = True Then
            If m_blnDownEventSent = False Then
                m_blnDownEventSent = True
                m_blnUpEventSent = False
                RaiseEvent PressDown(Me, New ClickButtonPressEventArgs(ModifierKeys, m_blnMouseDown, m_blnKeyDown))
            End If
        End If
        If (m_blnKeyDown = False And m_blnMouseDown = False) And Me.Enabled = True Then
            If m_blnUpEventSent = False Then
                m_blnUpEventSent = True
                m_blnDownEventSent = False
                ' Both flags are False whenever this branch runs, so PressUp and Pressed always
                ' carry False for MouseClick and KeyPress; ModifierKeys is Control.ModifierKeys,
                ' the modifier state at paint time.
                RaiseEvent PressUp(Me, New ClickButtonPressEventArgs(ModifierKeys, m_blnMouseDown, m_blnKeyDown))
                RaiseEvent Pressed(Me, New ClickButtonPressEventArgs(ModifierKeys, m_blnMouseDown, m_blnKeyDown))
            End If
        End If

        ' this is workaround for !"%$)!! bug 
        ' when stepping through the code mouse and key events
        ' sometimes are disapear
    End Sub

    ''' <summary>
    ''' Raises the event directly with no keys or flags, leaving the sent flags and the painted
    ''' state untouched.
    ''' </summary>
    Sub PerformPressDown()
        RaiseEvent PressDown(Me, New ClickButtonPressEventArgs(System.Windows.Forms.Keys.None, _
                                                               False, _
                                                               False))
    End Sub

    Sub PerformPressed()
        RaiseEvent Pressed(Me, New ClickButtonPressEventArgs(System.Windows.Forms.Keys.None, _
                                                             False, _
                                                             False))
    End Sub

    Sub PerformPressUp()
        RaiseEvent PressUp(Me, New ClickButtonPressEventArgs(System.Windows.Forms.Keys.None, _
                                                             False, _
                                                             False))
    End Sub

    Private m_blnPressedDown As Boolean = False
    Property PressedDown() As Boolean
        Get
            Return m_blnPressedDown
        End Get
        Set(ByVal Value As Boolean)
            ' Repaints only on an actual change; Update paints at once instead of waiting for the
            ' message loop.
            If m_blnPressedDown <> Value Then
                m_blnPressedDown = Value
                Me.Invalidate()
                Me.Update()
            End If
        End Set
    End Property

End Class
#End Region
