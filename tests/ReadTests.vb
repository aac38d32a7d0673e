''' <summary>Read (F10), operator change (Shift+F1) and settings screen (Shift+F5).</summary>
<Collection("form")>
Public Class ReadTests

    ''' <summary>
    ''' Both rows pass every check: store 1, department 10, a valid JAN check digit, and tax kind 2
    ''' or 12 in the seventh field. ReportTests and StartTests reuse them, so editing these rows
    ''' changes the counts asserted there.
    ''' </summary>
    Public Shared ReadOnly GoodRows As String() = {
        "1,4901234567894,10,0,醤油,ｼｮｳﾕ,2,0,1000,500,1200,0,0,0,0",
        "2,4900000000023,10,0,外税,ｿﾄ,12,0,1100,550,1200,0,0,0,0"}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test in this class starts from the same
    ''' masters.
    ''' </summary>
    Public Sub New()
        SetUpMasters()
    End Sub

    ''' <summary>
    ''' ReportTests and StartTests call this too. It leaves only operator 1, with password 0 and
    ''' level 1. It also leaves store codes 1 and 2, department 10 and one tax row. Every other
    ''' store, department or operator code in a row therefore fails its master check, and sname_mst
    ''' starts empty.
    ''' </summary>
    Public Shared Sub SetUpMasters()
        ResetFiles()
        Sql("DELETE FROM tenpo_mst; DELETE FROM sname_mst; DELETE FROM bumon_mst; DELETE FROM tax_mst; DELETE FROM syohn; DELETE FROM syohn_send;" &
            "DELETE FROM tanto_mst WHERE cd <> 1; UPDATE tanto_mst SET name = '本部 担当', password = 0, level = 1 WHERE cd = 1;" &
            "UPDATE system_mst SET hasu = 0;" &
            "INSERT INTO tenpo_mst VALUES (1,1,'本店'),(1,2,'駅前店'); INSERT INTO bumon_mst VALUES (1,10,'食品',1,0);" &
            "INSERT INTO tax_mst VALUES (1,1,20191001,8,10)")
    End Sub

    ''' <summary>
    ''' Rows are joined with CRLF and the last one is also ended with CRLF. Each call overwrites the
    ''' whole file, so a later call replaces the earlier rows rather than adding to them.
    ''' </summary>
    Public Shared Sub WriteCsv(ParamArray rows As String())
        File.WriteAllText(Path.Combine(WorkDir, "DATA", "ZPLU_CSV.CSV"), String.Join(vbCrLf, rows) & vbCrLf)
    End Sub

    <Fact>
    Public Sub Read_ChecksEveryRowAndWorksOutPrices()
        ' The first and last rows are good, and each row between them breaks one rule, in the
        ' order of the expected errors below. Those rules are a blank store, a non-numeric
        ' department, store 0, a 30-character kanji name, store 99, department 20, a wrong JAN
        ' check digit (reported for both product and sub-product) and tax kind 5.
        WriteCsv(GoodRows(0), ",4900000000016,10,0,空店舗,ｶﾗ,2,0,1000,500,1200,0,0,0,0",
                 "1,4900000000023,X,0,部門文字,ﾌﾞﾓﾝ,2,0,1000,500,1200,0,0,0,0",
                 "0,4900000000030,10,0,店舗ゼロ,ｾﾞﾛ,2,0,1000,500,1200,0,0,0,0",
                 "1,4900000000016,10,0," & New String("長"c, 30) & ",ﾅｶﾞｲ,2,0,1000,500,1200,0,0,0,0",
                 "99,4900000000016,10,0,店なし,ﾐｾ,2,0,1000,500,1200,0,0,0,0",
                 "1,4900000000016,20,0,部門なし,ﾌﾞﾓﾝ,2,0,1000,500,1200,0,0,0,0",
                 "1,4901234567890,10,0,JAN誤り,ｼﾞｬﾝ,2,0,1000,500,1200,0,0,0,0",
                 "1,4900000000030,10,0,税誤り,ｾﾞｲ,5,0,1000,500,1200,0,0,0,0",
                 GoodRows(1))
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        Assert.Equal("2", frm.lblOK_Co.Text)
        Assert.Equal("8", frm.lblNG_Co.Text)
        ' gudtSYOHN is indexed from 1 by file line, and Trim drops the padding around each stored
        ' error text.
        Dim errs As String() = Enumerable.Range(1, 10).Select(Function(i) gudtSYOHN(i).mstrErr.Trim()).ToArray()
        Assert.Equal({"", ",店舗(Nu)", ",部門(N)", ",店舗(Z)", ",商品名漢字(B)", ",店舗(99)", ",部門(20)",
                      ",商品(4901234567890),サブ商品(4901234567890)", ",税(売上)(C)", ""}, errs)
        '税10%: 内税の売価込と原価込(2桁)、12は外税
        Assert.Equal(1100D, gudtSYOHN(1).mdecUKINS)
        Assert.Equal(5.5D, gudtSYOHN(1).mdecDKINS)
        ' Row 10 has tax kind 12, so its sale price is stored as read, 1000, with no tax added.
        Assert.Equal(1000D, gudtSYOHN(10).mdecUKIN)
        ' With error rows present, keys 5, 8 and 12 are on and read (10) is off. The same form
        ' cannot read again until key 3 is pressed.
        Assert.True(frm.CntFP.mcntFPintF_FUNC(5) And frm.CntFP.mcntFPintF_FUNC(8) And frm.CntFP.mcntFPintF_FUNC(12))
        Assert.False(frm.CntFP.mcntFPintF_FUNC(10))
        PressKey(frm, 3)
        Assert.True(frm.CntFP.mcntFPintF_FUNC(10))
        Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
        'F3 で読込ファイルの保持が解け、書き直したファイルを読める
        WriteCsv(GoodRows(0))
        ' The one-row file gives counts of 1 and 0, so a new read replaces the earlier counts
        ' rather than adding to them.
        PressKey(frm, 10)
        Assert.Equal("1", frm.lblOK_Co.Text)
        Assert.Equal("0", frm.lblNG_Co.Text)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Read_KeysFollowTheCountsAndTooFewColumnsStops()
        WriteCsv(GoodRows(0))
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        ' With no error rows, key 5 stays off while key 12 is on: the error-list keys follow the
        ' NG count.
        Assert.False(frm.CntFP.mcntFPintF_FUNC(5))
        Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
        CloseForm(frm)

        ' The three-field row stops the read, so only two rows are stored and the third good row
        ' is never reached. The short row carries its field count in the error. Read stays on, so
        ' a corrected file can be read without pressing key 3.
        WriteCsv(GoodRows(0), "1,2,3", GoodRows(1))
        frm = StartForm()
        PressKey(frm, 10)
        Assert.Equal(2, gudtSYOHN.Length - 1)
        Assert.Contains("全体長(3)", gudtSYOHN(2).mstrErr)
        Assert.True(frm.CntFP.mcntFPintF_FUNC(10))
        WriteCsv(GoodRows)
        PressKey(frm, 10)
        Assert.Equal("2", frm.lblOK_Co.Text)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Read_DateAndMasterChecksFollowTheDefinition()
        ' sname_mst was emptied in setup, so this row makes 3 the only 酒級 value that exists.
        Sql("INSERT INTO sname_mst VALUES (1, 21, 3, '一級')")
        ' Each replacement switches on one definition line and points it at appended fields 16, 17
        ' and 18. The search text must match the definition file exactly, or the line stays off.
        EditDefinition(Function(s) s.Replace("最終売上,0000,000,00000", "最終売上,0001,016,00001").Replace("酒級,0000,000,00000", "酒級,0001,017,00001") _
                           .Replace(" 品番,0000,000,00000,000", " 品番,0001,018,00000,002"))
        ' Row 1 carries 30 February (not a date) and row 2 carries 酒級 4, which is not in the
        ' master. Row 3 has date 0 and a non-numeric 品番, and it must pass.
        WriteCsv(GoodRows(0) & ",20240230,3,1", GoodRows(0) & ",20240229,4,1", GoodRows(0) & ",0,3,AB-1")
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        Assert.Equal(",最終売上(DATE)", gudtSYOHN(1).mstrErr.Trim())
        Assert.Equal(",酒級(4)", gudtSYOHN(2).mstrErr.Trim())
        ' mintERR 0 shows that date 0 is accepted as no date.
        Assert.Equal(0, gudtSYOHN(3).mintERR)
        '品番は数値か文字
        Assert.Equal("AB-1", gudtSYOHN(3).mstrHINBAN)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub OperatorChange_AsksPasswordAndReopensPickerWhenWrong()
        ' Operator 7 has password 55 and level 3. Picking list index 1 selects it, the second of
        ' the two operators left.
        Sql("INSERT INTO tanto_mst VALUES (1, 7, '店 担当', 55, 3)")
        Dim frm As ProductImportForm = StartForm()
        Dim pick As Action(Of Form) = Sub(f)
                                          Control(Of ListBox)(f, "lstMaster").SelectedIndex = 1
                                          Control(Of Button)(f, "btnOK").PerformClick()
                                      End Sub
        Dim typePassword = Function(p As String) New Action(Of Form)(Sub(f)
                                                                         Control(Of TextBox)(f, "txtPassWord").Text = p
                                                                         Control(Of Button)(f, "btnOK").PerformClick()
                                                                     End Sub)
        ' The answers serve, in order, the picker, the password box given a wrong value, and the
        ' picker shown again, which is cancelled.
        Answer(pick) : Answer(typePassword("9"))
        Answer(Sub(f) Control(Of Button)(f, "btnCancel").PerformClick())
        PressKey(frm, 13)
        Assert.Contains("パスワードが違います。担当者入力できません", Messages)
        ' Header slot 9 still shows operator 1, so a failed change leaves the operator as it was.
        Assert.Equal("本部 担当", frm.CntHP.mcntHP_NAME(9))

        Answer(pick) : Answer(typePassword("55"))
        PressKey(frm, 13)
        ' Slot 8 shows the operator code padded to five digits.
        Assert.Equal("00007", frm.CntHP.mcntHP_NAME(8))
        Assert.Equal("店 担当", frm.CntHP.mcntHP_NAME(9))
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub SettingsScreen_ClosesOnWrongSuperPasswordAndStaysOnRight()
        Dim frm As ProductImportForm = StartForm()
        Dim stayed As Boolean
        ' "1" is not the settings password, so the settings screen is never shown.
        Answer(Sub(f)
                   Control(Of TextBox)(f, "txtPassWord").Text = "1"
                   Control(Of Button)(f, "btnOK").PerformClick()
               End Sub)
        PressKey(frm, 17)
        Assert.Contains("パスワードが違います。処理を終了します。", Messages)

        Answer(Sub(f)
                   Control(Of TextBox)(f, "txtPassWord").Text = "1234"
                   Control(Of Button)(f, "btnOK").PerformClick()
               End Sub)
        ' With "1234" accepted, the next form is the settings screen. The handler records its type
        ' and presses its F1.
        Answer(Sub(f)
                   stayed = TypeOf f Is FrmQM1272_設定
                   CType(f, FrmQM1272_設定).CntFP.cntFkey_Down_Chk(1)
               End Sub)
        PressKey(frm, 17)
        Assert.True(stayed)
        CloseForm(frm)
    End Sub
End Class
