'Replacement for the maker's header panel control: title, program ID, version, store, terminal
'and operator.
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String
        Private ReadOnly mlblName(9) As Label

        Public Sub New()
            Dim intX() As Integer = {4, 700, 800, 560, 640, 700, 780, 560, 640, 700}
            Dim intY() As Integer = {8, 8, 8, 36, 36, 36, 36, 60, 60, 60}
            Dim intW() As Integer = {540, 96, 200, 80, 56, 80, 60, 80, 56, 300}
            For i As Integer = 0 To 9
                mlblName(i) = New Label With {.Name = "lblHP" & i, .AutoSize = False}
                mlblName(i).SetBounds(intX(i), intY(i), intW(i), 24)
                Controls.Add(mlblName(i))
            Next
            mlblName(0).Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 9
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 9
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace
