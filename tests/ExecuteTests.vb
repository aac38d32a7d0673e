''' <summary>Execute (F12), store selection, auto-run and backup clean-up.</summary>
<Collection("form")>
Public Class ExecuteTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the masters are reset before every test.
    ''' </summary>
    Public Sub New()
        ReadTests.SetUpMasters()
    End Sub

    <Fact>
    Public Sub Execute_WritesNewAndChangedProductsLogsLinesAndDeletesReadFile()
        ' With a product for store 2 already present, the second good row becomes a change rather
        ' than a new product.
        Sql("INSERT INTO syohn (kaisya, tenpo, cd, nm, kikaku, ukin) VALUES (1, 2, 4900000000023, '旧名', '規格', 1)")
        ' The middle row is expected to be rejected: the NG log's first line must start with
        ' エラー,2.
        ReadTests.WriteCsv(ReadTests.GoodRows(0), "1,4901234567890,10,0,JAN誤り,ｼﾞｬﾝ,2,0,1000,500,1200,0,0,0,0", ReadTests.GoodRows(1))
        Dim frm As ProductImportForm = StartForm()
        ' F10 reads the file and F12 executes; F12 works on what F10 has read.
        PressKey(frm, 10)
        PressKey(frm, 12)
        Assert.Contains("実行処理を終了しました。", Messages)
        ' Ordering by tenpo puts the new store 1 product at row 0 and the changed store 2 product
        ' at row 1.
        Dim dt As DataTable = Query("SELECT tenpo, cd, nm, kikaku, ukin, ukins, tnmtno, pgmid FROM syohn ORDER BY tenpo")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("醤油", dt.Rows(0)("nm"))
        Assert.Equal(1100D, CDec(dt.Rows(0)("ukins")))
        '変更は定義で有効な列だけ（規格は無効）
        Assert.Equal("外税", dt.Rows(1)("nm"))
        Assert.Equal("規格", dt.Rows(1)("kikaku"))
        Assert.Equal(1000D, CDec(dt.Rows(1)("ukin")))
        Assert.Equal("QM1272", dt.Rows(1)("pgmid"))
        ' Both written products, new and changed, are queued as unsent.
        Assert.Equal(2L, Query("SELECT count(*) FROM syohn_send WHERE sent = 0").Rows(0)(0))
        Dim okLines As String() = File.ReadAllLines(gstrOKFile)
        Assert.Equal(2, okLines.Length)
        ' The OK log holds one line per good row; row 3 is the second good one.
        Assert.StartsWith("正常,3,", okLines(1))
        Assert.StartsWith("エラー,2,", File.ReadAllLines(gstrNGFile)(0))
        ' After execution the read file no longer exists.
        Assert.False(File.Exists(gstrReadFile))
        Assert.Equal("2", frm.lblTouroku_Co.Text)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Execute_BoxesDecideNewAgainstChanged()
        Sql("INSERT INTO syohn (kaisya, tenpo, cd, nm) VALUES (1, 2, 4900000000023, '旧名')")
        ReadTests.WriteCsv(ReadTests.GoodRows)
        Dim frm As ProductImportForm = StartForm()
        ' With chkUPDATE unticked, the existing store 2 product keeps its old name. Only the new
        ' product is inserted and queued.
        frm.chkUPDATE.Checked = False
        PressKey(frm, 10)
        PressKey(frm, 12)
        Assert.Equal("旧名", Query("SELECT nm FROM syohn WHERE tenpo = 2").Rows(0)(0))
        Assert.Equal(1L, Query("SELECT count(*) FROM syohn WHERE tenpo = 1").Rows(0)(0))
        Assert.Equal(1L, Query("SELECT count(*) FROM syohn_send").Rows(0)(0))
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub StoreSelection_WithoutStoreColumnWritesEachTickedStore()
        ' With this entry of the definition edited, the test expects F12 to refuse until target
        ' stores are chosen.
        EditDefinition(Function(s) s.Replace("店舗,0001,001", "店舗,0000,001"))
        ReadTests.WriteCsv(ReadTests.GoodRows(0))
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        PressKey(frm, 12)
        Assert.Contains("対象店舗が設定されていません。", Messages)

        ' The answer is queued before the dialog opens. The harness timer applies it to the next
        ' modal form that is not a message box, ticking the first two stores and pressing OK.
        Answer(Sub(f)
                   Dim chk As CheckedListBox = Control(Of CheckedListBox)(f, "chkTenpo")
                   chk.SetItemChecked(0, True)
                   chk.SetItemChecked(1, True)
                   Control(Of Button)(f, "btnOK").PerformClick()
               End Sub)
        ' OnClick is protected, so it is called through reflection to act as a click on lblTenpo.
        frm.lblTenpo.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.lblTenpo, {EventArgs.Empty})
        ' Pumping lets the timer tick, answer the dialog and let it close.
        Pump()
        Assert.Equal("本店,駅前店,", frm.lblTenpoNM.Text)
        PressKey(frm, 12)
        ' The CSV has no store, so one product row is written for each of the two ticked stores.
        Assert.Equal(2L, Query("SELECT count(*) FROM syohn WHERE cd = 4901234567894").Rows(0)(0))
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub AutoRun_ReadsExecutesLogsAndEnds()
        ' The program is copied to its own folder so that the separate process finds the INI
        ' folder beside it.
        Dim prog As String = Path.Combine(WorkDir, "prog")
        Directory.CreateDirectory(prog)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(prog, Path.GetFileName(f)))
        Next
        My.Computer.FileSystem.CopyDirectory(IniDir, Path.Combine(prog, "INI"))
        '期限切れのバックアップは起動時に削除
        Dim oldBackup As String = Path.Combine(WorkDir, "BACK", "OK_商品File_" & Format(Today.AddDays(-31), "yyyyMMdd") & ".csv")
        Dim newBackup As String = Path.Combine(WorkDir, "BACK", "OK_商品File_" & Format(Today.AddDays(-29), "yyyyMMdd") & ".csv")
        File.WriteAllText(oldBackup, "") : File.WriteAllText(newBackup, "")
        ReadTests.WriteCsv(ReadTests.GoodRows)

        ' The argument 1 starts the automatic run. MONO_IOMAP=all makes Mono ignore case and
        ' backslashes in file paths.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(prog, "QM1272.exe") & """ 1") With {.UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            ' The assertion fails if the process has not ended within 90 seconds.
            Assert.True(p.WaitForExit(90000))
        End Using
        Assert.Equal(2L, Query("SELECT count(*) FROM syohn").Rows(0)(0))
        Assert.False(File.Exists(oldBackup))
        Assert.True(File.Exists(newBackup))
        ' Only the first file in the LOG folder is read.
        Dim log As String = File.ReadAllText(Directory.GetFiles(Path.Combine(WorkDir, "LOG"))(0))
        Assert.Contains("自動実行開始しました。", log)
        Assert.Contains("自動実行終了しました。", log)
    End Sub
End Class
