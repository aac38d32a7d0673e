' Stand-in for the DataDynamics ActiveReports report engine, which no registry serves. It holds only
' the members that QM1272 calls: it loads a layout in its own plain XML form, raises the report
' events in the engine's order, binds the controls to the fields and lays the visible sections out
' as pages of text lines, which a viewer shows, Print writes to a text file and PdfExport writes to
' a PDF file.
Imports System.Xml

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

    Public Class ARControl
        Public Name As String
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
        Public Top As Integer
        Public DataField As String = ""
    End Class

    Public Class TextBox
        Inherits ARControl
        ''' <summary>
        ''' The value is loaded but never used: this stub computes no running group or report
        ''' totals.
        ''' </summary>
        Public SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String
        Public Visible As Boolean = True
        Public BackColor As Color = Color.White
        Public ReadOnly Controls As New List(Of ARControl)
        Public ReadOnly Bookmarks As New List(Of String)
        Public Event Format As EventHandler

        Public Sub AddBookmark(ByVal text As String)
            Bookmarks.Add(text)
        End Sub

        Friend Sub OnFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        'コントロールを Top ごとの行にし、Left の位置(1インチ10桁)に並べる
        Friend Function Render() As List(Of String)
            Dim lines As New List(Of String)
            Dim rows As New SortedDictionary(Of Integer, List(Of ARControl))
            For Each c As ARControl In Controls
                If c.Visible Then
                    If Not rows.ContainsKey(c.Top) Then rows(c.Top) = New List(Of ARControl)
                    If Not TypeOf c Is Line Then rows(c.Top).Add(c)
                End If
            Next
            For Each kv As KeyValuePair(Of Integer, List(Of ARControl)) In rows
                Dim sb As New System.Text.StringBuilder
                Dim width As Integer = 0
                kv.Value.Sort(Function(a, b) a.Left.CompareTo(b.Left))
                If kv.Value.Count = 0 Then
                    ' A Line is rendered only as 100 dashes, and only when no other visible
                    ' control shares its Top. The library draws lines as graphics at their own
                    ' position.
                    lines.Add(New String("-"c, 100))
                    Continue For
                End If
                For Each c As ARControl In kv.Value
                    Dim col As Integer = CInt(c.Left * 10)
                    If width > 0 AndAlso width >= col Then col = width + 1
                    sb.Append(" "c, col - width)
                    sb.Append(c.Text)
                    width = col + DisplayWidth(c.Text)
                Next
                lines.Add(sb.ToString().TrimEnd())
            Next
            Return lines
        End Function

        Private Shared Function DisplayWidth(ByVal text As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In If(text, "")
                n += If(AscW(ch) < &H80 OrElse (AscW(ch) >= &HFF61 AndAlso AscW(ch) <= &HFF9F), 1, 2)
            Next
            Return n
        End Function
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class Field
        Public Name As String
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal name As String)
            mFields(name) = New Field With {.Name = name}
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Return mFields(name)
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return mFields.ContainsKey(name)
        End Function
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Section
            Get
                Return Me.Find(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class ActiveReport
        Public Const PageLines As Integer = 50

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New SectionCollection
        Public ReadOnly Document As New Document.Document

        '埋め込みリソースのレイアウトを読む
        Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
            Dim xml As New XmlDocument
            Using st As IO.Stream = type.Assembly.GetManifestResourceStream(resourceName)
                xml.Load(st)
            End Using
            For Each xs As XmlElement In xml.DocumentElement.SelectNodes("Section")
                Dim sec As Section
                Select Case xs.GetAttribute("Type")
                    Case "PageHeader" : sec = New PageHeader
                    Case "PageFooter" : sec = New PageFooter
                    Case Else : sec = New Detail
                End Select
                sec.Name = xs.GetAttribute("Name")
                For Each xc As XmlElement In xs.SelectNodes("Control")
                    Dim c As ARControl
                    Select Case xc.GetAttribute("Type")
                        Case "TextBox" : c = New TextBox
                        Case "Line" : c = New Line
                        Case Else : c = New Label
                    End Select
                    c.Name = xc.GetAttribute("Name")
                    c.Text = xc.GetAttribute("Text")
                    c.DataField = xc.GetAttribute("DataField")
                    c.Top = CInt(Val(xc.GetAttribute("Top")))
                    c.Left = CSng(Val(xc.GetAttribute("Left")))
                    sec.Controls.Add(c)
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Sub Bind(ByVal sec As Section, ByVal page As Integer)
            For Each c As ARControl In sec.Controls
                Select Case c.DataField
                    Case ""
                    Case "PageNumber" : c.Text = CStr(page)
                    Case "PageCount" : c.Text = DataDynamics.ActiveReports.Document.Document.PageCountToken
                    Case Else
                        If Fields.Contains(c.DataField) Then c.Text = CStr(If(Fields(c.DataField).Value, ""))
                End Select
            Next
        End Sub

        '事象の順: DataInitialize、取得ごとに FetchData → 明細の連結 → Detail.Format、各ページで PageHeader.Format
        Public Sub Run()
            ' Only these two sections are laid out. The PageFooter section is loaded, but its
            ' Format is never raised and it is never printed, unlike the library.
            Dim header As Section = Sections("PageHeader")
            Dim detail As Section = Sections("Detail")
            Dim page As List(Of String) = Nothing
            Dim lines As List(Of String)
            Dim e As New FetchEventArgs

            Document.Pages.Clear()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Do
                e.EOF = True
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Bind(detail, 0)
                detail.OnFormat()
                If Not detail.Visible Then Continue Do
                lines = detail.Render()
                If page Is Nothing OrElse page.Count + lines.Count > PageLines Then page = NewPage(header)
                page.AddRange(lines)
            Loop
            If page Is Nothing Then NewPage(header)
            Document.Finish()
        End Sub

        Private Function NewPage(ByVal header As Section) As List(Of String)
            Dim page As New List(Of String)
            Document.Pages.Add(page)
            Bind(header, Document.Pages.Count)
            header.OnFormat()
            If header.Visible Then page.AddRange(header.Render())
            Return page
        End Function
    End Class

    Public Class Viewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly mtxt As New System.Windows.Forms.TextBox

        Public Sub New()
            mtxt.Multiline = True
            mtxt.ReadOnly = True
            mtxt.ScrollBars = ScrollBars.Both
            mtxt.WordWrap = False
            mtxt.TabStop = False
            mtxt.Dock = DockStyle.Fill
            mtxt.Font = New Font(FontFamily.GenericMonospace, 10.0!)
            Me.Controls.Add(mtxt)
        End Sub

        ''' <summary>
        ''' This property can only be set here, and the viewer shows plain text with no toolbar.
        ''' </summary>
        Public WriteOnly Property Document As Document.Document
            Set(ByVal value As Document.Document)
                mtxt.Text = value.ToText()
            End Set
        End Property
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document

    Public Class Document
        Friend Const PageCountToken As String = ChrW(1) & "PAGECOUNT" & ChrW(1)
        Public ReadOnly Pages As New List(Of List(Of String))

        Friend Sub Finish()
            For Each page As List(Of String) In Pages
                For i As Integer = 0 To page.Count - 1
                    page(i) = page(i).Replace(PageCountToken, CStr(Pages.Count))
                Next
            Next
        End Sub

        Public Function ToText() As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To Pages.Count - 1
                If i > 0 Then sb.Append(vbFormFeed)
                For Each line As String In Pages(i)
                    sb.Append(line).Append(vbCrLf)
                Next
            Next
            Return sb.ToString()
        End Function

        'プリンターは装置なので、プログラムの横の PRINT フォルダにページを書き出す
        Public Sub Print(ByVal printerName As String)
            Dim dir As String = IO.Path.Combine(Application.StartupPath, "PRINT")
            IO.Directory.CreateDirectory(dir)
            ' The printer name is used only in the output file's name, with "default" when it is
            ' empty. No printer is used.
            IO.File.WriteAllText(IO.Path.Combine(dir, If(printerName = "", "default", printerName) & "_" & Format(Now, "yyyyMMddHHmmssfff") & ".txt"), _
                                 ToText(), System.Text.Encoding.UTF8)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf

    Public Class PdfExport
        Private Const FontFile As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"

        'ページの行を A4 横のページに等幅の日本語フォントで書き、PDFsharp で保存する
        Public Shared Sub Export(ByVal document As Document.Document, ByVal filePath As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then
                PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FontResolver
            End If
            Dim font As New PdfSharp.Drawing.XFont("IPAGothic", 9, PdfSharp.Drawing.XFontStyleEx.Regular, _
                New PdfSharp.Drawing.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode))
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For Each lines As List(Of String) In document.Pages
                    Dim page As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    page.Size = PdfSharp.PageSize.A4
                    page.Orientation = PdfSharp.PageOrientation.Landscape
                    Using g As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                        For i As Integer = 0 To lines.Count - 1
                            g.DrawString(lines(i), font, PdfSharp.Drawing.XBrushes.Black, 30, 30 + i * 10.5, _
                                         PdfSharp.Drawing.XStringFormats.TopLeft)
                        Next
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub

        'どのフォント名にも IPA ゴシックを渡す
        Private Class FontResolver
            Implements PdfSharp.Fonts.IFontResolver

            Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As PdfSharp.Fonts.FontResolverInfo _
                Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
                Return New PdfSharp.Fonts.FontResolverInfo("IPAGothic")
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
                Return IO.File.ReadAllBytes(FontFile)
            End Function
        End Class
    End Class

End Namespace
