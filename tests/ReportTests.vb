''' <summary>Error list print (F6): job 6 and the report's rules.</summary>
<Collection("form")>
Public Class ReportTests

    <Fact>
    Public Sub Print_WritesOnlyErrorRowsWithHeadingsAndMessages()
        ReadTests.SetUpMasters()
        Dim printDir As String = Path.Combine(Application.StartupPath, "PRINT")
        If Directory.Exists(printDir) Then Directory.Delete(printDir, True)
        ReadTests.WriteCsv(ReadTests.GoodRows(0), "1,4901234567890,10,0,JAN誤り,ｼﾞｬﾝ,2,0,1000,500,1200,0,0,0,0")
        Dim frm As ProductImportForm = StartForm()
        PressKey(frm, 10)
        PressKey(frm, 6)
        Assert.Equal("印刷が終了しました。", frm.CntFP.mcntFPstrMsg)
        Dim text As String = File.ReadAllText(Directory.GetFiles(printDir, "PRN1_*.txt")(0))
        Assert.Contains("Z215QMAX商品取込エラーリスト", text)
        Assert.Contains("ライン", text)
        Assert.Contains("JAN誤り", text)
        Assert.DoesNotContain("醤油", text)
        Assert.Contains("2     1     10    4901234567890", text)
        CloseForm(frm)
    End Sub
End Class
