' Handles the function-key bar of the product import screen, routing each key number to closing,
' resetting, printing, PDF or CSV output, the settings forms, CSV loading, the run step or staff
' selection. Loading reads the chosen CSV line by line, counting good and bad lines in gintOK_Co
' and gintNG_Co, and those counts then decide which keys are enabled. CSV export writes a title
' line, a column header line and one line per gudtSYOHN entry whose mintERR is nonzero, all
' through gobjCommDB, which also supplies the status messages shown in CntFP. Staff selection runs
' through a master picker, subTANTO_Get and subTANTO_OK, and the chosen staff code, level and last
' CSV paths are written back to the startup settings when the form closes.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports QM1272.ModQM1272_Main
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

    '2013/08/11--------------------------------------------↓
    '項目定義XML用クラス
    '2013/08/11--------------------------------------------↑

    '*****************************************************************************
    '*　機能：ファンクションキー押下処理
    '*****************************************************************************
    Private Sub CntFP_cntFkey_Down(ByVal e As System.Int32) Handles CntFP.cntFkey_Down
        Dim intRtn As Integer

        ' e is the number of the pressed function key; numbers with no Case here do nothing.
        Select Case e
            Case 1
                '終了　Ｆ１
                Me.Close()
            Case 3
                '初期表示（再表示）Ｆ３
                sub画面初期化()
            Case 5
                Dim FrmRpt As New mFrmRptPrint
                ' The print type goes into the global gintPrintType before ShowDialog, so it is
                ' already set while the report dialog runs; keys 5, 6 and 7 share one report form
                ' and differ only in this value (1, 2 or 3).
                gintPrintType = 1
                FrmRpt.ShowDialog()
                FrmRpt = Nothing

            Case 6
                Dim FrmRpt As New mFrmRptPrint
                gintPrintType = 2

                With gobjCommDB
                    ' FncGET_MSG loads the message with the given number into mstrMsg_1 and
                    ' returns True on success; the status text only changes when it succeeds.
                    If .FncGET_MSG(24, 24) Then
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                'タイトルの再設定・メッセージの再設定
                Me.CntFP.cntsubFP_Disp(5)
                ' Refresh makes the message paint now, before the modal report dialog below blocks
                ' the form's own repainting.
                Me.CntFP.Refresh()

                FrmRpt.ShowDialog()
                FrmRpt = Nothing

                ' A second message replaces the first once the dialog closes, so the status bar
                ' shows the state after printing.
                With gobjCommDB
                    If .FncGET_MSG(25, 25) Then
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                'タイトルの再設定・メッセージの再設定
                Me.CntFP.cntsubFP_Disp(5)

            Case 7
                Dim FrmRpt As New mFrmRptPrint

                '**********************************************************************************
                'PDF書き込み処理呼び出し
                '**********************************************************************************
                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                'タイトルの再設定・メッセージの再設定
                Me.CntFP.cntsubFP_Disp(5)

                ' A nonzero return from the PDF output aborts the key without opening the report
                ' dialog; only a zero return goes on to print type 3.
                intRtn = subPDFFile_Out()

                If intRtn <> 0 Then
                    Exit Sub
                Else
                    gintPrintType = 3
                    FrmRpt.ShowDialog()
                    FrmRpt = Nothing
                End If

            Case 8
                '**********************************************************************************
                'CSV書き込み処理呼び出し
                '**********************************************************************************
                ExportCsv()
                ' The bar is redrawn after ExportCsv returns, whatever that export's outcome.
                Me.CntFP.cntsubFP_Disp(5)

            Case 9
                Dim frm As New FrQM1272_変更
                ' Opens the settings edit form in read-only mode; key 21 opens the same form
                ' editable.
                frm.gblnRead_only = True
                frm.ShowDialog()
                frm = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 10
                ' On a failed load the screen is reset and the key-enable logic below is skipped.
                If FncCSV読込処理() = False Then
                    Call sub画面初期化()
                    Exit Sub
                End If
                ' Counts are shown with "#0", so a count of 1234 appears as 1234 without a
                ' separator, unlike the "#,##0" used during the load.
                lblOK_Co.Text = VB.Format(gintOK_Co, "#0")
                lblNG_Co.Text = VB.Format(gintNG_Co, "#0")

                ' Exit and redisplay stay available after any load.
                Fkey(1) = True
                Fkey(3) = True

                ' Keys 5 to 8 print and export the error list, so they are enabled only when at
                ' least one line failed; for example 0 NG lines disables all four.
                If gintNG_Co = 0 Then
                    Fkey(5) = False
                    Fkey(6) = False
                    Fkey(7) = False
                    Fkey(8) = False
                Else
                    Fkey(5) = True
                    Fkey(6) = True
                    Fkey(7) = True
                    Fkey(8) = True

                End If

                ' After a load the load key itself and keys 9, 11, 13, 17 and 21 are disabled, so
                ' settings cannot change under loaded data.
                Fkey(10) = False
                Fkey(9) = False
                Fkey(11) = False
                ' The run key 12 needs at least one good line; with gintOK_Co of 0 it stays
                ' disabled.
                If gintOK_Co = 0 Then
                    Fkey(12) = False
                Else

                    Fkey(12) = True
                End If
                Fkey(13) = False
                Fkey(21) = False
                Fkey(17) = False


                ' The Fkey array is handed to subFkey_Function only after every entry above is
                ' set, then focus moves to key 12.
                Call subFkey_Function()
                CntFP.cntsubFP_Focus(12)

            Case 12
                Fnc実行処理()
            Case 13
                ' Setting the cancel flag first keeps subTANTO_Get from checking a code until the
                ' picker returns a selection.
                mblnChk_Cancel = True
                subHome_Key_Down(0)
            Case 17
                Dim frm As New FrmQM1272_設定
                frm.ShowDialog()
                frm = Nothing
                CntFP.cntsubFP_Disp(1)
            Case 21
                Dim frm As New FrQM1272_変更

                '2013/08/11--------------------------------------------↓
                frm.mXml画面定義.Xml名称 = Me.mXml画面定義.Xml名称
                ' Each screen-definition setting is copied across one by one so the edit form
                ' starts from this form's current values.
                frm.mXml画面定義.Xmlタイトル = Me.mXml画面定義.Xmlタイトル
                frm.mXml画面定義.Xml種別 = Me.mXml画面定義.Xml種別
                frm.mXml画面定義.Xmlヘダー = Me.mXml画面定義.Xmlヘダー
                frm.mXml画面定義.Xml店舗 = Me.mXml画面定義.Xml店舗
                frm.mXml画面定義.Xml商品 = Me.mXml画面定義.Xml商品
                frm.mXml画面定義.Xmlサブ = Me.mXml画面定義.Xmlサブ
                frm.mXml画面定義.Xml漢字 = Me.mXml画面定義.Xml漢字
                frm.mXml画面定義.Xmlカナ = Me.mXml画面定義.Xmlカナ
                frm.mXml画面定義.Xml規格 = Me.mXml画面定義.Xml規格
                frm.mXml画面定義.Xml部門 = Me.mXml画面定義.Xml部門
                frm.mXml画面定義.Xmlメーカー = Me.mXml画面定義.Xmlメーカー
                frm.mXml画面定義.Xmlクラス = Me.mXml画面定義.Xmlクラス
                frm.mXml画面定義.Xmlレポ = Me.mXml画面定義.Xmlレポ
                frm.mXml画面定義.Xml品番 = Me.mXml画面定義.Xml品番
                frm.mXml画面定義.Xmlカラー = Me.mXml画面定義.Xmlカラー
                frm.mXml画面定義.Xmlサイズ = Me.mXml画面定義.Xmlサイズ
                frm.mXml画面定義.Xml税売上 = Me.mXml画面定義.Xml税売上
                frm.mXml画面定義.Xml税仕入 = Me.mXml画面定義.Xml税仕入
                frm.mXml画面定義.Xml委託 = Me.mXml画面定義.Xml委託
                frm.mXml画面定義.Xmlセット = Me.mXml画面定義.Xmlセット
                frm.mXml画面定義.Xml値引1 = Me.mXml画面定義.Xml値引1
                frm.mXml画面定義.Xml値引2 = Me.mXml画面定義.Xml値引2
                frm.mXml画面定義.Xmlポイント = Me.mXml画面定義.Xmlポイント
                frm.mXml画面定義.Xmlミックス = Me.mXml画面定義.Xmlミックス
                frm.mXml画面定義.Xml棚番 = Me.mXml画面定義.Xml棚番
                frm.mXml画面定義.Xml担当者 = Me.mXml画面定義.Xml担当者
                frm.mXml画面定義.Xml酒級 = Me.mXml画面定義.Xml酒級
                frm.mXml画面定義.Xml度数 = Me.mXml画面定義.Xml度数
                frm.mXml画面定義.Xml容量 = Me.mXml画面定義.Xml容量
                frm.mXml画面定義.Xml入り数 = Me.mXml画面定義.Xml入り数
                frm.mXml画面定義.Xml単位 = Me.mXml画面定義.Xml単位
                frm.mXml画面定義.Xml定価 = Me.mXml画面定義.Xml定価
                frm.mXml画面定義.Xml移動平均 = Me.mXml画面定義.Xml移動平均
                frm.mXml画面定義.Xml仕入先 = Me.mXml画面定義.Xml仕入先
                frm.mXml画面定義.Xml売価込 = Me.mXml画面定義.Xml売価込
                frm.mXml画面定義.Xml売価 = Me.mXml画面定義.Xml売価
                frm.mXml画面定義.Xml原価込 = Me.mXml画面定義.Xml原価込
                frm.mXml画面定義.Xml原価 = Me.mXml画面定義.Xml原価
                frm.mXml画面定義.Xml特売価込 = Me.mXml画面定義.Xml特売価込
                frm.mXml画面定義.Xml特売価 = Me.mXml画面定義.Xml特売価
                frm.mXml画面定義.Xml特原価込 = Me.mXml画面定義.Xml特原価込
                frm.mXml画面定義.Xml特原価 = Me.mXml画面定義.Xml特原価
                frm.mXml画面定義.Xml仕入先1 = Me.mXml画面定義.Xml仕入先1
                frm.mXml画面定義.Xml売価1込 = Me.mXml画面定義.Xml売価1込
                frm.mXml画面定義.Xml売価1 = Me.mXml画面定義.Xml売価1
                frm.mXml画面定義.Xml原価1込 = Me.mXml画面定義.Xml原価1込
                frm.mXml画面定義.Xml原価1 = Me.mXml画面定義.Xml原価1
                frm.mXml画面定義.Xml仕入先2 = Me.mXml画面定義.Xml仕入先2
                frm.mXml画面定義.Xml売価2込 = Me.mXml画面定義.Xml売価2込
                frm.mXml画面定義.Xml売価2 = Me.mXml画面定義.Xml売価2
                frm.mXml画面定義.Xml原価2込 = Me.mXml画面定義.Xml原価2込
                frm.mXml画面定義.Xml原価2 = Me.mXml画面定義.Xml原価2
                frm.mXml画面定義.Xml顧客単価1 = Me.mXml画面定義.Xml顧客単価1
                frm.mXml画面定義.Xml顧客単価2 = Me.mXml画面定義.Xml顧客単価2
                frm.mXml画面定義.Xml顧客単価3 = Me.mXml画面定義.Xml顧客単価3
                frm.mXml画面定義.Xml最終売上 = Me.mXml画面定義.Xml最終売上
                frm.mXml画面定義.Xml最初仕入 = Me.mXml画面定義.Xml最初仕入
                frm.mXml画面定義.Xml最終仕入 = Me.mXml画面定義.Xml最終仕入
                frm.mXml画面定義.Xmlカラー番 = Me.mXml画面定義.Xmlカラー番
                frm.mXml画面定義.Xmlサイズ番 = Me.mXml画面定義.Xmlサイズ番
                frm.mXml画面定義.Xml季節 = Me.mXml画面定義.Xml季節
                frm.mXml画面定義.Xml原価金額 = Me.mXml画面定義.Xml原価金額
                frm.mXml画面定義.Xmlプレス = Me.mXml画面定義.Xmlプレス
                frm.mXml画面定義.Xml企画1 = Me.mXml画面定義.Xml企画1
                frm.mXml画面定義.Xml企画2 = Me.mXml画面定義.Xml企画2
                frm.mXml画面定義.Xml企画3 = Me.mXml画面定義.Xml企画3
                frm.mXml画面定義.Xml企画4 = Me.mXml画面定義.Xml企画4
                frm.mXml画面定義.Xml企画5 = Me.mXml画面定義.Xml企画5
                frm.mXml画面定義.Xml企画6 = Me.mXml画面定義.Xml企画6
                frm.mXml画面定義.Xml品番1 = Me.mXml画面定義.Xml品番1
                frm.mXml画面定義.Xml品番2 = Me.mXml画面定義.Xml品番2
                frm.mXml画面定義.Xml在庫数量 = Me.mXml画面定義.Xml在庫数量
                frm.mXml画面定義.Xml在庫下代 = Me.mXml画面定義.Xml在庫下代
                frm.mXml画面定義.Xml在庫上代 = Me.mXml画面定義.Xml在庫上代
                frm.mXml画面定義.Xml自由1 = Me.mXml画面定義.Xml自由1
                frm.mXml画面定義.Xml緊急登録 = Me.mXml画面定義.Xml緊急登録
                frm.mXml画面定義.Xml帳票ヘッダーA = Me.mXml画面定義.Xml帳票ヘッダーA
                frm.mXml画面定義.Xmlプリンター = Me.mXml画面定義.Xmlプリンター
                '2013/08/11--------------------------------------------↑

                frm.gblnRead_only = False
                frm.ShowDialog()
                ' Only when the edit form reports a saved change is the definition reread and the
                ' screen rebuilt; cancelling leaves both untouched.
                If frm.gblnSetFlag = True Then
                    Call subXml_画面定義_Read()
                    Call sub画面初期化()
                End If
                frm = Nothing
                CntFP.cntsubFP_Disp(1)
        End Select

        e = 0
    End Sub
    Private Sub sub処理区分画面設定()

    End Sub

    '*****************************************************************************
    '*　機能：パラメータ設定とマスター呼出フォーム表示処理
    '*****************************************************************************
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        ' Opens the master picker for the item whose position is intTag and applies the code the
        ' user chooses.
        Dim frmMAST As frmMASTER_GET.mfrmMASTER_GET

        '項目名称取得
        Dim intINDEX As Integer = gudt項目Data(intTag).intColam
        frmMAST = New frmMASTER_GET.mfrmMASTER_GET
        With frmMAST
            .mobjCmn = gobjCommDB
            .mcnnMate = gobjCommDB.mcnnMate

            ' Both extra filter conditions are cleared so the picker starts unfiltered.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0

            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            .mintInMaster = intINDEX
            .mintInKaisya = gintIni会社

            ' Kept True while the picker is open; it becomes False only when a staff code is
            ' picked, which lets subTANTO_Get check it.
            mblnChk_Cancel = True

            Select Case .mintInMaster
                Case Else
            End Select

            ' Height grows to 500 with condition 1 and to 525 with both; condition 2 on its own
            ' leaves the height unchanged.
            If .mblnInCond1_Flag = True Then
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If

            .ShowDialog()

            If .mblnOutFlag = True Then
                Select Case .mintInMaster
                    Case 14 '担当者コード
                        ' The picked code is formatted with four digits, so 42 becomes "0042";
                        ' subTANTO_OK later rewrites it with five.
                        CntHP.mcntHP_NAME(8) = VB.Format(.mlngOutCD, "0000")
                        mblnChk_Cancel = False
                        ' True asks subTANTO_Get to check the password when the staff member has
                        ' one set.
                        Call subTANTO_Get(True)
                        ' Focus moves on to the next control in tab order once the staff code is
                        ' accepted.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        Call subFkey_Function()
                    Case 25 'ＣＳＶ書出し
                End Select
            Else
                ' On cancel, only a call with intTag 0 refreshes the keys.
                If intTag = 0 Then
                    Call subFkey_Function()
                End If
            End If
        End With
        frmMAST = Nothing
    End Sub
    '*****************************************************************************
    '*　機能：担当者マスター取得処理
    '*****************************************************************************
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        ' Checks the staff code shown in the header against the staff master and, if the password
        ' passes, makes it the current staff.
        Dim lngCode As Long
        Dim blnRes As Boolean

        ' The error flag stays True unless subTANTO_OK runs, so any path that does not accept the
        ' code leaves it set.
        mblnERR_On = True

        If mblnChk_Cancel = False Then

            ' Under Option Strict Off the header text converts implicitly, so "0042" becomes 42;
            ' text that is not numeric raises a conversion error here.
            lngCode = CntHP.mcntHP_NAME(8)

            '社員マスターチェック
            gobjTanto.mintKAISYA = gintIni会社      '会社コード
            gobjTanto.mlngCD = lngCode              '社員コード
            ' The company and code must be set on gobjTanto before fncTANTO_Check, which reads
            ' them.
            blnRes = gobjTanto.fncTANTO_Check()
            If blnRes = True Then
                '社員存在する場合

                If blnCheck = False Then
                    'パスワードのチェックしない場合
                    Call subTANTO_OK(lngCode)
                Else
                    'パスワードチェックする場合

                    If gobjTanto.mintPassWord = 0 Then
                        'パスワードが設定してない場合
                        Call subTANTO_OK(lngCode)
                    Else
                        ' The password dialog is shown only when the staff record has a nonzero
                        ' password, and the typed value must equal it exactly.
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            'パスワードが設定してている場合
                            Call subTANTO_OK(lngCode)
                        Else
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True
                            ' A wrong password reopens the picker; picking a code again calls back
                            ' into this method, so the two repeat until a valid entry or a cancel.
                            Call subHome_Key_Down(0)
                        End If
                    End If
                End If
            Else
                '社員存在しない場合
                'アラームメッセージ
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
                ' An unknown code shows the not-registered text in the name field and reopens the
                ' picker, using the same repeat as a wrong password.
                Call subHome_Key_Down(0)
            End If
        End If

        ' The header is redrawn and the cancel flag cleared on every path, including when the
        ' check was skipped.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub
    '*****************************************************************************
    '*　機能：担当者入力OKする後の処理
    '*****************************************************************************
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        ' Rewrites the code with five digits, so 42 becomes "00042", and stores the staff name,
        ' code and level in the globals that the close handler saves.
        CntHP.mcntHP_NAME(8) = VB.Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name      '担当者名
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub
    '*****************************************************************************
    '*　機能：終了処理
    '*****************************************************************************
    Private Sub mFrmQM1272_FormClosed(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Staff code, level and last CSV paths are copied into the startup settings before psb共通終了
        ' runs and before gobjCommDB is released below.
        gobjCommDB.Xml初期設定.Xml担当者 = VB.Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = VB.Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast

        gobjCommDB.psb共通終了()

        ' The connection is closed only when the open flag shows it was opened.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjClass = Nothing
        gobjHinban = Nothing
        gobjSname = Nothing
        gobjSyohn = Nothing
        gobjTaxMF = Nothing
        gobjPassWord = Nothing
        gobjJan = Nothing

        gFrm店舗選択 = Nothing

    End Sub
    '*****************************************************************************
    '*　機能：ＣＳＶ書出し処理
    '*****************************************************************************
    Private Sub ExportCsv()
        ' Sets the file name, path and filter on gobjCommDB, runs its CSV writer, then adds the
        ' header and detail lines according to the returned status.
        Dim intRtn As Integer

        'ＣＳＶ書出し処理中
        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                'ＣＳＶ書出し処理中です
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        'タイトルの再設定・メッセージの再設定
        Me.CntFP.cntsubFP_Disp(5)

        'ＣＳＶ書出し処理
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        '初期読込み・最終読込みは、mini参照する
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The file name is the space-free title, an underscore and the program ID, with a .csv
        ' extension.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        '２－（１）．ＣＳＶファイル書出し処理
        'データの抽出とＣＳＶファイルの書き込み
        gobjCommDB.pfcCSV_Write_Main()
        ' The writer reports its result through mintCSV_Write_Status rather than a return value; 0
        ' means the file is ready for lines.
        intRtn = gobjCommDB.mintCSV_Write_Status

        Select Case intRtn
            Case 0
                '３．ヘッダー項目の書出し処理
                If fncCSV_Write_Head() = False Then GoTo PrgExit

                '４．項目見出し書出し処理
                If fncCSV_Write_Item() Then
                    'ＣＳＶ書出し処理終了
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    'タイトルの再設定・メッセージの再設定
                    Me.CntFP.cntsubFP_Disp(5)

                    '初期読込み・最終読込みは、mini参照する
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If

            ' Status 1 means the file is locked, 2 that it does not exist, and any other nonzero
            ' value gives the general abort message.
            Case 1
                'ファイルロックの場合
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        'ＣＳＶファイルはもうひらかれているので中止します
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    'タイトルの再設定・メッセージの再設定
                    Me.CntFP.cntsubFP_Disp(5)
                End With

            Case 2
                'ファイル存在しない
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        'ＣＳＶファイルが存在しないため中止します
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    'タイトルの再設定・メッセージの再設定
                    Me.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                'その他の場合
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        'ＣＳＶ書出し処理を中止します
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    'タイトルの再設定・メッセージの再設定
                    Me.CntFP.cntsubFP_Disp(5)
                End With

        End Select

PrgExit:
    End Sub

    '*****************************************************************************
    '*　機能：帳票のヘッダー項目の書込み処理
    '*****************************************************************************
    Private Function fncCSV_Write_Head() As Boolean
        ' Writes the title line and then the column line, returning True only when both succeed.
        Dim strWork As String

        ' The title line is the space-free header title with the program ID in brackets, for
        ' example "商品取込(ABC)", ending in a line break.
        strWork = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine     'ヘッダータイトル

        '第１行目を書き込む
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWork) = True Then

            '第２行目を書き込む
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    'ＣＳＶ書出し処理を中止します
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

    '*****************************************************************************
    '*　機能：項目見出しの書込み処理
    '*****************************************************************************
    Private Function fncCSV_Write_Title() As Boolean

        ' Builds the column line from the names in gudt帳票ヘッダー項目Data(0).
        Dim strSpace(7) As String
        Dim intIdx As Integer
        Dim strWork As String

        intIdx = 1
        strSpace(1) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm1
        strSpace(2) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm2
        strSpace(3) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm3
        strSpace(4) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm4
        strSpace(5) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm5
        strSpace(6) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm6
        strSpace(7) = gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm7

        'ヘッダー
        strWork = ""
        '連番
        intIdx = 0
        strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm1 & ","
        '店舗
        If gudt項目Data(2).intFlag = 1 Then
            strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm2 & ","
        End If
        '部門コード
        If gudt項目Data(8).intFlag = 1 Then
            strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm3 & ","
        End If
        'ＪＡＮコード
        strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm4 & ","
        '商品コード
        strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm5 & ",,"
        '工程
        strWork = strWork & gudt帳票ヘッダー項目Data(intIdx).mstrHeaderNm6 & ","


        '１行目を書き込む
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    'ＣＳＶ書出し処理を中止します
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function

    '*****************************************************************************
    '*　機能：明細データの書込み処理
    '*****************************************************************************
    Private Function fncCSV_Write_Item() As Boolean

        ' Writes one line per loaded entry whose mintERR is nonzero, returning False as soon as
        ' one write fails.
        Dim strDATA As String
        Dim intI As Integer


        fncCSV_Write_Item = True
        '**************************************************
        'プログレスバー（開始）
        '**************************************************
        CntFP.mcntFPintPbar(0) = gudtSYOHN.Length - 1
        CntFP.mcntFPintPbar(1) = 0
        Me.CntFP.cntsubFP_Disp(6)


        ' Starts at 1, so with only entry 0 present the loop does nothing and the result stays
        ' True.
        For intI = 1 To gudtSYOHN.Length - 1
            strDATA = ""

            With gudtSYOHN(intI)
                ' Entries with mintERR 0 are skipped, and the progress bar is not advanced for
                ' them.
                If gudtSYOHN(intI).mintERR = 0 Then
                    GoTo NEXT_PROC
                End If
                '連番
                strDATA = strDATA & Format(intI, "#0") & ","
                '店舗
                If gudt項目Data(2).intFlag = 1 Then
                    strDATA = strDATA & Format(gudtSYOHN(intI).mintTENPO, "#0") & ","
                End If
                '部門コード
                If gudt項目Data(8).intFlag = 1 Then
                    strDATA = strDATA & Format(gudtSYOHN(intI).mintBUMON, "#0") & ","
                End If
                'ＪＡＮコード
                strDATA = strDATA & Format(gudtSYOHN(intI).mlngCD, "#0") & ","
                '商品コード
                strDATA = strDATA & gudtSYOHN(intI).mstrNM & ","
                'エラーデータ
                strDATA = strDATA & gudtSYOHN(intI).mstrErr & ","
            End With

            ' The first failed write stops the export; lines already written stay in the file.
            If FncCSV_Write(strDATA) = False Then
                fncCSV_Write_Item = False
                Exit Function
            End If
            '*******************************************
            'プログレスバー
            '*******************************************
            CntFP.mcntFPintPbar(1) = intI
            Me.CntFP.cntsubFP_Disp(6)
NEXT_PROC:
        Next
    End Function
    ''' <summary>
    ''' Writes one line through the shared writer and shows the abort message in a box on failure.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        '１行を書き込む
        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    'ＣＳＶ書出し処理を中止します
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
        End If

    End Function

    ''' <summary>
    ''' Shows a busy message, loads the selected file when FncFile_Check passes, and leaves the busy
    ''' message cleared on both outcomes.
    ''' </summary>
    Private Function FncCSV読込処理() As Boolean
        FncCSV読込処理 = True

        'タイトルの再設定・メッセージの再設定
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込処理中です。"
        Me.CntFP.cntsubFP_Disp(5)
        Me.CntFP.Refresh()
        With gobjCommDB
            .psbログ出力("読込処理開始しました。")
        End With

        If FncFile_Check() = True Then

            ' The lock stream on the file is closed first so the StreamReader in FncCSV読込処理_GO can
            ' open the same file.
            Call Fs_READ.Close()

            ' The overall result is whatever the line-by-line load returns, even though counts and
            ' the file lock are handled after it in either case.
            FncCSV読込処理 = FncCSV読込処理_GO()

            lblOK_Co.Text = VB.Format(gintOK_Co, "#0")
            lblNG_Co.Text = VB.Format(gintNG_Co, "#0")

            gobjCommDB.psbログ出力("読込処理正常件数 ," & VB.Format(gintOK_Co, "#0") & "件")
            gobjCommDB.psbログ出力("読込処理異常件数 ," & VB.Format(gintNG_Co, "#0") & "件")

            ' The file is reopened for read and write and held open, keeping it locked after
            ' loading; the flag records that it must be closed later.
            Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
            gblnRead_File_Lock = True
        Else
            ' When the check fails, each stream whose lock flag is set is closed and its flag
            ' cleared, so a later load starts with no open streams.
            If gblnRead_File_Lock = True Then
                Call Fs_READ.Close()
                gblnRead_File_Lock = False
            End If
            If gblnOK_File_Lock = True Then
                Call Fs_OK.Close()
                gblnOK_File_Lock = False
            End If
            If gblnNG_File_Lock = True Then
                Call Fs_NG.Close()
                gblnNG_File_Lock = False
            End If

            FncCSV読込処理 = False
        End If


        'タイトルの再設定・メッセージの再設定
        CntFP.mcntFPstrMsg = ""
        Me.CntFP.cntsubFP_Disp(5)
        Me.CntFP.Refresh()

    End Function
    ''' <summary>
    ''' Reads the file line by line and hands each line with its 1-based number to FncCSV_Data_処理,
    ''' which updates the counts.
    ''' </summary>
    Private Function FncCSV読込処理_GO() As Boolean
        Dim WK_intSet As Integer
        Dim WK_strDATA As String
        ' Encoding.Default reads the file in the system's ANSI code page.
        Dim WK_mfr読込フォーマット As StreamReader = New StreamReader(gstrReadFile, System.Text.Encoding.Default)
        Dim WK_strBUFF() As String

        FncCSV読込処理_GO = True
        gintOK_Co = 0
        gintNG_Co = 0

        WK_intSet = 0

        ' The entry array is cut back to entry 0 only, discarding the previous load.
        ReDim gudtSYOHN(0)

        ' The progress maximum comes from the read-count label; if its text is empty or not a
        ' number, CInt raises an error.
        CntFP.mcntFPintPbar(0) = CInt(lblRead_Co.Text.Trim())
        CntFP.mcntFPintPbar(1) = 0
        Me.CntFP.cntsubFP_Disp(6)
        Me.CntFP.Refresh()

        ' Peek returns -1 at end of file, so an empty file runs no lines and returns True with
        ' both counts 0.
        Do Until WK_mfr読込フォーマット.Peek() = -1

            WK_strDATA = WK_mfr読込フォーマット.ReadLine()
            WK_strBUFF = Split(WK_strDATA, ",")

            WK_intSet = WK_intSet + 1
            ' The first line that FncCSV_Data_処理 rejects ends the load and makes the result False.
            If FncCSV_Data_処理(WK_strDATA, WK_intSet) = False Then
                FncCSV読込処理_GO = False
                Exit Do
            End If


            If WK_intSet Mod 100 = 0 Then
                lblOK_Co.Text = VB.Format(gintOK_Co, "#,##0")
                lblNG_Co.Text = VB.Format(gintNG_Co, "#,##0")
                lblOK_Co.Refresh()
                lblNG_Co.Refresh()
            End If

            CntFP.mcntFPintPbar(1) = WK_intSet
            Me.CntFP.cntsubFP_Disp(6)
        Loop

        WK_mfr読込フォーマット.Close()
    End Function
End Class
