' Produces a monthly comparison report on the ActiveReports engine, printing one detail record for
' each row of the shared print table gdtbPrint. The constructor loads the .rpx layout and binds
' section and control references by their position. DataInitialize fills the header's
' search-condition and caption labels from the print-range form and the shared header and
' radio-box data. It then registers the report fields and stamps program ID, version, sequence,
' print time and title. FetchData steps the cursor mintI through gdtbPrint and picks a number
' format per ITEM code, while Detail.Format adds a bookmark and alternates the background.
' gdtbPrint must be filled before construction, because its row count is read then.
Imports DataDynamics.ActiveReports


''' <summary>
''' Report class whose data comes from the FetchData event rather than a bound data source, so every
''' row value passes through the field assignments below.
''' </summary>
Public Class RptYD6011_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Number of detail sections formatted so far. DataInitialize sets it to 0 before any detail is
    ''' formatted, so the striping in Detail_Format starts from white on every run.
    ''' </summary>
    Private mintDetail_Cnt As Integer

    ''' <summary>
    ''' Runs once before the first FetchData call. The order matters: the header labels are set
    ''' first, then the fields are registered, and only then are header values assigned.
    ''' Fields("...") can be indexed only after the matching Fields.Add, so moving the assignments
    ''' above the Add calls would fail.
    ''' </summary>
    Private Sub RptYD6011_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' When gintIniTotalPage is 1, the page-number pair txtPage and Label5 is hidden and Label6
        ' moves to 9.66 inches. txtTotalPage is set to run its summary over the whole report, so
        ' the header shows the total page count instead of "page n of m".
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66F
            txtTotalPage.SummaryRunning = SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        '検索条件を設定する。
        sub検索条件設定処理()
        ' Unbound fields that the layout's controls presumably read by name. Each name must match
        ' the strings used in FetchData and the field names in the .rpx, and a misspelling in
        ' either place breaks the binding.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")

        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")

        Fields.Add("BUSYO_CD")
        Fields.Add("BUSYO_NM")

        Fields.Add("KEY")
        Fields.Add("ITEM")
        Fields.Add("NAME")
        Fields.Add("NAME1")
        ' MONTH01–MONTH13 hold the period values from the print row. MONTH14 and MONTH15 are
        ' filled from the ZTAIHI and YTAIHI columns, not from month columns.
        Fields.Add("MONTH01")
        Fields.Add("MONTH02")
        Fields.Add("MONTH03")
        Fields.Add("MONTH04")
        Fields.Add("MONTH05")
        Fields.Add("MONTH06")
        Fields.Add("MONTH07")
        Fields.Add("MONTH08")
        Fields.Add("MONTH09")
        Fields.Add("MONTH10")
        Fields.Add("MONTH11")
        Fields.Add("MONTH12")
        Fields.Add("MONTH13")
        Fields.Add("MONTH14")
        Fields.Add("MONTH15")

        ' Restarts the stripe counter used by Detail_Format, so a report that is run again does
        ' not begin on the grey background.
        mintDetail_Cnt = 0

        ' These five values are set once here and never change in FetchData, so every record
        ' carries the same header values.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The "#######0" pattern shows plain digits with no grouping, and it prints 0 rather than
        ' an empty string when the sequence is zero.
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Takes the time from Now when DataInitialize runs, so all pages show the same
        ' start-of-print timestamp, not the time each page was rendered.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' The title is the first entry of the print-range form's CntHP name list, so that form
        ' must still be alive when the report initializes.
        Fields("TITLE").Value = gFrmプリント範囲.CntHP.mcntHP_NAME(0)
    End Sub

    ''' <summary>
    ''' Called by the engine once per record. Setting eArgs.EOF = False hands back one record, and
    ''' True ends the data. Row, intTENPO, intBUSYO and intItem are fields, not locals, so they keep
    ''' the last row's values between calls. Each call reads the row at mintI and then moves mintI
    ''' forward by one.
    ''' </summary>
    Private Sub RptYD6011_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' mintDetailMax is the row count captured at construction. With 3 rows, calls with mintI =
        ' 0, 1 and 2 return data, and the fourth call (mintI = 3) ends the data. With an empty
        ' table the first call ends the data at once, and no detail is printed.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True    'レコードの終わりは、True
            Exit Sub
        End If

        ' Report controls keep their state between records, so the three trailing columns are made
        ' visible again on every call before the per-item rules below hide some of them. Without
        ' this reset, one hidden row would leave those columns hidden for every row after it.
        lblMonth13.Visible = True
        lblMonth14.Visible = True
        lblMonth15.Visible = True

        ' CInt throws if TENPO, BUSYO or ITEM is DBNull or not numeric, and the whole report
        ' fails. The print table must supply all three for every row.
        Row = gdtbPrint.Rows(mintI)
        intTENPO = CInt(Row.Item("TENPO"))
        intBUSYO = CInt(Row.Item("BUSYO"))
        intItem = CInt(Row("ITEM"))

        '売上必要客数・対比客数・売上客単価の時、在庫数内訳非表示
        Select Case intItem
            ' ITEM codes 2 and 5 hide the last three columns (MONTH13–MONTH15). Any values
            ' assigned to those fields below stay in the data but are not shown.
            Case 2, 5
                lblMonth13.Visible = False
                lblMonth14.Visible = False
                lblMonth15.Visible = False
        End Select

        '原価率の時、粗利非表示
        Select Case intItem
            ' ITEM codes 11–22 hide only the last column (MONTH15). Codes 11–14 still use the
            ' thousands format below, while 16–22 use whole numbers or percentages.
            Case 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22
                lblMonth15.Visible = False
        End Select

        ' Combines store and department into one number, presumably used for grouping. For
        ' example, TENPO 12 and BUSYO 345 give 12 * 10000 + 345 = 120345. The largest inputs,
        ' 99999 and 99999, give 1,000,089,999, which still fits in Int32.
        Fields("KEY").Value = intTENPO * 10000 + intBUSYO

        ' A BUSYO of 99999 marks a total row. The code label is hidden, the raw number is stored
        ' unformatted, and the name becomes the fixed store-total caption instead of a looked-up
        ' name.
        If intBUSYO = 99999 Then
            lblBUSYOCD.Visible = False
            Fields("BUSYO_CD").Value = intBUSYO
            Fields("BUSYO_NM").Value = "店舗合計"
        Else
            lblBUSYOCD.Visible = True
            ' "#0" prints the code without leading zeros or grouping. For example, 7 prints as "7"
            ' and 12345 prints as "12345".
            Fields("BUSYO_CD").Value = Format(intBUSYO, "#0")
            Fields("BUSYO_NM").Value = fncTenpo_Nm_Get(intBUSYO)
        End If

        ' The same 99999 rule applies at store level. The code label is hidden and the name
        ' becomes the fixed all-store total caption.
        If intTENPO = 99999 Then
            lblTenpoCD.Visible = False
            Fields("TENPO_CD").Value = intTENPO
            Fields("TENPO_NM").Value = "全店合計"
        Else
            lblTenpoCD.Visible = True
            Fields("TENPO_CD").Value = Format(intTENPO, "#0")
            Fields("TENPO_NM").Value = fncColor_Nm_Get(intTENPO)
        End If

        ' ITEM is converted through CDec before formatting, so a stored value such as 3.0 prints
        ' as "3".
        Fields("ITEM").Value = Format(CDec(Row("ITEM")), "#0")
        ' CStr on a DBNull NAME or NAME1 throws an InvalidCastException, so both columns need a
        ' value, even an empty one.
        Fields("NAME").Value = CStr(Row("NAME"))
        Fields("NAME1").Value = CStr(Row("NAME1"))

        ' The ITEM code picks one of three formats for MONTH01–MONTH13. Codes 1–6, 8 and 10–14 are
        ' shown in thousands. Codes 16, 17 and 19–22 are whole numbers. All other codes, such as
        ' 7, 9, 15 and 18, are percentages with one decimal.
        Select Case intItem
            Case 1, 2, 3, 4, 5, 6, 8, 10, 11, 12, 13, 14
                ' Divides by 1000, and Format rounds to a whole number with grouping. For example,
                ' 1,234,567 gives 1234.567, which prints as "1,235", and 499 prints as "0". The
                ' "0" placeholder means zero is still printed here, unlike in the percentage
                ' branch.
                Fields("MONTH01").Value = Format(CDec(Row("MONTH01")) / 1000, "#,##0")
                Fields("MONTH02").Value = Format(CDec(Row("MONTH02")) / 1000, "#,##0")
                Fields("MONTH03").Value = Format(CDec(Row("MONTH03")) / 1000, "#,##0")
                Fields("MONTH04").Value = Format(CDec(Row("MONTH04")) / 1000, "#,##0")
                Fields("MONTH05").Value = Format(CDec(Row("MONTH05")) / 1000, "#,##0")
                Fields("MONTH06").Value = Format(CDec(Row("MONTH06")) / 1000, "#,##0")
                Fields("MONTH07").Value = Format(CDec(Row("MONTH07")) / 1000, "#,##0")
                Fields("MONTH08").Value = Format(CDec(Row("MONTH08")) / 1000, "#,##0")
                Fields("MONTH09").Value = Format(CDec(Row("MONTH09")) / 1000, "#,##0")
                Fields("MONTH10").Value = Format(CDec(Row("MONTH10")) / 1000, "#,##0")
                Fields("MONTH11").Value = Format(CDec(Row("MONTH11")) / 1000, "#,##0")
                Fields("MONTH12").Value = Format(CDec(Row("MONTH12")) / 1000, "#,##0")
                Fields("MONTH13").Value = Format(CDec(Row("MONTH13")) / 1000, "#,##0")

            Case 16, 17, 19, 20, 21, 22
                ' Prints the value as it is, rounded to a whole number with thousands separators.
                ' For example, 12345.6 prints as "12,346".
                Fields("MONTH01").Value = Format(CDec(Row("MONTH01")), "#,##0")
                Fields("MONTH02").Value = Format(CDec(Row("MONTH02")), "#,##0")
                Fields("MONTH03").Value = Format(CDec(Row("MONTH03")), "#,##0")
                Fields("MONTH04").Value = Format(CDec(Row("MONTH04")), "#,##0")
                Fields("MONTH05").Value = Format(CDec(Row("MONTH05")), "#,##0")
                Fields("MONTH06").Value = Format(CDec(Row("MONTH06")), "#,##0")
                Fields("MONTH07").Value = Format(CDec(Row("MONTH07")), "#,##0")
                Fields("MONTH08").Value = Format(CDec(Row("MONTH08")), "#,##0")
                Fields("MONTH09").Value = Format(CDec(Row("MONTH09")), "#,##0")
                Fields("MONTH10").Value = Format(CDec(Row("MONTH10")), "#,##0")
                Fields("MONTH11").Value = Format(CDec(Row("MONTH11")), "#,##0")
                Fields("MONTH12").Value = Format(CDec(Row("MONTH12")), "#,##0")
                Fields("MONTH13").Value = Format(CDec(Row("MONTH13")), "#,##0")

            ' Percentage branch. Each nonzero value gets one decimal and a "%" suffix, so 12.34
            ' prints as "12.3%". The value is taken to be a percentage already, because nothing is
            ' multiplied by 100. A value of exactly zero leaves the cell blank.
            Case Else
                ' Any zero value gives an empty string, not "0.0%", so missing periods show as
                ' empty cells rather than as a zero rate.
                If CDec(Row("MONTH01")) = 0 Then
                    Fields("MONTH01").Value = ""
                Else
                    Fields("MONTH01").Value = Format(CDec(Row("MONTH01")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH02")) = 0 Then
                    Fields("MONTH02").Value = ""
                Else
                    Fields("MONTH02").Value = Format(CDec(Row("MONTH02")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH03")) = 0 Then
                    Fields("MONTH03").Value = ""
                Else
                    Fields("MONTH03").Value = Format(CDec(Row("MONTH03")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH04")) = 0 Then
                    Fields("MONTH04").Value = ""
                Else
                    Fields("MONTH04").Value = Format(CDec(Row("MONTH04")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH05")) = 0 Then
                    Fields("MONTH05").Value = ""
                Else
                    Fields("MONTH05").Value = Format(CDec(Row("MONTH05")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH06")) = 0 Then
                    Fields("MONTH06").Value = ""
                Else
                    Fields("MONTH06").Value = Format(CDec(Row("MONTH06")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH07")) = 0 Then
                    Fields("MONTH07").Value = ""
                Else
                    Fields("MONTH07").Value = Format(CDec(Row("MONTH07")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH08")) = 0 Then
                    Fields("MONTH08").Value = ""
                Else
                    Fields("MONTH08").Value = Format(CDec(Row("MONTH08")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH09")) = 0 Then
                    Fields("MONTH09").Value = ""
                Else
                    Fields("MONTH09").Value = Format(CDec(Row("MONTH09")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH10")) = 0 Then
                    Fields("MONTH10").Value = ""
                Else
                    Fields("MONTH10").Value = Format(CDec(Row("MONTH10")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH11")) = 0 Then
                    Fields("MONTH11").Value = ""
                Else
                    Fields("MONTH11").Value = Format(CDec(Row("MONTH11")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH12")) = 0 Then
                    Fields("MONTH12").Value = ""
                Else
                    Fields("MONTH12").Value = Format(CDec(Row("MONTH12")), "#,##0.0") & "%"
                End If
                If CDec(Row("MONTH13")) = 0 Then
                    Fields("MONTH13").Value = ""
                Else
                    Fields("MONTH13").Value = Format(CDec(Row("MONTH13")), "#,##0.0") & "%"
                End If

        End Select

        ' MONTH14 and MONTH15 always use the percentage rule, whatever the ITEM code. ZTAIHI feeds
        ' MONTH14 and YTAIHI feeds MONTH15, and a zero value leaves the cell blank. For example, a
        ' YTAIHI of 105.25 shows as "105.3%".
        If CDec(Row("ZTAIHI")) = 0 Then
            Fields("MONTH14").Value = ""
        Else
            Fields("MONTH14").Value = Format(CDec(Row("ZTAIHI")), "#,##0.0") & "%"
        End If
        If CDec(Row("YTAIHI")) = 0 Then
            Fields("MONTH15").Value = ""
        Else
            Fields("MONTH15").Value = Format(CDec(Row("YTAIHI")), "#,##0.0") & "%"
        End If

        ' The cursor moves forward only after every field is set. If an exception occurs earlier,
        ' mintI stays on the failing row.
        mintI += 1
        eArgs.EOF = False                      'レコードの終わりでないので、False

    End Sub

    ''' <summary>
    ''' Runs each time a detail section is laid out, so it runs once per record returned by
    ''' FetchData.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Index 2 of the shared header data holds the captions that label the store, department
        ' and item parts of the bookmark text.
        Dim rowIndex As Integer = 2

        ' The bookmark text joins the header captions with the current label texts. Its form is
        ' "(store caption：code)name(department caption：code)name(item caption：name)". lblTenpoCD,
        ' lblTENPONM, lblBUSYOCD and lblBUSYONM belong to the group header, so they show whatever
        ' that header last displayed. lblName belongs to the detail section.
        Detail.AddBookmark("(" & gudt帳票ヘッダー項目Data(rowIndex).mstrHeaderNm1 & "：" & lblTenpoCD.Text & ")" & lblTENPONM.Text & _
                "(" & gudt帳票ヘッダー項目Data(rowIndex).mstrHeaderNm3 & "：" & lblBUSYOCD.Text & ")" & lblBUSYONM.Text & _
                "(" & gudt帳票ヘッダー項目Data(rowIndex).mstrHeaderNm5 & "：" & lblName.Text & ")")

        ' mintDetail_Cnt counts formatted detail sections, so even counts, including the first row,
        ' are white and odd ones are WhiteSmoke.
        If mintDetail_Cnt Mod 2 = 0 Then
            Detail.BackColor = Color.White
        Else
            Detail.BackColor = Color.WhiteSmoke
        End If
        ' Counted after the colour is chosen, so the first detail uses count 0.
        mintDetail_Cnt += 1
    End Sub

    '*** レイアウトコード ***
#Region "ActiveReports デザイナーで生成されたコード"
    '帳票オブジェクトの宣言
    Private mintI As Integer = 0
    ''' <summary>
    ''' Field initializers run during construction, so the row count of gdtbPrint is captured when
    ''' New is called. Rows added to gdtbPrint after that are never fetched. If gdtbPrint is Nothing
    ''' at that moment, construction fails.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbPrint.Rows.Count

    ''' <summary>
    ''' State shared across FetchData calls: the current DataRow and its parsed store, department
    ''' and item values.
    ''' </summary>
    Private Row As DataRow
    Private intTENPO As Integer
    Private intBUSYO As Integer
    Private intItem As Integer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these sections. The constructor sets them to
    ''' Nothing and InitializeReport then assigns them from the loaded layout.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHKey As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GrpFKey As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    ''' <summary>
    ''' The control fields below are plain references into the loaded layout. They hold Nothing
    ''' until InitializeReport has run.
    ''' </summary>
    Private Label1 As Label
    Private Label3 As Label
    Private Label4 As Label
    Private txtSEQ As TextBox
    Private txtVer As TextBox
    Private txtPGMID As TextBox
    Private txtHead As TextBox
    Private lblDATE As Label
    Private txtPage As TextBox
    Private txtTotalPage As TextBox
    Private Label5 As Label
    Private Label6 As Label
    Private Line1 As Line
    Private lblBUSYO As Label
    Private lblBUSYOCD As Label
    Private lblBUSYONM As Label
    Private lbl1 As Label
    Private lbl2 As Label
    Private lbl3 As Label
    Private lbl4 As Label
    Private lbl5 As Label
    Private lbl6 As Label
    Private lbl1Kara As Label
    Private lbl2Kara As Label
    Private lbl4Kara As Label
    Private lbl3Kara As Label
    Private lbl1From As Label
    Private lbl1To As Label
    Private lbl2From As Label
    Private lbl2To As Label
    Private lbl3From As Label
    Private lbl4From As Label
    Private lbl3To As Label
    Private lbl4To As Label
    Private lbl5Kara As Label
    Private lbl6Kara As Label
    Private lbl5From As Label
    Private lbl6From As Label
    Private lbl5To As Label
    Private lbl6To As Label
    Private lbl7 As Label
    Private lbl8 As Label
    Private lbl7Kara As Label
    Private lbl8Kara As Label
    Private lbl7From As Label
    Private lbl8From As Label
    Private lbl7To As Label
    Private lbl8To As Label
    Private lbl9 As Label
    Private lbl10 As Label
    Private lbl9Kara As Label
    Private lbl9From As Label
    Private lbl10From As Label
    Private lbl9To As Label
    Private lbl10To As Label
    Private lbl10Kara As Label
    Private LineHead As Line
    Private lbl12 As Label
    Private lbl11 As Label
    Private lbl13 As Label
    Private lblTENPO As Label
    Private lblTenpoCD As Label
    Private lblTENPONM As Label
    Private lblH00 As Label
    Private lblH03 As Label
    Private lblH04 As Label
    Private lblH05 As Label
    Private lblH06 As Label
    Private lblH07 As Label
    Private lblH08 As Label
    Private lblH09 As Label
    Private lblH10 As Label
    Private lblH13 As Label
    Private lblH14 As Label
    Private lblH11 As Label
    Private lblH12 As Label
    Private lblH01 As Label
    Private lblH02 As Label
    Private lblH15 As Label
    Private lblMonth03 As Label
    Private lblMonth04 As Label
    Private lblMonth05 As Label
    Private lblMonth06 As Label
    Private lblMonth07 As Label
    Private lblMonth08 As Label
    Private lblMonth09 As Label
    Private lblMonth10 As Label
    Private lblMonth13 As Label
    Private lblMonth14 As Label
    Private lblMonth11 As Label
    Private lblMonth12 As Label
    Private lblName As Label
    Private lblITEM As Label
    Private lblMonth01 As Label
    Private lblMonth02 As Label
    Private lblName1 As Label
    Private lblMonth15 As Label
    ''' <summary>
    ''' The sections are cleared first and then filled by InitializeReport. A report created without
    ''' calling it would have no layout and no section references.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        PageHeader = Nothing
        GrpHKey = Nothing
        Detail = Nothing
        GrpFKey = Nothing
        PageFooter = Nothing
        InitializeReport()

    End Sub

    ''' <summary>
    ''' Every control is looked up by its position in its section, not by name. The order of the
    ''' Controls collections in the .rpx must therefore stay exactly as cast here. Reordering,
    ''' adding or removing a control in the designer either throws InvalidCastException or binds a
    ''' field to the wrong control.
    ''' </summary>
    Public Sub InitializeReport()
        ' Loads the layout from the embedded resource named "YD6011.RptYD6011_Out.rpx". The
        ' section names used below must match the section names inside that file.
        Me.LoadLayout(Me.GetType, "YD6011.RptYD6011_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHKey = CType(Me.Sections("GrpHKey"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFKey = CType(Me.Sections("GrpFKey"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Page header controls 0–11: fixed labels, the program, version, sequence and title boxes,
        ' the print-date label and the page-number boxes used by DataInitialize.
        Me.Label1 = CType(Me.PageHeader.Controls(0), Label)
        Me.Label3 = CType(Me.PageHeader.Controls(1), Label)
        Me.Label4 = CType(Me.PageHeader.Controls(2), Label)
        Me.txtSEQ = CType(Me.PageHeader.Controls(3), TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(4), TextBox)
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), TextBox)
        Me.txtHead = CType(Me.PageHeader.Controls(6), TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), Label)
        ' Group header controls 0–66: the search-condition label sets, the radio-box labels
        ' lbl11–lbl13, the store and department captions and codes, and the column headings
        ' lblH00–lblH15.
        Me.Line1 = CType(Me.GrpHKey.Controls(0), Line)
        Me.lblBUSYO = CType(Me.GrpHKey.Controls(1), Label)
        Me.lblBUSYOCD = CType(Me.GrpHKey.Controls(2), Label)
        Me.lblBUSYONM = CType(Me.GrpHKey.Controls(3), Label)
        Me.lbl1 = CType(Me.GrpHKey.Controls(4), Label)
        Me.lbl2 = CType(Me.GrpHKey.Controls(5), Label)
        Me.lbl3 = CType(Me.GrpHKey.Controls(6), Label)
        Me.lbl4 = CType(Me.GrpHKey.Controls(7), Label)
        Me.lbl5 = CType(Me.GrpHKey.Controls(8), Label)
        Me.lbl6 = CType(Me.GrpHKey.Controls(9), Label)
        Me.lbl1Kara = CType(Me.GrpHKey.Controls(10), Label)
        Me.lbl2Kara = CType(Me.GrpHKey.Controls(11), Label)
        Me.lbl4Kara = CType(Me.GrpHKey.Controls(12), Label)
        Me.lbl3Kara = CType(Me.GrpHKey.Controls(13), Label)
        Me.lbl1From = CType(Me.GrpHKey.Controls(14), Label)
        Me.lbl1To = CType(Me.GrpHKey.Controls(15), Label)
        Me.lbl2From = CType(Me.GrpHKey.Controls(16), Label)
        Me.lbl2To = CType(Me.GrpHKey.Controls(17), Label)
        Me.lbl3From = CType(Me.GrpHKey.Controls(18), Label)
        Me.lbl4From = CType(Me.GrpHKey.Controls(19), Label)
        Me.lbl3To = CType(Me.GrpHKey.Controls(20), Label)
        Me.lbl4To = CType(Me.GrpHKey.Controls(21), Label)
        Me.lbl5Kara = CType(Me.GrpHKey.Controls(22), Label)
        Me.lbl6Kara = CType(Me.GrpHKey.Controls(23), Label)
        Me.lbl5From = CType(Me.GrpHKey.Controls(24), Label)
        Me.lbl6From = CType(Me.GrpHKey.Controls(25), Label)
        Me.lbl5To = CType(Me.GrpHKey.Controls(26), Label)
        Me.lbl6To = CType(Me.GrpHKey.Controls(27), Label)
        Me.lbl7 = CType(Me.GrpHKey.Controls(28), Label)
        Me.lbl8 = CType(Me.GrpHKey.Controls(29), Label)
        Me.lbl7Kara = CType(Me.GrpHKey.Controls(30), Label)
        Me.lbl8Kara = CType(Me.GrpHKey.Controls(31), Label)
        Me.lbl7From = CType(Me.GrpHKey.Controls(32), Label)
        Me.lbl8From = CType(Me.GrpHKey.Controls(33), Label)
        Me.lbl7To = CType(Me.GrpHKey.Controls(34), Label)
        Me.lbl8To = CType(Me.GrpHKey.Controls(35), Label)
        Me.lbl9 = CType(Me.GrpHKey.Controls(36), Label)
        Me.lbl10 = CType(Me.GrpHKey.Controls(37), Label)
        Me.lbl9Kara = CType(Me.GrpHKey.Controls(38), Label)
        Me.lbl9From = CType(Me.GrpHKey.Controls(39), Label)
        Me.lbl10From = CType(Me.GrpHKey.Controls(40), Label)
        Me.lbl9To = CType(Me.GrpHKey.Controls(41), Label)
        Me.lbl10To = CType(Me.GrpHKey.Controls(42), Label)
        Me.lbl10Kara = CType(Me.GrpHKey.Controls(43), Label)
        Me.LineHead = CType(Me.GrpHKey.Controls(44), Line)
        Me.lbl12 = CType(Me.GrpHKey.Controls(45), Label)
        Me.lbl11 = CType(Me.GrpHKey.Controls(46), Label)
        Me.lbl13 = CType(Me.GrpHKey.Controls(47), Label)
        Me.lblTENPO = CType(Me.GrpHKey.Controls(48), Label)
        Me.lblTenpoCD = CType(Me.GrpHKey.Controls(49), Label)
        Me.lblTENPONM = CType(Me.GrpHKey.Controls(50), Label)
        Me.lblH00 = CType(Me.GrpHKey.Controls(51), Label)
        Me.lblH03 = CType(Me.GrpHKey.Controls(52), Label)
        Me.lblH04 = CType(Me.GrpHKey.Controls(53), Label)
        Me.lblH05 = CType(Me.GrpHKey.Controls(54), Label)
        Me.lblH06 = CType(Me.GrpHKey.Controls(55), Label)
        Me.lblH07 = CType(Me.GrpHKey.Controls(56), Label)
        Me.lblH08 = CType(Me.GrpHKey.Controls(57), Label)
        Me.lblH09 = CType(Me.GrpHKey.Controls(58), Label)
        Me.lblH10 = CType(Me.GrpHKey.Controls(59), Label)
        Me.lblH13 = CType(Me.GrpHKey.Controls(60), Label)
        Me.lblH14 = CType(Me.GrpHKey.Controls(61), Label)
        Me.lblH11 = CType(Me.GrpHKey.Controls(62), Label)
        Me.lblH12 = CType(Me.GrpHKey.Controls(63), Label)
        Me.lblH01 = CType(Me.GrpHKey.Controls(64), Label)
        Me.lblH02 = CType(Me.GrpHKey.Controls(65), Label)
        Me.lblH15 = CType(Me.GrpHKey.Controls(66), Label)
        ' Detail controls 0–17: the value columns lblMonth01–lblMonth15 and the item name labels.
        ' The order is not numeric, so each index must match the layout.
        Me.lblMonth03 = CType(Me.Detail.Controls(0), Label)
        Me.lblMonth04 = CType(Me.Detail.Controls(1), Label)
        Me.lblMonth05 = CType(Me.Detail.Controls(2), Label)
        Me.lblMonth06 = CType(Me.Detail.Controls(3), Label)
        Me.lblMonth07 = CType(Me.Detail.Controls(4), Label)
        Me.lblMonth08 = CType(Me.Detail.Controls(5), Label)
        Me.lblMonth09 = CType(Me.Detail.Controls(6), Label)
        Me.lblMonth10 = CType(Me.Detail.Controls(7), Label)
        Me.lblMonth13 = CType(Me.Detail.Controls(8), Label)
        Me.lblMonth14 = CType(Me.Detail.Controls(9), Label)
        Me.lblMonth11 = CType(Me.Detail.Controls(10), Label)
        Me.lblMonth12 = CType(Me.Detail.Controls(11), Label)
        Me.lblName = CType(Me.Detail.Controls(12), Label)
        Me.lblITEM = CType(Me.Detail.Controls(13), Label)
        Me.lblMonth01 = CType(Me.Detail.Controls(14), Label)
        Me.lblMonth02 = CType(Me.Detail.Controls(15), Label)
        Me.lblName1 = CType(Me.Detail.Controls(16), Label)
        Me.lblMonth15 = CType(Me.Detail.Controls(17), Label)
    End Sub


#End Region

    ''' <summary>
    ''' 概要  :検索条件を設定する。
    ''' </summary>
    Private Sub sub検索条件設定処理()
        ' Builds the header's search-condition block in three steps. The conditions chosen on the
        ' print-range form are gathered into a temporary table, the rows are ordered by their POSY
        ' position, and each row is placed into a numbered label slot. After that the radio-box
        ' summaries and the column captions are written.
        Dim dtbsort As DataTable
        Dim dtbTitle As New DataTable
        Dim strsort As String
        Dim intj As Integer

        ' POSY is the sort key. Conditions therefore appear in the header by their configured
        ' position, not in the order they were collected.
        strsort = " POSY "
        subdtbTitle_New_Set(dtbTitle)
        ' intj starts at -1 and Sub検索条件格納 increases it once per row added. It ends as the index of
        ' the last row, which is one less than the row count, or -1 when nothing was added.
        intj = -1
        Sub検索条件格納(dtbTitle, intj)

        'データテーブルのソート
        Dim dv As DataView = dtbTitle.DefaultView
        ' The DataView sort does not reorder the table itself. The sorted order is copied out by
        ' importing each row, in view order, into an empty clone with the same columns. For
        ' example, rows with POSY 30, 10 and 20 become the order 10, 20, 30, so the condition with
        ' POSY 10 fills slot 1.
        dtbsort = dtbTitle.Clone
        dv.Sort = strsort
        For Each drv As DataRowView In dv
            dtbsort.ImportRow(drv.Row)
        Next
        ' The unsorted table is cleared and replaced by the sorted copy. Sub検索条件設定 then reads rows
        ' by index, and only the sorted order gives the intended slot layout.
        dtbTitle.Clear()
        dtbTitle = dtbsort
        Sub検索条件設定(dtbTitle, intj)
        dtbTitle = Nothing
        Dim iRow As Integer

        ' Radio group 2 is shown in lbl11, group 1 in lbl12 and group 3 in lbl13. A group's label
        ' is shown only when its flag is 1.
        iRow = 2
        If gudtラジオボックス項目Data(iRow).mintFlag = 1 Then
            lbl11.Visible = True
            ' The selected option number, 1–8, picks the matching option name, shown after the
            ' group name and two spaces. A type outside 1–8 leaves the label visible with its
            ' layout text unchanged.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm8
            End Select
        End If

        ' Radio group 1 follows the same pattern, with the option chosen by gintRbn1_Type.
        iRow = 1
        If gudtラジオボックス項目Data(iRow).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm8
            End Select
        End If

        ' Radio group 3 follows the same pattern, with the option chosen by gintRbn3_Type.
        iRow = 3
        If gudtラジオボックス項目Data(iRow).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(iRow).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(iRow).mstrchkNm8
            End Select
        End If

        Dim intNum As Integer

        ' Header row 2 gives the store and department captions. These are the same entries
        ' Detail_Format uses for the bookmark text.
        intNum = 2
        lblTENPO.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm1
        lblBUSYO.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm3
        Select Case gintRbn1_Type
            Case 1
                lblH01.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm2
            Case 2
                lblH01.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm4
            Case 3
                lblH01.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm6
            Case 4
                lblH01.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm8
            Case 5
                lblH01.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm10
        End Select

        intNum = 1
        ' Header row 1 gives the first column caption and, below, the captions of the three
        ' trailing columns. The twelve period columns take their captions from Hani_Date entries
        ' 1–12.
        lblH00.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm1
        lblH01.Text = Hani_Date(1).strName
        lblH02.Text = Hani_Date(2).strName
        lblH03.Text = Hani_Date(3).strName
        lblH04.Text = Hani_Date(4).strName
        lblH05.Text = Hani_Date(5).strName
        lblH06.Text = Hani_Date(6).strName
        lblH07.Text = Hani_Date(7).strName
        lblH08.Text = Hani_Date(8).strName
        lblH09.Text = Hani_Date(9).strName
        lblH10.Text = Hani_Date(10).strName
        lblH11.Text = Hani_Date(11).strName
        lblH12.Text = Hani_Date(12).strName
        ' These three captions head the columns MONTH13, MONTH14 (ZTAIHI) and MONTH15 (YTAIHI)
        ' that FetchData may hide.
        lblH13.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm2
        lblH14.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm4
        lblH15.Text = gudt帳票ヘッダー項目Data(intNum).mstrHeaderNm6

    End Sub

    ''' <summary>
    ''' 概要  :データテーブル列を設定
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        ' Defines the working table for search conditions. Each row holds a caption, a sort
        ' position, a from/to pair and a flag that decides whether the "to" part is shown. The
        ' table is passed ByRef but is only changed in place.
        dtbtitle.Clear()

        ' The "To" column is later read and written as "TO". DataColumnCollection lookup by name
        ' ignores case when only one column matches, so both spellings reach the same column.
        dtbtitle.Columns.Add("NAME", Type.GetType("System.String"))
        dtbtitle.Columns.Add("POSY", Type.GetType("System.Int32"))
        dtbtitle.Columns.Add("FROM", Type.GetType("System.String"))
        dtbtitle.Columns.Add("To", Type.GetType("System.String"))
        dtbtitle.Columns.Add("TOFLAG", Type.GetType("System.Int32"))

        ' Defaults matter because some branches set only FROM. Such rows get an empty "To" and
        ' TOFLAG 0, and Sub検索条件設定 then shows the "from" part only.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' 概要  :検索条件をデータテーブルに格納する。
    ''' </summary>
    ''' <param name="dtbTitle">データテーブル　INOUT</param>
    ''' <param name="intJ">格納数　INOUT</param>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        ' Scans item slots 1–23 of the print-range form's item data. For each condition that is in
        ' use it appends one row with the condition's position, its caption with "*" removed, and
        ' the texts the user entered. Every append increases intJ, so the caller learns how many
        ' rows were added.
        Dim rowTitle As DataRow
        Dim crntI As Integer = 1

        ' A post-test loop. It runs with crntI = 1 through 23, and each Case matches one form
        ' item, with the item number used as its index in gudt項目Data.
        Do
            With gFrmプリント範囲
                Select Case crntI
                    Case 1 '店舗
                        ' The store condition is added when its flag is 1 or when gintIni処理店舗 is
                        ' not 99999. In the second case only FROM is set, so TO stays empty and
                        ' TOFLAG stays 0 and the header prints a single store. The "to" part is
                        ' filled only when gintIni処理店舗 is 99999.
                        If ((.gudt項目Data(crntI).mintFlag = 1) Or (gintIni処理店舗 <> 99999)) Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            ' Removes every "*" from the item name before it becomes the printed
                            ' caption.
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                rowTitle.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(rowTitle)                         'レコードの追加
                        End If

                        ' Flag 10 or 11 adds a separate row whose FROM is the fixed free-selection
                        ' text and whose TOFLAG is 0, so no range is printed. For the store item
                        ' this can add a second row alongside the one above when gintIni処理店舗 is
                        ' not 99999.
                        If .gudt項目Data(crntI).mintFlag = 10 Or .gudt項目Data(crntI).mintFlag = 11 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = "自由選択"
                            rowTitle.Item("TO") = ""
                            rowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)                         'レコードの追加
                        End If

                    Case 2 '対象年月
                        ' The year-month condition depends on whether the form's year-month label
                        ' is visible, not on the item flag. It always records both ends with the
                        ' item's TOFLAG.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt年月To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)                         'レコードの追加
                        End If
                    Case 3 '対象日付
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date "to" part is recorded only when its textbox is visible on
                            ' the form. Otherwise the defaults leave TOFLAG 0 and only the start
                            ' date prints.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                rowTitle.Item("TO") = gFrmプリント範囲.txt日付To.Text
                                rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(rowTitle)                         'レコードの追加
                        End If
                    Case 4 '大分類
                        ' Cases 4–23 mostly repeat one pattern. When the flag is 1, the item's
                        ' From/To textboxes and its TOFLAG are copied. Cases 6, 7, 8 and 19 also
                        ' accept flags 10 and 11 for the free-selection row.
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 5 '分類
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()        '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt分類To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 6 '部門
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()        '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt部門To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(crntI).mintFlag = 10 Or .gudt項目Data(crntI).mintFlag = 11 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = "自由選択"
                            rowTitle.Item("TO") = ""
                            rowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)                         'レコードの追加
                        End If
                    Case 7 '仕入先
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt仕入先To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(crntI).mintFlag = 10 Or .gudt項目Data(crntI).mintFlag = 11 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = "自由選択"
                            rowTitle.Item("TO") = ""
                            rowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 8 'メーカー
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(crntI).mintFlag = 10 Or .gudt項目Data(crntI).mintFlag = 11 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = "自由選択"
                            rowTitle.Item("TO") = ""
                            rowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 9 '商品
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt商品To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 10 '得意先
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 11 '担当者
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 12 'クラス
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 13 '委託
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt委託To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 14 'レポート
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 15 'レジ
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 16 '品番
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt品番to.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 17 'カラー
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 18 'サイズ
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 19 '季節
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt季節To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(crntI).mintFlag = 10 Or .gudt項目Data(crntI).mintFlag = 11 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定
                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = "自由選択"
                            rowTitle.Item("TO") = ""
                            rowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 20 '年月日
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 21 '年月日2
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt年月日２To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 22 '年月日3
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt年月日３To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case 23 '年月日4
                        If .gudt項目Data(crntI).mintFlag = 1 Then
                            intJ += 1     'カウントアップ
                            rowTitle = dtbTitle.NewRow()            '新しいレコードの設定

                            rowTitle.Item("POSY") = .gudt項目Data(crntI).mintPosY
                            rowTitle.Item("NAME") = Replace(.gudt項目Data(crntI).mstrName, "*", "")
                            rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            rowTitle.Item("TO") = gFrmプリント範囲.txt年月日４To.Text
                            rowTitle.Item("TOFLAG") = .gudt項目Data(crntI).mintToTxtFlag

                            dtbTitle.Rows.Add(rowTitle)
                        End If

                End Select
            End With

            ' The loop stops after crntI reaches 23. Item slots above 23 are never read.
            crntI += 1
        Loop Until crntI > 23
    End Sub

    ''' <summary>
    ''' 概要  :データテーブルより文字列を設定する。
    ''' </summary>
    ''' <param name="dtbTitle">データテーブル　IN</param>
    ''' <param name="intmax">格納数　IN</param>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        ' Writes the sorted condition rows into the numbered label sets of the group header. Row n
        ' goes into lbl(n+1), lbl(n+1)From, lbl(n+1)Kara and lbl(n+1)To.
        Dim rowTitle As DataRow
        Dim crntI As Integer = 0
        ' intmax is the last row index, so the loop visits rows 0 to intmax. For example, four
        ' rows give intmax = 3 and fill slots 1–4. With intmax = -1 the body never runs and every
        ' condition label keeps its layout state.
        Do While crntI <= intmax

            ' The row is read before the Select. A table with more than ten rows still has every
            ' row read, but rows at index 10 and above match no Case and are not printed.
            rowTitle = dtbTitle.Rows(crntI)

            ' Only indices 0–9 have label sets, so at most ten conditions appear in the header.
            Select Case crntI
                Case 0

                    ' TOFLAG 1 reveals the range separator and the "to" text. Any other value
                    ' leaves them as the layout set them, so the condition prints as a single
                    ' value.
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl1Kara.Visible = True
                        Me.lbl1To.Visible = True
                        Me.lbl1To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    ' The caption and "from" text of a slot are shown for every row placed,
                    ' whatever its TOFLAG.
                    Me.lbl1.Visible = True
                    Me.lbl1From.Visible = True
                    Me.lbl1.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl1From.Text = CStr(rowTitle.Item("FROM"))

                Case 1
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl2Kara.Visible = True
                        Me.lbl2To.Visible = True
                        Me.lbl2To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    Me.lbl2.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl2From.Text = CStr(rowTitle.Item("FROM"))

                Case 2
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl3Kara.Visible = True
                        Me.lbl3To.Visible = True
                        Me.lbl3To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    Me.lbl3.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl3From.Text = CStr(rowTitle.Item("FROM"))

                Case 3
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl4Kara.Visible = True
                        Me.lbl4To.Visible = True
                        Me.lbl4To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    Me.lbl4.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl4From.Text = CStr(rowTitle.Item("FROM"))

                Case 4
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl5Kara.Visible = True
                        Me.lbl5To.Visible = True
                        Me.lbl5To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    Me.lbl5.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl5From.Text = CStr(rowTitle.Item("FROM"))

                Case 5
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl6Kara.Visible = True
                        Me.lbl6To.Visible = True
                        Me.lbl6To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    Me.lbl6.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl6From.Text = CStr(rowTitle.Item("FROM"))
                Case 6
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl7Kara.Visible = True
                        Me.lbl7To.Visible = True
                        Me.lbl7To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    Me.lbl7.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl7From.Text = CStr(rowTitle.Item("FROM"))
                Case 7
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl8Kara.Visible = True
                        Me.lbl8To.Visible = True
                        Me.lbl8To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    Me.lbl8.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl8From.Text = CStr(rowTitle.Item("FROM"))
                Case 8
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl9Kara.Visible = True
                        Me.lbl9To.Visible = True
                        Me.lbl9To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    Me.lbl9.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl9From.Text = CStr(rowTitle.Item("FROM"))
                Case 9
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl10Kara.Visible = True
                        Me.lbl10To.Visible = True
                        Me.lbl10To.Text = CStr(rowTitle.Item("TO"))
                    End If
                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    Me.lbl10.Text = CStr(rowTitle.Item("NAME"))
                    Me.lbl10From.Text = CStr(rowTitle.Item("FROM"))
            End Select

            ' Moves to the next row. Labels for slots with no row are never touched here.
            crntI += 1
        Loop
    End Sub

End Class
