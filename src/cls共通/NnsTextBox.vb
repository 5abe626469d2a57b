Imports System.Text

Namespace NnsTextBox

    ''' <summary>A text box limited to MaxByte bytes in Shift_JIS; Enter moves to the next box.</summary>
    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        Public Property MaxByte As Integer

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            ' Drops characters from the end until the text fits. Example: MaxByte 4 and "ABCあい" (7
            ' bytes) drops い and then あ, leaving "ABC" (3 bytes).
            If MaxByte > 0 AndAlso Shift_JIS.GetByteCount(Text) > MaxByte Then
                Dim strText As String = Text
                Do While Shift_JIS.GetByteCount(strText) > MaxByte
                    strText = strText.Substring(0, strText.Length - 1)
                Loop
                ' Setting Text raises this handler again. That second pass fits the limit and
                ' reaches the base call, so the Return skips a second notification.
                Text = strText
                SelectionStart = Text.Length
                Return
            End If
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Base handlers run first and can set Handled to keep the Enter key. Otherwise focus
            ' moves forward through tab stops, including nested ones, and wraps around.
            If e.KeyCode = Keys.Enter AndAlso Not e.Handled Then
                e.Handled = True
                Parent.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

    End Class

End Namespace
