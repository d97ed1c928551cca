' Stand-in for the outside control library WakoTextBox7, which can't be had here:
' a TextBox that shows OnBackColor while it has the focus and OutBackColor once it loses it.
Namespace WakoTextBox7
    Public Class WakoTextBox7
        Inherits TextBox

        Public Property OnBackColor As Color = Color.LemonChiffon
        Public Property OutBackColor As Color = Color.White

        Protected Overrides Sub OnEnter(e As EventArgs)
            BackColor = OnBackColor
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            BackColor = OutBackColor
            MyBase.OnLeave(e)
        End Sub
    End Class
End Namespace
