Imports System.Text

Namespace cls共通

    ''' <summary>One input item of the screen definition (see the host's subXML_NoFile).</summary>
    Public Structure udt項目Data
        Public mstrName As String
        ''' <summary>
        ''' 1 shows the item with typed boxes; 10 or 11 shows it as a free-selection item with a
        ''' read-only From box; any other value hides it.
        ''' </summary>
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        ''' <summary>
        ''' Tab order base: the From box gets twice this value and the To box twice plus one.
        ''' </summary>
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        ''' <summary>
        ''' 2 starts both boxes at today's date instead of the initial values.
        ''' </summary>
        Public mintNoteFlag As Integer
        ''' <summary>
        ''' Trimmed, it appears on the message line while either box of the item has focus.
        ''' </summary>
        Public mstrNoteContents As String
        ''' <summary>
        ''' The To box and its ～ appear only when this is 1 and mintFlag is 1.
        ''' </summary>
        Public mintToTxtFlag As Integer
        ''' <summary>
        ''' Only item 16 starts from these strings; the other items use mlngInitFrom and mlngInitTo.
        ''' </summary>
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        ''' <summary>
        ''' Byte limit of both boxes; it also sets their width, using at least 4.
        ''' </summary>
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>A check or radio group of the screen definition: up to eight buttons.</summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' The group is visible only when this is 1.
        ''' </summary>
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Button n shows when its Flag is True, at X and Y inside the group, with its caption. Its
        ''' _Chk value is the starting Checked state.
        ''' </summary>
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
        Public mblnchkNm7Flag As Boolean
        Public mintchkNm7_X As Integer
        Public mintchkNm7_Y As Integer
        Public mstrchkNm7 As String
        Public mblnchkNm7_Chk As Boolean
        Public mblnchkNm8Flag As Boolean
        Public mintchkNm8_X As Integer
        Public mintchkNm8_Y As Integer
        Public mstrchkNm8 As String
        Public mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>
    ''' The print-range dialog. It is laid out when loaded from the definitions the program hands
    ''' it, and reports what the operator does through its events; the number of an item's From box
    ''' is the item's number, its To box that number plus 50, and the season box raises Got(105).
    ''' </summary>
    Public Class Frmプリント範囲
        Inherits Form

        ''' <summary>
        ''' ShownGo is raised at Shown after the operator code is read from the header. Disp_New_Go
        ''' is raised at the end of Load, after layout and the first range check.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        ''' <summary>
        ''' Raised with the key number (1 to 24) only for keys enabled in Fkey.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' Raised for Enter in a box that does not open a selection list.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        ''' <summary>
        ''' The number is the item number for a From box, item plus 50 for a To box, and 105 for the
        ''' season From box.
        ''' </summary>
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' Raised only for the radio button that became checked, with its number 1 to 8 in the
        ''' group.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        ''' <summary>
        ''' Raised on every check change, either way.
        ''' </summary>
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        ''' <summary>
        ''' The settings form joins this to gstrAPL_PATH to find the definition file it rewrites.
        ''' </summary>
        Public mstr画面定義_File As String
        Public gudtCommandData() As udtCommandData
        ''' <summary>
        ''' Used from index 1: items 1 to 23, check groups 1 to 2, radio groups 1 to 3. They must be
        ''' set before Load reads them; the box focus handlers also index gudt項目Data.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data

        Public WithEvents CntHP As New CntHP
        Public WithEvents CntFP As New CntFP
        ''' <summary>
        ''' One flag per key number 1 to 24. subKey ignores keys whose flag is False, and
        ''' subFkey_Function copies these to the panel.
        ''' </summary>
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' True while any visible range has its From above its To. sub範囲チェック keeps the previous
        ''' value, so the message shows only when an error first appears.
        ''' </summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' Read from header slot 8 when the form is shown; Shift+F1 can change it.
        ''' </summary>
        Public glngIni担当者 As Long
        Public gblnSNAME_Home_get As Boolean
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB

        ''' <summary>
        ''' Kept for the life of this form, so checks made in one opening of a list are still there
        ''' at the next.
        ''' </summary>
        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択

        ''' <summary>
        ''' Aliases of mtxtFrom and mtxtTo by item number, e.g. txt季節From is mtxtFrom(19).
        ''' </summary>
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
               txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
               txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
               txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to,
               txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To,
               txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As NnsTextBox.NnsTextBox
        Public lbl年月 As Label
        ''' <summary>
        ''' rbnG_B is mrbn(G, B) and chkG_B is mchk(G, B).
        ''' </summary>
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8,
               rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8,
               rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As RadioButton
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8,
               chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As CheckBox

        ''' <summary>
        ''' Index 0 is never created; items use 1 to 23, groups from 1, and buttons 1 to 8.
        ''' </summary>
        Private ReadOnly mtxtFrom(23), mtxtTo(23) As NnsTextBox.NnsTextBox
        Private ReadOnly mlblName(23), mlblKara(23) As Label
        Private ReadOnly mgbxChk(2), mgbxRbn(3) As GroupBox
        Private ReadOnly mchk(2, 8) As CheckBox
        Private ReadOnly mrbn(3, 8) As RadioButton
        ''' <summary>
        ''' 99999 means no fixed store; Load replaces it from the settings.
        ''' </summary>
        Private mlng処理店舗 As Long = 99999

        Public Sub New()
            Text = "プリント範囲"
            ClientSize = New Size(1000, 700)
            FormBorderStyle = FormBorderStyle.FixedSingle
            StartPosition = FormStartPosition.CenterScreen
            ' Lets function keys and Shift reach the form's KeyDown and KeyUp while a text box has
            ' focus.
            KeyPreview = True
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            For intI As Integer = 1 To 23
                mtxtFrom(intI) = New NnsTextBox.NnsTextBox With {.Visible = False}
                mtxtTo(intI) = New NnsTextBox.NnsTextBox With {.Visible = False}
                mlblName(intI) = New Label With {.Visible = False, .AutoSize = True}
                mlblKara(intI) = New Label With {.Visible = False, .Text = "～", .AutoSize = True}
                Controls.AddRange({mlblName(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
                ' Item 19's From box reports 105 instead of 19. To boxes report item plus 50, e.g.
                ' item 7 gives 57 and item 19 gives 69.
                subTxtEvents(mtxtFrom(intI), If(intI = 19, 105, intI), intI)
                subTxtEvents(mtxtTo(intI), intI + 50, intI)
            Next
            txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1) : txt年月From = mtxtFrom(2) : txt年月To = mtxtTo(2)
            txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3) : txt大分類From = mtxtFrom(4) : txt大分類To = mtxtTo(4)
            txt分類From = mtxtFrom(5) : txt分類To = mtxtTo(5) : txt部門From = mtxtFrom(6) : txt部門To = mtxtTo(6)
            txt仕入先From = mtxtFrom(7) : txt仕入先To = mtxtTo(7) : txtメーカーFrom = mtxtFrom(8) : txtメーカーTo = mtxtTo(8)
            txt商品From = mtxtFrom(9) : txt商品To = mtxtTo(9) : txt得意先From = mtxtFrom(10) : txt得意先To = mtxtTo(10)
            txt担当者From = mtxtFrom(11) : txt担当者To = mtxtTo(11) : txtクラスFrom = mtxtFrom(12) : txtクラスTo = mtxtTo(12)
            txt委託From = mtxtFrom(13) : txt委託To = mtxtTo(13) : txtレポートFrom = mtxtFrom(14) : txtレポートTo = mtxtTo(14)
            txtレジFrom = mtxtFrom(15) : txtレジTo = mtxtTo(15) : txt品番From = mtxtFrom(16) : txt品番to = mtxtTo(16)
            txtカラーFrom = mtxtFrom(17) : txtカラーTo = mtxtTo(17) : txtサイズFrom = mtxtFrom(18) : txtサイズTo = mtxtTo(18)
            txt季節From = mtxtFrom(19) : txt季節To = mtxtTo(19) : txt年月日From = mtxtFrom(20) : txt年月日To = mtxtTo(20)
            txt年月日２From = mtxtFrom(21) : txt年月日２To = mtxtTo(21) : txt年月日３From = mtxtFrom(22) : txt年月日３To = mtxtTo(22)
            txt年月日４From = mtxtFrom(23) : txt年月日４To = mtxtTo(23)
            lbl年月 = mlblName(2)

            ' Three radio groups are built, but check groups only for 1 and 2.
            For intG As Integer = 1 To 3
                If intG <= 2 Then
                    mgbxChk(intG) = New GroupBox With {.Visible = False}
                    Controls.Add(mgbxChk(intG))
                End If
                mgbxRbn(intG) = New GroupBox With {.Visible = False}
                Controls.Add(mgbxRbn(intG))
                For intB As Integer = 1 To 8
                    ' Copies, so each handler keeps its own group and box rather than the loop
                    ' variables' last values.
                    Dim intGroup As Integer = intG, intBox As Integer = intB
                    If intG <= 2 Then
                        mchk(intG, intB) = New CheckBox With {.AutoSize = True}
                        mgbxChk(intG).Controls.Add(mchk(intG, intB))
                        AddHandler mchk(intG, intB).CheckedChanged, Sub() subChkChg(intGroup, intBox)
                    End If
                    mrbn(intG, intB) = New RadioButton With {.AutoSize = True}
                    mgbxRbn(intG).Controls.Add(mrbn(intG, intB))
                    AddHandler mrbn(intG, intB).CheckedChanged, Sub() subRbnChg(intGroup, intBox)
                Next
            Next
            rbn1_1 = mrbn(1, 1) : rbn1_2 = mrbn(1, 2) : rbn1_3 = mrbn(1, 3) : rbn1_4 = mrbn(1, 4)
            rbn1_5 = mrbn(1, 5) : rbn1_6 = mrbn(1, 6) : rbn1_7 = mrbn(1, 7) : rbn1_8 = mrbn(1, 8)
            rbn2_1 = mrbn(2, 1) : rbn2_2 = mrbn(2, 2) : rbn2_3 = mrbn(2, 3) : rbn2_4 = mrbn(2, 4)
            rbn2_5 = mrbn(2, 5) : rbn2_6 = mrbn(2, 6) : rbn2_7 = mrbn(2, 7) : rbn2_8 = mrbn(2, 8)
            rbn3_1 = mrbn(3, 1) : rbn3_2 = mrbn(3, 2) : rbn3_3 = mrbn(3, 3) : rbn3_4 = mrbn(3, 4)
            rbn3_5 = mrbn(3, 5) : rbn3_6 = mrbn(3, 6) : rbn3_7 = mrbn(3, 7) : rbn3_8 = mrbn(3, 8)
            chk1_1 = mchk(1, 1) : chk1_2 = mchk(1, 2) : chk1_3 = mchk(1, 3) : chk1_4 = mchk(1, 4)
            chk1_5 = mchk(1, 5) : chk1_6 = mchk(1, 6) : chk1_7 = mchk(1, 7) : chk1_8 = mchk(1, 8)
            chk2_1 = mchk(2, 1) : chk2_2 = mchk(2, 2) : chk2_3 = mchk(2, 3) : chk2_4 = mchk(2, 4)
            chk2_5 = mchk(2, 5) : chk2_6 = mchk(2, 6) : chk2_7 = mchk(2, 7) : chk2_8 = mchk(2, 8)
        End Sub

        ''' <summary>
        ''' intNo is the number the events carry; intItem picks the definition and the selection
        ''' list.
        ''' </summary>
        Private Sub subTxtEvents(ByVal txt As NnsTextBox.NnsTextBox, ByVal intNo As Integer, ByVal intItem As Integer)
            AddHandler txt.GotFocus, Sub()
                                         CntFP.mcntFPstrMsg = If(gudt項目Data(intItem).mstrMemo1, "").Trim
                                         CntFP.cntsubFP_Disp(5)
                                         RaiseEvent Frmプリント範囲_Got(intNo)
                                     End Sub
            AddHandler txt.LostFocus, Sub() RaiseEvent Frmプリント範囲_Lost(intNo)
            AddHandler txt.TextChanged, Sub()
                                            ' Runs the range check before raising Txtchg, so
                                            ' handlers see mblnERR_On up to date.
                                            sub範囲チェック()
                                            RaiseEvent Frmプリント範囲_Txtchg(intNo)
                                        End Sub
            AddHandler txt.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                        If e.KeyCode <> Keys.Enter Then Return
                                        ' A free-selection box swallows Enter and opens its list
                                        ' instead of raising TxtIn.
                                        If fnc自由選択(intItem) Then
                                            e.Handled = True
                                            sub自由選択(intItem)
                                        Else
                                            RaiseEvent Frmプリント範囲_TxtIn(intNo)
                                        End If
                                    End Sub
            AddHandler txt.DoubleClick, Sub() If fnc自由選択(intItem) Then sub自由選択(intItem)
        End Sub

        ''' <summary>Whether an item's boxes open its free-selection list: not item 1 while the store is fixed.</summary>
        Private Function fnc自由選択(ByVal intItem As Integer) As Boolean
            ' ReadOnly is set both for free-selection items and for item 1 while a store is fixed,
            ' so the second case is excluded here. With store 12 fixed, item 1 opens no list.
            Return mtxtFrom(intItem).ReadOnly AndAlso Not (intItem = 1 AndAlso mlng処理店舗 <> 99999)
        End Function

        ''' <summary>Lays the items, check groups and radio groups out from the definitions.</summary>
        Private Sub Frmプリント範囲_Load(sender As Object, e As EventArgs) Handles Me.Load
            For intI As Integer = 1 To 23
                Dim udt As udt項目Data = gudt項目Data(intI)
                ' Flag 1 shows typed boxes, while 10 and 11 show a free-selection box.
                Dim blnShow As Boolean = udt.mintFlag = 1 OrElse udt.mintFlag = 10 OrElse udt.mintFlag = 11
                Dim blnFree As Boolean = udt.mintFlag = 10 OrElse udt.mintFlag = 11
                ' E.g. 6 bytes gives 16 + 48 = 64 pixels; 2 bytes is raised to 4, giving 48.
                Dim intWidth As Integer = 16 + 8 * Math.Max(udt.mintNnsMaxByte, 4)
                mlblName(intI).Text = If(udt.mstrName, "").Trim
                mlblName(intI).Location = New Point(udt.mintPosX, udt.mintPosY + 3)
                mlblName(intI).Visible = blnShow
                With mtxtFrom(intI)
                    .Location = New Point(udt.mintPosX + 130, udt.mintPosY)
                    ' A free-selection From box is always 100 wide, and its byte limit is 0.
                    .Width = If(blnFree, 100, intWidth)
                    .Visible = blnShow
                    .ReadOnly = blnFree
                    .MaxByte = If(blnFree, 0, udt.mintNnsMaxByte)
                    ' From gets 2n and To 2n+1, so Tab goes From then To of each item in mintIndex
                    ' order.
                    .TabIndex = udt.mintIndex * 2
                    .TabStop = blnShow
                End With
                With mtxtTo(intI)
                    ' E.g. PosX 20 with width 64 puts the From box at 150, ～ at 220 and the To box
                    ' at 244.
                    .Location = New Point(udt.mintPosX + 130 + intWidth + 30, udt.mintPosY)
                    .Width = intWidth
                    .Visible = udt.mintFlag = 1 AndAlso udt.mintToTxtFlag = 1
                    .MaxByte = udt.mintNnsMaxByte
                    .TabIndex = udt.mintIndex * 2 + 1
                    .TabStop = .Visible
                End With
                mlblKara(intI).Location = New Point(udt.mintPosX + 130 + intWidth + 6, udt.mintPosY + 3)
                mlblKara(intI).Visible = mtxtTo(intI).Visible
                ' Starting text, in this order: 自由選択 for free items, today for note flag 2, the
                ' strings for item 16, otherwise the numbers (0 shows "0").
                If blnFree Then
                    mtxtFrom(intI).Text = "自由選択"
                ElseIf udt.mintNoteFlag = 2 Then
                    mtxtFrom(intI).Text = Format(Now, "yyyy/MM/dd")
                    mtxtTo(intI).Text = mtxtFrom(intI).Text
                ElseIf intI = 16 Then
                    mtxtFrom(intI).Text = If(udt.mstrInitFrom, "").Trim
                    mtxtTo(intI).Text = udt.mstrInitTo
                Else
                    mtxtFrom(intI).Text = CStr(udt.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(udt.mlngInitTo)
                End If
            Next
            ' A processing store fixed by the settings (not 99999) is item 1's only value, as the fetch uses it.
            mlng処理店舗 = CLng(gobjCommDB.Xml初期設定.Xml処理店舗)
            If mlng処理店舗 <> 99999 Then
                mtxtFrom(1).Text = CStr(mlng処理店舗)
                ' Both boxes are locked; fnc自由選択 still refuses the list because the store is
                ' fixed.
                mtxtFrom(1).ReadOnly = True
                mtxtTo(1).ReadOnly = True
            End If
            For intG As Integer = 1 To 2
                ' Each lambda returns a button of group intG, so one layout routine serves both
                ' check boxes and radio buttons.
                subBoxLayout(mgbxChk(intG), gudtチェックボックス項目Data(intG), Function(b) mchk(intG, b))
            Next
            For intG As Integer = 1 To 3
                subBoxLayout(mgbxRbn(intG), gudtラジオボックス項目Data(intG), Function(b) mrbn(intG, b))
            Next
            ' Colours the initial values before the host is told the screen is ready.
            sub範囲チェック()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        Private Sub subBoxLayout(ByVal gbx As GroupBox, ByVal udt As udtボックス項目Data, ByVal fncBox As Func(Of Integer, ButtonBase))
            gbx.Visible = udt.mintFlag = 1
            gbx.Text = udt.mstrGbxNm
            gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
            ' Unpacks the eight numbered fields so button b reads index b - 1.
            Dim blnFlag() As Boolean = {udt.mblnchkNm1Flag, udt.mblnchkNm2Flag, udt.mblnchkNm3Flag, udt.mblnchkNm4Flag, udt.mblnchkNm5Flag, udt.mblnchkNm6Flag, udt.mblnchkNm7Flag, udt.mblnchkNm8Flag}
            Dim intX() As Integer = {udt.mintchkNm1_X, udt.mintchkNm2_X, udt.mintchkNm3_X, udt.mintchkNm4_X, udt.mintchkNm5_X, udt.mintchkNm6_X, udt.mintchkNm7_X, udt.mintchkNm8_X}
            Dim intY() As Integer = {udt.mintchkNm1_Y, udt.mintchkNm2_Y, udt.mintchkNm3_Y, udt.mintchkNm4_Y, udt.mintchkNm5_Y, udt.mintchkNm6_Y, udt.mintchkNm7_Y, udt.mintchkNm8_Y}
            Dim strNm() As String = {udt.mstrchkNm1, udt.mstrchkNm2, udt.mstrchkNm3, udt.mstrchkNm4, udt.mstrchkNm5, udt.mstrchkNm6, udt.mstrchkNm7, udt.mstrchkNm8}
            Dim blnChk() As Boolean = {udt.mblnchkNm1_Chk, udt.mblnchkNm2_Chk, udt.mblnchkNm3_Chk, udt.mblnchkNm4_Chk, udt.mblnchkNm5_Chk, udt.mblnchkNm6_Chk, udt.mblnchkNm7_Chk, udt.mblnchkNm8_Chk}
            For intB As Integer = 1 To 8
                Dim btn As ButtonBase = fncBox(intB)
                btn.Visible = blnFlag(intB - 1)
                btn.Location = New Point(intX(intB - 1), intY(intB - 1))
                btn.Text = strNm(intB - 1)
                ' Setting Checked raises the Chk or Rbn events during load. In a radio group,
                ' checking one unchecks the others, so the last _Chk that is True wins.
                If TypeOf btn Is CheckBox Then CType(btn, CheckBox).Checked = blnChk(intB - 1) Else CType(btn, RadioButton).Checked = blnChk(intB - 1)
            Next
        End Sub

        Private Sub Frmプリント範囲_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            ' Val reads leading digits, e.g. "00123" gives 123; an empty slot gives 0.
            glngIni担当者 = CLng(Val(CntHP.mcntHP_NAME(8)))
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        Private Sub subChkChg(ByVal intGroup As Integer, ByVal intBox As Integer)
            If intGroup = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(intBox) Else RaiseEvent Frmプリント範囲_Chk2chg(intBox)
        End Sub

        Private Sub subRbnChg(ByVal intGroup As Integer, ByVal intBox As Integer)
            ' A switch fires CheckedChanged on both the old and the new button; only the new one
            ' reports.
            If Not mrbn(intGroup, intBox).Checked Then Return
            Select Case intGroup
                Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(intBox)
                Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(intBox)
                Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(intBox)
            End Select
        End Sub

        ''' <summary>
        ''' A From above its To turns both pink and sets mblnERR_On; numbers compare as numbers,
        ''' anything else as text.
        ''' </summary>
        Private Sub sub範囲チェック()
            ' Does nothing until the definitions are set.
            If gudt項目Data Is Nothing Then Return
            Dim blnErr As Boolean = False
            For intI As Integer = 1 To 23
                Dim blnNg As Boolean = False
                ' Only items with a visible To box are checked; the others are reset to the normal
                ' colour below.
                If mtxtTo(intI).Visible Then
                    Dim strFrom As String = mtxtFrom(intI).Text.Trim, strTo As String = mtxtTo(intI).Text.Trim
                    ' Numbers compare by value: From 9, To 10 passes, whereas as text "9" would
                    ' sort after "10".
                    If IsNumeric(strFrom) AndAlso IsNumeric(strTo) Then
                        blnNg = CDec(strFrom) > CDec(strTo)
                    Else
                        ' Ordinal text comparison. E.g. From "5" with an empty To is not numeric,
                        ' and "5" sorts after "", so the pair turns pink; an empty From never
                        ' does.
                        blnNg = String.CompareOrdinal(strFrom, strTo) > 0
                    End If
                End If
                mtxtFrom(intI).BackColor = If(blnNg, Color.Pink, SystemColors.Window)
                mtxtTo(intI).BackColor = mtxtFrom(intI).BackColor
                blnErr = blnErr Or blnNg
            Next
            ' The message goes up only on the change from no error to error, and only when
            ' FncGET_MSG(17, 17) returns True; its text comes from mstrMsg_1.
            If blnErr AndAlso Not mblnERR_On AndAlso gobjCommDB IsNot Nothing AndAlso gobjCommDB.FncGET_MSG(17, 17) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                CntFP.cntsubFP_Disp(5)
            End If
            mblnERR_On = blnErr
        End Sub

        ''' <summary>Opens the list of a free-selection item.</summary>
        Private Sub sub自由選択(ByVal intItem As Integer)
            Dim frm As Frm選択 = Nothing
            Select Case intItem
                ' Items 1, 6 and 7 open their lists here. Item 19 opens the season list itself and
                ' leaves frm Nothing, so the return below follows.
                Case 1 : frm = gFrm店舗選択
                Case 6 : frm = gFrm部門選択
                Case 7 : frm = gFrm仕入選択
                Case 19 : Sub季節自由選択()
            End Select
            If frm Is Nothing Then Return
            ' Each list queries its table with this connection on first fill, so it is handed over
            ' before every opening.
            frm.mcnnMate = mcnnMate
            frm.ShowDialog(Me)
        End Sub

        ''' <summary>
        ''' Public, so the host can open the season list directly.
        ''' </summary>
        Public Sub Sub季節自由選択()
            gFrm季節選択.mcnnMate = mcnnMate
            gFrm季節選択.ShowDialog(Me)
        End Sub

        ''' <summary>Shows the function keys as Fkey() allows them.</summary>
        Public Sub subFkey_Function()
            ' Copies all 24 flags, then redraws the twelve buttons for the current Shift state.
            For intI As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub Frmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            ' Pressing Shift switches the panel to keys 13 to 24; any key other than F1 to F12
            ' stops here.
            If e.KeyCode = Keys.ShiftKey Then CntFP.cntsubFP_Shift(True)
            If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 Then Return
            e.Handled = True
            ' F1 to F12 give 1 to 12, plus 12 with Shift, e.g. Shift+F3 gives 15.
            subKey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End Sub

        Private Sub Frmプリント範囲_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
            If e.KeyCode = Keys.ShiftKey Then CntFP.cntsubFP_Shift(False)
        End Sub

        Private Sub CntFP_FP_Click(ByVal intKey As Integer) Handles CntFP.FP_Click
            ' Panel clicks already carry the Shift offset.
            subKey(intKey)
        End Sub

        ''' <summary>Raises Out(n) where Fkey(n) is on; 13 (Shift+F1) first asks for the operator.</summary>
        Private Sub subKey(ByVal intKey As Integer)
            If Not Fkey(intKey) Then Return
            ' The operator dialog runs before Out(13), so handlers see the new glngIni担当者. A
            ' cancelled dialog still raises Out(13).
            If intKey = 13 Then sub担当者()
            RaiseEvent Frmプリント範囲_Out(intKey)
            ' Shift may have been released while another form had the keys.
            CntFP.cntsubFP_Shift((ModifierKeys And Keys.Shift) = Keys.Shift)
        End Sub

        Private Sub sub担当者()
            Using frm As New Form With {.Text = "担当者", .ClientSize = New Size(240, 80), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
                ' Pre-filled with the current code in five digits, e.g. 42 shows "00042".
                Dim txt As New NnsTextBox.NnsTextBox With {.Left = 20, .Top = 15, .Width = 100, .MaxByte = 5, .Text = Format(glngIni担当者, "00000")}
                Dim btnOK As New Button With {.Text = "OK", .Left = 140, .Top = 13, .DialogResult = DialogResult.OK}
                frm.Controls.AddRange({txt, btnOK})
                frm.AcceptButton = btnOK
                ' Cancel or a non-numeric entry leaves the code and the header unchanged.
                If frm.ShowDialog(Me) <> DialogResult.OK OrElse Not IsNumeric(txt.Text) Then Return
                glngIni担当者 = CLng(txt.Text)
                ' Writes back to slot 8, where Shown reads the code.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            End Using
        End Sub

    End Class

End Namespace
