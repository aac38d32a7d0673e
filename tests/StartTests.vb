<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Start, the F-key panel, cancel, settings screen and exit.</summary>
<Collection("form")>
Public Class StartTests

    ''' <summary>
    ''' Each test starts from the masters that ReadTests sets up.
    ''' </summary>
    Public Sub New()
        ReadTests.SetUpMasters()
    End Sub

    <Fact>
    Public Sub Start_ShowsHeaderFromDefinitionSettingsAndOperator()
        Dim frm As ProductImportForm = StartForm()
        ' The header slots checked include the program name (0), the version (2), the operator
        ' code (8) and the operator name (9).
        Dim hp As cntHaedPanel.cntHeadPanel = frm.CntHP
        Assert.Equal("Z215QMAX商品取込", hp.mcntHP_NAME(0))
        Assert.Equal("本部 商品管理", hp.mcntHP_NAME(1))
        Assert.StartsWith("Ver ", hp.mcntHP_NAME(2))
        Assert.Equal("1", hp.mcntHP_NAME(4))
        Assert.Equal("1", hp.mcntHP_NAME(6))
        Assert.Equal("1", hp.mcntHP_NAME(8))
        Assert.Equal("本部 担当", hp.mcntHP_NAME(9))
        CloseForm(frm)
    End Sub

    <Fact>
    Public Sub Exit_WritesOperatorBackToSettingsFile()
        ' Password 0 matches operator 1's setup, and only the picker is answered here, so no
        ' password box is answered.
        Sql("INSERT INTO tanto_mst VALUES (1, 7, '店 担当', 0, 3)")
        Dim frm As ProductImportForm = StartForm()
        'Shift+F1 で担当者7を選ぶ
        Answer(Sub(f)
                   Dim lst As ListBox = Control(Of ListBox)(f, "lstMaster")
                   lst.SelectedIndex = 1
                   Control(Of Button)(f, "btnOK").PerformClick()
               End Sub)
        PressKey(frm, 13)
        Assert.Equal("店 担当", frm.CntHP.mcntHP_NAME(9))
        ' F1 exits and writes the picked operator's padded code and level back to the Shift_JIS
        ' settings file.
        PressKey(frm, 1)
        Dim ini As String = File.ReadAllText(Path.Combine(IniDir, "初期設定.xml"), Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("<Xml担当者>00007</Xml担当者>", ini)
        Assert.Contains("<Xml担当Level>3</Xml担当Level>", ini)
    End Sub
End Class
