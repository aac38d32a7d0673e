''' <summary>Tax in and out with each rounding type, the JAN check digit, and the definition change.</summary>
<Collection("form")>
Public Class RuleTests

    <Theory>
    <InlineData(0, 0, 105, 113)>
    <InlineData(1, 0, 101, 110)>
    <InlineData(2, 0, 109, 117)>
    <InlineData(0, 2, 105, 113.4)>
    Public Sub Tax_InAndOutRoundTheTaxByTypeAndDecimals(ByVal intType As Integer, ByVal intKeta As Integer, ByVal decOut As Decimal, ByVal decIn As Decimal)
        ' The tax is rounded, not the price. For example, 101 at 8% gives tax 8.08, which type 1
        ' raises to 9 for 110. 109 gives 8.72, which type 2 cuts to 8 for 117. Going back,
        ' 110×8/108 is 8.15, which type 1 raises to 9, giving 101. With two decimals, 105 keeps
        ' tax 8.40, giving 113.4.
        Dim tax As New cls共通TAX.mcls共通TAX With {.mintInType = intType, .mintInKeta = intKeta, .mintTAX = 8}
        tax.mdecTAXOutData = decOut
        tax.subTAXIN()
        Assert.Equal(decIn, tax.mdecTAXInData)
        tax.mdecTAXInData = decIn
        tax.subTAXOut()
        Assert.Equal(decOut, tax.mdecTAXOutData)
    End Sub

    <Theory>
    <InlineData(4901234567894L, True)>
    <InlineData(4901234567890L, False)>
    <InlineData(49000000008L, False)>
    <InlineData(490000000009L, True)>
    <InlineData(0L, True)>
    Public Sub Jan_CheckDigitIsGs1Modulus10(ByVal lngJan As Long, ByVal blnOK As Boolean)
        ' For 4901234567894, weights 3,1,3… are applied from the right over 490123456789, and the
        ' sum is 126, so the check digit is 10−6=4. Shorter numbers are weighted the same way from
        ' the right: 49000000008 gives 31, so 8 fails where 9 is expected, and 0 passes.
        Assert.Equal(blnOK, New clsJAN.mclsJAN With {.mlngInJAN = lngJan}.fncＪＡＮ_Chk())
    End Sub

    <Fact>
    Public Sub DefinitionChange_SavesAndNextReadFollowsIt()
        ResetFiles()
        Dim newData As String = Path.Combine(WorkDir, "DATA2")
        Directory.CreateDirectory(newData)
        File.WriteAllText(Path.Combine(newData, "ZPLU_CSV.CSV"), "1,4901234567894,10,0,醤油,ｼｮｳﾕ,2,0,1000,500,1200,0,0,0,0" & vbCrLf)
        Dim frm As ProductImportForm = StartForm()

        'F9 は変更できない
        Answer(Sub(f)
                   ' The screen opened by F9 has a read-only grid.
                   Assert.True(Control(Of DataGridView)(f, "grd定義").ReadOnly)
                   CType(f, FrQM1272_変更).CntFP.cntFkey_Down_Chk(12)
                   CType(f, FrQM1272_変更).CntFP.cntFkey_Down_Chk(1)
               End Sub)
        PressKey(frm, 9)
        '読込フォルダと漢字の列を変えて F12
        Answer(Sub(f)
                   Dim grd As DataGridView = Control(Of DataGridView)(f, "grd定義")
                   For Each row As DataGridViewRow In grd.Rows
                       If CStr(row.Cells(0).Value) = "読込ファイル" Then row.Cells(1).Value = newData
                       If CStr(row.Cells(0).Value) = "漢字" Then row.Cells(4).Value = "006"
                   Next
                   CType(f, FrQM1272_変更).CntFP.cntFkey_Down_Chk(12)
               End Sub)
        ' Key 21 opens the same grid for editing. The new folder and kanji column 006 make the
        ' next read take the half-width kana field as the name.
        PressKey(frm, 21)
        Assert.Contains(newData & ",ZPLU_CSV.CSV", File.ReadAllText(DefFile, Text.Encoding.GetEncoding("Shift_JIS")))
        ' The read-path box follows the saved definition at once.
        Assert.Equal(newData & "\ZPLU_CSV.CSV", frm.txtRead_File.Text)
        PressKey(frm, 10)
        Assert.Equal("ｼｮｳﾕ", gudtSYOHN(1).mstrNM)
        CloseForm(frm)
    End Sub
End Class
