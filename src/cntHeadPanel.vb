Namespace cntHeadPanel

    ''' <summary>
    ''' The header of a screen: the title large, the program name and version, and the store,
    ''' terminal and staff, each label and value from its slot of mcntHP_NAME.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' 0 title, 1 name, 2 version, 3 store label, 4 store number, 5 terminal label,
        ''' 6 terminal number, 7 staff label, 8 staff code, 9 staff name.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        Private mlblName(9) As Label

        Public Sub New()
            ' The bottom row starts right of x 270, where the form lays its own label over the header.
            Dim rctBounds() As Rectangle = {New Rectangle(8, 8, 560, 44), New Rectangle(580, 10, 300, 22),
                New Rectangle(884, 10, 120, 22), New Rectangle(280, 66, 84, 24), New Rectangle(364, 66, 52, 24),
                New Rectangle(424, 66, 84, 24), New Rectangle(508, 66, 52, 24), New Rectangle(568, 66, 68, 24),
                New Rectangle(636, 66, 64, 24), New Rectangle(704, 66, 300, 24)}
            Dim intI As Integer

            For intI = 0 To 9
                mlblName(intI) = New Label With {.Bounds = rctBounds(intI), .Font = New Font("MS UI Gothic", 12.0!)}
                Controls.Add(mlblName(intI))
            Next
            mlblName(0).Font = New Font("MS UI Gothic", 21.75!, FontStyle.Bold)
            mlblName(0).ForeColor = Color.Navy
            Size = New Size(1012, 96)
        End Sub

        Public Sub mcntHP_Init()
            Array.Clear(mcntHP_NAME, 0, 10)
        End Sub

        Public Sub mcntHP_Disp()
            Dim intI As Integer

            For intI = 0 To 9
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub

    End Class

End Namespace
