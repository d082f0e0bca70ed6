Namespace cntFkeyPanel

    ''' <summary>
    ''' The function key row at the bottom of a screen: a message line, a progress bar and twelve
    ''' key buttons that show keys 1 to 12, or 13 to 24 while the second row (Shift) shows.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ''' <summary>(0) maximum, (1) value of the progress bar.</summary>
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar
        Private mlblKey(12) As Label
        Private mbtnKey(12) As Button
        ''' <summary>0 while the first row shows, 12 while the second row shows.</summary>
        Private mintRow As Integer

        Public Sub New()
            Dim intI As Integer
            Dim intX As Integer

            mlblMsg.SetBounds(4, 4, 700, 22)
            mlblMsg.Font = New Font("MS UI Gothic", 12.0!, FontStyle.Bold)
            mlblMsg.ForeColor = Color.Red
            mpbrBar.SetBounds(712, 6, 292, 18)
            Controls.Add(mlblMsg)
            Controls.Add(mpbrBar)

            ' Twelve buttons in three groups of four.
            For intI = 1 To 12
                intX = 8 + (intI - 1) * 80 + ((intI - 1) \ 4) * 12
                mlblKey(intI) = New Label With {.Font = New Font("MS UI Gothic", 9.0!), .TextAlign = ContentAlignment.BottomCenter}
                mlblKey(intI).SetBounds(intX, 30, 78, 16)
                mbtnKey(intI) = New Button With {.Name = "btnF" & Format(intI, "00"), .Tag = intI,
                    .Font = New Font("MS UI Gothic", 11.25!, FontStyle.Bold)}
                mbtnKey(intI).SetBounds(intX, 46, 78, 50)
                AddHandler mbtnKey(intI).Click, AddressOf subKey_Click
                AddHandler mbtnKey(intI).MouseEnter, AddressOf subKey_MouseEnter
                AddHandler mbtnKey(intI).MouseLeave, AddressOf subKey_MouseLeave
                Controls.Add(mlblKey(intI))
                Controls.Add(mbtnKey(intI))
            Next
            Size = New Size(1012, 100)
        End Sub

        ''' <summary>Turns every key off and clears names, colours, the message and the progress.</summary>
        Public Sub mcntFP_Init()
            Array.Clear(mcntFPintF_FUNC, 0, 25)
            Array.Clear(mcntFPstrL_NAME, 0, 25)
            Array.Clear(mcntFPstrB_NAME, 0, 25)
            Array.Clear(mcntFPcolBColor, 0, 25)
            Array.Clear(mcntFPcolFColor, 0, 25)
            mcntFPstrMsg = ""
            Array.Clear(mcntFPintPbar, 0, 2)
            mintRow = 0
        End Sub

        ''' <summary>1 first key row, 2 second key row, 5 the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim intI As Integer
            Dim intK As Integer

            Select Case intMode
                Case 1, 2
                    mintRow = (intMode - 1) * 12
                    For intI = 1 To 12
                        intK = intI + mintRow
                        mlblKey(intI).Text = mcntFPstrL_NAME(intK)
                        ' An empty colour gives the button its default colour back.
                        mbtnKey(intI).BackColor = mcntFPcolBColor(intK)
                        mbtnKey(intI).ForeColor = mcntFPcolFColor(intK)
                        mbtnKey(intI).Text = mcntFPstrB_NAME(intK)
                        mbtnKey(intI).Enabled = mcntFPintF_FUNC(intK)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    mpbrBar.Maximum = mcntFPintPbar(0)
                    mpbrBar.Value = mcntFPintPbar(1)
                    mpbrBar.Refresh()
            End Select
        End Sub

        ''' <summary>
        ''' Raises cntFkey_Down for a key of the row shown (1 to 12 become 13 to 24 while the second
        ''' row shows), only when that key is on.
        ''' </summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey <= 12 Then intKey += mintRow
            If mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            mbtnKey(intKey).Focus()
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(sender.Tag)
        End Sub

        Private Sub subKey_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, sender.Tag + mintRow)
        End Sub

        Private Sub subKey_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, sender.Tag + mintRow)
        End Sub

    End Class

End Namespace
