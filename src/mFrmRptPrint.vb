Imports DataDynamics.ActiveReports

''' <summary>
''' Runs RptYD6011_Out and, by gintPrintType, shows it in the viewer (1), prints it to gstrPrinterNm
''' (2) or exports it to the file chosen in gobjCommDB.mstrCSV_Write_File_Name (3). Each output draws
''' the next print number.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private ReadOnly Viewer1 As New Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "損益計算書"
        ClientSize = New Size(1000, 700)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(Viewer1)
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        gintIniPrintNo += 1
        gobjCommDB.mintPrintSEQ_999 = gintIniPrintNo
        gobjCommDB.Xml初期設定.XmlPrintNo = CStr(gintIniPrintNo)

        Dim rpt As New RptYD6011_Out
        rpt.Run()
        Select Case gintPrintType
            Case 1
                Viewer1.Document = rpt.Document
            Case 2
                rpt.Document.Printer.PrinterName = gstrPrinterNm
                rpt.Document.Print()
                Close()
            Case 3
                Dim pdf As New Export.Pdf.PdfExport
                pdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Close()
        End Select
    End Sub

End Class
