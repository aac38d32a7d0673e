' Moves a product record between global stores, resets the import screen and writes a PDF through
' the shared database helper. SubudtSyohn_To_gobjSyohn clears gobjSyohn and fills its slot 0 from
' one row of gudtSYOHN, stamping the current terminal and program ID. sub画面初期化 restores the
' starting screen: file paths, blank counters, closed file streams, a reset store selection, a
' fixed function-key layout, and an empty message and progress bar. subPDFFile_Out sets up
' gobjCommDB, runs its writer and turns the returned status into a panel message. XmlData is a
' public structure made only of String members.
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

#Region "ﾌｨｰﾙﾄﾞ"

    ' F Key 制御 (0Base) [CntFP側はシステムによりF1から制御される]

#End Region

#Region "使用するコントロールの定義"

#End Region

#Region "商品データ転送"
    ''' <summary>
    ''' intLine must be a valid index into gudtSYOHN. Only slot 0 of gobjSyohn.mudtSYOHN is filled,
    ''' and every other part of the object is left as sub商品_Clear_All set it.
    ''' </summary>
    Private Sub SubudtSyohn_To_gobjSyohn(ByVal intLine As Integer)

        With gobjSyohn
            ' The clear runs first so that any field not copied below keeps its cleared value
            ' rather than data from an earlier record.
            .sub商品_Clear_All()
            ' The company code comes from the configured gintIni会社 rather than from the source
            ' row, so every copied record is tagged with the current company.
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = gudtSYOHN(intLine).mintTENPO
            .mudtSYOHN(0).mlngCD = gudtSYOHN(intLine).mlngCD
            .mudtSYOHN(0).mlngSCD = gudtSYOHN(intLine).mlngSCD
            .mudtSYOHN(0).mstrNM = gudtSYOHN(intLine).mstrNM
            .mudtSYOHN(0).mstrKANA = gudtSYOHN(intLine).mstrKANA
            .mudtSYOHN(0).mstrKIKAKU = gudtSYOHN(intLine).mstrKIKAKU
            .mudtSYOHN(0).mintBUMON = gudtSYOHN(intLine).mintBUMON
            .mudtSYOHN(0).mintMAKER = gudtSYOHN(intLine).mintMAKER
            .mudtSYOHN(0).mintCLASS = gudtSYOHN(intLine).mintCLASS
            .mudtSYOHN(0).mintREPOT = gudtSYOHN(intLine).mintREPOT
            .mudtSYOHN(0).mstrHINBAN = gudtSYOHN(intLine).mstrHINBAN
            .mudtSYOHN(0).mstrCOLOR = gudtSYOHN(intLine).mstrCOLOR
            .mudtSYOHN(0).mstrSSIZE = gudtSYOHN(intLine).mstrSSIZE
            .mudtSYOHN(0).mintURITAX = gudtSYOHN(intLine).mintURITAX
            .mudtSYOHN(0).mintSIRTAX = gudtSYOHN(intLine).mintSIRTAX
            .mudtSYOHN(0).mintITAK = gudtSYOHN(intLine).mintITAK
            .mudtSYOHN(0).mintSETKUB = gudtSYOHN(intLine).mintSETKUB
            .mudtSYOHN(0).mintNKUBN1 = gudtSYOHN(intLine).mintNKUBN1
            .mudtSYOHN(0).mintNKUBN2 = gudtSYOHN(intLine).mintNKUBN2
            .mudtSYOHN(0).mintPBAISU = gudtSYOHN(intLine).mintPBAISU
            .mudtSYOHN(0).mintMIX = gudtSYOHN(intLine).mintMIX
            .mudtSYOHN(0).mintTANABAN = gudtSYOHN(intLine).mintTANABAN
            .mudtSYOHN(0).mlngTANTO = gudtSYOHN(intLine).mlngTANTO
            .mudtSYOHN(0).mintSYUKYU = gudtSYOHN(intLine).mintSYUKYU
            .mudtSYOHN(0).mdecDOSUU = gudtSYOHN(intLine).mdecDOSUU
            .mudtSYOHN(0).mdecYOURYOU = gudtSYOHN(intLine).mdecYOURYOU
            .mudtSYOHN(0).mdecIRISUU = gudtSYOHN(intLine).mdecIRISUU
            .mudtSYOHN(0).mintTANI = gudtSYOHN(intLine).mintTANI
            .mudtSYOHN(0).mdecTEIKA = gudtSYOHN(intLine).mdecTEIKA
            .mudtSYOHN(0).mdecIDKIN = gudtSYOHN(intLine).mdecIDKIN
            .mudtSYOHN(0).mintSIIRE = gudtSYOHN(intLine).mintSIIRE
            .mudtSYOHN(0).mdecUKINS = gudtSYOHN(intLine).mdecUKINS
            .mudtSYOHN(0).mdecUKIN = gudtSYOHN(intLine).mdecUKIN
            .mudtSYOHN(0).mdecDKINS = gudtSYOHN(intLine).mdecDKINS
            .mudtSYOHN(0).mdecDKIN = gudtSYOHN(intLine).mdecDKIN
            .mudtSYOHN(0).mdecTUKINS = gudtSYOHN(intLine).mdecTUKINS
            .mudtSYOHN(0).mdecTUKIN = gudtSYOHN(intLine).mdecTUKIN
            .mudtSYOHN(0).mdecTDKINS = gudtSYOHN(intLine).mdecTDKINS
            .mudtSYOHN(0).mdecTDKIN = gudtSYOHN(intLine).mdecTDKIN
            .mudtSYOHN(0).mintSIIRE1 = gudtSYOHN(intLine).mintSIIRE1
            .mudtSYOHN(0).mdecUKINS1 = gudtSYOHN(intLine).mdecUKINS1
            .mudtSYOHN(0).mdecUKIN1 = gudtSYOHN(intLine).mdecUKIN1
            .mudtSYOHN(0).mdecDKINS1 = gudtSYOHN(intLine).mdecDKINS1
            .mudtSYOHN(0).mdecDKIN1 = gudtSYOHN(intLine).mdecDKIN1
            .mudtSYOHN(0).mintSIIRE2 = gudtSYOHN(intLine).mintSIIRE2
            .mudtSYOHN(0).mdecUKINS2 = gudtSYOHN(intLine).mdecUKINS2
            .mudtSYOHN(0).mdecUKIN2 = gudtSYOHN(intLine).mdecUKIN2
            .mudtSYOHN(0).mdecDKINS2 = gudtSYOHN(intLine).mdecDKINS2
            .mudtSYOHN(0).mdecDKIN2 = gudtSYOHN(intLine).mdecDKIN2
            .mudtSYOHN(0).mdecKUKIN1 = gudtSYOHN(intLine).mdecKUKIN1
            .mudtSYOHN(0).mdecKUKIN2 = gudtSYOHN(intLine).mdecKUKIN2
            .mudtSYOHN(0).mdecKUKIN3 = gudtSYOHN(intLine).mdecKUKIN3
            .mudtSYOHN(0).mintUDATE = gudtSYOHN(intLine).mintUDATE
            .mudtSYOHN(0).mintSETDATE = gudtSYOHN(intLine).mintSETDATE
            .mudtSYOHN(0).mintHENDATE = gudtSYOHN(intLine).mintHENDATE
            .mudtSYOHN(0).mintDELDATE = gudtSYOHN(intLine).mintDELDATE
            .mudtSYOHN(0).mintKOSDATE = gudtSYOHN(intLine).mintKOSDATE
            .mudtSYOHN(0).mintKOSTIME = gudtSYOHN(intLine).mintKOSTIME
            ' The row's terminal number and program ID are copied here, but the last two
            ' assignments of the block overwrite them.
            .mudtSYOHN(0).mintTNMTNO = gudtSYOHN(intLine).mintTNMTNO
            .mudtSYOHN(0).mstrPGMID = gudtSYOHN(intLine).mstrPGMID
            .mudtSYOHN(0).mintSSDATE = gudtSYOHN(intLine).mintSSDATE
            .mudtSYOHN(0).mintESDATE = gudtSYOHN(intLine).mintESDATE
            .mudtSYOHN(0).mintCOLONO = gudtSYOHN(intLine).mintCOLONO
            .mudtSYOHN(0).mintSIZENO = gudtSYOHN(intLine).mintSIZENO
            .mudtSYOHN(0).mintKISETU = gudtSYOHN(intLine).mintKISETU
            .mudtSYOHN(0).mintGENKA = gudtSYOHN(intLine).mintGENKA
            .mudtSYOHN(0).mintPRES = gudtSYOHN(intLine).mintPRES
            .mudtSYOHN(0).mintKIKAKCD1 = gudtSYOHN(intLine).mintKIKAKCD1
            .mudtSYOHN(0).mintKIKAKCD2 = gudtSYOHN(intLine).mintKIKAKCD2
            .mudtSYOHN(0).mintKIKAKCD3 = gudtSYOHN(intLine).mintKIKAKCD3
            .mudtSYOHN(0).mintKIKAKCD4 = gudtSYOHN(intLine).mintKIKAKCD4
            .mudtSYOHN(0).mintKIKAKCD5 = gudtSYOHN(intLine).mintKIKAKCD5
            .mudtSYOHN(0).mintKIKAKCD6 = gudtSYOHN(intLine).mintKIKAKCD6
            .mudtSYOHN(0).mintHINKUBN1 = gudtSYOHN(intLine).mintHINKUBN1
            .mudtSYOHN(0).mintHINKUBN2 = gudtSYOHN(intLine).mintHINKUBN2
            .mudtSYOHN(0).mdecZKOSU = gudtSYOHN(intLine).mdecZKOSU
            .mudtSYOHN(0).mdecZDKEI = gudtSYOHN(intLine).mdecZDKEI
            .mudtSYOHN(0).mdecZUKEI = gudtSYOHN(intLine).mdecZUKEI
            .mudtSYOHN(0).mstrOPEN1 = gudtSYOHN(intLine).mstrOPEN1
            .mudtSYOHN(0).mintKINKYU = gudtSYOHN(intLine).mintKINKYU
            ' These two assignments must stay after the field copies. They replace the row's
            ' terminal number and program ID with the current terminal (gintIni端末) and program
            ' (gstrPGMID); placed earlier, the copies above would overwrite them.
            .mudtSYOHN(0).mintTNMTNO = gintIni端末
            .mudtSYOHN(0).mstrPGMID = gstrPGMID
        End With

    End Sub
#End Region

#Region "画面初期化"
    ''' <summary>
    ''' Public, so other code can return the screen to its starting state, for example after a
    ''' reset.
    ''' </summary>
    Public Sub sub画面初期化()

        ' When flag 2 is 1, the store labels are hidden. Any other value leaves their visibility
        ' as it was, because this method never sets Visible back to True.
        If gudt項目Data(2).intFlag = 1 Then
            lblTenpo.Visible = False
            lblTenpoNM.Visible = False
        End If

        ' The three file boxes show the paths held in the globals, so they reflect whatever paths
        ' were last stored there.
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        ' The count labels are cleared to empty text rather than "0", so nothing shows until a run
        ' fills them.
        lblRead_Co.Text = ""
        lblOK_Co.Text = ""
        lblNG_Co.Text = ""
        lblTenpoNM.Text = ""
        lblSyori_Co.Text = ""

        ' The error message depends only on whether the NG file exists on disk, not on the results
        ' of the current session.
        If System.IO.File.Exists(gstrNGFile) Then
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        lblTouroku_Co.Text = ""

        ' What the last read holds is released, so the file can be read again after a reset.
        If gblnRead_File_Lock = True Then Fs_READ.Close() : gblnRead_File_Lock = False
        ' Each stream is closed only while its lock flag is set, and the flag is cleared at once,
        ' so calling this method twice never closes the same stream again.
        If gblnOK_File_Lock = True Then Fs_OK.Close() : gblnOK_File_Lock = False
        If gblnNG_File_Lock = True Then Fs_NG.Close() : gblnNG_File_Lock = False

        ' The store selection form gets its display name first and is then fully cleared, so no
        ' store stays selected after a reset.
        gFrm店舗選択.mstr名称 = "対象店舗自由"
        gFrm店舗選択.subProc_Ｇ全解除()

        ' Keys 1, 9, 10, 13, 17 and 21 are enabled; keys 3, 5 to 8, 11 and 12 are disabled; all
        ' other slots keep their current values. subFkey_Function then applies the whole set.
        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = False
        Fkey(6) = False
        Fkey(7) = False
        Fkey(8) = False
        Fkey(10) = True
        Fkey(9) = True
        Fkey(11) = False
        Fkey(12) = False
        Fkey(13) = True
        Fkey(17) = True
        Fkey(21) = True
        subFkey_Function()

        ' The message text is cleared before display call 5 so the panel shows an empty message
        ' line.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        ' Both progress bar values are set to 0 before display call 6, so the bar is redrawn
        ' empty.
        CntFP.mcntFPintPbar(0) = 0
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

    End Sub
#End Region

#Region "PDF書出し"
    ''' <summary>
    ''' Returns the writer's status code unchanged. The message on the panel is only a side effect,
    ''' so callers can still act on the exact status.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intStatus As Integer

        ' Full-width and half-width spaces are removed from gHeaderTitle. For example, "商品 取込"
        ' becomes the title "商品取込ＰＤＦ書出し" and the file name "商品取込_" & gstrPGMID & ".PDF".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        ' The extension check uses ".PDF", matching both the name built above and the filter
        ' string.
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        intStatus = gobjCommDB.mintCSV_Write_Status

        ' Status 0 shows message 29, 1 shows 22, 2 shows 23, and any other value shows 20. If
        ' FncGET_MSG returns False, mcntFPstrMsg is left unchanged, so display call 5 shows the
        ' earlier message again.
        Select Case intStatus
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                End With
        End Select

        Return intStatus

    End Function
#End Region

#Region "XML定義"
    ''' <summary>
    ''' Every member is a String, so a default instance has each member set to Nothing, and any
    ''' numeric setting held here is stored as text.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml種別 As String
        Public Xmlヘダー As String
        Public Xml店舗 As String
        Public Xml商品 As String
        Public Xmlサブ As String
        Public Xml漢字 As String
        Public Xmlカナ As String
        Public Xml規格 As String
        Public Xml部門 As String
        Public Xmlメーカー As String
        Public Xmlクラス As String
        Public Xmlレポ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml税売上 As String
        Public Xml税仕入 As String
        Public Xml委託 As String
        Public Xmlセット As String
        Public Xml値引1 As String
        Public Xml値引2 As String
        Public Xmlポイント As String
        Public Xmlミックス As String
        Public Xml棚番 As String
        Public Xml担当者 As String
        Public Xml酒級 As String
        Public Xml度数 As String
        Public Xml容量 As String
        Public Xml入り数 As String
        Public Xml単位 As String
        Public Xml定価 As String
        Public Xml移動平均 As String
        Public Xml仕入先 As String
        Public Xml売価込 As String
        Public Xml売価 As String
        Public Xml原価込 As String
        Public Xml原価 As String
        Public Xml特売価込 As String
        Public Xml特売価 As String
        Public Xml特原価込 As String
        Public Xml特原価 As String
        Public Xml仕入先1 As String
        Public Xml売価1込 As String
        Public Xml売価1 As String
        Public Xml原価1込 As String
        Public Xml原価1 As String
        Public Xml仕入先2 As String
        Public Xml売価2込 As String
        Public Xml売価2 As String
        Public Xml原価2込 As String
        Public Xml原価2 As String
        Public Xml顧客単価1 As String
        Public Xml顧客単価2 As String
        Public Xml顧客単価3 As String
        Public Xml最終売上 As String
        Public Xml最初仕入 As String
        Public Xml最終仕入 As String
        Public Xmlカラー番 As String
        Public Xmlサイズ番 As String
        Public Xml季節 As String
        Public Xml原価金額 As String
        Public Xmlプレス As String
        Public Xml企画1 As String
        Public Xml企画2 As String
        Public Xml企画3 As String
        Public Xml企画4 As String
        Public Xml企画5 As String
        Public Xml企画6 As String
        Public Xml品番1 As String
        Public Xml品番2 As String
        Public Xml在庫数量 As String
        Public Xml在庫下代 As String
        Public Xml在庫上代 As String
        Public Xml自由1 As String
        Public Xml緊急登録 As String
        Public Xml読込ファイル As String
        Public Xml正常ファイル As String
        Public Xmlエラーファイル As String
        Public Xml帳票ヘッダーA As String
        Public Xmlプリンター As String
    End Structure
#End Region

End Class
