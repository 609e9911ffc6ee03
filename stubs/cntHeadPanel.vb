' Stand-in for the maker's control library cntHaedPanel: the screen header (title, DB user,
' version, store, terminal, staff) with the members MT1284 calls.
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>0 title, 1 DB user, 2 version, 3/4 store, 5/6 terminal, 7/8/9 staff code and name.</summary>
        Public mcntHP_NAME(9) As String
        Private mlblName(9) As Label

        Public Sub New()
            Me.Size = New Size(1012, 96)
            Me.BackColor = Color.FromArgb(220, 230, 255)
            Dim rect() As Rectangle = {New Rectangle(250, 30, 512, 40), New Rectangle(8, 8, 200, 20), New Rectangle(8, 32, 200, 20),
                New Rectangle(780, 8, 90, 20), New Rectangle(870, 8, 130, 20), New Rectangle(780, 32, 90, 20), New Rectangle(870, 32, 130, 20),
                New Rectangle(780, 56, 90, 20), New Rectangle(870, 56, 60, 20), New Rectangle(870, 76, 140, 20)}
            For intI As Integer = 0 To 9
                mlblName(intI) = New Label With {.Bounds = rect(intI), .Font = New Font(Me.Font.FontFamily, If(intI = 0, 20, 10), If(intI = 0, FontStyle.Bold, FontStyle.Regular))}
                If intI = 0 Then mlblName(intI).TextAlign = ContentAlignment.MiddleCenter
                Controls.Add(mlblName(intI))
            Next
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 9
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class

End Namespace
