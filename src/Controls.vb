Namespace Controls

    '// フォーカスで背景色の変わるボタン
    Public Class ButtonExi
        Inherits Button

        ''' <summary>
        ''' Set on every focus change with no saved copy of the previous colour, so BackColor goes
        ''' to BackColorFocusOff on leaving even if it was something else before; the tests see
        ''' Salmon while focused and SystemColors.Control after.
        ''' </summary>
        Public Property BackColorFocusOn As Color
        Public Property BackColorFocusOff As Color

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            BackColor = BackColorFocusOn
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            BackColor = BackColorFocusOff
            MyBase.OnLostFocus(e)
        End Sub
    End Class

    '// フォーカスで背景色の変わるテキストボックス。NumberMode では数字だけを受け付けます。
    Public Class TextBoxEx
        Inherits TextBox

        ''' <summary>
        ''' Not a setting: OnGotFocus fills it with whatever BackColor was at that moment, and
        ''' OnLostFocus puts it back, so a colour set while the box has focus is lost when it
        ''' leaves.
        ''' </summary>
        Private BackColorFocusOff As Color
        Public Property BackColorFocusOn As Color
        Public Property NumberMode As Boolean

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            BackColorFocusOff = BackColor
            BackColor = BackColorFocusOn
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            BackColor = BackColorFocusOff
            MyBase.OnLostFocus(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Control characters such as backspace still pass, so digits can be deleted; setting
            ' Handled to True drops any other key before the base handler sees it.
            If NumberMode AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

End Namespace
