Namespace cntFkeyPanel

    ''' <summary>
    ''' Function-key panel: twelve buttons showing keys 1-12, or 13-24 (the shifted set) while set 2
    ''' is shown, a message line and a progress bar.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits System.Windows.Forms.UserControl

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        ''' <summary>
        ''' The arrays hold 25 entries with index 0 unused. Indexes 1 to 12 form the first set and
        ''' 13 to 24 the shifted set.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        ''' <summary>
        ''' Element (0) is the bar maximum and element (1) is its value, both applied by
        ''' cntsubFP_Disp(6).
        ''' </summary>
        Public mcntFPintPbar(1) As Integer
        Public mcntFPstrMsg As String = ""

        Private mintSet As Integer = 1
        ''' <summary>
        ''' Element 0 is unused. Each button's Tag holds its number 1 to 12, which the click passes
        ''' on as a key number.
        ''' </summary>
        Private mbtnF(12) As Button
        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar

        Public Sub New()
            Dim i As Integer

            Me.Size = New Size(1012, 100)
            mlblMsg.SetBounds(4, 4, 700, 24)
            mlblMsg.Font = New Font(Me.Font.FontFamily, 12.0!)
            mlblMsg.ForeColor = Color.Blue
            mpbrBar.SetBounds(712, 6, 292, 20)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrBar)
            For i = 1 To 12
                mbtnF(i) = New Button
                ' The buttons are 80 wide on an 84 step. For example, i=3 sits at x=172.
                mbtnF(i).SetBounds(4 + (i - 1) * 84, 34, 80, 60)
                mbtnF(i).Tag = i
                mbtnF(i).TabStop = False
                AddHandler mbtnF(i).Click, AddressOf subButton_Click
                Me.Controls.Add(mbtnF(i))
            Next
            ' Init clears only the arrays. The buttons show nothing until cntsubFP_Disp(1) or (2)
            ' runs.
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            Dim i As Integer
            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            mcntFPstrMsg = ""
        End Sub

        '1:キー1～12  2:シフトキー13～24  5:メッセージ  6:プログレスバー
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim i As Integer
            Dim intIdx As Integer

            Select Case intMode
                Case 1, 2
                    mintSet = intMode
                    For i = 1 To 12
                        ' For example, set 2 with button 3 reads index 15.
                        intIdx = i + (mintSet - 1) * 12
                        mbtnF(i).Text = mcntFPstrL_NAME(intIdx) & vbCrLf & mcntFPstrB_NAME(intIdx)
                        mbtnF(i).BackColor = mcntFPcolBColor(intIdx)
                        mbtnF(i).ForeColor = mcntFPcolFColor(intIdx)
                        mbtnF(i).Enabled = mcntFPintF_FUNC(intIdx)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    ' The value is clamped to the range 0 to Maximum. For example, maximum 100
                    ' with value 150 shows 100, and a negative maximum becomes 0.
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
        End Sub

        'キー番号(F1=1～F24=24)から使用中のキーを判定してイベントを発生する
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' While set 2 is shown, keys 1 to 12, including button clicks, map to 13 to 24. Keys
            ' above 12 pass through unchanged.
            If mintSet = 2 AndAlso intKey <= 12 Then intKey += 12
            ' Keys outside 1 to 24, and keys whose mcntFPintF_FUNC is False, raise no event.
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            ' Any key number maps to its button in the current row. For example, 15 focuses button
            ' 3.
            mbtnF((intKey - 1) Mod 12 + 1).Focus()
        End Sub

        Private Sub subButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace
