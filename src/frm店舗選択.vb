Imports Npgsql

Namespace frm店舗選択

    ''' <summary>
    ''' One store in the selection: whether it is ticked, its name and its code.
    ''' </summary>
    Public Structure typTENPO_SET
        Public blnTSEL As Boolean
        Public strTNM As String
        Public intCd As Integer
    End Structure

    ''' <summary>
    ''' Store selection: a checked list of the company's stores with codes from mintGroup_S to
    ''' mintTenpo_E. OK keeps the ticks in mudtTENPO_SET and sets mblnOutFlag.
    ''' </summary>
    Public Class mfrm店舗選択
        Inherits System.Windows.Forms.Form

        Public mcnnMate As NpgsqlConnection
        Public gobjcommDB As clsCommDB.mclsCommDB
        Public mint店舗選択 As Integer
        Public mintGroup_S As Integer
        Public mintTenpo_E As Integer
        Public mstr名称 As String
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' This is the number of valid entries in mudtTENPO_SET. The loops use it rather than the
        ''' array length.
        ''' </summary>
        Public mintTenpo_Max As Integer
        ''' <summary>
        ''' The array starts with one empty entry and mintTenpo_Max at 0, so the first showing
        ''' carries over no ticks.
        ''' </summary>
        Public mudtTENPO_SET(0) As typTENPO_SET

        Friend WithEvents chkTenpo As New CheckedListBox
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button

        Public Sub New()
            Me.ClientSize = New Size(420, 400)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            chkTenpo.SetBounds(10, 10, 400, 340)
            chkTenpo.CheckOnClick = True
            btnOK.SetBounds(230, 360, 85, 30)
            btnOK.Text = "OK"
            btnCancel.SetBounds(325, 360, 85, 30)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {chkTenpo, btnOK, btnCancel})
        End Sub

        '開くたびに店舗を読み直し、前回のチェックを残す
        Private Sub mfrm店舗選択_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            Dim lst As New List(Of typTENPO_SET)
            Dim udt As typTENPO_SET
            Dim i As Integer

            ' VisibleChanged also fires when the form is hidden; the reload happens only when it
            ' is shown.
            If Not Me.Visible Then Exit Sub
            Me.Text = mstr名称
            mblnOutFlag = False
            Using cmd As New NpgsqlCommand("SELECT cd, name FROM tenpo_mst WHERE kaisya = @kaisya AND cd BETWEEN @s AND @e ORDER BY cd", mcnnMate)
                ' The company comes from the shared gintIni会社, not from a field of this form.
                cmd.Parameters.AddWithValue("kaisya", gintIni会社)
                ' BETWEEN is inclusive, so a range of 1 to 3 lists stores 1, 2 and 3.
                cmd.Parameters.AddWithValue("s", mintGroup_S)
                cmd.Parameters.AddWithValue("e", mintTenpo_E)
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    Do While dr.Read()
                        udt = New typTENPO_SET
                        udt.intCd = CInt(dr(0))
                        udt.strTNM = CStr(dr(1))
                        ' The earlier tick is carried over by matching store code. A store that is
                        ' no longer listed drops out, and a new store starts unticked.
                        For i = 0 To mintTenpo_Max - 1
                            If mudtTENPO_SET(i).intCd = udt.intCd Then udt.blnTSEL = mudtTENPO_SET(i).blnTSEL
                        Next
                        lst.Add(udt)
                    Loop
                End Using
            End Using
            ' The array is replaced only after the loop, so the loop above still compares against
            ' the previous entries and count.
            mudtTENPO_SET = lst.ToArray()
            mintTenpo_Max = lst.Count
            chkTenpo.Items.Clear()
            For i = 0 To mintTenpo_Max - 1
                ' Item i shows entry i with its tick. btnOK_Click relies on this matching order.
                chkTenpo.Items.Add(Format(mudtTENPO_SET(i).intCd, "0000") & "  " & mudtTENPO_SET(i).strTNM, mudtTENPO_SET(i).blnTSEL)
            Next
        End Sub

        ''' <summary>
        ''' Ticks are copied back only on OK. Cancel keeps the entries as loaded, with their earlier
        ''' ticks, and leaves mblnOutFlag False.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim i As Integer
            For i = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).blnTSEL = chkTenpo.GetItemChecked(i)
            Next
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub

        '全店舗のチェックを外す
        Public Sub subProc_Ｇ全解除()
            Dim i As Integer
            For i = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).blnTSEL = False
            Next
        End Sub

    End Class

End Namespace
