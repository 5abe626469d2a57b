Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' The report's printer (Xmlプリンター of the screen definition): one of the installed printers, a
''' typed name, or none for the default. OK saves it to the definition file and takes it into
''' gstrPrinterNm and the header; Cancel changes nothing.
''' </summary>
Public Class FrmYD6011_設定
    Inherits Form

    Private ReadOnly cmbPrinter As New ComboBox With {.Left = 20, .Top = 35, .Width = 360}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Left = 220, .Top = 75}
    Private ReadOnly btnCancel As New Button With {.Text = "キャンセル", .Left = 305, .Top = 75, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "設定"
        ClientSize = New Size(400, 115)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange({New Label With {.Text = "プリンター (空欄は既定のプリンター)", .Left = 20, .Top = 12, .AutoSize = True}, cmbPrinter, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        For Each strName As String In PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strName)
        Next
        cmbPrinter.Text = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New XmlSerializer(GetType(mFrmYD6011.XmlData))
        Dim xml As mFrmYD6011.XmlData
        Using sr As New StreamReader(strFile, Shift_JIS)
            xml = CType(serializer.Deserialize(sr), mFrmYD6011.XmlData)
        End Using
        xml.Xmlプリンター = cmbPrinter.Text.Trim
        Using sw As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, xml)
        End Using

        gstrPrinterNm = xml.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        DialogResult = DialogResult.OK
    End Sub

End Class
