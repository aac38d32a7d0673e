''' <summary>
''' Sets up the header and function-key panels as the form is shown, then asks for a password before
''' anything else can happen. F1, F3 and F12 are turned on in CntFP, and the panel's enabled flags
''' are copied into Fkey. Key presses go to CntFP, and CntFP raises cntFkey_Down back to this form
''' with the key number. If the password does not match the configured super password, the form
''' closes.
''' </summary>
Public Class FrmQM1272_設定

    '** F Key 制御
    Private Fkey(24) As Boolean

#Region "Constの定義"

    '-------------------------------------
    'Ｆキー制御
    '-------------------------------------

    ' F Key 制御 (1Base)
    Private Const F終了 As Integer = 1  ' F1    終了
    ''' <summary>
    ''' Each constant equals its function key's number, so it indexes the same slot in the CntFP
    ''' arrays and matches the value that KeyDown sends through cntFkey_Down.
    ''' </summary>
    Private Const F中止 As Integer = 3  ' F3    中止
    Private Const F実行 As Integer = 12  ' F12   実行


#End Region

#Region "Shown"
    Private Sub FrmQM1272_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer

        Call CntHP.mcntHP_Init()

        Call CntFP.mcntFP_Init()

        '--- ヘッダーパネルの表示＆デフォルト値設定
        CntHP.mcntHP_NAME(0) = "商品取込Z215QMAX　設定"

        CntHP.mcntHP_Disp()

        'システム(0)   
        'cntFkeyPanel.Fキー使用指定(イベント,表示)
        CntFP.mcntFPintF_FUNC(0) = True

        '---stenFKey_F1.   終了     使用指定(イベント,表示)
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = System.Drawing.Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = System.Drawing.Color.Black

        '---stenFKey_F3.   中止     使用指定(イベント,表示)
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = System.Drawing.Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = System.Drawing.Color.Red


        '---stenFKey_F12.  実行     使用指定(イベント,表示)
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = System.Drawing.Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = System.Drawing.Color.DarkGreen

        ' Copies the final enabled state of slots 1 to 24 into Fkey once every key has been set
        ' up; slot 0 is not copied.
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next


        ' Redraws the panel only after every slot has its name, colours and flag, so the keys
        ' appear in their final state.
        CntFP.cntsubFP_Disp(1)

        '**********************************
        '*    処理開始                    *
        '**********************************
        Call sub処理開始()

    End Sub

#End Region

#Region "Key制御"

    Private Sub FrmQM1272_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1 is 112 and Keys.F12 is 123, so subtracting 111 gives 1 to 12; for example,
            ' F3 (114) becomes 3, which is F中止.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If

    End Sub

    Private Sub FrmQM1272_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

#End Region

#Region "Key制御 CntFP_cntFkey_Down"
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        ' Here e is the key number that CntFP reports, and F1 closes the form.
        If e = F終了 Then
            Me.Close()
        ElseIf e = F中止 Then


        ElseIf e = F実行 Then

        End If

    End Sub

#End Region

#Region "*** 処理開始ボタンを押されたら ***"
    '*****************************************************
    '*    処理開始                                       *
    '*****************************************************
    Private Sub sub処理開始()

        ' ShowDialog blocks until the password dialog closes, so mintPassWord is read only after
        ' the user has finished entering it.
        gobjPassWord.ShowDialog()
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
        End If

    End Sub

#End Region


End Class
