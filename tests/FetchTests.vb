Imports System.Data.OracleClient
Imports YD6011

''' <summary>The fetch engine against the sample data, with the slots the host's fetches set.</summary>
<Collection("program")>
Public Class FetchTests

    ''' <summary>
    ''' ResetProgram runs after the clsCommDB is built but before pfc共通開始, so the shipped settings
    ''' are the ones read. Asserting each opening step makes a connection failure show here rather
    ''' than as a missing row.
    ''' </summary>
    Private Shared Function Engine() As Frm集計明細
        Dim db As New clsCommDB With {.mstrPATH = ProgramDriver.AppDir}
        ProgramDriver.ResetProgram()
        Assert.True(db.pfc共通開始(Nothing))
        Assert.True(db.pfcDBOpen())
        Dim frm As New Frm集計明細 With {.gcnnMate = db.mcnnMate}
        ' subPara_new resets the parameter arrays. Slots 37 and 3 are then given the groups every
        ' test starts from.
        frm.subPara_new()
        frm.gPara基本(37).intGroup = 0
        frm.gPara基本(3).intGroup = 1
        Return frm
    End Function

    ''' <summary>
    ''' Checking gblnCancel first reports a failed fetch as such. Single fails when zero or several
    ''' rows match the GTENGYO and GTENPO pair.
    ''' </summary>
    Private Shared Function Row(ByVal frm As Frm集計明細, ByVal store As Integer, ByVal dept As Integer) As DataRow
        Assert.False(frm.gblnCancel)
        Return frm.gudtOutTable_1.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("GTENGYO")) = store AndAlso CInt(r("GTENPO")) = dept)
    End Function

    <Fact>
    Public Sub OpeningStock_SumsTheSignedItemsBeforeTheDate()
        Dim frm = Engine()
        ' From and To are the same date, so the period is one day.
        frm.gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20250501, .lngTo = 20250501, .intGroup = -1}
        frm.gPara取得(41).blnGetFlag = True
        For Each item In {1, 7, 8, 9, 10, 11, 12}
            ' Items 11 and 12 get -1 in intTotal41 and the rest get +1, which gives the signs in
            ' the sum below.
            frm.gPara取得(item) = New Frm集計明細.udtPara取得 With {.blnGetFlag = True, .intTotal41 = If(item >= 11, -1, 1)}
        Next
        ' ShowDialog runs the fetch and fills gudtOutTable_1.
        frm.ShowDialog()
        ' opening 2,100,000 + April purchases 650,000 - transfer 10,000 - cost 700,700 - loss 3,000
        Assert.Equal(2036300D, CDec(Row(frm, 1, 101)("TOT1_DKEI")))
    End Sub

    <Fact>
    Public Sub Period_HonoursTheDateAndTheDepartmentList()
        Dim frm = Engine()
        frm.gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20250401, .lngTo = 20250430, .intGroup = -1}
        frm.gPara基本(3).blnWhereFlag = True
        frm.mblnTenpoFree = True
        ' With mblnTenpoFree set, only department 101 is selected, and two rows are expected.
        frm.mudtTENPO_SET = {101}
        For Each item In {51, 53, 54, 3, 39, 56}
            frm.gPara取得(item).blnGetFlag = True
        Next
        frm.ShowDialog()
        Assert.Equal(2, frm.gudtOutTable_1.Rows.Count)
        Dim r = Row(frm, 1, 101)
        Assert.Equal({650000D, -10000D, 1001000D, 700700D, 3000D, 410D, 1620D},
                     {"SIRALL_DKEI", "IDOALL_DKEI", "URIALL_URKEI", "URIALL_DKEI", "ZAI_R_DKEI", "KYAKU_KSUU", "EIGYO_KOSU"}.Select(Function(c) CDec(r(c))))
        ' An empty list is expected to select nothing at all, not every department.
        frm.mudtTENPO_SET = {}
        frm.ShowDialog()
        Assert.Equal(0, frm.gudtOutTable_1.Rows.Count)
    End Sub

    <Fact>
    Public Sub Expenses_GroupByClass_BudgetOverTheYear()
        Dim frm = Engine()
        frm.gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20250401, .lngTo = 20250430, .intGroup = -1}
        frm.gPara基本(40).intGroup = 2
        ' Slot 37 gets the range 2 to 2 with group 0, and slot 40 gets group 2. Twelve rows are
        ' expected.
        frm.gPara基本(37) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 2, .lngTo = 2, .intGroup = 0}
        frm.gPara取得(57).blnGetFlag = True
        frm.ShowDialog()
        Assert.Equal(12, frm.gudtOutTable_1.Rows.Count)
        Assert.Equal(60000D, CDec(frm.gudtOutTable_1.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("GTENPO")) = 103 AndAlso CInt(r("GFRKUBN")) = 3)("KEIHI_UKEI")))

        ' Clears the first query's parameters, then sets the same group slots that Engine sets.
        frm.subPara_new()
        frm.gPara基本(37).intGroup = 0
        frm.gPara基本(3).intGroup = 1
        ' A twelve-month range, 20260401 to 20270331.
        frm.gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20260401, .lngTo = 20270331, .intGroup = -1}
        frm.gPara取得(30).blnGetFlag = True
        frm.ShowDialog()
        Dim b = Row(frm, 2, 102)
        Assert.Equal({16800000D, 26400000D, 7920000D}, {"YOS_TEN_DKEI", "YOS_TEN_URKEI", "YOS_TEN_SORI"}.Select(Function(c) CDec(b(c))))
    End Sub

    <Fact>
    Public Sub FailedSelect_CancelsAndSaysWhy()
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        d.Run(Sub(dlg)
                  ' Only the engine's connection gets the changed port, so the select fails while
                  ' the dialog's connection is left unchanged.
                  gFrm集計明細.gcnnMate = New OracleConnection(dlg.mcnnMate.ConnectionString.Replace("5433", "5439"))
                  ProgramDriver.Press(dlg, Keys.F8)
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        ' Exactly one message is expected, and it states the fetch failed.
        Assert.StartsWith("データの取得に失敗しました。", Assert.Single(d.Messages))
    End Sub

    <Theory>
    <InlineData(0, 20261216, "20261201 20261231 20260401 20270331")>
    <InlineData(0, 20270310, "20270301 20270331 20260401 20270331")>
    <InlineData(20, 20261216, "20261121 20261220 20260321 20270320")>
    <InlineData(20, 20261225, "20261221 20270120 20260321 20270320")>
    <InlineData(20, 20260320, "20260221 20260320 20250321 20260320")>
    Public Sub DateRanges_FollowTheClosingDay(ByVal closing As Integer, ByVal day As Integer, ByVal expected As String)
        ' mint期首 is 4. With closing day 20 and day 20261216, the month range is 20261121–20261220
        ' and the year range is 20260321–20270320. Day 20261225 falls after the closing day, so
        ' its month ends 20270120. With closing day 0, the range is the calendar month.
        Dim dates As New cls日付管理 With {.mint期首 = 4, .mint締日 = closing, .mintStartDate = day, .mintEndDate = day}
        dates.Fnc日付範囲取得()
        dates.Fnc年月範囲取得()
        Assert.Equal(expected, String.Join(" ", dates.mintStart月日付, dates.mintEnd月日付, dates.mintStart年日付, dates.mintEnd年日付))
    End Sub

End Class
