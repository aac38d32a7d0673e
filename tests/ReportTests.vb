''' <summary>Error list display, print, PDF and CSV (F5–F8) and the report's rules.</summary>
<Collection("form")>
Public Class ReportTests

    Private Const BadRow As String = "1,4901234567890,10,0,JAN誤り,ｼﾞｬﾝ,2,0,1000,500,1200,0,0,0,0"

    ''' <summary>
    ''' This resets the masters itself, because ReportTests has no constructor that does so.
    ''' </summary>
    Private Shared Function ReadWithOneError() As ProductImportForm
        ReadTests.SetUpMasters()
        ReadTests.WriteCsv(ReadTests.GoodRows(0), BadRow)
        Return StartAndRead()
    End Function

    Private Shared Function StartAndRead() As ProductImportForm
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        Return frm
    End Function

    'F6 で印字し、プリンターの出力ファイルを読む
    Private Shared Function Print(ByVal frm As ProductImportForm) As String
        ' The old PRINT folder is removed first, so the only PRN1_ file found is this print's
        ' output. Indexing (0) fails if printing wrote nothing.
        Dim printDir As String = Path.Combine(Application.StartupPath, "PRINT")
        If Directory.Exists(printDir) Then Directory.Delete(printDir, True)
        PressKey(frm, 6)
        Return File.ReadAllText(Directory.GetFiles(printDir, "PRN1_*.txt")(0))
    End Function

    <Fact>
    Public Sub Print_WritesOnlyErrorRowsWithHeadingsAndMessages()
        Dim frm As ProductImportForm = ReadWithOneError()
        Dim text As String = Print(frm)
        Assert.Equal("印刷が終了しました。", frm.CntFP.mcntFPstrMsg)
        Assert.Contains("Z215QMAX商品取込エラーリスト", text)
        Assert.Contains("ライン", text)
        Assert.Contains("JAN誤り", text)
        Assert.DoesNotContain("醤油", text)
        ' The line number, store, department and JAN are laid out in fixed-width columns, so this
        ' exact spacing is part of the layout.
        Assert.Contains("2     1     10    4901234567890", text)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub View_ShowsTheErrorListUntilF1()
        Dim frm As ProductImportForm = ReadWithOneError()
        Dim text As String = Nothing
        Answer(Sub(f)
                   Dim rpt As mFrmRptPrint = CType(f, mFrmRptPrint)
                   Pump()
                   text = rpt.Viewer1.Controls(0).Text
                   ' F1 on the viewer closes it, which the check that no viewer form stays open
                   ' confirms.
                   rpt.CntFP.cntFkey_Down_Chk(1)
               End Sub)
        PressKey(frm, 5)
        Assert.Contains("Z215QMAX商品取込エラーリスト", text)
        Assert.Contains("JAN誤り", text)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is mFrmRptPrint)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Pdf_WritesTheErrorListToTheChosenFile()
        Dim frm As ProductImportForm = ReadWithOneError()
        ' The default button accepts the suggested file, which ends up at the path checked below.
        Answer(Sub(f) f.AcceptButton.PerformClick())
        PressKey(frm, 7)
        Assert.Equal("ＰＤＦ書出し処理が終了しました。", frm.CntFP.mcntFPstrMsg)
        Dim pdf As String = Path.Combine(WorkDir, "PDF", "Z215QMAX商品取込_QM1272.PDF")
        ' pdftotext must be on PATH. With -layout it keeps column order, and "-" sends the text to
        ' standard output.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8})
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Assert.Contains("Z215QMAX商品取込エラーリスト", text)
        ' The pattern allows any run of spaces, because pdftotext's spacing is not fixed.
        Assert.Matches("2 +1 +10 +4901234567890 +JAN誤り", text)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Csv_WritesTitleHeadingAndErrorRowsOrSaysWhyNot()
        Dim frm As ProductImportForm = ReadWithOneError()
        Dim csv As String = Path.Combine(WorkDir, "CSV", "Z215QMAX商品取込_QM1272.csv")
        Answer(Sub(f) f.AcceptButton.PerformClick())
        PressKey(frm, 8)
        Assert.Equal("ＣＳＶ書出し処理が終了しました。", frm.CntFP.mcntFPstrMsg)
        Dim lines As String() = File.ReadAllLines(csv)
        ' The file holds a title, a heading and the single error row; good rows are not written.
        Assert.Equal(3, lines.Length)
        Assert.Equal("Z215QMAX商品取込(QM1272)", lines(0))
        Assert.StartsWith("ライン,店舗,部門,商品,商品名称,,エラー内容", lines(1))
        Assert.StartsWith("2,1,10,4901234567890,JAN誤り,", lines(2))

        ' Holding the file with FileShare.None makes the export stop with the already-open
        ' message.
        Using fs As New FileStream(csv, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Answer(Sub(f) f.AcceptButton.PerformClick())
            PressKey(frm, 8)
        End Using
        Assert.Equal("ＣＳＶファイルはもう開かれているので中止します。", frm.CntFP.mcntFPstrMsg)
        Answer(Sub(f) f.CancelButton.PerformClick())
        PressKey(frm, 8)
        Assert.Equal("ＣＳＶ書出し処理を中止します。", frm.CntFP.mcntFPstrMsg)
        ' Still three lines, so neither the locked attempt nor the cancelled one changed the file.
        Assert.Equal(3, File.ReadAllLines(csv).Length)
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Report_HidesStoreDepartmentAndPageNumberBySettings()
        ReadTests.SetUpMasters()
        ' Setting the 店舗 and 部門 flags to 0000 drops those columns. XmlTotalPage 1 swaps the page
        ' number for the total form. The settings file is Shift_JIS, so it is read and written
        ' back in that encoding.
        EditDefinition(Function(s) s.Replace("店舗,0001,001", "店舗,0000,001").Replace("部門,0001,003", "部門,0000,003"))
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim ini As String = Path.Combine(IniDir, "初期設定.xml")
        File.WriteAllText(ini, File.ReadAllText(ini, sjis).Replace("<XmlTotalPage>0<", "<XmlTotalPage>1<"), sjis)
        ReadTests.WriteCsv(BadRow)
        Dim frm As ProductImportForm = StartAndRead()
        Dim text As String = Print(frm)
        ' The line number is followed directly by the JAN, which shows both columns are gone.
        Assert.Matches("(?m)^1 +4901234567890 +JAN誤り", text)
        Assert.DoesNotContain("店舗", text)
        Assert.DoesNotContain("部門", text)
        Assert.DoesNotContain("頁", text)
        Assert.Matches("/ 全 +1", text)
        CloseForm(frm)
    End Sub
End Class
