' Builds an error-list report in ActiveReports from the global gudtSYOHN array. InitializeReport
' loads the layout and binds the section controls by position. DataInitialize registers the
' fields, fills the column headers through SubHead_set and sets the header values. FetchData then
' walks the array one element per call, hiding the detail section for entries without an error,
' and updates the progress display. Detail_Format bookmarks each row and alternates its shading by
' the counter i, which PageHeader_Format resets on every page.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

Public Class RptQM1272_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Advanced exactly once per FetchData call, whether or not the row is shown, so it always
    ''' equals the number of elements consumed so far.
    ''' </summary>
    Dim mintI As Integer = 0                   '全クエリーデータの中でのカーソルポインタ
    ''' <summary>
    ''' Counts rows actually shown and drives the shading parity in Detail_Format. It is set to 0 in
    ''' DataInitialize and back to 1 by each page header.
    ''' </summary>
    Dim i As Integer = 1                       '見出し行以外をカウント
    Dim mintGyo As Integer                     '前回の値
    ''' <summary>
    ''' Read once when the report object is created, so gudtSYOHN must be filled before
    ''' construction; later resizing of the array is not seen.
    ''' </summary>
    Dim mintDataMax As Integer = gudtSYOHN.Length '全クエリーデータ数

    Dim mintMaxPage As Integer  '全ページ数
    Dim mintPage As Integer     '現在のページ数
    Dim mbln1LinePrint As Boolean
    Dim mintSeq As Integer
    Dim mintTenpo As Integer
    Dim mintInitFlag As Integer

    Dim Row_M As System.Data.DataRow

    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblLine As DataDynamics.ActiveReports.Label
    Private lblJAN As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    Private lblERR As DataDynamics.ActiveReports.Label
    Private lblBumon As DataDynamics.ActiveReports.Label
    Private lblTenpo As DataDynamics.ActiveReports.Label

    Public Sub New()
        MyBase.New()
        Me.InitializeReport()
    End Sub

    Private Sub RptQM1272_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' In this mode only the total page count is shown: Label6 is moved, txtTotalPage sums over
        ' the whole report, and the current page number and its label are hidden.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        ' These names are the keys used by the value assignments below and in FetchData, so they
        ' must be registered first.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("HDATE")
        Fields.Add("TITLE")
        Fields.Add("LINE")
        Fields.Add("TENPO")
        Fields.Add("BUMON")
        Fields.Add("JAN")
        Fields.Add("NAME")
        Fields.Add("ERR")


        i = 0
        mintPage = 0                                        'ページ番号の初期化
        mintGyo = 0                                         '改行の数を初期化
        mbln1LinePrint = True

        '帳票ヘッダー項目の編集
        Call SubHead_set()

        Fields("TITLE").Value = gHeaderTitle & "エラーリスト"
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' "#######0" prints the sequence number with no grouping and at least one digit, e.g. 0
        ' gives "0" and 1234 gives "1234".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Fields("HDATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' The progress total is the full array length, including index 0, which is read but never
        ' printed.
        gcntFP.mcntFPintPbar(0) = mintDataMax               'プログレスバー用全焼数
    End Sub

    Private Sub RptQM1272_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        ' Ends the report once the cursor passes the last index. For an empty array, mintDataMax
        ' is 0, so the first call ends at once.
        If mintI > mintDataMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        ' Index 0 and entries whose mintERR is 0 still consume a fetch, but their detail is hidden
        ' and the fields keep the previous row's values.
        If mintI = 0 Or gudtSYOHN(mintI).mintERR = 0 Then
            Me.Detail.Visible = False
        Else
            i = i + 1
            Me.Detail.Visible = True
            ' LINE shows the array index, not the printed row count, so skipped entries leave
            ' gaps, e.g. rows 1, 3, 4.
            Fields("LINE").Value = Format(mintI, "#0")
            ' The same flags, gudt項目Data(2) and (8), blank the headers in SubHead_set, so each
            ' column's header and cells are shown or blanked together.
            If gudt項目Data(2).intFlag = 1 Then
                Fields("TENPO").Value = Format(gudtSYOHN(mintI).mintTENPO, "#0")
            Else
                Fields("TENPO").Value = ""
            End If
            If gudt項目Data(8).intFlag = 1 Then
                Fields("BUMON").Value = Format(gudtSYOHN(mintI).mintBUMON, "#0")
            Else
                Fields("BUMON").Value = ""
            End If
            Fields("JAN").Value = Format(gudtSYOHN(mintI).mlngCD, "#0")

            Fields("NAME").Value = gudtSYOHN(mintI).mstrNM
            Fields("ERR").Value = gudtSYOHN(mintI).mstrErr

        End If

        ' The cursor and progress value move forward after either branch, so the bar tracks hidden
        ' entries too.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' False tells the engine that a record was supplied and it should call FetchData again.
        eArgs.EOF = False

    End Sub
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' The bookmark is assembled from the detail labels' department, product code and name
        ' text.
        Me.Detail.AddBookmark("(部門 : " & lblBumon.Text & ")\" & "(商品 : " & lblJAN.Text & ")" & lblNM.Text)

        ' After a page header, i is 1. The first shown row raises it to 2, so it is WhiteSmoke;
        ' the next, at 3, is White, and so on.
        If i Mod 2 = 0 Then
            Me.Detail.BackColor = Color.WhiteSmoke
        Else
            Me.Detail.BackColor = Color.White
        End If

    End Sub
    Private Sub SubHead_set()

        ' iCol is never changed, so every header name comes from element 0.
        Dim iCol As Integer = 0                     '現在の列ポインタをクリア

        '列ヘッダー項目間隔の編集
        lblH01.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm1

        ' Store column headers are shown only when flag 2 is 1, matching the TENPO values in
        ' FetchData.
        If gudt項目Data(2).intFlag = 1 Then
            '列ヘッダー項目名の編集
            lblH02.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm2
        Else
            lblH02.Text = ""
        End If

        If gudt項目Data(8).intFlag = 1 Then
            '列ヘッダー項目名の編集
            lblH03.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm3
        Else
            lblH03.Text = ""
        End If

        '列ヘッダー項目名の編集
        lblH04.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm4

        '列ヘッダー項目名の編集
        lblH05.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm5

        '列ヘッダー項目名の編集
        lblH06.Text = gudt帳票ヘッダー項目Data(iCol).mstrHeaderNm6
    End Sub

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        ' Restarts the parity on every page, so each page's first shown row gets the same shade.
        i = 1
    End Sub

    Public Sub InitializeReport()
        ' The layout is loaded from an embedded resource by name; the sections and controls below
        ' exist only after this call.
        Me.LoadLayout(Me.GetType, "QM1272.RptQM1272_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are taken by their position in the section's Controls collection. Reordering
        ' them in the layout would make these casts fail or bind the wrong control.
        Me.txtHead = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Line)
        Me.LineHead = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Line)
        Me.lblH01 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH04 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH05 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH06 = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH03 = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH02 = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        ' Detail controls are bound the same positional way; the bookmark in Detail_Format reads
        ' lblBumon, lblJAN and lblNM from here.
        Me.lblLine = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblJAN = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblNM = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblERR = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblBumon = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblTenpo = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
    End Sub

End Class
