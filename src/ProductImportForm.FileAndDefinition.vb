' Prepares a product import run by resetting product record slots, loading or creating an XML
' field definition, building the input, OK and error file paths from it, and checking that those
' files can be opened. subXml_画面定義_Read has to run before FncFile_Check, because the check uses
' gstrReadFile, gstrOKFile and gstrNGFile, which are built at the end of the read. When no
' definition file exists, subXML_NoFile fills in default rows and saves them, so later runs
' deserialize that saved file instead. FncFile_Check counts the input lines for display and leaves
' the files it opened held in the shared streams Fs_READ, Fs_OK and Fs_NG, with a lock flag set
' for each. File check failures go to a message box only when gblnAutoRun is False, and they are
' logged in either mode.
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets slot intLine of gudtSYOHN to zero for numbers and "" for most strings, so a reused
    ''' slot carries nothing from the previous product; intLine must lie within the array bounds.
    ''' </summary>
    Private Sub SubGobjSyohn_New(ByVal intLine As Integer)
        With gudtSYOHN(intLine)
            .mintKAISYA = 0
            .mintTENPO = 0
            .mlngCD = 0 : .mlngSCD = 0
            .mstrNM = "" : .mstrKANA = "" : .mstrKIKAKU = ""
            .mintBUMON = 0 : .mintMAKER = 0 : .mintCLASS = 0 : .mintREPOT = 0
            .mstrHINBAN = "" : .mstrCOLOR = "" : .mstrSSIZE = ""
            .mintURITAX = 0  : .mintSIRTAX = 0 : .mintITAK = 0
            .mintSETKUB = 0 : .mintNKUBN1 = 0 : .mintNKUBN2 = 0
            .mintPBAISU = 0 : .mintMIX = 0
            .mintTANABAN = 0 : .mlngTANTO = 0
            .mintSYUKYU = 0
            .mdecDOSUU = 0 : .mdecYOURYOU = 0 : .mdecIRISUU = 0 : .mintTANI = 0
            .mdecTEIKA = 0
            .mdecIDKIN = 0
            .mintSIIRE = 0
            .mdecUKINS = 0 : .mdecUKIN = 0
            .mdecDKINS = 0 : .mdecDKIN = 0
            '特売原価
            .mdecTUKINS = 0 : .mdecTUKIN = 0
            .mdecTDKINS = 0 : .mdecTDKIN = 0
            .mintSIIRE1 = 0
            .mdecUKINS1 = 0 : .mdecUKIN1 = 0
            .mdecDKINS1 = 0 : .mdecDKIN1 = 0
            .mintSIIRE2 = 0
            .mdecUKINS2 = 0 : .mdecUKIN2 = 0
            .mdecDKINS2 = 0 : .mdecDKIN2 = 0
            .mdecKUKIN1 = 0 : .mdecKUKIN2 = 0 : .mdecKUKIN3 = 0
            .mintUDATE = 0  '登録年月日
            .mintSETDATE = 0 : .mintHENDATE = 0
            .mintDELDATE = 0
            .mintKOSDATE = 0 : .mintKOSTIME = 0
            .mintTNMTNO = 0
            .mstrPGMID = ""
            .mintSSDATE = 0
            .mintESDATE = 0
            .mintCOLONO = 0 : .mintSIZENO = 0 : .mintKISETU = 0 : .mintGENKA = 0
            .mintPRES = 0
            .mintKIKAKCD1 = 0 : .mintKIKAKCD2 = 0 : .mintKIKAKCD3 = 0
            .mintKIKAKCD4 = 0 : .mintKIKAKCD5 = 0 : .mintKIKAKCD6 = 0
            .mintHINKUBN1 = 0 : .mintHINKUBN2 = 0 : .mdecZKOSU = 0
            .mdecZDKEI = 0 : .mdecZUKEI = 0
            ' mstrOPEN1 and mstrErr start as a single space, unlike the other strings, which start
            ' empty.
            .mstrOPEN1 = " "
            .mintKINKYU = 0
            .mintERR = 0 : .mstrErr = " "
            .mintSyoriDate = 0 : .mintSyoriTime = 0
        End With
    End Sub
    ''' <summary>
    ''' Returns True only when the input file exists and opens for ReadWrite, and when the OK and NG
    ''' files, if they exist, also open; an absent OK or NG file is not a failure.
    ''' </summary>
    Private Function FncFile_Check() As Boolean
        Dim blnhantei As Boolean

        blnhantei = True

        If System.IO.File.Exists(gstrReadFile) Then
            ' --- ﾌｧｲﾙﾛｯｸｷｬｯﾁ ---
            Try
                ' Opening for ReadWrite and closing at once acts as a probe: if another process
                ' holds the file, Open throws and the catch reports it as in use before any
                ' reading starts.
                Fs_READ = System.IO.File.Open(gstrReadFile, _
                                        System.IO.FileMode.Open, _
                                        System.IO.FileAccess.ReadWrite)     '読込みファイル
                Fs_READ.Close()
                Dim intCount As Integer
                Dim srReader As System.IO.StreamReader = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)
                Dim strline As String
                '読み込みできる文字がなくなるまで繰り返す
                intCount = 0
                ' Peek returns -1 at end of stream, so each loop reads exactly one line; a file
                ' with two lines ending in a line break counts 2, not 3, and an empty file counts
                ' 0 and still passes.
                Do While srReader.Peek() <> -1
                    intCount = intCount + 1
                    ' ファイルを1行ずつ読み込む
                    strline = srReader.ReadLine()
                Loop
                '閉じる
                srReader.Close()

                ' Reopens the file and leaves it open, so the file stays held for the rest of the
                ' run; gblnRead_File_Lock records that Fs_READ is open.
                Fs_READ = System.IO.File.Open(gstrReadFile, _
                                        System.IO.FileMode.Open, _
                                        System.IO.FileAccess.ReadWrite)     '読込みファイル
                gblnRead_File_Lock = True
                ' "#,##0" groups thousands, so 12345 lines show as 12,345; Refresh repaints the
                ' label at once while the UI thread is still busy in this method.
                lblRead_Co.Text = Format(intCount, "#,##0")
                lblRead_Co.Refresh()

            Catch ex As Exception
                ' Any exception in the block, including one from reading or from updating the
                ' label, is reported as the file being in use.
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If
                blnhantei = False
            End Try

        Else
            ' --- ﾌｧｲﾙが見つからない場合 ---
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If
            ' A missing input file also returns False, and the OK and NG checks below are skipped
            ' because they test blnhantei.
            blnhantei = False
        End If
        ' --- 正常読込ファイル使用中確認処理 ---
        If blnhantei = True Then
            If System.IO.File.Exists(gstrOKFile) Then
                Try
                    ' Fs_OK is left open on success, holding the OK file the same way Fs_READ
                    ' holds the input.
                    Fs_OK = System.IO.File.Open(gstrOKFile, _
                                        System.IO.FileMode.Open, _
                                        System.IO.FileAccess.ReadWrite)
                    gblnOK_File_Lock = True
                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("正常読込ファイルは使用中です。")
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    End If
                    ' Fs_READ is still open and gblnRead_File_Lock is still True when this failure
                    ' returns False.
                    blnhantei = False
                End Try
            End If
        End If
        ' --- エラーファイル使用中確認処理 ---
        If blnhantei = True Then
            If System.IO.File.Exists(gstrNGFile) Then
                Try
                    Fs_NG = System.IO.File.Open(gstrNGFile, _
                                        System.IO.FileMode.Open, _
                                        System.IO.FileAccess.ReadWrite)
                    gblnNG_File_Lock = True
                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("エラーファイルは使用中です。")
                        ' Failures on the NG file are logged through psbログ出力ERR_LOG with
                        ' gstrPGMID, rather than through psbログ出力 as the other checks are.
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    End If
                    blnhantei = False
                End Try
            End If
        End If

        Return blnhantei
    End Function
    ''' <summary>
    ''' Loads the definition from gstrAPL_PATH plus mstr画面定義_File, using the default rows when that
    ''' file is missing, and then fills gudt項目Data through subXml_to_項目Data.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) Then
            ' The file is read with Shift_JIS, the same encoding subXML_NoFile uses when writing
            ' it, so a saved default file reads back with the same text.
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = serializer.Deserialize(sr)
                sr.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' On a read or conversion failure, message 90,90 is shown only if FncGET_MSG
                    ' returns True; Me.Close does not end this method, so the path assignments
                    ' below still run.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Close()
            End Try
        Else
            ' Writes the default definition to disk first, so the following conversion and every
            ' later run use the same rows.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
        ' Item 101 to 103 entries only exist after the definition is read, so these paths are built
        ' here, and a re-read rebuilds them. The OK file name carries the run date, giving one file
        ' per day. The NG file name has no date, so each run uses the same name.
        gstrReadFile = gudt項目Data(101).strDummy & "\" & gudt項目Data(101).strName
        gstrOKFile = gudt項目Data(102).strDummy & "\" & gudt項目Data(102).strName & "_" & Format(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(103).strDummy & "\" & gudt項目Data(103).strName & ".csv"

    End Sub
    ''' <summary>
    ''' Each default is one comma-separated row. The Xml名称 row names the columns as Dummy, item
    ''' name, Flag, col, Check, Num, Zero, Byte and NULL, and every item row fills them in that
    ''' order.
    ''' </summary>
    Private Sub subXML_NoFile()
        'ヘッダーデータ
        mXml画面定義.Xml名称 = "Dummy,     Z215QMAX商品取込ｵﾘｼﾞﾅﾙ,Flag,col,Check,Num,Zero,Byte,NULL,"
        mXml画面定義.Xmlタイトル = "Dummy,       Z215QMAX商品取込,0000,014,00000,000,0000,0000,0,"
        mXml画面定義.Xml種別 = "Dummy,                           ,0000,000,00000,000,0000,0000,0,"
        mXml画面定義.Xmlヘダー = "Dummy,                         ,0000,000,00000,000,0000,0000,0,"
        '画面項目
        mXml画面定義.Xml店舗 = "Dummy,                       店舗,0001,001,00001,001,0001,0005,1,"
        mXml画面定義.Xml商品 = "Dummy,                       商品,0001,002,00000,001,0001,0014,1,"
        mXml画面定義.Xmlサブ = "Dummy,                   サブ商品,0001,002,00000,001,0000,0014,1,"
        mXml画面定義.Xml漢字 = "Dummy,                 商品名漢字,0001,005,00000,000,0000,0050,0,"
        mXml画面定義.Xmlカナ = "Dummy,                 商品名カナ,0001,006,00000,000,0000,0032,0,"
        mXml画面定義.Xml規格 = "Dummy,                 商品名規格,0000,000,00000,000,0000,0016,0,"
        mXml画面定義.Xml部門 = "Dummy,                       部門,0001,003,00001,001,0001,0004,1,"
        mXml画面定義.Xmlメーカー = "Dummy,               メーカー,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xmlクラス = "Dummy,                   クラス,0001,004,00000,001,0000,0004,0,"
        mXml画面定義.Xmlレポ = "Dummy,                   レポート,0001,015,00000,001,0000,0004,0,"
        mXml画面定義.Xml品番 = "Dummy,                       品番,0000,000,00000,000,0000,0015,0,"
        mXml画面定義.Xmlカラー = "Dummy,                 カラー名,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.Xmlサイズ = "Dummy,                 ザイズ名,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.Xml税売上 = "Dummy,                 税(売上),0001,007,00000,001,0000,0002,1,"
        mXml画面定義.Xml税仕入 = "Dummy,                 税(仕入),0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml委託 = "Dummy,                   委託区分,0000,000,00000,001,0000,0002,1,"
        mXml画面定義.Xmlセット = "Dummy,                 セット物,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml値引1 = "Dummy,                    値引１,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml値引2 = "Dummy,                    値引２,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xmlポイント = "Dummy,           ポイント倍数,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xmlミックス = "Dummy,           ミックマッチ,0001,014,00000,001,0000,0003,0,"
        mXml画面定義.Xml棚番 = "Dummy,                     棚番号,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xml担当者 = "Dummy,                   担当者,0000,000,00000,001,0000,0005,0,"
        mXml画面定義.Xml酒級 = "Dummy,                       酒級,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml度数 = "Dummy,                       度数,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml容量 = "Dummy,                       容量,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xml入り数 = "Dummy,                   入り数,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml単位 = "Dummy,                       単位,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml定価 = "Dummy,                       定価,0001,011,00000,001,0000,0011,0,"
        mXml画面定義.Xml移動平均 = "Dummy,           移動平均原価,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml仕入先 = "Dummy,                   仕入先,0001,008,00000,001,0000,0006,0,"
        mXml画面定義.Xml売価込 = "Dummy,               売価(税込),0001,009,00000,001,0000,0011,0,"
        mXml画面定義.Xml売価 = "Dummy,                 売価(税抜),0001,009,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価込 = "Dummy,               原価(税込),0001,010,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価 = "Dummy,                 原価(税抜),0001,010,00000,001,0000,0011,0,"
        mXml画面定義.Xml特売価込 = "Dummy,         特売売価(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml特売価 = "Dummy,           特売売価(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml特原価込 = "Dummy,         特売原価(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml特原価 = "Dummy,           特売原価(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml仕入先1 = "Dummy,                 仕入先1,0000,000,00000,001,0000,0006,0,"
        mXml画面定義.Xml売価1込 = "Dummy,             売価1(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml売価1 = "Dummy,               売価1(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価1込 = "Dummy,             原価1(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価1 = "Dummy,               原価1(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml仕入先2 = "Dummy,                 仕入先2,0000,000,00000,001,0000,0006,0,"
        mXml画面定義.Xml売価2込 = "Dummy,             売価2(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml売価2 = "Dummy,               売価2(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価2込 = "Dummy,             原価2(税込),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml原価2 = "Dummy,               原価2(税抜),0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml顧客単価1 = "Dummy,             顧客単価1,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml顧客単価2 = "Dummy,             顧客単価2,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml顧客単価3 = "Dummy,  　         顧客単価3,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml最終売上 = "Dummy,               最終売上,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xml最初仕入 = "Dummy,               最初仕入,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xml最終仕入 = "Dummy,               最終仕入,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xmlカラー番 = "Dummy,               カラー番,0000,000,00000,001,0000,0004,0,"
        mXml画面定義.Xmlサイズ番 = "Dummy,               サイズ番,0000,000,00000,001,0000,0004,0,"
        mXml画面定義.Xml季節 = "Dummy,                       季節,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml原価金額 = "Dummy,               原価金額,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xmlプレス = "Dummy,                   プレス,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml企画1 = "Dummy,                     企画1,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml企画2 = "Dummy,                     企画2,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml企画3 = "Dummy,                     企画3,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml企画4 = "Dummy,                     企画4,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml企画5 = "Dummy,                     企画5,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml企画6 = "Dummy,                     企画6,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml品番1 = "Dummy,                     品番1,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml品番2 = "Dummy,                     品番2,0000,000,00001,001,0000,0003,0,"
        mXml画面定義.Xml在庫数量 = "Dummy,               在庫数量,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml在庫下代 = "Dummy,               在庫下代,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml在庫上代 = "Dummy,               在庫上代,0000,000,00000,001,0000,0011,0,"
        mXml画面定義.Xml自由1 = "Dummy,                     自由1,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.Xml緊急登録 = "Dummy,               緊急登録,0000,000,00000,001,0000,0001,0,"

        ' Unlike the item rows, these three file rows hold a folder in place of Dummy and a file
        ' name in the name column. Each also has one more trailing numeric column than the item
        ' rows.
        mXml画面定義.Xml読込ファイル = "c:\Mate\Z215QUANEFEN_DATA,ZPLU_CSV.CSV,0000,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xml正常ファイル = "c:\Mate\Z215QUANEFEN_BACK,OK_商品File,0030,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xmlエラーファイル = "c:\Mate\Z215QUANEFEN_ERR,NG_商品File,0000,000,00000,000,0000,0000,0000,"
        'プリンター設定
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ライン,店舗,部門,商品,商品名称,エラー内容 (Nu)=NULL(N)=Numeric(Z)=Zero(B)=Byte(??)=MFCheck,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' Passing False to the StreamWriter overwrites any existing file. Serializing only after
        ' every assignment saves the complete set, and Close flushes the output to disk.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()
    End Sub
End Class
