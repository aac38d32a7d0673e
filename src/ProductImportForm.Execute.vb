' Imports the product lines loaded into gudtSYOHN (1-based, one entry per input line) into the
' product master, then writes result logs. The run starts at Fnc実行処理. It takes the target stores
' either from each record or from the stores chosen earlier in the gFrm店舗選択 dialog. Fnc実行処理_Main
' then sends each error-free record through FncWrite_Item_main to FncSyohn_Insert or
' FncSyohn_UpDate through the shared gobjSyohn, and stops at the first failure. Only after a fully
' successful run does Fnc実行後処理 close the open file streams, write each input line to the OK or NG
' file, and delete the input file. The check and tax helpers work on in-memory master tables and
' the shared gobj共通TAX object.
Imports System.IO
Imports Npgsql
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

#Region "ローカル変数"

#End Region

#Region "データチェック"
    ''' <summary>
    ''' Returns True when the part number is blank (spaces only count as blank) or the maker and
    ''' trimmed part number pair is found in gdtbHinban. Rows.Find with a two-element array needs
    ''' that table's primary key to be exactly these two columns in this order, or it throws.
    ''' </summary>
    Private Function FncHinban_Check(ByVal intMaker As Integer, _
                                      ByVal strHinban As String _
                                       ) As Boolean

        Dim blnFlag As Boolean = True
        Dim objValue(1) As Object


        If strHinban.Trim = "" Then
            GoTo FncHinban_Check_Exit
        End If

        objValue(0) = intMaker
        objValue(1) = strHinban.Trim

        Dim drwFind = gdtbHinban.Rows.Find(objValue)

        If drwFind Is Nothing Then
            blnFlag = False
            GoTo FncHinban_Check_Exit
        End If

FncHinban_Check_Exit:
        Return blnFlag

    End Function

    ''' <summary>
    ''' Returns True for code 0, which is treated as "not entered", or when the code is found by
    ''' gdtbTanto's single-column primary key. It returns False only for a nonzero code that is
    ''' missing.
    ''' </summary>
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean

        '****************************************
        'データ存在チェック（営業担当者マスタ）
        '****************************************

        Dim blnFlag As Boolean = True
        Dim objValue(0) As Object

        If lngCD = 0 Then
            GoTo FncTanto_Check_Exit
        End If

        objValue(0) = lngCD

        Dim drwFind = gdtbTanto.Rows.Find(objValue)

        If drwFind Is Nothing Then
            blnFlag = False
            GoTo FncTanto_Check_Exit
        End If

FncTanto_Check_Exit:
        Return blnFlag

    End Function
    ''' <summary>
    ''' A sub code of 0 passes whatever the main code is. Otherwise the main and sub pair must exist
    ''' under gdtbSname's two-column primary key.
    ''' </summary>
    Private Function FncSName_Check(ByVal intMain As Integer, _
                                       ByVal intSub As Integer) As Boolean

        '*****************************
        'データ存在チェック（商品名マスタ）
        '*****************************


        Dim blnFlag As Boolean = True
        Dim objValue(1) As Object

        If intSub = 0 Then
            GoTo FncSname_Check_Exit
        End If

        objValue(0) = intMain
        objValue(1) = intSub
        Dim drwFind = gdtbSname.Rows.Find(objValue)

        If drwFind Is Nothing Then
            blnFlag = False
            GoTo FncSname_Check_Exit
        End If

FncSname_Check_Exit:
        Return blnFlag

    End Function

    ''' <summary>
    ''' Zero passes as "no date". Otherwise the yyyyMMdd integer is formatted with slashes and
    ''' parsed. For example, 12345678 becomes "1234/56/78", which IsDate rejects, so the result is
    ''' False.
    ''' </summary>
    Private Function FncDate_Check(ByVal intdate As Integer) As Boolean

        '*********************
        '有効日付　チェック
        '*********************

        Dim blnFlag As Boolean = True

        If intdate = 0 Then
            GoTo FncDate_Chek_Exit
        End If

        If IsDate(Format(intdate, "0000/00/00")) = False Then
            blnFlag = False
        End If

FncDate_Chek_Exit:
        Return blnFlag

    End Function

    Private Sub lblTenpo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTenpo.Click

        '******************************
        '対象店舗選択会呼び出し
        '******************************

        Dim I As Integer
        Dim strTenpos As String

        ' Sets the dialog's parameters before showing it. The selection stays in gFrm店舗選択, and
        ' Fnc実行処理 later reads mudtTENPO_SET and mintTenpo_Max from it to build gintTenpo.
        With gFrm店舗選択
            .gobjcommDB = gobjCommDB
            .mint店舗選択 = 10
            .mintGroup_S = 0
            .mintTenpo_E = 99999
            .gobjcommDB.mbln起動終了No_Log = True

            .ShowDialog()

            ' The label changes only when the dialog reports a confirmed selection; a cancel
            ' leaves the previous text. Each selected name is trimmed and followed by a comma, so
            ' picking stores named A and B shows "A,B,".
            If .mblnOutFlag = True Then

                strTenpos = ""
                For I = 0 To .mintTenpo_Max - 1

                    If .mudtTENPO_SET(I).blnTSEL = True Then
                        strTenpos = strTenpos & .mudtTENPO_SET(I).strTNM.Trim & ","
                    End If

                Next

                lblTenpoNM.Text = strTenpos

            End If
        End With

    End Sub

    ''' <summary>
    ''' Remaps the line's tax code in place: 0→9, 2→0, 12→1, 1→2, and any other value is left as it
    ''' is. It is not idempotent, so calling it twice on one line remaps again (for example 2→0→9).
    ''' </summary>
    Private Sub SubURITAX_Set(ByVal intLine As Integer)


        Select Case gudtSYOHN(intLine).mintURITAX

            Case 0
                gudtSYOHN(intLine).mintURITAX = 9

            Case 2
                gudtSYOHN(intLine).mintURITAX = 0

            Case 12
                gudtSYOHN(intLine).mintURITAX = 1

            Case 1
                gudtSYOHN(intLine).mintURITAX = 2

        End Select

    End Sub

    ''' <summary>
    ''' Fills one of the line's two sale prices from the other through FncTaxSyori, using today's
    ''' rate and the department's tax number. The cases match the values produced by SubURITAX_Set;
    ''' a raw code of 12 matches no case and leaves both prices unchanged.
    ''' </summary>
    Private Sub SubUKIN_Set(ByVal intLine As Integer)

        Dim intBumon As Integer
        Dim intTaxNo As Integer
        Dim intURITAX As Integer
        Dim intCulDATE As Integer


        intCulDATE = CInt(Format(Now, "yyyyMMdd"))
        ' mintInKeta lives on the shared gobj共通TAX and keeps its value between calls. It must be
        ' set here because SubDKIN_Set leaves it at 2.
        gobj共通TAX.mintInKeta = 0

        intBumon = gudtSYOHN(intLine).mintBUMON

        '部門取得
        With gobjBumon
            .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBumon

            ' When the department lookup fails, intTaxNo and intURITAX stay 0. A code-9 line then
            ' takes the first inner branch, and the tax master is queried with number 0.
            If .fnc部門_get = True Then
                intTaxNo = .mudtBUMON(0).mintTAXNO
                intURITAX = .mudtBUMON(0).mintURITAX
            End If
        End With

        Select Case gudtSYOHN(intLine).mintURITAX
            Case 0, 2 '内
                gudtSYOHN(intLine).mdecUKINS = _
                    FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, True, gudtSYOHN(intLine).mdecUKIN)

            Case 1 '外
                gudtSYOHN(intLine).mdecUKIN = _
                    FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, False, gudtSYOHN(intLine).mdecUKINS)

            ' For code 9 the direction comes from the department's own tax code instead of the
            ' line's.
            Case 9
                Select Case intURITAX
                    Case 0, 2 'ＴＡＸ無 課税
                        gudtSYOHN(intLine).mdecUKINS = _
                            FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, True, gudtSYOHN(intLine).mdecUKIN)
                    Case 1 'ＴＡＸ無 非課税
                        gudtSYOHN(intLine).mdecUKIN = _
                            FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, False, gudtSYOHN(intLine).mdecUKINS)
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Mirrors SubUKIN_Set for the DKIN/DKINS price pair, but sets mintInKeta to 2 first. The
    ''' department lookup and the branch rules are the same.
    ''' </summary>
    Private Sub SubDKIN_Set(ByVal intLine As Integer)

        Dim intBumon As Integer
        Dim intTaxNo As Integer
        Dim intURITAX As Integer
        Dim intCulDATE As Integer

        intCulDATE = CInt(Format(Now, "yyyyMMdd"))
        gobj共通TAX.mintInKeta = 2

        intBumon = gudtSYOHN(intLine).mintBUMON

        '部門取得
        With gobjBumon
            .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBumon

            If .fnc部門_get = True Then
                intTaxNo = .mudtBUMON(0).mintTAXNO
                intURITAX = .mudtBUMON(0).mintURITAX
            End If
        End With

        Select Case gudtSYOHN(intLine).mintURITAX
            Case 0, 2 '内
                gudtSYOHN(intLine).mdecDKINS = _
                    FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, True, gudtSYOHN(intLine).mdecDKIN)

            Case 1 '外
                gudtSYOHN(intLine).mdecDKIN = _
                    FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, False, gudtSYOHN(intLine).mdecDKINS)

            Case 9
                Select Case intURITAX
                    Case 0, 2 'ＴＡＸ無 課税
                        gudtSYOHN(intLine).mdecDKINS = _
                            FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, True, gudtSYOHN(intLine).mdecDKIN)
                    Case 1 'ＴＡＸ無 非課税
                        gudtSYOHN(intLine).mdecDKIN = _
                            FncTaxSyori(intCulDATE, intTaxNo, 1, mintHasu, False, gudtSYOHN(intLine).mdecDKINS)
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Returns decSouData unchanged when intTaxKubn is 2 or when the tax master record for intTaxNo
    ''' is not found; both callers here pass 1. Otherwise it loads the source value, rounding type
    ''' and rate into gobj共通TAX, runs the inside or outside conversion, and returns the matching
    ''' output property.
    ''' </summary>
    Private Function FncTaxSyori(ByVal intDate As Integer, _
                                 ByVal intTaxNo As Integer, _
                                 ByVal intTaxKubn As Integer, _
                                 ByVal intHasu As Integer, _
                                 ByVal blnIN As Boolean, _
                                 ByVal decSouData As Decimal) As Decimal

        Dim decReturn As Decimal
        Dim decTax As Decimal

        decReturn = decSouData

        If intTaxKubn = 2 Then
            'ＴＡＸ区分が２（対象外の場合）は、TAX処理を抜ける。
            GoTo FncTaxSyori_Exit
        End If

        With gobjTaxMF
            .mintKAISYA = gintIni会社
            .mintCD = intTaxNo
            If .fncTAXMF_Check Then
                ' A zero switch date, or one later than intDate, selects RITU1; from the switch
                ' date onward RITU2 applies. The callers pass today's date, so the rate depends on
                ' when the import runs.
                If .mintZDATE = 0 Or _
                    .mintZDATE > intDate Then
                    decTax = .mdecRITU1
                Else
                    decTax = .mdecRITU2
                End If

                If blnIN Then
                    With gobj共通TAX
                        .mdecTAXOutData = decSouData  '消費税計算元（外の時）
                        .mintInType = intHasu           '端数区分(0:四捨五入 1:切り上げ 2:切り捨て)
                        .mintTAX = decTax               '消費税率
                        .subTAXIN()                     'T/A内税処理
                    End With
                    decReturn = gobj共通TAX.mdecTAXInData '戻り値（外の時は内税　内の時は税除き)
                Else
                    With gobj共通TAX
                        .mdecTAXInData = decSouData     '消費税計算元（内の時）
                        .mintInType = intHasu           '端数区分(0:四捨五入 1:切り上げ 2:切り捨て)
                        .mintTAX = decTax               '消費税率
                        .subTAXOut()                    'T/A外税処理
                    End With
                    decReturn = gobj共通TAX.mdecTAXOutData '戻り値（外の時は反転　内の時は外税)
                End If
            End If
        End With

FncTaxSyori_Exit:
        Return decReturn

    End Function

    Private Sub subTextBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        CType(sender, System.Windows.Forms.TextBox).SelectAll()

    End Sub

    ''' <summary>
    ''' Closes each stream whose lock flag is set and clears the flag, so a repeated call does not
    ''' close the same stream twice. It then writes the result logs and deletes the input file only
    ''' when that step reports success.
    ''' </summary>
    Private Function Fnc実行後処理() As Boolean

        '*****************************
        '実行終了時処理
        '商品のNewデータを納品
        '*****************************
        Dim flgFlag As Boolean = True
        Dim Fi As FileInfo


        '読込ファイルクローズ
        If gblnRead_File_Lock = True Then
            Fs_READ.Close()
            gblnRead_File_Lock = False
        End If

        '正常ファイルクローズ
        If gblnOK_File_Lock = True Then
            Fs_OK.Close()
            gblnOK_File_Lock = False
        End If

        '異常ファイルクローズ
        If gblnNG_File_Lock = True Then
            Fs_NG.Close()
            gblnNG_File_Lock = False
        End If

        '実行後処理

        flgFlag = Fnc実行後処理_Go()

        If flgFlag = True Then
            '読み込みファイルの削除
            Fi = New FileInfo(gstrReadFile)
            Fi.Delete()

        Else
            GoTo Fnc実行後処理_Exit
        End If


Fnc実行後処理_Exit:
        Fnc実行後処理 = flgFlag

    End Function


    ''' <summary>
    ''' Rereads the input file line by line and pairs line n with gudtSYOHN(n). This relies on the
    ''' file being unchanged since it was loaded and on the array holding at least as many entries
    ''' as the file has lines.
    ''' </summary>
    Private Function Fnc実行後処理_Go() As Boolean

        '*****************************
        '実行処理終了後処理
        '*****************************
        Dim flgFlag As Boolean = True
        Dim Read_reader As StreamReader
        Dim strRead_Buf As String
        Dim intKensu As Integer

        intKensu = 0

        ' Encoding.Default is the system's default code page, which must match the encoding used
        ' when the file was first read.
        Read_reader = New StreamReader(gstrReadFile, System.Text.Encoding.Default)

        CntFP.mcntFPstrMsg = "後処理中です。"
        '再表示
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        'プログレスバー設定
        '件数
        CntFP.mcntFPintPbar(0) = CInt(Me.lblRead_Co.Text.Trim)
        'カウント
        CntFP.mcntFPintPbar(1) = 0
        '再表示
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        Do While Read_reader.Peek() <> -1

            'テキストファイルから１行読み込む
            strRead_Buf = Read_reader.ReadLine

            'ログ出力
            intKensu = intKensu + 1


            If gudtSYOHN(intKensu).mintERR = 0 Then
                gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile
                ' An OK line has the form "正常,n,date,time,original". The time was stored as HHmmss
                ' and is padded to 8 digits, so 93015 is written as 00093015.
                strRead_Buf = "正常," & _
                              Format(intKensu, "#0") & "," & _
                              Format(gudtSYOHN(intKensu).mintSyoriDate, "00000000") & "," & _
                              Format(gudtSYOHN(intKensu).mintSyoriTime, "00000000") & "," & _
                              strRead_Buf
                gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strRead_Buf)
            Else
                gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile
                ' Commas are removed from the error message so the NG line keeps a fixed column
                ' count ahead of the original text.
                strRead_Buf = "エラー," & _
                              Format(intKensu, "#0") & "," & _
                               Replace(gudtSYOHN(intKensu).mstrErr, ",", "") & "," & _
                              strRead_Buf
                gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strRead_Buf)
            End If

            'プログレスバー設定
            CntFP.mcntFPintPbar(1) = intKensu
            '再表示
            CntFP.cntsubFP_Disp(6)

        Loop

        Read_reader.Close()

        'プログレスバー解放
        CntFP.mcntFPstrMsg = ""
        '再表示
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        GoTo Fnc実行後処理_Exit

Fnc実行後処理_Exit:
        Fnc実行後処理_Go = flgFlag

    End Function


    ''' <summary>
    ''' Copies the insert and update checkboxes into the globals that FncWrite_Item_main reads. When
    ''' item 2's flag is not 1, it first turns the dialog's selection into the 1-based gintTenpo
    ''' list.
    ''' </summary>
    Private Function Fnc実行処理() As Boolean

        '*************
        '実行処理
        '*************

        Dim Fnc実行処理_Flg As Boolean = True
        Dim I As Integer

        gblnInsert = chkNEW.Checked
        gblnUpdate = chkUPDATE.Checked

        If gudt項目Data(2).intFlag = 1 Then
            Fnc実行処理_Flg = Fnc実行処理_Main()
            GoTo Fnc実行処理_Exit
        Else

            '対象店舗格納
            If gFrm店舗選択.mintTenpo_Max = 0 Then
                ' This path skips Fnc実行処理_Main and returns True with nothing processed.
                MsgBox("対象店舗が設定されていません。")
                GoTo Fnc実行処理_Exit
            Else
                With gFrm店舗選択
                    gintTenpo_max = 0
                    For I = 0 To .mintTenpo_Max - 1
                        If .mudtTENPO_SET(I).blnTSEL = True Then
                            gintTenpo_max = gintTenpo_max + 1
                            ' Index 0 is unused. For example, selected rows with codes 101 and 205
                            ' give gintTenpo(1)=101, gintTenpo(2)=205 and gintTenpo_max=2. If none
                            ' are ticked, the max stays 0 and no store is written.
                            ReDim Preserve gintTenpo(gintTenpo_max)
                            gintTenpo(gintTenpo_max) = .mudtTENPO_SET(I).intCd
                        End If
                    Next
                End With
            End If
        End If

        Fnc実行処理_Flg = Fnc実行処理_Main()

Fnc実行処理_Exit:
        Fnc実行処理 = Fnc実行処理_Flg

    End Function
    ''' <summary>
    ''' Walks records 1 to the read count and skips lines with mintERR set. A record is stamped with
    ''' the processing date and time only when its write succeeds. The first failed write ends the
    ''' loop, leaving later records unprocessed and skipping the post-processing step.
    ''' </summary>
    Private Function Fnc実行処理_Main() As Boolean

        '****************
        '実行処理
        '****************

        Dim flg実行処理_Flg As Boolean = True
        Dim I As Integer
        Dim intKensu As Integer

        ' The count comes from the on-screen label. It must parse as an integer and must not
        ' exceed the size of gudtSYOHN.
        intKensu = CInt(Me.lblRead_Co.Text)     'レコード件数取得

        gintWrite_Co = 0
        gintTouroku_Co = 0


        gobjCommDB.psbログ出力("実行処理開始しました。")

        'プログレスバー設定
        CntFP.mcntFPstrMsg = "実行処理中です。"

        'プログレスバー設定
        'フォーム上表示
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        '件数
        CntFP.mcntFPintPbar(0) = intKensu
        'カウント
        CntFP.mcntFPintPbar(1) = 0
        'プログレスバー再表示
        CntFP.cntsubFP_Disp(6)

        For I = 1 To intKensu

            If gudtSYOHN(I).mintERR = 0 Then

                gintWrite_Co = gintWrite_Co + 1

                flg実行処理_Flg = FncWrite_Item_main(I)

                If flg実行処理_Flg = True Then
                    gudtSYOHN(I).mintSyoriDate = CInt(Format(Now, "yyyyMMdd"))
                    gudtSYOHN(I).mintSyoriTime = CInt(Format(Now, "HHmmss"))
                Else
                    Exit For
                End If

            End If

            ' Both tests are also true while a count sits at a multiple of 100, including 0, so
            ' the labels refresh on every such row. The exact totals are written after the loop.
            If gintWrite_Co Mod 100 = 0 Then
                lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
                lblSyori_Co.Refresh()
            End If

            If gintTouroku_Co Mod 100 = 0 Then
                lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
                lblTouroku_Co.Refresh()
            End If


            'カウント
            CntFP.mcntFPintPbar(1) = I
            'プログレスバー再表示
            CntFP.cntsubFP_Disp(6)

        Next I

        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        'プログレスバー解放
        CntFP.mcntFPstrMsg = ""
        '再表示
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        '実行終了後処理（PG039)

        If flg実行処理_Flg = True Then
            flg実行処理_Flg = Fnc実行後処理()
        End If

        If flg実行処理_Flg = True Then
            If gblnAutoRun = False Then
                MsgBox("実行処理を終了しました。")
                gobjCommDB.psbログ出力("実行処理を終了しました。")
            Else
                '自動実行時はログ出力（終了は自動実行の呼出し元で行う）
                gobjCommDB.psbログ出力("実行処理を終了しました。")
            End If
        Else
            If gblnAutoRun = False Then
                MsgBox("実行中にエラーが発生しました。")
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            Else
                '自動実行時はログ出力（終了は自動実行の呼出し元で行う）
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            End If
        End If

        'コマンドキーをまとめて表示
        Fkey(12) = False
        subFkey_Function()

Fnc実行処理_Exit:
        Fnc実行処理_Main = flg実行処理_Flg

    End Function
    ''' <summary>
    ''' Returns the result of the last insert or update attempted. It stays True when a record is
    ''' skipped because the matching checkbox is off. gintTouroku_Co is incremented after each
    ''' attempt whether or not it succeeded.
    ''' </summary>
    Private Function FncWrite_Item_main(ByVal intLine As Integer) As Boolean

        '**********************
        'Make_Write_Item
        '説明          :  Item編集し、レコードROW配列に格納
        '**********************

        Dim flgFlag As Boolean = True
        Dim I As Integer

        '条件指定
        With gobjSyohn
            .mintKaisya = gintIni会社

            If gudt項目Data(2).intFlag = 1 Then
                ' In per-record mode the store comes from the record itself, and the next line
                ' writes back the same value.
                .mintTenpo = gudtSYOHN(intLine).mintTENPO
                '店舗番号格納
                gudtSYOHN(intLine).mintTENPO = .mintTenpo
                .mlngCd = gudtSYOHN(intLine).mlngCD 'コード

                If .fncSyohn_Check() = True Then
                    If gblnUpdate = True Then
                        'あった
                        flgFlag = FncSyohn_UpDate(intLine)
                        '登録件数カウント
                        gintTouroku_Co = gintTouroku_Co + 1
                    End If
                Else
                    If gblnInsert = True Then
                        '無かった
                        flgFlag = FncSyohn_Insert(intLine)
                        '登録件数カウント
                        gintTouroku_Co = gintTouroku_Co + 1
                    End If
                End If
                GoTo FncWrite_Item_main_Exit
            Else
                For I = 1 To gintTenpo_max
                    .mintTenpo = gintTenpo(I)
                    '店舗番号格納
                    gudtSYOHN(intLine).mintTENPO = .mintTenpo
                    .mlngCd = gudtSYOHN(intLine).mlngCD 'コード

                    If .fncSyohn_Check() = True Then
                        If gblnUpdate = True Then
                            'あった
                            flgFlag = FncSyohn_UpDate(intLine)
                            '登録件数カウント
                            gintTouroku_Co = gintTouroku_Co + 1
                        End If
                    Else
                        If gblnInsert = True Then
                            '無かった
                            flgFlag = FncSyohn_Insert(intLine)
                            '登録件数カウント
                            gintTouroku_Co = gintTouroku_Co + 1
                        End If
                    End If
                    ' Stops at the first store whose write fails; stores already written stay
                    ' written.
                    If flgFlag = False Then Exit For

                Next
            End If
        End With

FncWrite_Item_main_Exit:

        FncWrite_Item_main = flgFlag

    End Function

    ''' <summary>
    ''' Copies the record into gobjSyohn and calls fnc商品_新規. The transaction is opened on mcnnMate
    ''' only after that call succeeds. Commit runs only when both Fnc送信商品ファイル処理 calls, 3 then 1,
    ''' succeed; any False returns False without committing.
    ''' </summary>
    Private Function FncSyohn_Insert(ByVal intLine As Integer) As Boolean

        '*******************************
        '新規登録
        '*******************************

        Dim flgFlag As Boolean = True

        Call SubudtSyohn_To_gobjSyohn(intLine)

        With gobjSyohn
            If .fnc商品_新規() Then
                'ORACLEトランザクション開始
                .mtrnOracle = mcnnMate.BeginTransaction
                If .Fnc送信商品ファイル処理(3) Then
                    If .Fnc送信商品ファイル処理(1) Then
                        'コミット
                        .mtrnOracle.Commit()
                    Else
                        flgFlag = False
                    End If
                Else
                    flgFlag = False
                End If
            Else
                flgFlag = False

            End If

        End With

        FncSyohn_Insert = flgFlag

    End Function

    ''' <summary>
    ''' Same sequence as FncSyohn_Insert, but with fnc商品_変更 as the first step, for records that
    ''' already exist.
    ''' </summary>
    Private Function FncSyohn_UpDate(ByVal intLine As Integer) As Boolean

        '*******************************
        '更新登録
        '*******************************

        Dim flgFlag As Boolean = True

        Call SubudtSyohn_To_gobjSyohn(intLine)

        With gobjSyohn
            If .fnc商品_変更() Then
                'ORACLEトランザクション開始
                .mtrnOracle = mcnnMate.BeginTransaction
                If .Fnc送信商品ファイル処理(3) Then
                    If .Fnc送信商品ファイル処理(1) Then
                        'コミット
                        .mtrnOracle.Commit()
                    Else
                        flgFlag = False
                    End If
                Else
                    flgFlag = False
                End If
            Else
                flgFlag = False
            End If

        End With

        FncSyohn_UpDate = flgFlag

    End Function

#End Region

End Class
