' Stand-in for the maker's control library NnsTextBox: a TextBox with the Nns… properties the
' designer sets; Enter moves on when NnsNextFocus is set, before the form's KeyDown handlers, which
' may then set focus themselves; NnsErrValue is kept current as the text changes.
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            I_MODE
        End Enum

        Public Enum USE_MODE
            USE_UNKNOWN
        End Enum

        Public Property NnsCharMode As CHAR_MODE
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String
        ''' <summary>True while the text is in error; the form skips its checks then.</summary>
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean
        Public Property NnsFormat As String
        Public Property NnsMaxByte As Integer
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMode As USE_MODE
        Public Property NnsMsg As String
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Return AndAlso NnsNextFocus Then
                e.SuppressKeyPress = True
                FindForm()?.SelectNextControl(Me, True, True, True, True)
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>The text is in error when it is neither blank nor a number.</summary>
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            NnsErrValue = Text <> "" AndAlso Not IsNumeric(Text)
            MyBase.OnTextChanged(e)
        End Sub
    End Class

End Namespace
