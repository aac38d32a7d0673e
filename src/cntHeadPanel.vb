Namespace cntHaedPanel

    ''' <summary>
    ''' Header panel: 0 title, 1 name, 2 version, 3/4 store, 5/6 terminal, 7/8 operator code,
    ''' 9 operator name or alarm.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Callers fill these ten texts and then call mcntHP_Disp; setting an entry alone changes
        ''' nothing on screen.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        Private mlblName(9) As Label

        Public Sub New()
            Dim i As Integer
            ' These are the left edges of the ten labels. A lower-row label's width is the gap to
            ' the next left edge minus 2, so label 3 at 8 gets 100 - 8 - 2 = 90. Label 9 has no
            ' next edge and gets a fixed 500.
            Dim intX() As Integer = {8, 560, 860, 8, 100, 170, 262, 330, 400, 480}

            Me.Size = New Size(1012, 96)
            Me.BackColor = Color.SteelBlue
            For i = 0 To 9
                mlblName(i) = New Label
                mlblName(i).ForeColor = Color.White
                mlblName(i).AutoSize = False
                If i <= 2 Then
                    ' The top row holds labels 0 to 2 at y 4: the title is 540 wide and the other
                    ' two are 290.
                    mlblName(i).SetBounds(intX(i), 4, If(i = 0, 540, 290), 28)
                Else
                    mlblName(i).SetBounds(intX(i), 34, If(i = 9, 500, intX(i + 1) - intX(i) - 2), 24)
                End If
                mlblName(i).Font = New Font(Me.Font.FontFamily, If(i = 0, 18.0!, 12.0!), FontStyle.Bold)
                Me.Controls.Add(mlblName(i))
            Next
            ' This empties the texts only; the new labels stay blank until mcntHP_Disp copies the
            ' texts over.
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            Dim i As Integer
            For i = 0 To 9
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            Dim i As Integer
            For i = 0 To 9
                ' Index i of the array goes to label i, so the index meanings in the class summary
                ' apply to both.
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace
