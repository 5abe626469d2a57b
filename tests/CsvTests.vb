Imports YD6011

<Collection("program")>
Public Class CsvTests

    Private Shared Function Line(ByVal lines() As String, ByVal head As String) As String()
        Return lines.First(Function(l) l.StartsWith(head & ",")).Split(","c)
    End Function

    <Fact>
    Public Sub F8_WritesTheStatementOfTheSampleData()
        ProgramDriver.ResetProgram()
        Dim csv As String = Path.Combine(Path.GetTempPath(), "yd6011_" & Guid.NewGuid.ToString("N") & ".csv")
        Dim d As New ProgramDriver With {.SaveAs = csv}
        d.Run(Sub(dlg) dlg.txt日付From.Text = "2026/12/16",
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F8),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Dim lines() As String = File.ReadAllLines(csv, ProgramDriver.Shift_JIS)
        Assert.Equal("損益計算書(YD6011)", lines(0))
        Assert.Equal("店舗,店舗名称,部署,部署名称,項目,4 月,5 月,6 月,7 月,8 月,9 月,10 月,11 月,12 月,1 月,2 月,3 月,年計,昨年,昨対比,予算,予算対比,", lines(1))
        ' 2 stores x (3 departments + store total) + chain total, 22 lines each
        Assert.Equal(2 + 9 * 22, lines.Length)
        ' sales of month m (from 2025-04) are 1,001,000 + 10,000 m; budget 1,100,000 a month
        Assert.Equal("1,本店,101,衣料,売上高(売価),1121000,1131000,1141000,1151000,1161000,1171000,1181000,1191000,1201000,1211000,1221000,1231000,14112000,12672000,111.4,13200000,106.9,", String.Join(",", Line(lines, "1,本店,101,衣料,売上高(売価)")))
        ' expense class 1 is 販売費, classes 3 and 4 are 経費 (10,000 x store x class)
        Assert.Equal("20000", Line(lines, "2,駅前店,102,食品,販売費(人件費)")(5))
        Assert.Equal("140000", Line(lines, "2,駅前店,102,食品,一般管理費(経費)")(5))
        ' a month's closing stock is the next month's opening stock
        Dim closing = Line(lines, "2,駅前店,103,雑貨,月末在庫"), opening = Line(lines, "2,駅前店,103,雑貨,月初在庫")
        For i As Integer = 5 To 15
            Assert.Equal(closing(i), opening(i + 1))
        Next
        ' the year opens with the first month's stock and closes with the last month's
        Assert.Equal(opening(5), opening(17))
        Assert.Equal(closing(16), closing(17))
        ' a store's budget cost of sales: 3 departments x (budget sales 13,200,000 - gross profit 3,960,000)
        Assert.Equal("27720000", Line(lines, "1,本店,99999,店舗合計,売上原価")(20))
        Assert.Equal((1121000 + 1122000 + 1123000 + 2121000 + 2122000 + 2123000).ToString, Line(lines, "99999,全店合計,99999,店舗合計,売上高(売価)")(5))
        Assert.Equal(Path.GetDirectoryName(csv), ProgramDriver.Setting("XmlCSV_WRITE_PATHLast"))
    End Sub

    <Fact>
    Public Sub F8_Cancelled_WritesNothing()
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        Dim msg As String = Nothing
        d.Run(Sub(dlg) ProgramDriver.Press(dlg, Keys.F8),
              Sub(dlg)
                  msg = ProgramDriver.AllControls(dlg.CntFP).OfType(Of Label).First.Text
                  ProgramDriver.Press(dlg, Keys.F1)
              End Sub)
        Assert.Equal("処理を中止しました。", msg)
        Assert.Equal("", ProgramDriver.Setting("XmlCSV_WRITE_PATHLast"))
    End Sub

End Class
