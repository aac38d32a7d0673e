Imports System.IO

''' <summary>
''' Start of the program and the globals that its forms and classes share.
''' </summary>
Public Module ModQM1272_Main

#Region "構造体"
    '項目定義
    Public Structure typ項目Data
        ''' <summary>
        ''' Holds one parsed definition entry; for file entries strDummy is the folder and strName
        ''' the base file name, as the backup cleanup below uses them.
        ''' </summary>
        Public strDummy As String
        Public strName As String
        ''' <summary>
        ''' Entries with a positive flag count toward gintMax_colam; for slot 102 the flag is the
        ''' number of days backup files are kept.
        ''' </summary>
        Public intFlag As Integer
        Public intColam As Integer
        Public intCheck As Integer
        Public intNumeric As Integer
        Public intZero As Integer
        Public intByte As Integer
        Public intNull As Integer
    End Structure

    '帳票ヘッダー項目
    Public Structure typ帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    '起動パラメータ
    Public Structure typCommandData
        ''' <summary>
        ''' One startup command per position; entry 1 set to "1" turns on automatic run.
        ''' </summary>
        Public mstrConnand As String
    End Structure
#End Region

#Region "プログラム情報"
    Public gstrPGMID As String = "QM1272"
    Public gstrVER As String
    ''' <summary>
    ''' Base folder of the program; the definition file path is built from it.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrQM1272Title As String
    Public gstr種別 As String
    Public gint1LineFlag As Integer
    Public gint2LineFlag As Integer
    Public gstrPrinterNm As String
    Public gstrReadFile As String
    Public gstrOKFile As String
    Public gstrNGFile As String
#End Region

#Region "初期設定"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "処理"
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gblnAutoRun As Boolean
    Public gblnInsert As Boolean
    Public gblnUpdate As Boolean
    Public gblnRead_File_Lock As Boolean
    Public gblnOK_File_Lock As Boolean
    Public gblnNG_File_Lock As Boolean
    Public Fs_READ As FileStream
    Public Fs_OK As FileStream
    Public Fs_NG As FileStream
    Public gintOK_Co As Integer
    Public gintNG_Co As Integer
    Public gintWrite_Co As Integer
    Public gintTouroku_Co As Integer
    ''' <summary>
    ''' Highest column number among item entries with a positive flag, reset before the items are
    ''' read.
    ''' </summary>
    Public gintMax_colam As Integer
    Public gintTenpo() As Integer
    Public gintTenpo_max As Integer
    Public gintPrintType As Integer

    Public gudtSYOHN() As clsSYOHN.typSYOHN
    ''' <summary>
    ''' Slots 0 to 103: 0 for the report title entry, 2 to 74 for items, 101 to 103 for the read, OK
    ''' and error files.
    ''' </summary>
    Public gudt項目Data(103) As typ項目Data
    Public gudt帳票ヘッダー項目Data(1) As typ帳票ヘッダー項目Data
    ''' <summary>
    ''' Indexes 1 to 5 are used, so index 0 stays empty.
    ''' </summary>
    Public gudtCommandData(5) As typCommandData

    ''' <summary>
    ''' Shared master tables that the loaders key and fill and the code checks search.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbClass As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSname As New DataTable
#End Region

#Region "色"
    Public gcolBフリー As Color = Color.LightSkyBlue
    Public gcolFフリー As Color = Color.Black
    Public gcolB新規 As Color = Color.LightGreen
    Public gcolF新規 As Color = Color.Black
    Public gcolB変更 As Color = Color.Khaki
    Public gcolF変更 As Color = Color.Black
    Public gcolB削除 As Color = Color.LightPink
    Public gcolF削除 As Color = Color.Black
    Public gcolB印字 As Color = Color.LightCoral
    Public gcolF印字 As Color = Color.Black
#End Region

#Region "オブジェクト"
    '実行中の帳票が進捗を表示するＦキーパネル
    Public gcntFP As cntFkeyPanel.cntFkeyPanel
    Public mcnnMate As New Npgsql.NpgsqlConnection

    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjTaxMF As New clsTAXMF.mclsTAXMF
    Public gobj共通TAX As New cls共通TAX.mcls共通TAX
    Public gobjJan As New clsJAN.mclsJAN
    ''' <summary>
    ''' One dialog instance is reused; its mintPassWord is read after ShowDialog returns.
    ''' </summary>
    Public gobjPassWord As New frmPassWord.mfrmPassWord
    Public gFrm店舗選択 As New frm店舗選択.mfrm店舗選択
#End Region

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for dialogs and clipboard use.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' Runs the message loop until the main form closes, which ends the program.
        Application.Run(New ProductImportForm)
    End Sub

    '*****************************************************************************
    '*　機能：バックアップ(正常)ファイルの削除
    '*　"名称_yyyyMMdd.csv" のうち、定義のフラグ日数より前のものを削除する
    '*****************************************************************************
    Public Sub SubOK_FIle_Delete()
        Dim strName As String
        Dim dtmFile As Date

        ' A flag of zero or less turns cleanup off, and a missing folder leaves nothing to do.
        If gudt項目Data(102).intFlag <= 0 OrElse Not Directory.Exists(gudt項目Data(102).strDummy) Then Exit Sub

        ' Only names made of the base name, an underscore, anything, then .csv are listed.
        For Each strFile As String In Directory.GetFiles(gudt項目Data(102).strDummy, gudt項目Data(102).strName & "_*.csv")
            strName = Path.GetFileNameWithoutExtension(strFile)
            ' Cuts the base name and its underscore, leaving the part to parse; base name OK and
            ' file OK_x give x, which fails to parse and is skipped.
            strName = strName.Substring(gudt項目Data(102).strName.Length + 1)
            ' Files whose suffix is not exactly eight digits forming a valid date are left alone.
            If Date.TryParseExact(strName, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtmFile) Then
                ' Today is midnight, so with a flag of 7 a file is deleted only when its date is 8
                ' or more days back; one exactly 7 days back is kept.
                If dtmFile < Today.AddDays(-gudt項目Data(102).intFlag) Then
                    ' A file that cannot be deleted throws and ends the loop, leaving later files
                    ' in place.
                    File.Delete(strFile)
                End If
            End If
        Next
    End Sub

End Module
