Imports System.Reflection

''' <summary>
''' Definition view (F9, read-only, from the definition file) and change (Shift+F9, from the entries
''' the main form copies in): one row per entry split at its commas. F12 joins the rows back and
''' writes the definition file; F1 closes without saving.
''' </summary>
Public Class FrQM1272_変更
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the caller before Show; Load fills any field left as Nothing from the definition
    ''' file, and a save replaces it with the edited values.
    ''' </summary>
    Public mXml画面定義 As ProductImportForm.XmlData
    ''' <summary>
    ''' When True, every field comes from the file, the grid cannot be edited and F12 is switched
    ''' off.
    ''' </summary>
    Public gblnRead_only As Boolean
    ''' <summary>
    ''' Becomes True only after the definition file has been written, so the caller can tell a save
    ''' from a plain close.
    ''' </summary>
    Public gblnSetFlag As Boolean

    Friend WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
    Friend WithEvents grd定義 As New DataGridView

    Private mstr定義_File As String = gstrAPL_PATH & "\INI\QM1272_商品取込Z215QMAX.xml"
    Private mShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private mserializer As New System.Xml.Serialization.XmlSerializer(GetType(ProductImportForm.XmlData))
    ''' <summary>
    ''' Load and save both walk this one array, so grid row n always belongs to field n; rows can't
    ''' be added or removed, which keeps that mapping intact.
    ''' </summary>
    Private mfldXml() As FieldInfo = GetType(ProductImportForm.XmlData).GetFields()

    Public Sub New()
        Dim strHead() As String = {"項目", "Dummy/フォルダ", "名称/ファイル", "Flag", "col", "Check", "Num", "Zero", "Byte", "NULL"}

        Me.Text = "QM1272 定義"
        Me.ClientSize = New Size(1012, 716)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        grd定義.SetBounds(0, 0, 1012, 610)
        grd定義.AllowUserToAddRows = False
        grd定義.AllowUserToDeleteRows = False
        grd定義.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        For Each strH As String In strHead
            grd定義.Columns.Add(strH, strH)
        Next
        grd定義.Columns(0).ReadOnly = True
        CntFP.Location = New Point(0, 614)
        Me.Controls.Add(grd定義)
        Me.Controls.Add(CntFP)
    End Sub

    Private Sub FrQM1272_変更_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim udtFile As ProductImportForm.XmlData
        ' The structure is boxed once so FieldInfo.SetValue changes this one copy; passing the
        ' unboxed field would box a fresh copy on each call and lose the change.
        Dim objXml As ValueType = mXml画面定義
        Dim strData As String
        Dim strPart() As String
        Dim intRow As Integer

        '定義ファイルの値（参照時は全部、変更時は渡されていない項目）
        Using sr As New System.IO.StreamReader(mstr定義_File, mShift_JIS)
            udtFile = CType(mserializer.Deserialize(sr), ProductImportForm.XmlData)
        End Using
        For Each fld As FieldInfo In mfldXml
            If gblnRead_only OrElse fld.GetValue(objXml) Is Nothing Then fld.SetValue(objXml, fld.GetValue(udtFile))
        Next
        mXml画面定義 = CType(objXml, ProductImportForm.XmlData)

        For Each fld As FieldInfo In mfldXml
            strData = If(CStr(fld.GetValue(objXml)), "")
            ' One trailing comma is dropped here and put back by the save for entries of two or
            ' more parts, so "a,b,1," shows three cells and is written back as "a,b,1,".
            If strData.EndsWith(",") Then strData = strData.Substring(0, strData.Length - 1)
            ' With a limit of nine, a tenth field stays inside the ninth part with its comma, so
            ' "1,2,3,4,5,6,7,8,9,10" shows "9,10" in the last cell.
            strPart = Split(strData, ",", 9)
            intRow = grd定義.Rows.Add()
            grd定義.Rows(intRow).Cells(0).Value = fld.Name.Substring(3)
            ' The part count is kept so the save writes back exactly this many cells; an empty
            ' entry counts as one part.
            grd定義.Rows(intRow).Tag = strPart.Length
            For i As Integer = 0 To strPart.Length - 1
                grd定義.Rows(intRow).Cells(i + 1).Value = strPart(i)
            Next
        Next
        grd定義.ReadOnly = gblnRead_only

        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black
        CntFP.mcntFPintF_FUNC(12) = Not gblnRead_only
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub FrQM1272_変更_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
            ' Marking the key handled keeps F-keys from also reaching the focused grid cell.
            e.Handled = True
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' Every key event that reaches here closes the form; only F12 saves first, and an
        ' exception from the save leaves the form open.
        If e = 12 Then
            sub定義_Save()
        End If
        Me.Close()
    End Sub

    '行をカンマで結合して定義ファイルに書く
    Private Sub sub定義_Save()
        Dim objXml As ValueType = mXml画面定義
        Dim strPart As New List(Of String)

        ' Commits a cell still being edited so its typed value is included.
        grd定義.EndEdit()
        For intRow As Integer = 0 To grd定義.Rows.Count - 1
            strPart.Clear()
            ' Only as many cells as the row had parts on load are read; text in cells beyond that
            ' count is not written.
            For i As Integer = 1 To CInt(grd定義.Rows(intRow).Tag)
                strPart.Add(CStr(If(grd定義.Rows(intRow).Cells(i).Value, "")))
            Next
            ' Empty cells become empty parts, and the trailing comma returns only for two or more
            ' parts, so a one-part entry "x" is written as "x".
            mfldXml(intRow).SetValue(objXml, String.Join(",", strPart) & If(strPart.Count > 1, ",", ""))
        Next
        mXml画面定義 = CType(objXml, ProductImportForm.XmlData)

        Using sw As New System.IO.StreamWriter(mstr定義_File, False, mShift_JIS)
            mserializer.Serialize(sw, mXml画面定義)
        End Using
        gblnSetFlag = True
    End Sub

End Class
