''' <summary>
''' Plain TextBox subclass; its constructor only calls TextBox's constructor, adding no behaviour.
''' </summary>
Public Class ComboTextBox : Inherits TextBox

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
    End Sub

End Class
