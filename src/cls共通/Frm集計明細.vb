Imports System.Collections.Generic
Imports System.Threading.Tasks

Namespace cls共通

    ''' <summary>
    ''' The fetch engine. The caller clears the slots (subPara_new), fills them, and calls ShowDialog:
    ''' a small progress form builds one SELECT from the slots, runs it on gcnnMate, fills
    ''' gudtOutTable_1 and closes itself. An error or the operator's 中止 sets gblnCancel.
    '''
    ''' Catalogue of the gPara取得 items (table, what it sums, result column):
    '''   41  在庫         the items below whose intTotal41 is 1 or -1, with that sign, dated before the
    '''                    period start                                          TOT1_DKEI
    '''    1  在庫繰越     zaitz KBN 1 (opening balances), DKEI                   (41 only)
    '''    7  仕入         sitzm DKEI                                             (41 only)
    '''    8  振替         idotz DKEI                                             (41 only)
    '''    9  棚卸増       zaitz KBN 2, DKEI                                      (41 only)
    '''   10  評価増       zaitz KBN 3, DKEI                                      (41 only)
    '''   11  売上原価     urtzm DKEI                                             (41 only)
    '''   12  ロス         zaitz KBN 4, DKEI                                      (41 only)
    '''   51  仕入         sitzm DKEI                                             SIRALL_DKEI
    '''   53  売上         urtzm URKEI                                            URIALL_URKEI
    '''   54  売上原価     urtzm DKEI                                             URIALL_DKEI
    '''    3  ロス         zaitz KBN 4, DKEI                                      ZAI_R_DKEI
    '''   39  客数         eigyz KSUU (buyers), KOSU (visitors)                   KYAKU_KSUU, EIGYO_KOSU
    '''   56  月中振替     idotz DKEI                                             IDOALL_DKEI
    '''   57  経費         keihz UKEI                                             KEIHI_UKEI
    '''   30  予算         yosaz DKEI, URKEI, SORI                                YOS_TEN_DKEI, YOS_TEN_URKEI, YOS_TEN_SORI
    ''' gPara基本 slots: 1 date (YMD), 3 部署 (TENPO), 5 分類 (BUNRUI), 6 部門 (BUMON), 7 仕入先 (SIIRE),
    ''' 37 店舗 (TENGYO), 40 expense class (FRKUBN); a table without the column is not narrowed by it,
    ''' and groups on it as 0. Grouped slots come out as G + column. gParaヒント 4, 6 and 8 go into the
    ''' reads of urtzm, sitzm and idotz. gPara明細, メーカー (8) and 季節 (29) are members only.
    ''' </summary>
    Public Class Frm集計明細
        Inherits Form

        ''' <summary>
        ''' One slot of the range and grouping settings. blnWhereFlag narrows a read to
        ''' lngFrom..lngTo, or to a code list for slots 3, 6 and 7. intGroup -1 leaves the slot
        ''' ungrouped, and 0 or more makes it a GROUP BY column ranked by that value.
        ''' </summary>
        Public Structure udtPara基本
            Public blnWhereFlag As Boolean
            Public lngFrom As Long
            Public lngTo As Long
            Public intGroup As Integer
        End Structure

        ''' <summary>
        ''' intTotal41 is written into the SQL as a multiplier on DKEI when item 41 is requested.
        ''' Any nonzero value folds the item into TOT1_DKEI, and 0 keeps it in its own columns.
        ''' </summary>
        Public Structure udtPara取得
            Public blnGetFlag As Boolean
            Public intTotal41 As Integer
        End Structure

        Public Structure udtPara明細
            Public blnGetFlag As Boolean
        End Structure

        Public Structure udtParaヒント
            Public strHinto As String
        End Structure

        ''' <summary>
        ''' The highest indexes used are 57 in gPara取得 (item keys) and 40 in gPara基本 (slot FRKUBN),
        ''' so these bounds must stay at least that large.
        ''' </summary>
        Public gPara基本(50) As udtPara基本
        Public gPara取得(60) As udtPara取得
        Public gPara明細(10) As udtPara明細
        Public gParaヒント(10) As udtParaヒント

        ''' <summary>
        ''' A code list takes effect only when its matching mbln*Free flag and its slot's
        ''' blnWhereFlag are both set. The fetch reads only the TENPO, BUMON and SIIRE lists,
        ''' through slots 3, 6 and 7.
        ''' </summary>
        Public mudtTENPO_SET() As Integer
        Public mudtBUMON_SET() As Integer
        Public mudtSIIRE_SET() As Integer
        Public mudtMAKER_SET() As Integer
        Public mudtKISETU_SET() As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mintBUMON_Free_MAX As Integer
        Public mintSIIRE_Free_MAX As Integer
        Public mintMAKER_Free_MAX As Integer
        Public mintKISETU_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mblnBumonFree As Boolean
        Public mblnSiireFree As Boolean
        Public mblnMakerFree As Boolean
        Public mblnKisetuFree As Boolean

        ''' <summary>
        ''' gcnnMate must be assigned before ShowDialog, because the command is bound to it when it
        ''' is built. gudtOutTable_1 is replaced only after a successful fill.
        ''' </summary>
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gcnnMate As OracleConnection
        Public gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable

        ''' <summary>
        ''' strExpr and strCol are parallel arrays: strExpr(i) is summed into strCol(i). An empty
        ''' strCol means the item is read only when it folds into TOT1_DKEI. A strKBN of Nothing
        ''' adds no KBN filter.
        ''' </summary>
        Private Class Item
            Public strTable As String
            Public strKBN As String
            Public strExpr() As String
            Public strCol() As String
        End Class

        ''' <summary>
        ''' The key is the item's index in gPara取得. Items 1 and 7 to 12 have no own column, so they
        ''' are read only when item 41 is set and their intTotal41 is nonzero.
        ''' </summary>
        Private Shared ReadOnly mItems As New Dictionary(Of Integer, Item) From {
            {1, New Item With {.strTable = "zaitz", .strKBN = "1", .strExpr = {"DKEI"}, .strCol = {}}},
            {7, New Item With {.strTable = "sitzm", .strExpr = {"DKEI"}, .strCol = {}}},
            {8, New Item With {.strTable = "idotz", .strExpr = {"DKEI"}, .strCol = {}}},
            {9, New Item With {.strTable = "zaitz", .strKBN = "2", .strExpr = {"DKEI"}, .strCol = {}}},
            {10, New Item With {.strTable = "zaitz", .strKBN = "3", .strExpr = {"DKEI"}, .strCol = {}}},
            {11, New Item With {.strTable = "urtzm", .strExpr = {"DKEI"}, .strCol = {}}},
            {12, New Item With {.strTable = "zaitz", .strKBN = "4", .strExpr = {"DKEI"}, .strCol = {}}},
            {51, New Item With {.strTable = "sitzm", .strExpr = {"DKEI"}, .strCol = {"SIRALL_DKEI"}}},
            {53, New Item With {.strTable = "urtzm", .strExpr = {"URKEI"}, .strCol = {"URIALL_URKEI"}}},
            {54, New Item With {.strTable = "urtzm", .strExpr = {"DKEI"}, .strCol = {"URIALL_DKEI"}}},
            {3, New Item With {.strTable = "zaitz", .strKBN = "4", .strExpr = {"DKEI"}, .strCol = {"ZAI_R_DKEI"}}},
            {39, New Item With {.strTable = "eigyz", .strExpr = {"KSUU", "KOSU"}, .strCol = {"KYAKU_KSUU", "EIGYO_KOSU"}}},
            {56, New Item With {.strTable = "idotz", .strExpr = {"DKEI"}, .strCol = {"IDOALL_DKEI"}}},
            {57, New Item With {.strTable = "keihz", .strExpr = {"UKEI"}, .strCol = {"KEIHI_UKEI"}}},
            {30, New Item With {.strTable = "yosaz", .strExpr = {"DKEI", "URKEI", "SORI"}, .strCol = {"YOS_TEN_DKEI", "YOS_TEN_URKEI", "YOS_TEN_SORI"}}}}

        ' The columns of each table, and the hint slot of those that take one.
        Private Shared ReadOnly mColumns As New Dictionary(Of String, String) From {
            {"urtzm", " TENGYO TENPO BUNRUI BUMON SIIRE "}, {"sitzm", " TENGYO TENPO BUNRUI BUMON SIIRE "},
            {"idotz", " TENGYO TENPO BUNRUI BUMON SIIRE "}, {"zaitz", " TENGYO TENPO BUNRUI BUMON SIIRE "},
            {"eigyz", " TENGYO TENPO "}, {"keihz", " TENGYO TENPO FRKUBN "}, {"yosaz", " TENGYO TENPO "}}
        ''' <summary>
        ''' Maps a table to its gParaヒント index. The hint text goes straight after SELECT with no
        ''' separator added, and a hint of Nothing concatenates as empty.
        ''' </summary>
        Private Shared ReadOnly mHint As New Dictionary(Of String, Integer) From {{"urtzm", 4}, {"sitzm", 6}, {"idotz", 8}}
        ''' <summary>
        ''' Slot 1 (the date) is absent because it filters YMD separately. The key order here fixes
        ''' the order of WHERE terms and of the group candidates.
        ''' </summary>
        Private Shared ReadOnly mSlotColumn As New Dictionary(Of Integer, String) From {
            {3, "TENPO"}, {5, "BUNRUI"}, {6, "BUMON"}, {7, "SIIRE"}, {37, "TENGYO"}, {40, "FRKUBN"}}

        Private ReadOnly lblMsg As New Label With {.Text = "集計中です。", .Left = 20, .Top = 20, .Width = 260}
        Private WithEvents btnCancel As New Button With {.Text = "中止", .Left = 110, .Top = 55}
        Private WithEvents tmrWait As New Timer With {.Interval = 20}
        ''' <summary>
        ''' mCmd is shared between the worker thread, which runs it, and the UI thread, which may
        ''' cancel it. mstrError is set by the worker and read after the dialog closes.
        ''' </summary>
        Private mTask As Task
        Private mCmd As OracleCommand
        Private mstrError As String

        Public Sub New()
            Text = "集計"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(300, 95)
            ' With no control box, the form closes only when tmrWait sees the fetch finish. 中止
            ' only requests cancellation and does not close the form.
            ControlBox = False
            Controls.Add(lblMsg)
            Controls.Add(btnCancel)
            ' Runs the reset so every slot starts ungrouped (intGroup -1) rather than at the
            ' structure default of 0, which would group it.
            subPara_new()
        End Sub

        ''' <summary>Clears every slot, item, hint and list.</summary>
        Public Sub subPara_new()
            ' ReDim without Preserve makes new arrays of default elements, dropping every earlier
            ' setting.
            ReDim gPara基本(50), gPara取得(60), gPara明細(10), gParaヒント(10)
            For intI As Integer = 0 To gPara基本.Length - 1
                gPara基本(intI).intGroup = -1
            Next
            ' Lists are set empty, not Nothing, so they are safe to read even before a caller
            ' assigns them.
            mudtTENPO_SET = {} : mudtBUMON_SET = {} : mudtSIIRE_SET = {} : mudtMAKER_SET = {} : mudtKISETU_SET = {}
            mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
            mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
            gblnCancel = False
        End Sub

        ''' <summary>Runs the fetch, behind the progress form when gblnFrmDisp is set.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            ' Reset on every call, so a cancel or error from an earlier run does not carry over.
            gblnCancel = False
            mstrError = Nothing
            ' The command is built before any thread starts, so 中止 always has a command to cancel.
            mCmd = fncCommand()
            If gblnFrmDisp Then
                ' Blocks until tmrWait sets DialogResult. The Shown handler starts the worker that
                ' runs the fetch.
                MyBase.ShowDialog()
            Else
                ' Runs on the caller's thread with no form shown, so no cancel is possible here.
                subFill()
            End If
            ' mstrError stays Nothing after a cancel, so only a real failure shows the message.
            If mstrError IsNot Nothing Then
                gblnCancel = True
                MsgBox("データの取得に失敗しました。" & vbCrLf & mstrError)
            End If
            ' A 中止 pressed just before the timer notices completion still returns Cancel, even if
            ' gudtOutTable_1 was already filled.
            Return If(gblnCancel, DialogResult.Cancel, DialogResult.OK)
        End Function

        ''' <summary>
        ''' Fills a fresh table and swaps it in only after Fill returns, so a failed or cancelled
        ''' run leaves the previous result in place. The error message is recorded only when the
        ''' operator did not cancel.
        ''' </summary>
        Private Sub subFill()
            Try
                Dim dtb As New DataTable
                Using da As New OracleDataAdapter(mCmd)
                    da.Fill(dtb)
                End Using
                gudtOutTable_1 = dtb
            Catch ex As Exception
                If Not gblnCancel Then mstrError = ex.Message
            End Try
        End Sub

        Private Sub Frm集計明細_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            ' Shown fires once the form is visible, so the progress form is on screen before the
            ' query starts. Task.Run moves subFill off the UI thread, and the timer polls it every
            ' 20 ms.
            mTask = Task.Run(AddressOf subFill)
            tmrWait.Start()
        End Sub

        Private Sub tmrWait_Tick(sender As Object, e As EventArgs) Handles tmrWait.Tick
            If mTask.IsCompleted Then
                tmrWait.Stop()
                ' Setting DialogResult on a modal form closes it and returns control from
                ' MyBase.ShowDialog.
                DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
            ' The flag alone makes ShowDialog return Cancel. Any exception from Cancel, such as
            ' one raised when the command is not running, is ignored.
            gblnCancel = True
            Try
                mCmd.Cancel()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Builds the SELECT: one read per item, summed by the grouped slots.</summary>
        Private Function fncCommand() As OracleCommand
            ' Collects the grouped slots and orders them by intGroup. For example, slot 37 with
            ' intGroup 0 and slot 3 with intGroup 1 give GROUP BY GTENGYO, GTENPO.
            Dim lstGroup As New List(Of Integer)
            For Each intSlot As Integer In mSlotColumn.Keys
                If gPara基本(intSlot).intGroup >= 0 Then lstGroup.Add(intSlot)
            Next
            lstGroup.Sort(Function(a, b) gPara基本(a).intGroup.CompareTo(gPara基本(b).intGroup))

            Dim lstCol As New List(Of String)
            Dim lstRead As New List(Of KeyValuePair(Of Integer, Item))
            ' Picks the result columns and the items to read. Example: with items 41, 7
            ' (intTotal41 1), 11 (intTotal41 -1) and 53 requested, items 7 and 11 both feed
            ' TOT1_DKEI, which is added once, and 53 adds URIALL_URKEI. Without item 41, items 7
            ' and 11 have no column and are skipped.
            For Each kv In mItems
                If Not gPara取得(kv.Key).blnGetFlag Then Continue For
                If gPara取得(41).blnGetFlag AndAlso gPara取得(kv.Key).intTotal41 <> 0 Then
                    If Not lstCol.Contains("TOT1_DKEI") Then lstCol.Add("TOT1_DKEI")
                ElseIf kv.Value.strCol.Length = 0 Then
                    Continue For
                Else
                    lstCol.AddRange(kv.Value.strCol)
                End If
                lstRead.Add(kv)
            Next

            ' A single parameter list runs across all reads, so the placeholders stay unique
            ' across the statement. The first read may use :p0 and :p1, and the next continues at
            ' :p2.
            Dim lstParam As New List(Of Object)
            Dim lstSelect As New List(Of String)
            For Each kv In lstRead
                ' Each read is handed the full lstCol and the same group list, so every UNION ALL
                ' branch has the same columns in the same order.
                lstSelect.Add(fncRead(kv.Key, kv.Value, lstGroup, lstCol, lstParam))
            Next
            Dim lstGroupCol As New List(Of String)
            Dim lstOut As New List(Of String)
            For Each intSlot In lstGroup
                lstGroupCol.Add("G" & mSlotColumn(intSlot))
                ' Aliases are double-quoted so the result columns are named exactly GTENPO,
                ' TOT1_DKEI and so on.
                lstOut.Add("G" & mSlotColumn(intSlot) & " AS ""G" & mSlotColumn(intSlot) & """")
            Next
            For Each strCol In lstCol
                lstOut.Add("SUM(" & strCol & ") AS """ & strCol & """")
            Next
            ' Example: grouping on 37 with only URIALL_URKEI gives SELECT GTENGYO AS "GTENGYO",
            ' SUM(URIALL_URKEI) AS "URIALL_URKEI" FROM (SELECT TENGYO AS GTENGYO, URKEI AS
            ' URIALL_URKEI FROM urtzm ...) T GROUP BY GTENGYO.
            Dim strSQL As String = "SELECT " & String.Join(", ", lstOut) & " FROM (" & String.Join(" UNION ALL ", lstSelect) & ") T"
            ' With no grouped slot there is no GROUP BY, and the sums come back as a single row of
            ' totals.
            If lstGroupCol.Count > 0 Then strSQL &= " GROUP BY " & String.Join(", ", lstGroupCol)

            Dim cmd As New OracleCommand(strSQL, gcnnMate)
            ' Parameters are added in the order fncParam numbered them, so each ":p" & index name
            ' matches the placeholder written into the SQL.
            For intI As Integer = 0 To lstParam.Count - 1
                cmd.Parameters.AddWithValue(":p" & intI, lstParam(intI))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Appends the value and returns the placeholder for its position. For example, the third
        ''' value added gets ":p2".
        ''' </summary>
        Private Function fncParam(ByVal lstParam As List(Of Object), ByVal objValue As Object) As String
            lstParam.Add(objValue)
            Return ":p" & (lstParam.Count - 1)
        End Function

        ''' <summary>One item's read of its table, with every result column (0 where not its own).</summary>
        Private Function fncRead(ByVal intNo As Integer, ByVal udtItem As Item, ByVal lstGroup As List(Of Integer),
                                 ByVal lstCol As List(Of String), ByVal lstParam As List(Of Object)) As String
            ' Uses the same test as fncCommand. When true, this read sums the period's opening
            ' position into TOT1_DKEI and leaves its own columns at 0.
            Dim bln41 As Boolean = gPara取得(41).blnGetFlag AndAlso gPara取得(intNo).intTotal41 <> 0
            Dim lstSel As New List(Of String)
            For Each intSlot In lstGroup
                Dim strCol As String = mSlotColumn(intSlot)
                ' The column name is padded with spaces before matching, so only whole names
                ' count. A table without the column gives 0, so a read of eigyz grouped on BUMON
                ' lands in GBUMON 0.
                lstSel.Add(If(mColumns(udtItem.strTable).Contains(" " & strCol & " "), strCol, "0") & " AS G" & strCol)
            Next
            ' Writes a value for every result column and 0 for the rest, so the UNION ALL lines
            ' up. Example: item 11 with intTotal41 -1 gives "-1 * DKEI AS TOT1_DKEI", and item 39
            ' under columns KYAKU_KSUU, EIGYO_KOSU and URIALL_URKEI gives KSUU, KOSU, 0.
            For Each strCol In lstCol
                Dim strExpr As String = "0"
                If bln41 AndAlso strCol = "TOT1_DKEI" Then
                    strExpr = gPara取得(intNo).intTotal41 & " * " & udtItem.strExpr(0)
                ElseIf Not bln41 AndAlso Array.IndexOf(udtItem.strCol, strCol) >= 0 Then
                    strExpr = udtItem.strExpr(Array.IndexOf(udtItem.strCol, strCol))
                End If
                lstSel.Add(strExpr & " AS " & strCol)
            Next

            Dim lstWhere As New List(Of String)
            ' KBN is written as a literal from mItems and separates the kinds of zaitz rows.
            If udtItem.strKBN IsNot Nothing Then lstWhere.Add("KBN = " & udtItem.strKBN)
            If gPara基本(1).blnWhereFlag Then
                ' A folded read sums everything dated before lngFrom, giving the position at the
                ' start of the period. Other reads take lngFrom through lngTo inclusive.
                If bln41 Then
                    lstWhere.Add("YMD < " & fncParam(lstParam, gPara基本(1).lngFrom))
                Else
                    lstWhere.Add("YMD BETWEEN " & fncParam(lstParam, gPara基本(1).lngFrom) & " AND " & fncParam(lstParam, gPara基本(1).lngTo))
                End If
            End If
            For Each intSlot As Integer In mSlotColumn.Keys
                Dim strCol As String = mSlotColumn(intSlot)
                ' A slot filters only tables that have its column, so a SIIRE range does not
                ' narrow eigyz, keihz or yosaz.
                If Not gPara基本(intSlot).blnWhereFlag OrElse Not mColumns(udtItem.strTable).Contains(" " & strCol & " ") Then Continue For
                Dim intList() As Integer = Nothing
                Select Case intSlot
                    Case 3 : If mblnTenpoFree Then intList = mudtTENPO_SET
                    Case 6 : If mblnBumonFree Then intList = mudtBUMON_SET
                    Case 7 : If mblnSiireFree Then intList = mudtSIIRE_SET
                End Select
                ' Slots 5, 37 and 40 always filter by range. Slots 3, 6 and 7 filter by range
                ' unless their Free flag is set.
                If intList Is Nothing Then
                    lstWhere.Add(strCol & " BETWEEN " & fncParam(lstParam, gPara基本(intSlot).lngFrom) & " AND " & fncParam(lstParam, gPara基本(intSlot).lngTo))
                ElseIf intList.Length = 0 Then
                    ' A selected but empty list must match nothing, so this read returns no rows
                    ' while the other reads are unaffected.
                    lstWhere.Add("1 = 0")
                Else
                    Dim lstIn As New List(Of String)
                    For Each intCd In intList
                        lstIn.Add(fncParam(lstParam, intCd))
                    Next
                    ' For example, a TENPO list of two codes gives "TENPO IN (:pN, :pN+1)", with
                    ' one placeholder for each code.
                    lstWhere.Add(strCol & " IN (" & String.Join(", ", lstIn) & ")")
                End If
            Next

            Dim strHint As String = ""
            If mHint.ContainsKey(udtItem.strTable) Then strHint = gParaヒント(mHint(udtItem.strTable)).strHinto
            Return "SELECT " & strHint & String.Join(", ", lstSel) & " FROM " & udtItem.strTable &
                If(lstWhere.Count > 0, " WHERE " & String.Join(" AND ", lstWhere), "")
        End Function

    End Class

End Namespace
