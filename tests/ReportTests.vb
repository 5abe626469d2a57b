Imports YD6011

<Collection("program")>
Public Class ReportTests

    <Fact>
    Public Sub F5_F6_F7_ShowPrintAndExportTheReport()
        ProgramDriver.ResetProgram()
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "yd6011_" & Guid.NewGuid.ToString("N") & ".pdf")
        Dim printed As String = Path.Combine(ProgramDriver.AppDir, "PRINTER")
        ' Emptying the folder lets GetFiles find only this run's print file, which Single
        ' requires.
        If Directory.Exists(printed) Then Directory.Delete(printed, True)
        ' SaveAs answers the file dialog that F7 opens.
        Dim d As New ProgramDriver With {.SaveAs = pdf}
        d.Run(Sub(dlg)
                  dlg.txt日付From.Text = "2026/12/16"
                  dlg.txt店舗From.Text = "102"
                  dlg.txt店舗To.Text = "102"
                  dlg.txtカラーTo.Text = "1"
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F5),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F6),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F7),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        ' F5's preview is captured as text and then closed.
        Dim preview As String = Assert.Single(d.Previews)
        ' F6 is expected to write a text file named after the default printer.
        Dim print As String = File.ReadAllText(Directory.GetFiles(printed, "既定のプリンター_*.txt").Single)
        ' each output draws the next print number
        Assert.Contains("出力番号: 1 ", preview)
        ' The print follows the preview, so it gets number 2.
        Assert.Contains("出力番号: 2 ", print)
        ' Form feeds separate the pages, and three pages are expected.
        Dim pages() As String = print.Split(vbFormFeed(0))
        Assert.Equal(3, pages.Length)
        ' Strip removes the output number and print time, the only parts expected to differ. The
        ' print pages are joined with the same 60-"=" lines that separate the preview pages.
        Assert.Equal(Strip(preview), Strip(String.Join(vbCrLf & New String("="c, 60) & vbCrLf, pages)))
        ' The PDF from F7 must have as many pages as the print.
        Assert.Equal(pages.Length, PdfSharp.Pdf.IO.PdfReader.Open(pdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
        Dim page1() As String = pages(0).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Contains("損益計算書", page1(0))
        Assert.Contains("3 頁中     1 頁", page1(1))
        Assert.Equal("基準日付:        2026/12/16", page1(2))
        Assert.Equal("店舗:     　     0             ～  1", page1(3))
        Assert.Equal("部署: 　　　     102           ～  102", page1(4))
        Assert.Matches("^店舗 +1  本店 +部署 +102  食品$", page1(6))
        Assert.Matches("^ +項目 +4 月 +5 月 .* 3 月 +年計 +昨対比 +予算対比$", page1(7))
        ' Counts the lines whose first three characters are numeric. Twenty-two are expected.
        Assert.Equal(22, page1.Count(Function(l) l.Length > 3 AndAlso IsNumeric(l.Substring(0, 3))))
        ' amounts in thousands, ratios with one decimal, the comparisons as percentages
        Assert.Matches("^  1 売上高\(売価\) +千円 +1,122 +1,132 .* 1,232 +14,124 +111.4% +107.0%$", page1(9))
        Assert.Matches("^  7 原価率 +70.0% .* 70.0% +100.0% +100.0%$", page1(15))
        ' The third page is expected to carry the all-store total.
        Assert.Matches("^店舗 +全店合計 +部署 +店舗合計$", pages(2).Split({vbCrLf}, StringSplitOptions.None)(6))
    End Sub

    <Fact>
    Public Sub FixedStore_ListsItsCodeAndReportsOnlyIt()
        ProgramDriver.ResetProgram()
        ' Fixes the store at 103. If the shipped text differs, Replace changes nothing and the
        ' assertions fail.
        File.WriteAllText(ProgramDriver.SettingsFile, File.ReadAllText(ProgramDriver.SettingsFile, ProgramDriver.Shift_JIS).Replace("<Xml処理店舗>99999<", "<Xml処理店舗>103<"), ProgramDriver.Shift_JIS)
        Dim d As New ProgramDriver
        Dim locked As Boolean
        d.Run(Sub(dlg)
                  locked = dlg.txt店舗From.ReadOnly AndAlso dlg.txt店舗To.ReadOnly
                  dlg.txtカラーTo.Text = "1"
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F5),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Assert.True(locked)
        Dim pages() As String = Assert.Single(d.Previews).Split({New String("="c, 60)}, StringSplitOptions.None)
        Assert.Equal(3, pages.Length)
        For Each page In pages
            ' Trims the CR and LF left next to the separator, so the header lines keep their
            ' indexes.
            Dim lines() As String = page.Trim(vbCr(0), vbLf(0)).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal("部署: 　　　     103", lines(4))
        Next
        Assert.Matches("(?m)^店舗 +1  本店 +部署 +103  雑貨\r?$", pages(0))
    End Sub

    Private Shared Function Strip(ByVal text As String) As String
        ' Collapses CRLF to LF before removing the varying fields, so joined and split texts
        ' compare equally.
        Return System.Text.RegularExpressions.Regex.Replace(text.Replace(vbCrLf, vbLf), "出力番号: \d+|印字日時 : .*", "")
    End Function

    <Fact>
    Public Sub TotalPage1_HidesThePageNumber()
        ProgramDriver.ResetProgram()
        ' With XmlTotalPage set to 1, five pages are expected. The first page lacks "頁中", and the
        ' third shows " 3 頁 ".
        File.WriteAllText(ProgramDriver.SettingsFile, File.ReadAllText(ProgramDriver.SettingsFile, ProgramDriver.Shift_JIS).Replace("<XmlTotalPage>0<", "<XmlTotalPage>1<"), ProgramDriver.Shift_JIS)
        Dim d As New ProgramDriver
        d.Run(Sub(dlg) dlg.txtカラーTo.Text = "1",
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F5),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Dim pages() As String = Assert.Single(d.Previews).Split({New String("="c, 60)}, StringSplitOptions.None)
        Assert.Equal(5, pages.Length)
        Assert.DoesNotContain("頁中", pages(0))
        Assert.Matches(" 3 頁 ", pages(2))
    End Sub

End Class
