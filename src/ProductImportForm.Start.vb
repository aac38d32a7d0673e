' Starts the product import screen and sets it up for use. On Load, the shared common object reads
' its XML settings and opens or shares the database connection. That connection and the common
' object are then handed to every lookup object and to the shop-selection form, and the settings
' are copied into globals. On Shown, the header and function-key panels are built, an operator
' code is obtained, and in auto-run mode the CSV read and the execute step run without the user
' before the form closes. KeyDown and KeyUp switch the function-key panel between its plain and
' Shift layers and forward F1–F24 presses to it.
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

    '初期処理
    Private Sub mFrmQM1272_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ProductVersion comes from the assembly version, so the header shows the build that is
        ' actually running.
        gstrVER = "Ver " & Me.ProductVersion  'アセンブリのバージョン情報を取得
        gstrAPL_PATH = Application.StartupPath

        ' 共通クラスのインスタンスを作成
        ' 共通クラス内であらかじめXML情報を取得 
        gobjCommDB.mstrPATH = gstrAPL_PATH 'ADD 2012/11/30
        '共通クラスの初期処理(XML読込・変数設定)
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End ends the process at once, so no later Load step runs with missing settings.
            MsgBox("プログラム開始できませんでした。強制終了いたします。") ' 初期処理が失敗した場合、強制終了する
            End ' アプリケーションの終了
        End If

        'データベースの接続
        If mcnnMate.State = ConnectionState.Closed Then
            ' If this form has no open connection, the common object opens one and the form adopts
            ' it. mblnDBOpen = True records that this form opened it. Otherwise the form's
            ' existing connection is pushed into the common object, and the flag stays False.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True 'ADD 2012/11/30
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False 'ADD 2012/11/30
        End If

        ' データベースの接続を各インスタンスに設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every lookup object must receive the connection only after the open-or-share step above,
        ' or it would hold an unopened connection.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gFrm店舗選択.mcnnMate = gobjCommDB.mcnnMate

        '共通クラスのインスタンスを各インスタンスに設定
        gobjTenpo.mobjcommDB = gobjCommDB
        ' The same common instance is shared by every lookup object, so its settings and system
        ' date are seen by all of them.
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjTaxMF.mobjcommDB = gobjCommDB
        gFrm店舗選択.gobjcommDB = gobjCommDB

        'システム日付取得
        gobjCommDB.pfcGetSysdate()        '現在日付／時間取得
        ' The start date and time are copied right after pfcGetSysdate refreshes them, fixing one
        ' snapshot for the whole run.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定読込処理 
        gintIni会社 = CType(gobjCommDB.Xml初期設定.Xml会社, Integer)
        ' Each CType on an XML setting throws if the value is not numeric. That exception is
        ' raised inside Load, not reported through the MsgBox path above.
        gintIni店舗 = CType(gobjCommDB.Xml初期設定.Xml店舗, Integer)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CType(gobjCommDB.Xml初期設定.Xml端末, Integer)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CType(gobjCommDB.Xml初期設定.Xml担当者, Long)
        gintInt複数起動 = CType(gobjCommDB.Xml初期設定.Xml複数起動, Integer)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CType(gobjCommDB.Xml初期設定.XmlCSV_READ_Last, Integer)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CType(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last, Integer)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CType(gobjCommDB.Xml初期設定.Xml端末Level, Integer)
        gintIni担当Level = CType(gobjCommDB.Xml初期設定.Xml担当Level, Integer)
        gintIniメンテMode = CType(gobjCommDB.Xml初期設定.XmlメンテMode, Integer)
        gblnIni実行chk = CType(gobjCommDB.Xml初期設定.Xml実行チェック, Boolean)
        gintIniSuperPassWord = CType(gobjCommDB.Xml初期設定.XmlSuperPassWord, Integer)
        gintIniPrintNo = CType(gobjCommDB.Xml初期設定.XmlPrintNo, Integer)
        gintIni検索 = CType(gobjCommDB.Xml初期設定.Xml検索, Integer)
        gintIni処理店舗 = CType(gobjCommDB.Xml初期設定.Xml処理店舗, Integer)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター

        gintIni週開始曜日 = CType(gobjCommDB.Xml初期設定.Xml週開始曜日, Integer)
        gintIni下代表示 = CType(gobjCommDB.Xml初期設定.Xml下代表示, Integer) 'ADD 2012/02/24
        gintIniTotalPage = CType(gobjCommDB.Xml初期設定.XmlTotalPage, Integer) 'ADD 2012/04/02

        ' mintHasu stays 0 unless the system record for the configured company is found, in which
        ' case its HASU value replaces it.
        mintHasu = 0 '@(s)ADD 2012/01/26
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社     '会社
            If .fncシステム_get = True Then
                mintHasu = .mudtSYSTM(0).mintHASU
            End If
        End With
    End Sub

    '画面スタート時の処理
    Private Sub FrmQM1272_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim i As Integer

        ' Entries 0 through 80 of mbln有効, 81 in all, are cleared before the screen definition is
        ' read.
        For i = 0 To 80    '@(s)ADD 2012/01/25
            gobjSyohn.mbln有効(i) = False
        Next

        ' Command() returns the whole command-line argument string as a single value.
        mstrCommand = Command()   '起動時コマンドライン

        'Xml格納パス・ファイル設定
        Call subXml_画面定義_Read()

        ' The screen definition read just above decides this. When item 2 has intFlag 1, both shop
        ' labels are hidden.
        If gudt項目Data(2).intFlag = 1 Then
            lblTenpo.Visible = False
            lblTenpoNM.Visible = False
        End If


        ' Both panels are initialised before any names or keys are assigned, so the values set
        ' below are not reset.
        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        Me.Text = gstrPGMID & "(" & gHeaderTitle & ")" '画面タイトル設定

        'ヘッダー情報の表示
        CntHP.mcntHP_NAME(0) = gHeaderTitle     ' あれば
        CntHP.mcntHP_NAME(1) = gstrIni名称      ' あれば
        CntHP.mcntHP_NAME(2) = gstrVER          ' あれば
        CntHP.mcntHP_NAME(3) = "店舗番号:"       ' あれば
        ' "####0" prints at least one digit, so 7 shows as "7" and 0 shows as "0", not as an empty
        ' label.
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")   ' あれば
        CntHP.mcntHP_NAME(5) = "端末番号:"       ' あれば
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")   ' あれば
        CntHP.mcntHP_NAME(7) = "担当者:"         ' あれば
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0") ' あれば
        CntHP.mcntHP_Disp()

        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black
        CntFP.mcntFPintF_FUNC(3) = True
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red
        'ADD 2012/02/09 エラー
        'ｴﾗｰ表示
        CntFP.mcntFPintF_FUNC(5) = True
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示"
        CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー

        'ｴﾗｰ印字
        CntFP.mcntFPintF_FUNC(6) = True
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字"
        CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規

        'ｴﾗｰＰＤＦ
        CntFP.mcntFPintF_FUNC(7) = True
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ"
        CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更

        'ｴﾗｰＣＳＶ
        CntFP.mcntFPintF_FUNC(8) = True
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰＣＳＶ"
        CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除

        'F9	定義確認(赤/黒)⑤
        CntFP.mcntFPintF_FUNC(9) = True
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "定義確認"
        CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字

        'F10	読込(黒/黒)③
        CntFP.mcntFPintF_FUNC(10) = True
        CntFP.mcntFPstrL_NAME(10) = "F10"
        CntFP.mcntFPstrB_NAME(10) = "読込"
        CntFP.mcntFPcolBColor(10) = Color.LightGray
        CntFP.mcntFPcolFColor(10) = Color.Black

        'F11	検索(黒/黒)③
        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "検索"
        CntFP.mcntFPcolBColor(11) = Color.LightGray
        CntFP.mcntFPcolFColor(11) = Color.Black

        'F12	実行（白/緑)⑦
        CntFP.mcntFPintF_FUNC(12) = True
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen

        '<SHIFT>＋F1	担当者(黒/黒)③
        CntFP.mcntFPintF_FUNC(13) = True
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black

        '<SHIFT>＋F9	定義変更(赤/黒)
        CntFP.mcntFPintF_FUNC(21) = True
        CntFP.mcntFPstrL_NAME(21) = "F9 "
        CntFP.mcntFPstrB_NAME(21) = "定義変更"
        CntFP.mcntFPcolBColor(21) = Color.LightPink
        CntFP.mcntFPcolFColor(21) = Color.Red

        '<SHIFT>＋F5	設定(黒/黒)⑩
        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black

        ' Fkey keeps a copy of the enabled state of keys 1–24 so that subFkey_Function can restore
        ' it later. Index 0 is not copied.
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next

        ' Layer 1 is the unshifted display, and KeyDown shows layer 2 while Shift is held.
        CntFP.cntsubFP_Disp(1)

        Call sub画面初期化()
        'ADD 2011/11/17
        Call SubOK_FIle_Delete()       'ADD 2011/11/17

        mblnChk_Cancel = False
        ' 担当者コード/名称の初期設定
        Call subTANTO_Get(False)               '担当者
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0") ' あれば
        ' The loop ends only when the header's operator entry parses to a number above zero.
        ' subTANTO_Get must therefore update that entry, or the loop never exits. CLng also throws
        ' if the entry is not numeric.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            Call subTANTO_Get(False)               '担当者
        Loop

        CntHP.mcntHP_Disp()

        ' Both new and update records are selected by default.
        chkNEW.Checked = True
        chkUPDATE.Checked = True

        Call SubDataTable_set()

        '自動実行
        If gblnAutoRun = True Then
            gobjCommDB.psbログ出力("自動実行開始しました。")

            ' Execution runs only after a successful CSV read. Each failure is written to the
            ' error log under gstrPGMID, and no message box is shown.
            If FncCSV読込処理() = True Then
                If Fnc実行処理() = True Then
                    'OK
                Else
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "実行処理失敗しました。", Nothing)
                End If
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "読込処理失敗しました。", Nothing)
            End If

            gobjCommDB.psbログ出力("自動実行終了しました。")
            ' The form closes after an auto run whether the steps succeeded or failed.
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Copies the saved Fkey states back into the function-key panel and redraws the unshifted
    ''' layer, undoing any temporary enable or disable.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim i As Integer
        For i = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = Fkey(i)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stores whichever control is active on the form at the moment this handler runs.
        mconCONTROL = Me.ActiveControl
    End Sub

    '※【キーが押された時】Ｆシフトキー以外の処理 
    Private Sub FrmQM1272_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            ' Keys.F1 is 112, so subtracting 111 maps F1 to index 1, F12 to 12 and F24 to 24,
            ' matching the panel's key indices.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf e.KeyCode = Keys.Home Then
            'ファンクショングループの区分け
        End If
    End Sub

    Private Sub subForcus実行(ByVal intTabIndex As Integer)

    End Sub

    '【キーが離された時】    Ｆシフトキー以外の動作
    Private Sub FrmQM1272_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            ' Releasing Shift returns the panel to the unshifted layer that KeyDown replaced.
            CntFP.cntsubFP_Disp(1)
        End If
        ' Every key release is marked as handled, not only Shift.
        e.Handled = True        '追加 2011/06/17

    End Sub

    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

    End Sub

End Class
