' Stand-in for the maker's control library cntFkeyPanel: the function-key bar (F1..F12 buttons,
' a message line and a progress bar) with the members MT1284 calls.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)

        Private mbtnKey(12) As Button
        Private mlblMsg As New Label
        Private mpbr As New ProgressBar

        Public Sub New()
            Me.Size = New Size(1012, 100)
            mlblMsg.SetBounds(4, 2, 700, 24)
            mlblMsg.Font = New Font(Me.Font.FontFamily, 12)
            mpbr.SetBounds(712, 4, 292, 20)
            Controls.Add(mlblMsg)
            Controls.Add(mpbr)
            For intI As Integer = 1 To 12
                mbtnKey(intI) = New Button With {.Tag = intI, .TabStop = False, .Font = New Font(Me.Font.FontFamily, 10, FontStyle.Bold)}
                mbtnKey(intI).SetBounds(4 + (intI - 1) * 84 + ((intI - 1) \ 4) * 4, 30, 80, 64)
                AddHandler mbtnKey(intI).Click, Sub(sender As Object, e As EventArgs) cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
                Controls.Add(mbtnKey(intI))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1 shows the keys, 5 the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For intI As Integer = 1 To 12
                        With mbtnKey(intI)
                            .Enabled = mcntFPintF_FUNC(intI)
                            .Text = If(.Enabled, mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI), "")
                            .BackColor = If(.Enabled, mcntFPcolBColor(intI), SystemColors.Control)
                            .ForeColor = mcntFPcolFColor(intI)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    mpbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
                    mpbr.Refresh()
            End Select
        End Sub

        ''' <summary>Raises cntFkey_Down(intKey) when key intKey is enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub
    End Class

End Namespace
