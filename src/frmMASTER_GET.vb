Imports Npgsql

Namespace frmMASTER_GET

    ''' <summary>
    ''' Master picker: a modal list of the codes and names of master mintInMaster (14 operators) of
    ''' company mintInKaisya. OK sets mblnOutFlag and mlngOutCD; cancel leaves mblnOutFlag False.
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits System.Windows.Forms.Form

        Public mobjCmn As clsCommDB.mclsCommDB
        Public mcnnMate As NpgsqlConnection
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        ''' <summary>
        ''' Only the value 14 builds a query. Any other value leaves the list empty, so OK does
        ''' nothing and the dialog can only be cancelled.
        ''' </summary>
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long

        Friend WithEvents lstMaster As New ListBox
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button
        ''' <summary>
        ''' This list parallels lstMaster.Items index for index. The codes are kept apart because
        ''' the item text is formatted for display.
        ''' </summary>
        Private mlngCD As New List(Of Long)

        Public Sub New()
            Me.Text = "マスター選択"
            Me.ClientSize = New Size(420, 400)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            lstMaster.SetBounds(10, 10, 400, 340)
            btnOK.SetBounds(230, 360, 85, 30)
            btnOK.Text = "選択"
            btnCancel.SetBounds(325, 360, 85, 30)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {lstMaster, btnOK, btnCancel})
        End Sub

        Private Sub mfrmMASTER_GET_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Dim strSQL As String = ""

            ' This is cleared at load, so the caller sees True only after btnOK_Click has run.
            mblnOutFlag = False
            Select Case mintInMaster
                Case 14 '担当者
                    Me.Text = "担当者選択"
                    strSQL = "SELECT cd, name FROM tanto_mst WHERE kaisya = @kaisya ORDER BY cd"
            End Select
            If strSQL = "" Then Exit Sub
            ' mcnnMate is supplied by the caller and must already be open when the form is shown.
            Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
                ' The company filter is passed as a parameter, so mintInKaisya must be set before
                ' the dialog is shown.
                cmd.Parameters.AddWithValue("kaisya", mintInKaisya)
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    Do While dr.Read()
                        mlngCD.Add(Convert.ToInt64(dr(0)))
                        ' The code is padded to five digits, so code 7 with name A shows as "00007
                        ' A". A code longer than five digits shows in full.
                        lstMaster.Items.Add(Format(dr(0), "00000") & "  " & CStr(dr(1)))
                    Loop
                End Using
            End Using
            ' Preselecting the first row lets Enter choose it at once. An empty list leaves
            ' SelectedIndex at -1.
            If lstMaster.Items.Count > 0 Then lstMaster.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Double-clicking the list takes the same path as the button. btnOK has no DialogResult of
        ''' its own, so Enter through AcceptButton also ends up here.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lstMaster.DoubleClick
            ' With nothing selected, for example an empty list, the dialog stays open.
            If lstMaster.SelectedIndex < 0 Then Exit Sub
            mlngOutCD = mlngCD(lstMaster.SelectedIndex)
            mblnOutFlag = True
            ' Setting DialogResult on the modal form closes it and returns OK to the caller.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
