' Turns the screen-definition strings held in mXml画面定義 into global settings, then builds in-memory
' master tables and checks codes against them. subXml_to_項目Data splits each comma-separated
' definition and passes it to a helper, which fills one slot of gudt項目Data and also updates
' gobjSyohn.mbln有効 and gintMax_colam. Report header names, the printer name and the command values
' (from mstrCommand) are stored the same way. SubDataTable_set gives each master DataTable its key
' columns and has the matching object load it for company gintIni会社. The Fnc*_Check functions call
' Rows.Find on those tables, so the tables must be built first, because Find throws on a table
' with no primary key.
Imports System.IO.Directory
Imports DataDynamics.ActiveReports

Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each definition is read by position with Split, so a string with too few comma-separated
    ''' parts raises IndexOutOfRangeException here or in a helper. The field helper reads parts 0 to
    ''' 8, and the header helper reads parts 1 to 30.
    ''' </summary>
    Public Sub subXml_to_項目Data()

        '帳票
        gudt項目Data(0).intColam = 14

        Dim wkstrDent() As String

        wkstrDent = Split(mXml画面定義.Xml名称, ",")
        ' Only the second part of the name and title definitions is used, trimmed, and part 0 is
        ' ignored.
        gstrQM1272Title = wkstrDent(1).Trim

        wkstrDent = Split(mXml画面定義.Xmlタイトル, ",")
        gHeaderTitle = wkstrDent(1).Trim

        wkstrDent = Split(mXml画面定義.Xml種別, ",")
        ' For the kind definition, part 2 is the first-line flag and part 1, trimmed, is the kind
        ' text; for the header definition only part 2 is read.
        gint1LineFlag = wkstrDent(2)
        gstr種別 = wkstrDent(1).Trim

        wkstrDent = Split(mXml画面定義.Xmlヘダー, ",")
        gint2LineFlag = wkstrDent(2)

        ' The title definition is split a second time so that its full field layout also goes into
        ' slot 0, on top of the title text taken above.
        wkstrDent = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(wkstrDent, 0)

        ' The reset comes after slot 0 is filled, so the title's column number never counts toward
        ' the maximum; only the field slots that follow can raise it.
        gintMax_colam = 0

        wkstrDent = Split(mXml画面定義.Xml店舗, ",")
        ' Each field goes into a fixed slot number from 2 to 74 in order, so moving a call changes
        ' which slot a definition lands in; slot 1 is not filled by this method.
        sub各項目定義変換処理(wkstrDent, 2)

        wkstrDent = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(wkstrDent, 3)

        wkstrDent = Split(mXml画面定義.Xmlサブ, ",")
        sub各項目定義変換処理(wkstrDent, 4)

        wkstrDent = Split(mXml画面定義.Xml漢字, ",")
        sub各項目定義変換処理(wkstrDent, 5)

        wkstrDent = Split(mXml画面定義.Xmlカナ, ",")
        sub各項目定義変換処理(wkstrDent, 6)

        wkstrDent = Split(mXml画面定義.Xml規格, ",")
        sub各項目定義変換処理(wkstrDent, 7)

        wkstrDent = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(wkstrDent, 8)

        wkstrDent = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(wkstrDent, 9)

        wkstrDent = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(wkstrDent, 10)

        wkstrDent = Split(mXml画面定義.Xmlレポ, ",")
        sub各項目定義変換処理(wkstrDent, 11)

        wkstrDent = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(wkstrDent, 12)

        wkstrDent = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(wkstrDent, 13)

        wkstrDent = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(wkstrDent, 14)

        wkstrDent = Split(mXml画面定義.Xml税売上, ",")
        sub各項目定義変換処理(wkstrDent, 15)

        wkstrDent = Split(mXml画面定義.Xml税仕入, ",")
        sub各項目定義変換処理(wkstrDent, 16)

        wkstrDent = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(wkstrDent, 17)

        wkstrDent = Split(mXml画面定義.Xmlセット, ",")
        sub各項目定義変換処理(wkstrDent, 18)

        wkstrDent = Split(mXml画面定義.Xml値引1, ",")
        sub各項目定義変換処理(wkstrDent, 19)

        wkstrDent = Split(mXml画面定義.Xml値引2, ",")
        sub各項目定義変換処理(wkstrDent, 20)

        wkstrDent = Split(mXml画面定義.Xmlポイント, ",")
        sub各項目定義変換処理(wkstrDent, 21)

        wkstrDent = Split(mXml画面定義.Xmlミックス, ",")
        sub各項目定義変換処理(wkstrDent, 22)

        wkstrDent = Split(mXml画面定義.Xml棚番, ",")
        sub各項目定義変換処理(wkstrDent, 23)

        wkstrDent = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(wkstrDent, 24)

        wkstrDent = Split(mXml画面定義.Xml酒級, ",")
        sub各項目定義変換処理(wkstrDent, 25)

        wkstrDent = Split(mXml画面定義.Xml度数, ",")
        sub各項目定義変換処理(wkstrDent, 26)

        wkstrDent = Split(mXml画面定義.Xml容量, ",")
        sub各項目定義変換処理(wkstrDent, 27)

        wkstrDent = Split(mXml画面定義.Xml入り数, ",")
        sub各項目定義変換処理(wkstrDent, 28)

        wkstrDent = Split(mXml画面定義.Xml単位, ",")
        sub各項目定義変換処理(wkstrDent, 29)

        wkstrDent = Split(mXml画面定義.Xml定価, ",")
        sub各項目定義変換処理(wkstrDent, 30)

        wkstrDent = Split(mXml画面定義.Xml移動平均, ",")
        sub各項目定義変換処理(wkstrDent, 31)

        wkstrDent = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(wkstrDent, 32)

        wkstrDent = Split(mXml画面定義.Xml売価込, ",")
        sub各項目定義変換処理(wkstrDent, 33)

        wkstrDent = Split(mXml画面定義.Xml売価, ",")
        sub各項目定義変換処理(wkstrDent, 34)

        wkstrDent = Split(mXml画面定義.Xml原価込, ",")
        sub各項目定義変換処理(wkstrDent, 35)

        wkstrDent = Split(mXml画面定義.Xml原価, ",")
        sub各項目定義変換処理(wkstrDent, 36)

        wkstrDent = Split(mXml画面定義.Xml特売価込, ",")
        sub各項目定義変換処理(wkstrDent, 37)

        wkstrDent = Split(mXml画面定義.Xml特売価, ",")
        sub各項目定義変換処理(wkstrDent, 38)

        wkstrDent = Split(mXml画面定義.Xml特原価込, ",")
        sub各項目定義変換処理(wkstrDent, 39)

        wkstrDent = Split(mXml画面定義.Xml特原価, ",")
        sub各項目定義変換処理(wkstrDent, 40)

        wkstrDent = Split(mXml画面定義.Xml仕入先1, ",")
        sub各項目定義変換処理(wkstrDent, 41)

        wkstrDent = Split(mXml画面定義.Xml売価1込, ",")
        sub各項目定義変換処理(wkstrDent, 42)

        wkstrDent = Split(mXml画面定義.Xml売価1, ",")
        sub各項目定義変換処理(wkstrDent, 43)

        wkstrDent = Split(mXml画面定義.Xml原価1込, ",")
        sub各項目定義変換処理(wkstrDent, 44)

        wkstrDent = Split(mXml画面定義.Xml原価1, ",")
        sub各項目定義変換処理(wkstrDent, 45)

        wkstrDent = Split(mXml画面定義.Xml仕入先2, ",")
        sub各項目定義変換処理(wkstrDent, 46)

        wkstrDent = Split(mXml画面定義.Xml売価2込, ",")
        sub各項目定義変換処理(wkstrDent, 47)

        wkstrDent = Split(mXml画面定義.Xml売価2, ",")
        sub各項目定義変換処理(wkstrDent, 48)

        wkstrDent = Split(mXml画面定義.Xml原価2込, ",")
        sub各項目定義変換処理(wkstrDent, 49)

        wkstrDent = Split(mXml画面定義.Xml原価2, ",")
        sub各項目定義変換処理(wkstrDent, 50)

        wkstrDent = Split(mXml画面定義.Xml顧客単価1, ",")
        sub各項目定義変換処理(wkstrDent, 51)

        wkstrDent = Split(mXml画面定義.Xml顧客単価2, ",")
        sub各項目定義変換処理(wkstrDent, 52)

        wkstrDent = Split(mXml画面定義.Xml顧客単価3, ",")
        sub各項目定義変換処理(wkstrDent, 53)

        wkstrDent = Split(mXml画面定義.Xml最終売上, ",")
        sub各項目定義変換処理(wkstrDent, 54)

        wkstrDent = Split(mXml画面定義.Xml最初仕入, ",")
        sub各項目定義変換処理(wkstrDent, 55)

        wkstrDent = Split(mXml画面定義.Xml最終仕入, ",")
        sub各項目定義変換処理(wkstrDent, 56)

        wkstrDent = Split(mXml画面定義.Xmlカラー番, ",")
        sub各項目定義変換処理(wkstrDent, 57)

        wkstrDent = Split(mXml画面定義.Xmlサイズ番, ",")
        sub各項目定義変換処理(wkstrDent, 58)

        wkstrDent = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(wkstrDent, 59)

        wkstrDent = Split(mXml画面定義.Xml原価金額, ",")
        sub各項目定義変換処理(wkstrDent, 60)

        wkstrDent = Split(mXml画面定義.Xmlプレス, ",")
        sub各項目定義変換処理(wkstrDent, 61)

        wkstrDent = Split(mXml画面定義.Xml企画1, ",")
        sub各項目定義変換処理(wkstrDent, 62)

        wkstrDent = Split(mXml画面定義.Xml企画2, ",")
        sub各項目定義変換処理(wkstrDent, 63)

        wkstrDent = Split(mXml画面定義.Xml企画3, ",")
        sub各項目定義変換処理(wkstrDent, 64)

        wkstrDent = Split(mXml画面定義.Xml企画4, ",")
        sub各項目定義変換処理(wkstrDent, 65)

        wkstrDent = Split(mXml画面定義.Xml企画5, ",")
        sub各項目定義変換処理(wkstrDent, 66)

        wkstrDent = Split(mXml画面定義.Xml企画6, ",")
        sub各項目定義変換処理(wkstrDent, 67)

        wkstrDent = Split(mXml画面定義.Xml品番1, ",")
        sub各項目定義変換処理(wkstrDent, 68)

        wkstrDent = Split(mXml画面定義.Xml品番2, ",")
        sub各項目定義変換処理(wkstrDent, 69)

        wkstrDent = Split(mXml画面定義.Xml在庫数量, ",")
        sub各項目定義変換処理(wkstrDent, 70)

        wkstrDent = Split(mXml画面定義.Xml在庫下代, ",")
        sub各項目定義変換処理(wkstrDent, 71)

        wkstrDent = Split(mXml画面定義.Xml在庫上代, ",")
        sub各項目定義変換処理(wkstrDent, 72)

        wkstrDent = Split(mXml画面定義.Xml自由1, ",")
        sub各項目定義変換処理(wkstrDent, 73)

        wkstrDent = Split(mXml画面定義.Xml緊急登録, ",")
        sub各項目定義変換処理(wkstrDent, 74)

        wkstrDent = Split(mXml画面定義.Xml読込ファイル, ",")
        ' The file definitions use slots 101 to 103, which are above 80, so they set no enabled
        ' flag on gobjSyohn and do not touch the syohn enable table.
        sub各項目定義変換処理(wkstrDent, 101)

        wkstrDent = Split(mXml画面定義.Xml正常ファイル, ",")
        sub各項目定義変換処理(wkstrDent, 102)

        wkstrDent = Split(mXml画面定義.Xmlエラーファイル, ",")
        sub各項目定義変換処理(wkstrDent, 103)


        '帳票ヘッダー項目Data()
        wkstrDent = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header definition A is stored as header slot 0 and needs at least 31 parts.
        sub帳票ヘッダー項目定義変換処理(wkstrDent, 0)

        ' The printer name is taken whole, without splitting.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command string is split the same way, and its values land in command slots 1 upward.
        wkstrDent = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(wkstrDent)

        '自動実行は固定
        If gudtCommandData(1).mstrConnand = "1" Then
            gblnAutoRun = True
        End If

    End Sub

    ''' <summary>
    ''' Maps part 0 to strDummy, 1 to strName, 2 to intFlag, 3 to intColam, 4 to intCheck, 5 to
    ''' intNumeric, 6 to intZero, 7 to intByte and 8 to intNull. Numeric fields are converted
    ''' implicitly from text, so a non-numeric part throws. For example, "x,店舗,1,3,0,1,0,4,0" in
    ''' slot 2 gives flag 1 and column 3. The field becomes enabled, and gintMax_colam rises from 2
    ''' to 3 if it was 2.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt項目Data(intI).strDummy = strData(0)
        gudt項目Data(intI).strName = strData(1)
        gudt項目Data(intI).intFlag = strData(2)
        ' The enabled table is only written for slots up to 80; higher slots keep their definition
        ' data but have no enabled entry.
        If intI <= 80 Then
            ' Any flag other than zero enables the field, so a negative flag also counts as
            ' enabled here.
            gobjSyohn.mbln有効(intI) = (gudt項目Data(intI).intFlag <> 0)
        End If
        gudt項目Data(intI).intColam = strData(3)

        gudt項目Data(intI).intCheck = strData(4)
        gudt項目Data(intI).intNumeric = strData(5)
        gudt項目Data(intI).intZero = strData(6)
        gudt項目Data(intI).intByte = strData(7)
        gudt項目Data(intI).intNull = strData(8)

        ' Only a flag above zero lets the column raise the maximum. A field with flag -1 is
        ' therefore enabled above but never widens gintMax_colam. A field with flag 0 is skipped
        ' even if its column number is larger.
        If gudt項目Data(intI).intFlag > 0 And gudt項目Data(intI).intColam > gintMax_colam Then gintMax_colam = gudt項目Data(intI).intColam
    End Sub

    ''' <summary>
    ''' The position in the split array plus one gives the command slot, so part 0 goes to slot 1
    ''' and so on up to slot 5. Parts after the fifth are ignored, and slots with no matching part
    ''' keep their earlier values.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim X As Integer

        ' The loop bound comes from the array itself, so a short command string stops early
        ' instead of reading past the end.
        For X = 0 To strData.GetUpperBound(0)
            Select Case X
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next X

    End Sub

    ''' <summary>
    ''' Copies parts 1 to 30 into header names 1 to 30 of the given slot; part 0 is skipped like the
    ''' dummy field of item definitions.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub

    ''' <summary>
    ''' Each table gets its key columns here before any Fnc*_Check lookup runs. Calling this twice
    ''' on the same tables makes Columns.Add fail, because the key column names already exist.
    ''' </summary>
    Private Sub SubDataTable_set()

        SubDataTable_Tenpo()

        SubDataTable_bumon()

        SubDataTable_maker()

        SubDataTable_Class()

        SubDataTable_Siire()

        SubDataTable_Hinban()

        SubDataTable_Tanto()

        SubDataTable_Sname()

    End Sub

    ''' <summary>
    ''' All the loaders follow the same pattern. Add the key column, make it the primary key, set
    ''' the company on the master object, then let fncSQL_DataTable_Index_Get fill the table. The
    ''' key has to be set before loading so that rows can later be found by code.
    ''' </summary>
    Private Sub SubDataTable_Tenpo()

        Dim PCOLS0(0) As DataColumn

        PCOLS0(0) = gdtbTenpo.Columns.Add("CD", GetType(Integer))

        gdtbTenpo.PrimaryKey = PCOLS0

        With gobjTenpo

            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbTenpo)

        End With

    End Sub
    Private Sub SubDataTable_bumon()

        Dim PCOLS0(0) As DataColumn

        ' Departments are keyed by a single Integer code.
        PCOLS0(0) = gdtbBumon.Columns.Add("CD", GetType(Integer))

        gdtbBumon.PrimaryKey = PCOLS0

        With gobjBumon

            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbBumon)

        End With

    End Sub
    ''' <summary>
    ''' Makers are keyed the same way as stores and departments.
    ''' </summary>
    Private Sub SubDataTable_maker()

        Dim PCOLS0(0) As DataColumn

        PCOLS0(0) = gdtbMaker.Columns.Add("CD", GetType(Integer))

        gdtbMaker.PrimaryKey = PCOLS0

        With gobjMaker

            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbMaker)

        End With

    End Sub
    ''' <summary>
    ''' Classes use the same single Integer key.
    ''' </summary>
    Private Sub SubDataTable_Class()

        Dim PCOLS0(0) As DataColumn

        PCOLS0(0) = gdtbClass.Columns.Add("CD", GetType(Integer))

        gdtbClass.PrimaryKey = PCOLS0

        With gobjClass

            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbClass)

        End With

    End Sub
    ''' <summary>
    ''' Suppliers use the same single Integer key.
    ''' </summary>
    Private Sub SubDataTable_Siire()

        Dim PCOLS0(0) As DataColumn

        PCOLS0(0) = gdtbSiire.Columns.Add("CD", GetType(Integer))

        gdtbSiire.PrimaryKey = PCOLS0

        With gobjSiire

            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbSiire)

        End With

    End Sub
    ''' <summary>
    ''' Item numbers use a two-part key, an Integer maker code plus a String item number, so lookups
    ''' must pass both values in that order.
    ''' </summary>
    Private Sub SubDataTable_Hinban()

        Dim PCOLS0(1) As DataColumn

        PCOLS0(0) = gdtbHinban.Columns.Add("MAKER", GetType(Integer))
        PCOLS0(1) = gdtbHinban.Columns.Add("HINBAN", GetType(String))

        gdtbHinban.PrimaryKey = PCOLS0

        With gobjHinban

            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbHinban)

        End With

    End Sub
    ''' <summary>
    ''' Staff codes are keyed as Long rather than Integer, so lookups here should pass a
    ''' Long-compatible key.
    ''' </summary>
    Private Sub SubDataTable_Tanto()

        Dim PCOLS0(0) As DataColumn

        PCOLS0(0) = gdtbTanto.Columns.Add("CD", GetType(Long))

        gdtbTanto.PrimaryKey = PCOLS0

        With gobjTanto

            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbTanto)

        End With

    End Sub
    ''' <summary>
    ''' Names use a two-part Integer key of main and sub code.
    ''' </summary>
    Private Sub SubDataTable_Sname()

        Dim PCOLS0(1) As DataColumn

        PCOLS0(0) = gdtbSname.Columns.Add("Main", GetType(Integer))
        PCOLS0(1) = gdtbSname.Columns.Add("Sub", GetType(Integer))

        gdtbSname.PrimaryKey = PCOLS0

        With gobjSname

            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbSname)

        End With

    End Sub

    ''' <summary>
    ''' Returns True at once for code 0, treating it as "not given" and doing no lookup. Any other
    ''' code is looked up by primary key: code 5 with no row whose CD is 5 gives False. A match
    ''' gives True.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean

        FncTenpo_Check = True

        Dim typRow As DataRow
        Dim aryKEY(0) As Object

        ' Skipping the lookup for zero means a blank store code always passes; to reject zero, add
        ' a test before this point.
        If intCD <> 0 Then

            aryKEY(0) = intCD

            typRow = gdtbTenpo.Rows.Find(aryKEY)
            If typRow Is Nothing Then
                FncTenpo_Check = False
            End If


        End If

    End Function

    ''' <summary>
    ''' Same rule as the store check, against the department table: 0 passes, and any other code
    ''' must exist.
    ''' </summary>
    Private Function FncBumon_Check(ByVal intCD As Integer) As Boolean

        FncBumon_Check = True

        Dim typRow As DataRow
        Dim aryKEY(0) As Object

        If intCD <> 0 Then

            aryKEY(0) = intCD

            typRow = gdtbBumon.Rows.Find(aryKEY)
            If typRow Is Nothing Then
                FncBumon_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Same rule against the maker table: 0 passes, and any other code must exist.
    ''' </summary>
    Private Function FncMaker_Check(ByVal intCD As Integer) As Boolean

        FncMaker_Check = True

        Dim typRow As DataRow
        Dim aryKEY(0) As Object

        If intCD <> 0 Then

            aryKEY(0) = intCD

            typRow = gdtbMaker.Rows.Find(aryKEY)
            If typRow Is Nothing Then
                FncMaker_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Same rule against the class table: 0 passes, and any other code must exist.
    ''' </summary>
    Private Function FncClass_Check(ByVal intCD As Integer) As Boolean

        FncClass_Check = True

        Dim typRow As DataRow
        Dim aryKEY(0) As Object

        If intCD <> 0 Then

            aryKEY(0) = intCD

            typRow = gdtbClass.Rows.Find(aryKEY)
            If typRow Is Nothing Then
                FncClass_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Same rule against the supplier table: 0 passes, and any other code must exist. Like the
    ''' others, it depends on SubDataTable_Siire having set the key.
    ''' </summary>
    Private Function FncSiire_Check(ByVal intCD As Integer) As Boolean

        FncSiire_Check = True

        Dim typRow As DataRow
        Dim aryKEY(0) As Object

        If intCD <> 0 Then

            aryKEY(0) = intCD

            typRow = gdtbSiire.Rows.Find(aryKEY)
            If typRow Is Nothing Then
                FncSiire_Check = False
            End If


        End If

    End Function
End Class
