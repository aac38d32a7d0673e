''' <summary>
''' Runs the error list report: gintPrintType 1 shows it in the viewer (F1 closes), 2 prints it,
''' 3 writes it as PDF to gobjCommDB.mstrCSV_Write_File_Name.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Friend WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
    Friend Viewer1 As New DataDynamics.ActiveReports.Viewer

    Public Sub New()
        Me.Text = "エラーリスト"
        Me.ClientSize = New Size(1012, 716)
        Me.StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets the form's KeyDown see function keys whichever control has focus.
        Me.KeyPreview = True
        Viewer1.SetBounds(0, 0, 1012, 610)
        CntFP.Location = New Point(0, 614)
        Me.Controls.Add(Viewer1)
        Me.Controls.Add(CntFP)
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim rpt As RptQM1272_Out

        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black
        ' Slot 1 is labelled F1 / 終了, which the handler at the bottom maps to closing the form.
        CntFP.cntsubFP_Disp(1)
        gcntFP = CntFP

        rpt = New RptQM1272_Out
        ' Run must finish before Document is shown, printed or exported.
        rpt.Run()
        Select Case gintPrintType
            Case 1
                Viewer1.Document = rpt.Document
            Case 2
                ' An empty gstrPrinterNm falls back to the printer from gstrIniプリンター.
                rpt.Document.Print(If(String.IsNullOrEmpty(gstrPrinterNm), gstrIniプリンター, gstrPrinterNm))
                ' For types 2 and 3 the form closes as soon as output is done. Any value other
                ' than 1, 2 or 3 leaves an empty viewer open.
                Me.Close()
            Case 3
                DataDynamics.ActiveReports.Export.Pdf.PdfExport.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1 is 112, so subtracting 111 turns F1 to F12 into 1 to 12.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' Only key 1 does anything here.
        If e = 1 Then Me.Close()
    End Sub

End Class
