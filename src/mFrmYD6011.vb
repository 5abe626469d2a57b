' Builds a twelve-month profit-and-loss style report, with year-to-date, previous-year and budget
' columns, from several queries per period, and outputs it as a view, a print, a PDF or a CSV.
' Load opens or reuses the shared database connection, hands it to every helper object, and parses
' a comma-field screen definition from an XML file, writing a default one first when the file is
' absent. Shown then opens the range dialog gFrmプリント範囲 modally, and every user action comes back
' through its events to the handlers here. On an output key, Fncデータ取得実行 runs the queries through
' the modal gFrm集計明細 and merges each result into gdtbMain, keyed by store, department and period;
' it then computes derived figures, pivots them into gdtbPrint with one row per line item and one
' MONTH column per period, and adds ratios. The shared global tables, the gItemData key and the
' flags read from the dialog's boxes carry state between these steps, so they must run in that
' order.
Imports System.IO
Imports System.Text
Imports System.Data.OracleClient
Imports cls共通
Imports cls共通.clsCommDB
Imports cls共通.clsSNAME
Imports System.Xml.Serialization
''' <summary>
''' The form never serves as a working screen of its own. Shown opens the range dialog modally and
''' closes this form when the dialog returns, so all user interaction goes through the dialog's
''' events.
''' </summary>
Public Class mFrmYD6011
#Region "  クラス変数定義  "
    '//-- クラス変数定義
    Private mblnDBOpen As Boolean                           'DB Open フラグ
    '// XML
    Private mstr画面定義_File As String = "\INI\YD6011_損益計算書.xml"
    ''' <summary>
    ''' Full path that subXml_画面定義_Read builds by putting the startup folder in front of
    ''' mstr画面定義_File, which starts with a backslash. The same path is both the file that is read
    ''' and the target for the default file.
    ''' </summary>
    Private mstrXml画面定義_File As String						'XML画面定義ファイル名
    ''' <summary>
    ''' Reading and writing the definition both use this encoding, so the file on disk must be kept
    ''' in Shift_JIS for its Japanese text to round-trip.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the raw definition lines. subXml_to_項目Data splits each line on commas into the global
    ''' item, checkbox, radio and report-header arrays, and Shown reads Xmlプリンター directly from here.
    ''' </summary>
    Public mXml画面定義 As XmlData
    '// Pg オリジナル
    Private serializer As New XmlSerializer(GetType(XmlData))
    '// RecordCnt
    Private mdecRec_Cnt As Decimal                          'レコードカウント
    Private mdecRec_Cnt_M As Decimal                        'レコードカウント()
    Private mdecRec_Cnt_T As Decimal                        'レコードカウント()
    '// TextBox 制御
    Private mTxtBox As NnsTextBox.NnsTextBox                  ' TextBoxオブジェクト（カレント）
    Private mintTag As Integer                              ' Tag
    Private mstrCommand As String                           'コマンドパラメータ
    ''' <summary>
    ''' Last control id passed to gFrmプリント範囲_Got. It starts at 0, so the first Got event for any
    ''' nonzero id is processed.
    ''' </summary>
    Private mintBakGot_e As Integer
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    ''' <summary>
    ''' Set once the season free-selection screen has been opened. Nothing in this class clears it,
    ''' so that screen opens at most once per run.
    ''' </summary>
    Private mblnkisetFree_Get As Boolean = False
    ''' <summary>
    ''' Each field is one comma-separated definition line. XmlSerializer maps the public fields to
    ''' XML elements with the same names, so renaming a field changes the element name the file must
    ''' contain.
    ''' </summary>
    Public Structure XmlData
        'Xml定義
        Public Xml名称 As String
        ''' <summary>
        ''' Becomes item 0. Its Memo1 field, field 17, becomes gHeaderTitle, which is used for the
        ''' window caption, the report header and the output file names.
        ''' </summary>
        Public Xmlタイトル As String
        ''' <summary>
        ''' Becomes item 1. Its flag and From/To boxes drive the gPara基本(3) filter in
        ''' sub集計明細_共通項目作成.
        ''' </summary>
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        ''' <summary>
        ''' Becomes item 16, the only item whose From and To bounds are kept as strings.
        ''' </summary>
        Public Xml品番 As String
        ''' <summary>
        ''' Becomes item 17. Its boxes feed the gPara基本(37) filter, and its From box receives focus
        ''' when the dialog opens and after an empty result.
        ''' </summary>
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure
#End Region

    '↑============ 上部共通プログラム Ver.1 ===========================================================

#Region " メインロジック(起動、終了、初期処理等) "


    ''' <summary>
    ''' Main() メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Shared Sub Main()

        '   起動時にエラーが発生した場合 Form1（通常Form1がスタートになっているので）
        '   に飛ぶ、それを避けるために Form = Me の代わりに、ダミーをスタートに変更
        '   Applicatio.run(ダミークラス)
        Application.Run(New mFrmYD6011)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs when the main form closes, which Shown triggers once the dialog returns. The operator
    ''' number, its level and the last CSV folder may have changed during the run, so they are
    ''' copied back into Xml初期設定 before psb共通終了 is called, and that call sees the final values.
    ''' </summary>
    Private Sub mFrmYD6011_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '=========================================================================
        'INI系 使用時のみに制限
        '=========================================================================
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        '=========================================================================

        '共通処理終了()
        gobjCommDB.psb共通終了()

        ' DB Close
        If mblnDBOpen = True Then
            ' Only a connection this form opened in Load is closed here. A connection that was
            ' already open was shared, so it is left open for whoever opened it.
            gobjCommDB.mcnnMate.Close()
        End If

        '共通クラス 参照先解放　()
        gobjCommDB = Nothing
        ' Setting these globals to Nothing is what the Nothing checks after subXml_画面定義_Read, at
        ' the top of Shown and in gFrmプリント範囲_Lost depend on when the form closes early.
        gobjTenpo = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjSyohn = Nothing
        gobjSyohn_h = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
        gobjSNAME = Nothing

    End Sub

    ''' <summary>
    ''' Startup sequence, where each step depends on the one before it: common start, database
    ''' connection, handing that connection and gobjCommDB to the helpers, system date, settings,
    ''' command line, screen definition, system settings and finally the DataTable schemas. A
    ''' failure in either of the first two steps ends the process with End, so no later step runs.
    ''' </summary>
    Private Sub mFrmYD6011_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'システムコモンｗｋ項目初期セット
        gstrVER = "Ver " & Me.ProductVersion 'バージョン取得
        gstrAPL_PATH = Application.StartupPath 'パス取得

        '共通クラス DBパス　の設定
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通処理開始()
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End stops the whole process at once, without raising FormClosed, so nothing acquired
            ' so far needs releasing here.
            MsgBox("プログラム開始できませんでした。" & _
                   "強制終了いたします。")
            End
        End If

        'Mate DB オープン
        If mcnnMate.State = ConnectionState.Closed Then
            ' A closed connection is opened here, and this form then owns it (mblnDBOpen True). An
            ' already open connection is reused and left open on exit. On both branches mcnnMate
            ' and gobjCommDB.mcnnMate end up referring to the same connection.
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。" & _
                       "強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '共通クラスに DBConnect を設定　する。
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every helper object and sub-dialog gets the same connection, so all queries in a run
        ' share it. This has to happen before any helper is used, including the gobjSNAME lookup
        ' further down.
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn_h.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        '共通クラスに 共通DBクラス を設定　する。
        gobjTenpo.mobjcommDB = gobjCommDB
        ' Only these helpers, together with gobjTenpo on the line above, receive gobjCommDB.
        ' gobjSystm, gFrmMs_Get and gFrm集計明細 are given the connection alone.
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn_h.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        '共通クラス システム日付取得
        gobjCommDB.pfcGetSysdate()

        '日時取得
        gintSTART_Date = gobjCommDB.mintSYSDATE
        ' These start values are temporary: they are overwritten with the local clock further
        ' down, after the system settings have been read.
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        'iniファイルから取得。
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        '//default.iniファイルへ追加 2008/9/11
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        ' Copies the loaded settings into globals. The operator number, the operator level and the
        ' last CSV folder are also written back to Xml初期設定 in FormClosed.
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo

        '//default.iniファイルへ追加 2009/04/06
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        ' A value of 99999 lets the dialog's store boxes choose the store range. Any other value
        ' makes sub集計明細_共通項目作成 fix the store filter to that single store.
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター

        '//default.iniファイルへ追加 2009/05/16
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        'その他名称表 ロック解除店舗　取得
        gintSyohnTenpoLock = 0

        With gobjSNAME
            ' Looks up the company's entry with main key 999 and sub key 40. Its VALUE1 becomes
            ' the store lock number passed to gobjSyohn, and the number stays 0 when fncその他名_get
            ' returns False.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get() = True Then
                gintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        '--------------------------
        ' コマンドライン取得
        '--------------------------
        mstrCommand = Command()

        'Xml_画面定義_Read()
        subXml_画面定義_Read()
        ' A definition that can't be read closes the form, and FormClosed has released the shared objects.
        If gobjCommDB Is Nothing Then Exit Sub

        'システムコモンｗｋ項目初期セット
        gobjSystm.subシステム_Clear_All()
        ' Reads the company's system record. Its mintHAJIME and mintSIME values go into gint期首,
        ' gint締日 and gobj日付管理, which subDate_SET later uses to turn the entered date into monthly
        ' and yearly ranges.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' 値をセットし「変数　yyyymmdd」を取得
        gintSTART_Date = Format(Now(), "yyyyMMdd")
        ' Both values are stored as digits only. yyyyMMdd gives an eight-digit number, which
        ' ShownGo displays with slashes through the 0000/00/00 pattern.
        gintSTART_Time = Format(Now(), "HHmmss")

        ' These calls add the columns and primary keys to the shared tables. DataTable.Clear
        ' removes only rows, so running these setups a second time on the same tables would try to
        ' add columns that already exist; they run once per Load.
        subMainDataTable_Set()              'DataTableセット
        subSNAMEDataTable_Set()             'DataTableセット
        subPrintDataTable_Set()

    End Sub
    ''' <summary>
    ''' Attaches every dialog event to a handler in this class, copies the parsed definition arrays
    ''' into the dialog, sets its header and function keys, and shows it modally. Control stays
    ''' inside ShowDialog for the whole session; when it returns, this form closes and the program
    ''' ends.
    ''' </summary>
    Private Sub FrmYD6011_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim intI As Integer

        ' Mono raises Shown even when Load has closed the form and FormClosed has released the dialog.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲

            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The dialog receives the same relative definition path that this form uses.
            .mstr画面定義_File = mstr画面定義_File

            ' The dialog is handed the arrays that subXml_to_項目Data filled during Load, so Load
            ' must have parsed the definition before this point.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title is the title item's Memo1 with trailing blanks removed. The window caption
            ' puts gstrPGMID in front and drops every full-width and half-width space, so a title
            ' with inner spaces appears as a single joined word.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            'ヘッダー
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            'ファンクションキー
            .CntFP.mcntFP_Init()
            ' mcntFPintF_FUNC marks which keys start enabled. F3, F9, F12, the second F1 at index
            ' 13 and the second F5 at index 17 start switched off.
            .CntFP.mcntFPintF_FUNC(0) = True

            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the enable state of all 24 keys into the dialog before some of them are
            ' overridden below.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Overrides the copied state. F3 and indexes 13 and 17 are enabled after all, F12
            ' stays off, and F9 keeps the disabled state copied above.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Sets the processing type from the first command-line field, which Load parsed into
            ' gudtCommandData.
            subCommand_処理()

            ' Initial selections before the dialog appears: boxes 1 to 3 of checkbox group 1, item
            ' 1 of radio group 1 and item 3 of radio group 2. SubRBox_CBox_Set later reads the
            ' controls' actual Checked state, not these fields.
            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            .gudtチェックボックス項目Data(1).mblnchkNm3_Chk = True
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm3_Chk = True

            .gblnSNAME_Home_get = True

            'フォーム表示
            .ShowDialog()

            'フォームが閉じたら、プログラムを終了する
            Me.Enabled = True   ' Mono ignores Close on a disabled form, and the designer disables this one.
            Me.Close()

        End With

    End Sub
    ''' <summary>
    ''' An empty first field gives type 0. Otherwise Val takes the leading number, so "3" gives 3
    ''' and text that does not start with a digit gives 0.
    ''' </summary>
    Private Sub subCommand_処理()

        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If

    End Sub
#End Region

    '↓============ 下部共通プログラム Ver.1 ===========================================================

#Region "                                                              ＸＭＬ定義ファイル"
    ''' <summary>
    ''' Loads the definition from the startup folder. An existing file is deserialized and then
    ''' parsed; if either step throws (for example, a line with too few comma fields makes an index
    ''' go out of range), message 90 is shown and the form closes. A missing file is replaced by the
    ''' built-in default, which is written to disk and then parsed.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If (File.Exists(mstrXml画面定義_File)) Then
            Dim sr As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                ' sr is closed here, and closed again in Catch when parsing fails after this
                ' point. Closing a StreamReader a second time has no further effect.
                sr.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Enabled = True   ' Mono ignores Close on a disabled form.
                Me.Close()
            End Try
        Else
            ' The default is written to disk before it is parsed, so the next run reads it from
            ' the file, where it can be edited.
            subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub
    ''' <summary>
    ''' Called only when the definition file is absent. It fills every definition line with built-in
    ''' text and serializes the whole structure to the definition path. Field 0 of every line is a
    ''' filler that no parser reads, and the Xml名称 line only labels the item columns; it is never
    ''' parsed.
    ''' </summary>
    Private Sub subXML_NoFile()
        '初期設定項目

        'Xml名称
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        'FormName
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,損益計算書                                                 ,                  ,"
        ' Item lines follow the column order named in the Xml名称 line. In this line, field 2 is the
        ' flag 0001 (on), fields 13 and 14 are the range 0 to 99999, field 15 is the maximum input
        ' length 5, and field 17 is the guidance text.
        mXml画面定義.Xml店舗 = "Dummy,部署*: 　　　  ,0001,003,0220,0200,0003,0001,0003,00001,0000,部署                  ,000000001,0000000000000,0000000099999,0000000005,00000001,部署を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0210,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0100,0001,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0370,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*: 　　 　 ,0000,006,0220,0420,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0470,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0000,008,0220,0260,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0260,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,対象在庫 : ,0000,015,0220,0400,0000,0000,0999,00001,0000,対象在庫　　          ,000000001,         -100,0000000099999,0000000005,00000000,対象在庫数を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The range here runs from blanks to a run of z characters, which is why sub各項目定義変換処理
        ' keeps item 16's bounds as strings.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,店舗*:     　,0001,021,0220,0150,0002,0001,1331,00001,0000,店舗　　              ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        'チェックボックス
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント    ,220,520,600,062,1,100,024,部署別　,1,250,024,店舗別　,1,400,024,全店合計,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,050,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        'ラジオボックス
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,レポート種別,220,100,750,100,1,100,030,店舗別  ,1,100,060,部署別　,1,250,030,分類別  ,1,250,060,部門別  ,1,400,030,仕入先別,1,550,030,単品別(数量)    ,1,550,060,単品別(金額),0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日  次  ,1,040,080,週      ,1,040,120,月  次  ,1,040,160,４半期  ,1,040,200,年  次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        '帳票ヘッダー項目
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,項目,年計,昨年,昨対比,予算,予算対比,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,店舗名称,部署,部署名称,項目,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,売上高(売価),月初在庫,仕入高,振替,月末在庫,売上原価,原価率,粗利益高,粗利益率,販売費(人件費),一般管理費(消耗品),一般管理費(経費),販売費＋一般管理費,営業利益,営業利益率,買上客数,買上客単価,買上率,入込客数,入込売上客単価,経費客単価,利益客単価,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,千円,千円,千円,千円,千円,千円,,千円,,千円,千円,千円,千円,千円,,人,円,,人,円,円,円,,,,,,,,,,,"

        'PrinterNm
        mXml画面定義.Xmlプリンター = ""

        ' Written with the same Shift_JIS encoding that the reader expects.
        Dim swSw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(swSw, mXml画面定義)
        swSw.Close()
    End Sub
    ''' <summary>
    ''' Splits each definition line on commas and passes it to the parser for its slot: items 0 to
    ''' 23, checkbox groups 1 and 2, radio groups 1 to 3 and report headers 1 to 4. A label cannot
    ''' contain a comma, since every comma starts a new field. The command line is parsed here as
    ''' well, so gudtCommandData is ready before Shown runs.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        '年月Home
        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)


        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        'PrinterNm
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Command-line arguments are also split on commas. An empty command line still yields one
        ' empty field, which subCommand_処理 turns into processing type 0.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    ''' <summary>
    ''' Converts fields 1 to 38 by implicit string conversion. Flag fields "1" and "0" become True
    ''' and False, and labels are trimmed so the fixed-width padding in the file does not reach the
    ''' screen.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, _
                                                ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Uses the same field layout and conversions as the checkbox parser, but writes into the
    ''' radio-group array.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, _
                                                ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Maps fields 1 to 18 to one item's name, flag, key, position, tab data, home, order, note,
    ''' To-box flag, range, maximum length, copy flag and two memo texts, in the order of the Xml名称
    ''' labels. The numeric fields must hold numeric text for the implicit conversions to succeed.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, _
                                      ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)

            'フラグが"0"の場合の応答
            '-------------------
            If .mintFlag = 1 Then
                '//フラグが1なら
                .mintToTxtFlag = strData(12)
            Else
                '//フラグが0のとき、警告しない(共通)
                .mintToTxtFlag = 0
            End If

            ' Item 16 keeps its bounds as text because its range runs from blanks to letters.
            ' Every other item's bounds are converted to Long, so 0000000099999 becomes 99999.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = strData(13)
                .mlngInitTo = strData(14)
            End If
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub
    ''' <summary>
    ''' Copies at most five comma-separated arguments into slots 1 to 5. Extra arguments are
    ''' ignored, and slots beyond the number given are not touched.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Stores fields 1 to 30 without trimming, so any spaces in a label reach the CSV and the print
    ''' labels exactly as written.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, _
                                                ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub
#End Region

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub
    ''' <summary>
    ''' Called back when the dialog is shown. It widens two radio buttons, shows the yyyyMMdd start
    ''' date with slashes after the fourth and sixth digits, refreshes the title, and puts focus on
    ''' the txtカラーFrom box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            .rbn1_6.Width = 170
            .rbn1_7.Width = 170

            .txt年月日From.Text = Format(gintSTART_Date, "0000/00/00")
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txtカラーFrom.Focus()

        End With

    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲

        End With
    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲

        End With
    End Sub
    ''' <summary>
    ''' Returns at once when the dialog has already been released; otherwise it only resets
    ''' mblnChk_Cancel to False for the next focus change.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing = True Then
            Exit Sub
        End If

        With gFrmプリント範囲

            If .mblnChk_Cancel = False Then
            End If
            .mblnChk_Cancel = False

        End With

    End Sub
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case e
                Case 1
            End Select

        End With

    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case e
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6

            End Select

        End With

    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    ''' <summary>
    ''' Repeated focus events for the same control id are ignored, so the work below runs only when
    ''' focus moves to a different id. Id 105 opens the season free-selection screen the first time
    ''' only.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If mintBakGot_e = e Then
            Exit Sub
        End If

        mintBakGot_e = e

        With gFrmプリント範囲
            Select Case e

                Case 105
                    If mblnkisetFree_Get = False Then
                        '自由選択画面表示
                        .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If

            End Select
        End With

    End Sub
#Region "                ＣＳＶ書き出し処理"
    ''' <summary>
    ''' Asks gobjCommDB for a destination, then writes a title line, a column-title line and one
    ''' line for each gdtbPrint row. Status 0 means a file was chosen; 1, 2 and any other value only
    ''' show their message. The chosen folder is remembered in gstrIniCSV_WRITE_PATHLast only after
    ''' every line has been written, and FormClosed saves it.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim intData As Integer

        If gobjCommDB.FncGET_MSG(26, 26) Then
            gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 starts the file dialog in the folder used last; any other value uses the
        ' fixed CSV folder from the settings.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The default file name is the title with spaces removed, an underscore, gstrPGMID and
        ' ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        intData = gobjCommDB.mintCSV_Write_Status

        Select Case intData

            Case 0 'OK

                If gobjCommDB.FncGET_MSG(26, 26) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then

                        If gobjCommDB.FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                        End If
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case 1 'タイトル表示
                If gobjCommDB.FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2 'キャンセル
                If gobjCommDB.FncGET_MSG(22, 22) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else 'エラー
                If gobjCommDB.FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                Exit Sub
        End Select

    End Sub
    ''' <summary>
    ''' Writes the first line, the space-free title followed by gstrPGMID in parentheses, passing
    ''' False where every later write passes True; on success it continues with the column titles.
    ''' Returns False after showing message 20 if either write fails.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strData As String

        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) = True Then
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            Return False
        End If
    End Function
    Private Function fncCSV_Write_Title() As Boolean
        Dim strData As String
        Dim i, k As Integer

        strData = ""
        i = 2
        strData = strData & gudt帳票ヘッダー項目Data(i).mstrHeaderNm1 & ","
        strData = strData & gudt帳票ヘッダー項目Data(i).mstrHeaderNm2 & ","
        strData = strData & gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 & ","
        strData = strData & gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 & ","
        strData = strData & gudt帳票ヘッダー項目Data(i).mstrHeaderNm5 & ","
        strData = strData & Hani_Date(1).strName & ","
        strData = strData & Hani_Date(2).strName & ","
        strData = strData & Hani_Date(3).strName & ","
        strData = strData & Hani_Date(4).strName & ","
        strData = strData & Hani_Date(5).strName & ","
        strData = strData & Hani_Date(6).strName & ","
        strData = strData & Hani_Date(7).strName & ","
        strData = strData & Hani_Date(8).strName & ","
        strData = strData & Hani_Date(9).strName & ","
        strData = strData & Hani_Date(10).strName & ","
        strData = strData & Hani_Date(11).strName & ","
        strData = strData & Hani_Date(12).strName & ","
        k = 1
        strData = strData & gudt帳票ヘッダー項目Data(k).mstrHeaderNm2 & ","
        strData = strData & gudt帳票ヘッダー項目Data(k).mstrHeaderNm3 & ","
        strData = strData & gudt帳票ヘッダー項目Data(k).mstrHeaderNm4 & ","
        strData = strData & gudt帳票ヘッダー項目Data(k).mstrHeaderNm5 & ","
        strData = strData & gudt帳票ヘッダー項目Data(k).mstrHeaderNm6 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Return True
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes one CSV line per gdtbPrint row, already sorted by store, department and item. Amount
    ''' columns use the #0 format, so decimals are rounded to whole numbers, while the two ratio
    ''' columns keep one decimal place. The first failed write stops the loop and returns False.
    ''' Fncデータ取得実行 already refuses an empty result, so this is never reached with zero rows.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strData As String
        Dim intK As Integer
        Dim intTenpo As Integer
        Dim intBusyo As Integer
        Dim adtData As DataRow
        Dim intRec_Cnt As Integer                           'レコードカウント

        fncCSV_Write_Item = True

        intRec_Cnt = gdtbPrint.Rows.Count

        With gFrmプリント範囲

            ' The progress bar's range is the row count minus one, so the last row, index count
            ' minus one, fills the bar.
            .CntFP.mcntFPintPbar(0) = intRec_Cnt - 1
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.Refresh()

            For intK = 0 To intRec_Cnt - 1

                .CntFP.mcntFPintPbar(1) = intK
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()

                adtData = gdtbPrint.Rows(intK)

                intTenpo = adtData("TENPO")
                intBusyo = adtData("BUSYO")
                strData = ""
                strData = strData & Format(intTenpo, "#0") & ","
                ' 99999 is the key subRowData_Syori gives to all-store totals in the store column
                ' and to store totals in the department column, so those rows get fixed labels
                ' instead of a name lookup.
                If intTenpo = 99999 Then
                    strData = strData & "全店合計,"
                Else
                    strData = strData & fncColor_Nm_Get(intTenpo) & ","
                End If
                strData = strData & Format(intBusyo, "#0") & ","
                If intBusyo = 99999 Then
                    strData = strData & "店舗合計,"
                Else
                    strData = strData & fncTenpo_Nm_Get(intBusyo) & ","
                End If
                strData = strData & CStr(adtData("NAME")) & ","
                strData = strData & Format(CDec(adtData("MONTH01")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH02")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH03")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH04")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH05")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH06")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH07")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH08")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH09")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH10")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH11")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH12")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH13")), "#0") & ","
                strData = strData & Format(CDec(adtData("MONTH14")), "#0") & ","

                ' The ratio to last year follows MONTH14 and the ratio to budget follows MONTH15,
                ' matching the order of the column titles.
                strData = strData & Format(CDec(adtData("ZTAIHI")), "#0.0") & ","

                strData = strData & Format(CDec(adtData("MONTH15")), "#0") & ","

                strData = strData & Format(CDec(adtData("YTAIHI")), "#0.0") & ","

                If FncCSV_Write(strData) = False Then
                    Return False
                End If

            Next

        End With

    End Function
    ''' <summary>
    ''' Appends one line. Returns True unless pfcCSV_Write_Item fails, in which case message 20 is
    ''' shown in a message box.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            Return False
        End If
    End Function
#End Region

#Region "            各種データＤａｔａＴａｂｌｅセット"
    ''' <summary>
    ''' Merges every row of the query result gudtOutTable_1 into gdtbMain. intType picks which
    ''' columns are added (1 opening stock, 2 period movements, 3 expenses, 4 budget), and intKikan
    ''' is the period key: 1 to 12, 14 or 15.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer, _
                                            ByVal intKikan As Integer)

        Dim intI As Integer

        With gFrm集計明細

            For intI = 0 To .gudtOutTable_1.Rows.Count - 1

                Dim rowDATA As DataRow = .gudtOutTable_1.Rows(intI)

                subRowData_Syori(intType, _
                                 intKikan, _
                                 rowDATA)

            Next

        End With
    End Sub
    ''' <summary>
    ''' Adds one result row into as many as six gdtbMain rows, depending on the three report-level
    ''' flags from checkbox group 1. For example, GTENGYO 2, GTENPO 3 and period 4 with all three
    ''' flags on updates (2,3,4), (2,3,13), (2,99999,4), (2,99999,13), (99999,99999,4) and
    ''' (99999,99999,13).
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intType As Integer, _
                                 ByVal intKikan As Integer, _
                                 ByVal dROW As DataRow)

        Dim rowFind As DataRow
        Dim strKEY(2) As Object

        ' The key is taken from GTENGYO and GTENPO of the result row. gItemData is shared with
        ' subMain_Insert, which reads it to fill a new row's key columns.
        gItemData.intTenpo = 0
        gItemData.intBusyo = 0
        gItemData.lngITEM = 0

        gItemData.intTenpo = dROW.Item("GTENGYO")
        gItemData.intBusyo = dROW.Item("GTENPO")
        gItemData.lngITEM = intKikan

        '表示パラメータチェック

        If gblnBusyo = True Then

            ' Detail level: the row's own store, department and period.
            strKEY(0) = gItemData.intTenpo
            strKEY(1) = gItemData.intBusyo
            strKEY(2) = gItemData.lngITEM

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing = True Then
                subMain_Insert(intType, dROW)
            Else
                subMain_Update(intType, rowFind, dROW)
            End If

            ' Monthly periods 1 to 12 are also added into period 13, so row 13 is the year-to-date
            ' total. Every field of row 13 is built only this way and is the sum of the twelve
            ' monthly values, except opening stock, which is period 1's: the year's opening.
            ' Periods 14 and 15 are never added into 13.
            Select Case gItemData.lngITEM
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12

                    If intType = 1 And intKikan <> 1 Then Exit Select
                    gItemData.lngITEM = 13
                    strKEY(2) = gItemData.lngITEM

                    rowFind = gdtbMain.Rows.Find(strKEY)
                    If rowFind Is Nothing = True Then
                        subMain_Insert(intType, dROW)
                    Else
                        subMain_Update(intType, rowFind, dROW)
                    End If

            End Select

        End If

        If gblnItemTenpo = True Then

            ' lngITEM is reset here because the block above may have left it at 13; without the
            ' reset, the store-total row would be keyed only to the yearly period.
            gItemData.lngITEM = intKikan
            gItemData.intBusyo = 99999

            strKEY(0) = gItemData.intTenpo
            strKEY(1) = gItemData.intBusyo
            strKEY(2) = gItemData.lngITEM

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing = True Then
                subMain_Insert(intType, dROW)
            Else
                subMain_Update(intType, rowFind, dROW)
            End If

            Select Case gItemData.lngITEM
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12

                    If intType = 1 And intKikan <> 1 Then Exit Select
                    gItemData.lngITEM = 13
                    strKEY(2) = gItemData.lngITEM

                    rowFind = gdtbMain.Rows.Find(strKEY)
                    If rowFind Is Nothing = True Then
                        subMain_Insert(intType, dROW)
                    Else
                        subMain_Update(intType, rowFind, dROW)
                    End If

            End Select

        End If

        If gblnAllTenpo = True Then

            ' This block must stay last, because it overwrites intTenpo with 99999 while the
            ' earlier blocks still need the result row's store.
            gItemData.lngITEM = intKikan
            gItemData.intTenpo = 99999
            gItemData.intBusyo = 99999

            strKEY(0) = gItemData.intTenpo
            strKEY(1) = gItemData.intBusyo
            strKEY(2) = gItemData.lngITEM

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing = True Then
                subMain_Insert(intType, dROW)
            Else
                subMain_Update(intType, rowFind, dROW)
            End If

            Select Case gItemData.lngITEM
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12

                    If intType = 1 And intKikan <> 1 Then Exit Select
                    gItemData.lngITEM = 13
                    strKEY(2) = gItemData.lngITEM

                    rowFind = gdtbMain.Rows.Find(strKEY)
                    If rowFind Is Nothing = True Then
                        subMain_Insert(intType, dROW)
                    Else
                        subMain_Update(intType, rowFind, dROW)
                    End If

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Creates the row for the current gItemData key and adds the values to it before inserting it
    ''' into the table. A new row starts with every amount column at its DefaultValue of 0, so the
    ''' shared add-to-existing update code also works on a fresh row.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer, _
                               ByVal dROW As DataRow)

        Dim rowNew As DataRow

        rowNew = gdtbMain.NewRow

        rowNew("TENPO") = gItemData.intTenpo
        rowNew("BUSYO") = gItemData.intBusyo
        rowNew("ITEM") = gItemData.lngITEM

        subMain_Update(intType, rowNew, dROW)

        ' If the update adds nothing, for example an expense category missing from gdtbSNAME, the
        ' row is still added with zero amounts.
        gdtbMain.Rows.Add(rowNew)

    End Sub
    ''' <summary>
    ''' intType selects the column group to add; any other value leaves the row unchanged.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, _
                               ByVal rowFind As DataRow, _
                               ByVal dROW As DataRow)
        Select Case intType
            Case 1
                subMain_Update_SZAIKO(rowFind, dROW)
            Case 2
                subMain_Update_Data(rowFind, dROW)
            Case 3
                subMain_Update_KEIHI(rowFind, dROW)
            Case 4
                subMain_Update_YOSAN(rowFind, dROW)
        End Select
    End Sub
    ''' <summary>
    ''' Adds the opening-stock amount TOT1_DKEI to SZAIKO.
    ''' </summary>
    Private Sub subMain_Update_SZAIKO(ByVal rowFind As DataRow, _
                                      ByVal dROW As DataRow)

        rowFind("SZAIKO") = CDec(rowFind("SZAIKO")) + CDec(dROW("TOT1_DKEI"))

    End Sub
    ''' <summary>
    ''' Adds seven result columns into their gdtbMain counterparts, for example SIRALL_DKEI into
    ''' SIIRE and URIALL_URKEI into URKEI. SubMain_内部作成 later subtracts UDKEI and ROSU from stock,
    ''' so both must hold amounts at cost.
    ''' </summary>
    Private Sub subMain_Update_Data(ByVal rowFind As DataRow, _
                                    ByVal dROW As DataRow)

        rowFind("SIIRE") = CDec(rowFind("SIIRE")) + CDec(dROW("SIRALL_DKEI"))
        rowFind("FURI") = CDec(rowFind("FURI")) + CDec(dROW("IDOALL_DKEI"))
        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(dROW("URIALL_URKEI"))
        rowFind("UDKEI") = CDec(rowFind("UDKEI")) + CDec(dROW("URIALL_DKEI"))
        rowFind("ROSU") = CDec(rowFind("ROSU")) + CDec(dROW("ZAI_R_DKEI"))
        rowFind("KYAKU") = CDec(rowFind("KYAKU")) + CDec(dROW("KYAKU_KSUU"))
        rowFind("IRIKYAKU") = CDec(rowFind("IRIKYAKU")) + CDec(dROW("EIGYO_KOSU"))
    End Sub
    ''' <summary>
    ''' Routes an expense amount by category. GFRKUBN is looked up by SUB key in gdtbSNAME, which is
    ''' reloaded in Fncデータ取得実行, and VALUE1 1, 2 or 3 picks KEIHI1, KEIHI2 or KEIHI3. For example, a
    ''' category with VALUE1 2 and KEIHI_UKEI 500 adds 500 to KEIHI2. A category that is missing, or
    ''' has any other VALUE1, is left out of every total.
    ''' </summary>
    Private Sub subMain_Update_KEIHI(ByVal rowFind As DataRow, _
                                     ByVal dROW As DataRow)
        Dim intKBN As Integer
        Dim rowSNAME As DataRow
        Dim strKEY(0) As Object

        intKBN = dROW("GFRKUBN")

        strKEY(0) = intKBN
        rowSNAME = gdtbSNAME.Rows.Find(strKEY)
        If rowSNAME Is Nothing = True Then
            Exit Sub
        End If

        Select Case CInt(rowSNAME("VALUE1"))
            Case 1
                rowFind("KEIHI1") = CDec(rowFind("KEIHI1")) + CDec(dROW("KEIHI_UKEI"))
            Case 2
                rowFind("KEIHI2") = CDec(rowFind("KEIHI2")) + CDec(dROW("KEIHI_UKEI"))
            Case 3
                rowFind("KEIHI3") = CDec(rowFind("KEIHI3")) + CDec(dROW("KEIHI_UKEI"))
            Case Else
                Exit Sub
        End Select

    End Sub
    Private Sub subMain_Update_YOSAN(ByVal rowFind As DataRow, _
                                     ByVal dROW As DataRow)

        ' Budget sales and gross profit go into the same columns as actuals, so SubMain_内部作成
        ' computes period 15 like any other period. Since UDKEI is sales minus gross profit, the
        ' SORI recomputed there equals the summed budget gross profit.
        rowFind("SIIRE") = CDec(rowFind("SIIRE")) + CDec(dROW("YOS_TEN_DKEI"))
        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(dROW("YOS_TEN_URKEI"))
        rowFind("SORI") = CDec(rowFind("SORI")) + CDec(dROW("YOS_TEN_SORI"))
        ' Budget cost of sales is the fetched row's sales minus its gross profit. For example, a
        ' row at YOS_TEN_URKEI 1000 and YOS_TEN_SORI 300 gets 700 added.
        rowFind("UDKEI") = CDec(rowFind("UDKEI")) + (CDec(dROW("YOS_TEN_URKEI")) - CDec(dROW("YOS_TEN_SORI")))
    End Sub
#End Region

#Region "            ＤａｔａＴａｂｌｅセット"
    ''' <summary>
    ''' Defines gdtbMain with one row per store, department and period; the primary key on those
    ''' three columns lets Rows.Find locate the row to add into. ITEM here is the period: 1 to 12
    ''' are the months, 13 the year to date, 14 the previous year and 15 the budget. Every amount
    ''' column defaults to 0, so additions never start from DBNull.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear()

        Dim strKEY(2) As DataColumn

        '在庫データ
        strKEY(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        strKEY(1) = gdtbMain.Columns.Add("BUSYO", GetType(Integer))
        gdtbMain.Columns("BUSYO").DefaultValue = 0
        strKEY(2) = gdtbMain.Columns.Add("ITEM", GetType(Integer))
        gdtbMain.Columns("ITEM").DefaultValue = 0

        gdtbMain.PrimaryKey = strKEY

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        gdtbMain.Columns.Add("URKEI", GetType(Decimal))
        gdtbMain.Columns("URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("SZAIKO", GetType(Decimal))
        gdtbMain.Columns("SZAIKO").DefaultValue = 0
        gdtbMain.Columns.Add("SIIRE", GetType(Decimal))
        gdtbMain.Columns("SIIRE").DefaultValue = 0
        gdtbMain.Columns.Add("FURI", GetType(Decimal))
        gdtbMain.Columns("FURI").DefaultValue = 0
        gdtbMain.Columns.Add("EZAIKO", GetType(Decimal))
        gdtbMain.Columns("EZAIKO").DefaultValue = 0
        gdtbMain.Columns.Add("UDKEI", GetType(Decimal))
        gdtbMain.Columns("UDKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ROSU", GetType(Decimal))
        gdtbMain.Columns("ROSU").DefaultValue = 0

        ' Except for KEIHI1 to KEIHI3, and SORI on budget rows, these columns are computed by
        ' SubMain_内部作成 rather than added from query results.
        gdtbMain.Columns.Add("GENKAR", GetType(Decimal))
        gdtbMain.Columns("GENKAR").DefaultValue = 0
        gdtbMain.Columns.Add("SORI", GetType(Decimal))
        gdtbMain.Columns("SORI").DefaultValue = 0
        gdtbMain.Columns.Add("SORIR", GetType(Decimal))
        gdtbMain.Columns("SORIR").DefaultValue = 0
        gdtbMain.Columns.Add("KEIHI1", GetType(Decimal))
        gdtbMain.Columns("KEIHI1").DefaultValue = 0
        gdtbMain.Columns.Add("KEIHI2", GetType(Decimal))
        gdtbMain.Columns("KEIHI2").DefaultValue = 0
        gdtbMain.Columns.Add("KEIHI3", GetType(Decimal))
        gdtbMain.Columns("KEIHI3").DefaultValue = 0
        gdtbMain.Columns.Add("KEIHI", GetType(Decimal))
        gdtbMain.Columns("KEIHI").DefaultValue = 0
        gdtbMain.Columns.Add("KSORI", GetType(Decimal))
        gdtbMain.Columns("KSORI").DefaultValue = 0
        gdtbMain.Columns.Add("KSORIR", GetType(Decimal))
        gdtbMain.Columns("KSORIR").DefaultValue = 0
        gdtbMain.Columns.Add("KYAKU", GetType(Decimal))
        gdtbMain.Columns("KYAKU").DefaultValue = 0
        gdtbMain.Columns.Add("KYATAN", GetType(Decimal))
        gdtbMain.Columns("KYATAN").DefaultValue = 0
        gdtbMain.Columns.Add("KYARITU", GetType(Decimal))
        gdtbMain.Columns("KYARITU").DefaultValue = 0
        gdtbMain.Columns.Add("IRIKYAKU", GetType(Decimal))
        gdtbMain.Columns("IRIKYAKU").DefaultValue = 0
        gdtbMain.Columns.Add("IRIKYATAN", GetType(Decimal))
        gdtbMain.Columns("IRIKYATAN").DefaultValue = 0
        gdtbMain.Columns.Add("KEITAN", GetType(Decimal))
        gdtbMain.Columns("KEITAN").DefaultValue = 0
        gdtbMain.Columns.Add("RIETAN", GetType(Decimal))
        gdtbMain.Columns("RIETAN").DefaultValue = 0

    End Sub
    Private Sub subPrintDataTable_Set()
        gdtbPrint.Clear()
        Dim strKEY(2) As DataColumn

        strKEY(0) = gdtbPrint.Columns.Add("TENPO", GetType(Integer))
        gdtbPrint.Columns("TENPO").DefaultValue = 0
        strKEY(1) = gdtbPrint.Columns.Add("BUSYO", GetType(Integer))
        gdtbPrint.Columns("BUSYO").DefaultValue = 0
        strKEY(2) = gdtbPrint.Columns.Add("ITEM", GetType(Integer))
        gdtbPrint.Columns("ITEM").DefaultValue = 0

        gdtbPrint.PrimaryKey = strKEY

        gdtbPrint.Columns.Add("NAME", GetType(String))
        gdtbPrint.Columns("NAME").DefaultValue = ""
        gdtbPrint.Columns.Add("NAME1", GetType(String))
        gdtbPrint.Columns("NAME1").DefaultValue = ""

        gdtbPrint.Columns.Add("MONTH01", GetType(Decimal))
        gdtbPrint.Columns("MONTH01").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH02", GetType(Decimal))
        gdtbPrint.Columns("MONTH02").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH03", GetType(Decimal))
        gdtbPrint.Columns("MONTH03").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH04", GetType(Decimal))
        gdtbPrint.Columns("MONTH04").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH05", GetType(Decimal))
        gdtbPrint.Columns("MONTH05").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH06", GetType(Decimal))
        gdtbPrint.Columns("MONTH06").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH07", GetType(Decimal))
        gdtbPrint.Columns("MONTH07").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH08", GetType(Decimal))
        gdtbPrint.Columns("MONTH08").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH09", GetType(Decimal))
        gdtbPrint.Columns("MONTH09").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH10", GetType(Decimal))
        gdtbPrint.Columns("MONTH10").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH11", GetType(Decimal))
        gdtbPrint.Columns("MONTH11").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH12", GetType(Decimal))
        gdtbPrint.Columns("MONTH12").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH13", GetType(Decimal))
        gdtbPrint.Columns("MONTH13").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH14", GetType(Decimal))
        gdtbPrint.Columns("MONTH14").DefaultValue = 0
        gdtbPrint.Columns.Add("MONTH15", GetType(Decimal))
        gdtbPrint.Columns("MONTH15").DefaultValue = 0

        ' Ratios of MONTH13 to MONTH14 and to MONTH15, filled by Subprint_内部作成.
        gdtbPrint.Columns.Add("ZTAIHI", GetType(Decimal))
        gdtbPrint.Columns("ZTAIHI").DefaultValue = 0
        gdtbPrint.Columns.Add("YTAIHI", GetType(Decimal))
        gdtbPrint.Columns("YTAIHI").DefaultValue = 0
    End Sub
    ''' <summary>
    ''' Lookup table for expense categories, keyed by SUB so that subMain_Update_KEIHI can find a
    ''' category with Rows.Find. VALUE1 holds the number of the expense column to add into.
    ''' </summary>
    Private Sub subSNAMEDataTable_Set()

        gdtbSNAME.Clear()

        Dim strKEY(0) As DataColumn

        strKEY(0) = gdtbSNAME.Columns.Add("SUB", GetType(Long))
        gdtbSNAME.Columns("SUB").DefaultValue = 0
        gdtbSNAME.PrimaryKey = strKEY

        gdtbSNAME.Columns.Add("NM", GetType(String))
        gdtbSNAME.Columns("NM").DefaultValue = ""
        gdtbSNAME.Columns.Add("NM2", GetType(String))
        gdtbSNAME.Columns("NM2").DefaultValue = ""
        gdtbSNAME.Columns.Add("VALUE1", GetType(Long))
        gdtbSNAME.Columns("VALUE1").DefaultValue = 0
        gdtbSNAME.Columns.Add("VALUE2", GetType(Long))
        gdtbSNAME.Columns("VALUE2").DefaultValue = 0

    End Sub

#End Region

    ''' <summary>
    ''' Dispatches the dialog's function keys. Key 17 opens the settings dialog, key 1 stores the
    ''' operator number and closes both forms, and keys 5, 6, 7 and 8 each check the conditions,
    ''' fetch the data, and then view, print, write a PDF or write a CSV. gintPrintType is set
    ''' before mFrmRptPrint is shown: 1 for key 5, 2 for key 6 and 3 for key 7.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim frmPrint As New mFrmRptPrint
        Dim intRC As Integer

        With gFrmプリント範囲
            ' Resets the progress bar to a range of 20 and clears the message line before any key
            ' is handled.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                Case 17 '//設定
                    Dim frm As New FrmYD6011_設定
                    frm.ShowDialog()
                    frm.Dispose()
                    frm = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1 '//F1終了

                    '初期設定更新
                    glngIni担当者 = .glngIni担当者

                    ' The operator number copied just above is what FormClosed writes back to the
                    ' settings. Closing the dialog also ends the ShowDialog call waiting in Shown.
                    .Close()
                    Me.Close()

                Case 5
                    'ＶＩＥＷ
                    If (fnc実行条件チェック() = True) Then
                        If Fncデータ取得実行() = True Then
                            gintPrintType = 1
                            frmPrint.ShowDialog()
                            frmPrint.Dispose()
                            frmPrint = Nothing
                        End If
                    End If

                Case 6
                    '即印字
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            gintPrintType = 2
                            If gobjCommDB.FncGET_MSG(24, 24) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                            frmPrint.ShowDialog()
                            frmPrint.Dispose()
                            frmPrint = Nothing
                            If gobjCommDB.FncGET_MSG(25, 25) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 7
                    'ＰＤＦ
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            If gobjCommDB.FncGET_MSG(28, 28) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' Only status 0, meaning a PDF file was chosen, continues to the print
                            ' form; every other status has already shown its message.
                            intRC = subPDFFile_Out()
                            If intRC = 0 Then
                                gintPrintType = 3
                                frmPrint.ShowDialog()
                                frmPrint.Dispose()
                                frmPrint = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 8

                    'ＣＳＶ書出し
                    If (fnc実行条件チェック()) Then
                        If Fncデータ取得実行() Then
                            subＣＳＶ書出処理()
                        End If
                    End If
            End Select
        End With

        e = 0

    End Sub
    ''' <summary>
    ''' Refuses to run while the dialog flags a range error. For report types 3 to 7 it also refuses
    ''' when none of the first three boxes of checkbox group 1 is ticked, showing message 17 in both
    ''' cases. Types 0, 1, 2 and 8 skip the box check; with no box ticked they reach the fetch and
    ''' end at the no-records message, because subRowData_Syori then adds nothing.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        fnc実行条件チェック = True

        With gFrmプリント範囲

            '------------------------
            ' 範囲指定のエラーチェック
            '------------------------
            If .mblnERR_On = True Then
                '範囲指定ミスピンク中の時
                If gobjCommDB.FncGET_MSG(17, 17) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            ' Refreshes the radio and checkbox globals from the dialog, so gintRbn1_Type reflects
            ' the current selection.
            SubRBox_CBox_Set()
            Select Case gintRbn1_Type
                Case 3, 4, 5, 6, 7
                    If .chk1_1.Checked = False And .chk1_2.Checked = False And .chk1_3.Checked = False Then
                        If gobjCommDB.FncGET_MSG(17, 17) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                        End If
                        .CntFP.cntsubFP_Disp(5)
                        fnc実行条件チェック = False
                        Exit Function
                    End If

            End Select
        End With

    End Function
    ''' <summary>
    ''' Sets the where-filters shared by every query from the dialog's ranges. Flag 0 leaves an item
    ''' unfiltered, flags 10 and 11 switch to the free-selection lists, and otherwise a range that
    ''' covers everything adds no filter. For example, store From 10 and To 20 gives gPara基本(3) the
    ''' range 10 to 20, while From 0 and To 99999 turns the filter off. The CType conversions need
    ''' numeric text in these boxes.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            '店舗
            If gudt項目Data(1).mintFlag = 0 Then
            Else
                ' A setting of 99999 lets the dialog choose the store; any other value fixes the
                ' filter to that one store, whatever the boxes contain.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or _
                       gudt項目Data(1).mintFlag = 11 Then
                        sub店舗_範囲_To_集計()
                    Else
                        If CType(gFrmプリント範囲.txt店舗From.Text, Long) = 0 And _
                           CType(gFrmプリント範囲.txt店舗To.Text, Long) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CType(gFrmプリント範囲.txt店舗From.Text, Long)
                            .gPara基本(3).lngTo = CType(gFrmプリント範囲.txt店舗To.Text, Long)
                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '分類
            If gudt項目Data(5).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt分類From.Text, Long) = 0 And _
                   CType(gFrmプリント範囲.txt分類To.Text, Long) >= 9999 Then

                Else
                    .gPara基本(5).blnWhereFlag = True
                    ' When the item has no To box (ToTxtFlag other than 1), the From value is used
                    ' for both ends, so the filter matches that single value.
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        '範囲指定あり
                        .gPara基本(5).lngFrom = CType(gFrmプリント範囲.txt分類From.Text, Long)
                        .gPara基本(5).lngTo = CType(gFrmプリント範囲.txt分類To.Text, Long)
                    Else
                        '範囲指定なし
                        .gPara基本(5).lngFrom = CType(gFrmプリント範囲.txt分類From.Text, Long)
                        .gPara基本(5).lngTo = CType(gFrmプリント範囲.txt分類From.Text, Long)
                    End If
                End If
            End If

            '部門
            If gudt項目Data(6).mintFlag = 0 Then
            Else
                If gudt項目Data(6).mintFlag = 10 Or _
                       gudt項目Data(6).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    If CType(gFrmプリント範囲.txt部門From.Text, Long) = 0 And _
                       CType(gFrmプリント範囲.txt部門To.Text, Long) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CType(gFrmプリント範囲.txt部門From.Text, Long)
                            .gPara基本(6).lngTo = CType(gFrmプリント範囲.txt部門To.Text, Long)
                        Else
                            .gPara基本(6).lngFrom = CType(gFrmプリント範囲.txt部門From.Text, Long)
                            .gPara基本(6).lngTo = CType(gFrmプリント範囲.txt部門From.Text, Long)
                        End If
                    End If
                End If
            End If

            '仕入先
            If gudt項目Data(7).mintFlag = 0 Then
            Else
                If gudt項目Data(7).mintFlag = 10 Or _
                       gudt項目Data(7).mintFlag = 11 Then
                    sub仕入先_範囲_To_集計()
                Else
                    If CType(gFrmプリント範囲.txt仕入先From.Text, Long) = 0 And _
                       CType(gFrmプリント範囲.txt仕入先To.Text, Long) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then

                            .gPara基本(7).lngFrom = CType(gFrmプリント範囲.txt仕入先From.Text, Long)
                            .gPara基本(7).lngTo = CType(gFrmプリント範囲.txt仕入先To.Text, Long)
                        Else
                            .gPara基本(7).lngFrom = CType(gFrmプリント範囲.txt仕入先From.Text, Long)
                            .gPara基本(7).lngTo = CType(gFrmプリント範囲.txt仕入先From.Text, Long)
                        End If
                    End If
                End If
            End If

            'カラー
            If gudt項目Data(17).mintFlag = 1 Then
                ' Item 17 filters through gPara基本(37), the same index that the FncData_Get_
                ' functions give intGroup 0.
                If CType(gFrmプリント範囲.txtカラーFrom.Text, Long) = 0 And _
                   CType(gFrmプリント範囲.txtカラーTo.Text, Long) >= 99999 Then

                Else
                    .gPara基本(37).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        '範囲指定あり
                        .gPara基本(37).lngFrom = CType(gFrmプリント範囲.txtカラーFrom.Text, Long)
                        .gPara基本(37).lngTo = CType(gFrmプリント範囲.txtカラーTo.Text, Long)
                    Else
                        '範囲指定なし
                        .gPara基本(37).lngFrom = CType(gFrmプリント範囲.txtカラーFrom.Text, Long)
                        .gPara基本(37).lngTo = CType(gFrmプリント範囲.txtカラーFrom.Text, Long)
                    End If
                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Copies the codes of the selected stores from the store-selection screen into gFrm集計明細,
    ''' packed from index 0, and mintTENPO_Free_MAX ends as their count. For example, five stores
    ''' with the second and fourth selected give a two-element array holding those codes and a count
    ''' of 2. ReDim to -1 starts from an empty array, so no earlier selection remains.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim intMAX As Integer
        Dim intI As Integer
        Dim intJ As Integer

        intMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            intJ = -1
            .gPara基本(3).blnWhereFlag = True

            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                    intJ = intJ + 1
                    .mintTENPO_Free_MAX = intJ + 1
                    ReDim Preserve .mudtTENPO_SET(intJ)
                    .mudtTENPO_SET(intJ) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Packs the selected departments the same way as sub店舗_範囲_To_集計 and turns on filter 6.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim intMAX As Integer
        Dim intI As Integer
        Dim intJ As Integer

        intMAX = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細

            intJ = -1
            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then
                    intJ = intJ + 1
                    .mintBUMON_Free_MAX = intJ + 1
                    ReDim Preserve .mudtBUMON_SET(intJ)
                    .mudtBUMON_SET(intJ) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Packs the selected suppliers the same way and turns on filter 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()

        Dim intMAX As Integer
        Dim intI As Integer
        Dim intJ As Integer

        intMAX = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細

            intJ = -1
            .gPara基本(7).blnWhereFlag = True

            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then
                    intJ = intJ + 1
                    .mintSIIRE_Free_MAX = intJ + 1
                    ReDim Preserve .mudtSIIRE_SET(intJ)
                    .mudtSIIRE_SET(intJ) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Packs the selections from the maker screen the same way and turns on filter 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim intMAX As Integer
        Dim intI As Integer
        Dim intJ As Integer

        intMAX = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細

            intJ = -1
            .gPara基本(8).blnWhereFlag = True

            ReDim .mudtMAKER_SET(-1)

            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then
                    intJ = intJ + 1
                    .mintMAKER_Free_MAX = intJ + 1
                    ReDim Preserve .mudtMAKER_SET(intJ)
                    .mudtMAKER_SET(intJ) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Packs the selections from the season screen the same way and turns on filter 29.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim intMAX As Integer
        Dim intI As Integer
        Dim intJ As Integer

        intMAX = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細

            intJ = -1
            .gPara基本(29).blnWhereFlag = True

            ReDim .mudtKISETU_SET(-1)

            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then
                    intJ = intJ + 1
                    .mintKISETU_Free_MAX = intJ + 1
                    ReDim Preserve .mudtKISETU_SET(intJ)
                    .mudtKISETU_SET(intJ) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Reuses gobjCommDB's CSV destination fields with a PDF filter and the fixed PDF folder. The
    ''' status is returned unchanged, so gFrmプリント範囲_Out continues only on 0. No file content is
    ''' written in this function.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intData As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()
        intData = gobjCommDB.mintCSV_Write_Status

        Select Case intData

            Case 0 'OK
                If gobjCommDB.FncGET_MSG(29, 29) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1 'タイトル表示
                If gobjCommDB.FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2 'キャンセル
                If gobjCommDB.FncGET_MSG(22, 22) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else 'エラー
                If gobjCommDB.FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

        subPDFFile_Out = intData

    End Function
    '//-- 条件指定でのデータ取得実行
    '//2008/01/16 Add
    '//2013/02/18 AriCta クロス集計対応版
    Private Function Fncデータ取得実行() As Boolean
        ' The function name doubles as the success flag: each stage runs only while it is True,
        ' and a cancelled query or an empty result sets it to False. The stages are the
        ' expense-category reload, periods 1 to 12 and 14, budget, sort, derived figures, pivot,
        ' sort, ratios and the empty check; the progress bar counts up to 22 across them.
        Fncデータ取得実行 = True

        ' Sort order for both tables. The 99999 total keys sort after real codes, so each store
        ' total follows that store's departments and the all-store total comes last.
        Dim strSORT As String = " TENPO , BUSYO , ITEM "
        Dim strSQL As String

        Dim intI As Integer
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 22     '// 全体レンジ(MAX)
            .CntFP.mcntFPintPbar(1) = 1    '//  現在カウント
            .CntFP.cntsubFP_Disp(6)
            .CntFP.Refresh()
        End With

        Dim table_View As DataView
        Dim dtb As DataTable
        Dim rowView As DataRowView

        '--------------------------------------------
        '　集計処理開始メッセージ表示
        '--------------------------------------------
        SubMSG_Display_1(37, 37)

        '----------------------------
        ' チェックボックスへセット
        '----------------------------
        SubRBox_CBox_Set()

        ' The three boxes of checkbox group 1 choose which levels subRowData_Syori fills: detail,
        ' store total and all-store total.
        gblnBusyo = gblnChk1_Flag1
        gblnItemTenpo = gblnChk1_Flag2
        gblnAllTenpo = gblnChk1_Flag3

        ' Fills Hani_Date, which the period loop and the CSV column titles read.
        subDate_SET()

        strSQL = ""
        ' Expense categories under main key 51 are loaded into gdtbSNAME before any expense row is
        ' merged.
        With gobjSNAME

            .subその他名_Clear_All()

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 51
            .mudtSNAME(0).mlngSUB = 0

            strSQL = .fncSNAME_Select()
            Call .FncSQL_DataTable_Get(gdtbSNAME, strSQL)
        End With

        ' Both tables are emptied of rows; the columns and keys created in Load remain.
        gdtbMain.Clear()
        gdtbPrint.Clear()

        ' Periods 1 to 12 are the months and 14 is the previous year. Period 13 is skipped because
        ' subRowData_Syori builds it only by summing the months. Each period runs three queries,
        ' and a cancel in any one of them stops the loop.
        For intI = 1 To 14
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI + 1
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            If intI <> 13 Then
                '--------------------------------------------
                '　対象
                '--------------------------------------------
                glngDate_S = Hani_Date(intI).intDate_S
                glngDate_E = Hani_Date(intI).intDate_E

                '--------------------------------------------
                '　初期在庫
                '--------------------------------------------
                If Fncデータ取得実行 = True Then
                    If FncData_Get_初期在庫(intI) = True Then
                    Else
                        Fncデータ取得実行 = False
                        Exit For
                    End If
                Else
                    Exit For
                End If

                '--------------------------------------------
                '　期間
                '--------------------------------------------
                If Fncデータ取得実行 = True Then
                    If FncData_Get_期間(intI) = True Then
                    Else
                        Fncデータ取得実行 = False
                        Exit For
                    End If
                Else
                    Exit For
                End If

                '--------------------------------------------
                '　経費
                '--------------------------------------------
                If Fncデータ取得実行 = True Then
                    If FncData_Get_経費(intI) = True Then
                    Else
                        Fncデータ取得実行 = False
                        Exit For
                    End If
                Else
                    Exit For
                End If

            End If

        Next intI

        '--------------------------------------------
        '　予算
        '--------------------------------------------
        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 16
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            ' The budget uses period 15's range, the year resolved in subDate_SET, and is merged
            ' with period key 15.
            glngDate_S = Hani_Date(15).intDate_S
            glngDate_E = Hani_Date(15).intDate_E

            If FncData_Get_予算() = True Then
            Else
                Fncデータ取得実行 = False
                Exit Function
            End If
        End If

        '--------------------------------------------
        ' データのソート
        '--------------------------------------------
        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 17
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            ' Sorting goes through DefaultView and ImportRow into a Clone, which copies the
            ' columns and the primary key. gdtbMain then points at the sorted copy, so later loops
            ' read rows in store, department and period order.
            table_View = gdtbMain.DefaultView
            dtb = gdtbMain.Clone

            table_View.Sort = strSORT

            For Each rowView In table_View
                dtb.ImportRow(rowView.Row)
            Next

            gdtbMain.Clear()
            gdtbMain = dtb

        End If

        '--------------------------------------------
        '　表示用内部作成
        '--------------------------------------------
        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 18
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            ' Derived figures are computed per gdtbMain row before the pivot, so period 13's
            ' ratios come from summed amounts rather than from summing the monthly ratios.
            SubMain_内部作成()

        End If

        '--------------------------------------------
        '　印刷用データ作成
        '--------------------------------------------
        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 19
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            SubMain_To_Print()

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 20
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            table_View = gdtbPrint.DefaultView
            dtb = gdtbPrint.Clone

            table_View.Sort = strSORT

            For Each rowView In table_View
                dtb.ImportRow(rowView.Row)
            Next

            gdtbPrint.Clear()
            gdtbPrint = dtb

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 21
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()

            ' The ratios read MONTH13, MONTH14 and MONTH15, so they can only run after the pivot
            ' has filled those columns.
            Subprint_内部作成()

        End If

        '--------------------------------------------
        '　対象レコードがないときのメッセージ表示処理
        '--------------------------------------------
        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 22
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            With gFrmプリント範囲
                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(5)


                '//レコードカウントセット
                mdecRec_Cnt = gdtbPrint.Rows.Count

                '//レコードがない場合
                If mdecRec_Cnt = 0 Then
                    ' When there are no rows, for example because nothing in checkbox group 1 is
                    ' ticked, message 15 is shown, the function returns False so no output starts,
                    ' and focus goes back to the first box.
                    SubMSG_Display_2(15, 15)
                    Fncデータ取得実行 = False
                    .txtカラーFrom.Focus()
                End If

            End With

        End If

    End Function
    ''' <summary>
    ''' Runs the opening-stock query for one period through gFrm集計明細, restricted to the period's
    ''' start date only, since From and To are both glngDate_S. The result is read from
    ''' gudtOutTable_1 after the modal ShowDialog returns. Returns False when gblnCancel reports a
    ''' cancel; otherwise the result is merged as type 1.
    ''' </summary>
    Private Function FncData_Get_初期在庫(ByVal intKikan As Integer) As Boolean

        FncData_Get_初期在庫 = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 1

            .gblnFrmDisp = True
            .gintTanaDate = 0

            ' The shared filters are applied after subPara_new and before the query-specific
            ' settings below.
            sub集計明細_共通項目作成()

            .gPara基本(37).intGroup = 0
            .gPara基本(3).intGroup = 1
            ' Oracle optimizer hints naming indexes, passed as text for the query to include.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = glngDate_S
            .gPara基本(1).lngTo = glngDate_S

            .gPara取得(41).blnGetFlag = True

            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1

            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1

            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1

            .gPara取得(9).blnGetFlag = True
            .gPara取得(9).intTotal41 = 1

            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1

            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = -1

            '在庫金額
            .gPara取得(12).blnGetFlag = True
            .gPara取得(12).intTotal41 = -1

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                subdtbData_To_dtbMain_Syori(1, intKikan)
            Else
                Return False
            End If

        End With

    End Function
    ''' <summary>
    ''' Same pattern as the opening-stock query, but over the whole period from glngDate_S to
    ''' glngDate_E, with the result merged as type 2.
    ''' </summary>
    Private Function FncData_Get_期間(ByVal intKikan As Integer) As Boolean

        FncData_Get_期間 = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 1

            .gblnFrmDisp = True
            .gintTanaDate = 0

            sub集計明細_共通項目作成()

            .gPara基本(37).intGroup = 0
            .gPara基本(3).intGroup = 1
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = glngDate_S
            .gPara基本(1).lngTo = glngDate_E

            .gPara取得(51).blnGetFlag = True

            .gPara取得(53).blnGetFlag = True

            .gPara取得(54).blnGetFlag = True
            .gPara取得(3).blnGetFlag = True
            .gPara取得(39).blnGetFlag = True
            .gPara取得(56).blnGetFlag = True '//月中振替

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True

            .gPara明細(4).blnGetFlag = True
            .gPara明細(6).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                subdtbData_To_dtbMain_Syori(2, intKikan)
            Else
                Return False
            End If

        End With

    End Function
    ''' <summary>
    ''' Same pattern for expenses, with an extra grouping level at index 40, and the result merged
    ''' as type 3, where each row's GFRKUBN picks the expense column.
    ''' </summary>
    Private Function FncData_Get_経費(ByVal intKikan As Integer) As Boolean

        FncData_Get_経費 = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 1

            .gblnFrmDisp = True
            .gintTanaDate = 0

            '52:売上原価 → 不要

            sub集計明細_共通項目作成()

            .gPara基本(37).intGroup = 0
            .gPara基本(3).intGroup = 1
            .gPara基本(40).intGroup = 2 'グループ化条件を追加
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = glngDate_S
            .gPara基本(1).lngTo = glngDate_E

            .gPara取得(57).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                subdtbData_To_dtbMain_Syori(3, intKikan)
            Else
                Return False
            End If

        End With

    End Function
    ''' <summary>
    ''' Same pattern for the budget over period 15's dates. The result is merged as type 4 with
    ''' period key 15, independent of the loop in the caller.
    ''' </summary>
    Private Function FncData_Get_予算() As Boolean

        FncData_Get_予算 = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 1

            .gblnFrmDisp = True
            .gintTanaDate = 0

            sub集計明細_共通項目作成()

            .gPara基本(37).intGroup = 0
            .gPara基本(3).intGroup = 1
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = glngDate_S
            .gPara基本(1).lngTo = glngDate_E

            .gPara取得(30).blnGetFlag = True

            .gPara明細(2).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                subdtbData_To_dtbMain_Syori(4, 15)
            Else
                Return False
            End If

        End With

    End Function
    ''' <summary>
    ''' Computes the derived columns for every gdtbMain row in a fixed order: closing stock, cost
    ''' rate, gross profit and its rate, total expense, operating profit and its rate, then the
    ''' per-customer figures. Each ratio is computed only when both operands are at least 1, so
    ''' zero, fractional or negative values leave it at its default of 0.
    ''' </summary>
    Private Sub SubMain_内部作成()
        Dim intI As Integer
        Dim rowDATA As DataRow

        With gdtbMain
            For intI = 0 To .Rows.Count - 1
                ' rowDATA refers to the row inside gdtbMain, so the assignments below update the
                ' table directly. Closing stock is opening + purchases + transfers - cost of sales
                ' - ROSU, for example 500 + 300 + 20 - 400 - 10 = 410; for period 13 this uses
                ' period 1's opening stock and the whole year's movements.
                rowDATA = gdtbMain.Rows(intI)

                'EZAIKO
                rowDATA("EZAIKO") = CDec(rowDATA("SZAIKO")) + CDec(rowDATA("SIIRE")) + CDec(rowDATA("FURI")) - CDec(rowDATA("UDKEI")) - CDec(rowDATA("ROSU"))


                ' Cost rate in percent: UDKEI 700 over URKEI 1000 gives 70.
                If CDec(rowDATA("UDKEI")) < 1 Or CDec(rowDATA("URKEI")) < 1 Then

                Else
                    rowDATA("GENKAR") = (CDec(rowDATA("UDKEI")) / CDec(rowDATA("URKEI"))) * 100
                End If

                ' Gross profit is always recomputed from sales and cost, replacing any SORI that
                ' was added directly on budget rows.
                rowDATA("SORI") = CDec(rowDATA("URKEI")) - CDec(rowDATA("UDKEI"))

                If CDec(rowDATA("SORI")) < 1 Or CDec(rowDATA("URKEI")) < 1 Then

                Else
                    rowDATA("SORIR") = (CDec(rowDATA("SORI")) / CDec(rowDATA("URKEI"))) * 100
                End If


                ' Total expense is the sum of the three categories, and operating profit is gross
                ' profit minus that total, for example 300 - 120 = 180.
                rowDATA("KEIHI") = CDec(rowDATA("KEIHI1")) + CDec(rowDATA("KEIHI2")) + CDec(rowDATA("KEIHI3"))


                rowDATA("KSORI") = CDec(rowDATA("SORI")) - CDec(rowDATA("KEIHI"))

                If CDec(rowDATA("KSORI")) < 1 Or CDec(rowDATA("URKEI")) < 1 Then

                Else
                    rowDATA("KSORIR") = (CDec(rowDATA("KSORI")) / CDec(rowDATA("URKEI"))) * 100
                End If

                ' Spend per buying customer: URKEI 100000 over KYAKU 250 gives 400. KYARITU below
                ' is buyers as a percentage of IRIKYAKU.
                If CDec(rowDATA("KYAKU")) < 1 Or CDec(rowDATA("URKEI")) < 1 Then

                Else
                    rowDATA("KYATAN") = (CDec(rowDATA("URKEI")) / CDec(rowDATA("KYAKU")))
                End If

                If CDec(rowDATA("KYAKU")) < 1 Or CDec(rowDATA("IRIKYAKU")) < 1 Then

                Else
                    rowDATA("KYARITU") = (CDec(rowDATA("KYAKU")) / CDec(rowDATA("IRIKYAKU"))) * 100
                End If

                If CDec(rowDATA("IRIKYAKU")) < 1 Or CDec(rowDATA("URKEI")) < 1 Then

                Else
                    rowDATA("IRIKYATAN") = (CDec(rowDATA("URKEI")) / CDec(rowDATA("IRIKYAKU")))
                End If

                ' Expense and profit per visitor divide KEIHI or KSORI by IRIKYAKU; an operating
                ' loss leaves RIETAN at 0.
                If CDec(rowDATA("IRIKYAKU")) < 1 Or CDec(rowDATA("KEIHI")) < 1 Then

                Else
                    rowDATA("KEITAN") = (CDec(rowDATA("KEIHI")) / CDec(rowDATA("IRIKYAKU")))
                End If

                If CDec(rowDATA("IRIKYAKU")) < 1 Or CDec(rowDATA("KSORI")) < 1 Then

                Else
                    rowDATA("RIETAN") = (CDec(rowDATA("KSORI")) / CDec(rowDATA("IRIKYAKU")))
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Adds two percentages to each print row: the year total against last year and against the
    ''' budget, so MONTH13 1200 and MONTH14 1000 give ZTAIHI 120. Either ratio is left at 0 when one
    ''' of its operands is below 1. For rate items the compared values are themselves rates, so the
    ''' result compares rates.
    ''' </summary>
    Private Sub Subprint_内部作成()
        Dim intI As Integer
        Dim rowDATA As DataRow
        Dim decNENKEI As Decimal
        Dim decZENNEN As Decimal
        Dim decYOSAN As Decimal

        With gdtbPrint
            For intI = 0 To .Rows.Count - 1
                rowDATA = gdtbPrint.Rows(intI)

                ' MONTH cells that no period reached keep their default of 0, which the check
                ' below then treats as missing.
                decNENKEI = rowDATA("MONTH13")
                decZENNEN = rowDATA("MONTH14")
                decYOSAN = rowDATA("MONTH15")

                If decNENKEI < 1 Or decZENNEN < 1 Then

                Else
                    rowDATA("ZTAIHI") = (decNENKEI / decZENNEN) * 100
                End If

                If decNENKEI < 1 Or decYOSAN < 1 Then

                Else
                    rowDATA("YTAIHI") = (decNENKEI / decYOSAN) * 100
                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Pivots gdtbMain into gdtbPrint: for each main row (store, department, period) it visits
    ''' items 1 to 22 and writes that period's value into the item's row. For example, main row (5,
    ''' 12, 3) with URKEI 1000 sets MONTH03 of print row (5, 12, 1) to 1000. Print rows are created
    ''' on the first period seen for each store and department.
    ''' </summary>
    Private Sub SubMain_To_Print()

        Dim rowFind As DataRow

        Dim strKey(2) As Object
        Dim dROW As DataRow
        Dim intI As Integer = 0
        Dim intK As Integer = 0

        For intI = 0 To gdtbMain.Rows.Count - 1

            dROW = gdtbMain.Rows(intI)
            gItemData.intTenpo = dROW("TENPO")
            gItemData.intBusyo = dROW("BUSYO")

            For intK = 1 To 22
                ' lngITEM is set before the lookup because subPrint_Insert and subPrint_UpDate
                ' both read the item number from gItemData rather than from a parameter.
                gItemData.lngITEM = intK

                strKey(0) = gItemData.intTenpo
                strKey(1) = gItemData.intBusyo
                strKey(2) = gItemData.lngITEM

                '表示パラメータチェック
                rowFind = gdtbPrint.Rows.Find(strKey)
                If rowFind Is Nothing = True Then
                    subPrint_Insert(dROW)
                Else
                    subPrint_UpDate(rowFind, dROW)
                End If
            Next
        Next

    End Sub
    Private Sub subPrint_Insert(ByVal dROW As DataRow)

        Dim rowNew As DataRow

        rowNew = gdtbPrint.NewRow
        rowNew("TENPO") = gItemData.intTenpo
        rowNew("BUSYO") = gItemData.intBusyo
        rowNew("ITEM") = gItemData.lngITEM
        rowNew("NAME") = FncPrint_Set_Name(gItemData.lngITEM)
        rowNew("NAME1") = FncPrint_Set_Name1(gItemData.lngITEM)


        subPrint_UpDate(rowNew, dROW)

        gdtbPrint.Rows.Add(rowNew)

    End Sub
    ''' <summary>
    ''' The target column comes from the main row's period, so ITEM 15 gives MONTH15, and the source
    ''' column from gItemData.lngITEM. Values are assigned, not added, because each store,
    ''' department and period appears only once in gdtbMain. An item outside 1 to 22 writes nothing.
    ''' </summary>
    Private Sub subPrint_UpDate(ByVal FindRow As DataRow, _
                              ByVal Row As DataRow)
        Dim strFLD As String

        strFLD = "MONTH" & Format(CInt(Row("ITEM")), "00")

        Select Case gItemData.lngITEM
            Case 1
                FindRow(strFLD) = CDec(Row("URKEI"))
            Case 2
                FindRow(strFLD) = CDec(Row("SZAIKO"))
            Case 3
                FindRow(strFLD) = CDec(Row("SIIRE"))
            Case 4
                FindRow(strFLD) = CDec(Row("FURI"))
            Case 5
                FindRow(strFLD) = CDec(Row("EZAIKO"))
            Case 6
                FindRow(strFLD) = CDec(Row("UDKEI"))
            Case 7
                FindRow(strFLD) = CDec(Row("GENKAR"))
            Case 8
                FindRow(strFLD) = CDec(Row("SORI"))
            Case 9
                FindRow(strFLD) = CDec(Row("SORIR"))
            Case 10
                FindRow(strFLD) = CDec(Row("KEIHI1"))
            Case 11
                FindRow(strFLD) = CDec(Row("KEIHI2"))
            Case 12
                FindRow(strFLD) = CDec(Row("KEIHI3"))
            Case 13
                FindRow(strFLD) = CDec(Row("KEIHI"))
            Case 14
                FindRow(strFLD) = CDec(Row("KSORI"))
            Case 15
                FindRow(strFLD) = CDec(Row("KSORIR"))
            Case 16
                FindRow(strFLD) = CDec(Row("KYAKU"))
            Case 17
                FindRow(strFLD) = CDec(Row("KYATAN"))
            Case 18
                FindRow(strFLD) = CDec(Row("KYARITU"))
            Case 19
                FindRow(strFLD) = CDec(Row("IRIKYAKU"))
            Case 20
                FindRow(strFLD) = CDec(Row("IRIKYATAN"))
            Case 21
                FindRow(strFLD) = CDec(Row("KEITAN"))
            Case 22
                FindRow(strFLD) = CDec(Row("RIETAN"))

        End Select

    End Sub
    '//-------------------------------------------------------------------------
    '//帳票の項目名称にセットする
    '//-------------------------------------------------------------------------
    Public Function FncPrint_Set_Name(ByVal lngITEM As Long) As String

        FncPrint_Set_Name = ""

        Dim intP_Header As Integer

        intP_Header = 3

        Select Case lngITEM
            Case 1
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm1
            Case 2
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm2
            Case 3
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm3
            Case 4
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm4
            Case 5
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm5
            Case 6
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm6
            Case 7
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm7
            Case 8
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm8
            Case 9
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm9
            Case 10
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm10
            Case 11
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm11
            Case 12
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm12
            Case 13
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm13
            Case 14
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm14
            Case 15
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm15
            Case 16
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm16
            Case 17
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm17
            Case 18
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm18
            Case 19
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm19
            Case 20
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm20
            Case 21
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm21
            Case 22
                FncPrint_Set_Name = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm22
        End Select

    End Function
    '//-------------------------------------------------------------------------
    '//帳票の項目名称にセットする
    '//-------------------------------------------------------------------------
    Public Function FncPrint_Set_Name1(ByVal lngITEM As Long) As String

        FncPrint_Set_Name1 = ""

        Dim intP_Header As Integer

        intP_Header = 4

        Select Case lngITEM
            Case 1
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm1
            Case 2
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm2
            Case 3
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm3
            Case 4
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm4
            Case 5
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm5
            Case 6
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm6
            Case 7
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm7
            Case 8
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm8
            Case 9
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm9
            Case 10
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm10
            Case 11
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm11
            Case 12
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm12
            Case 13
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm13
            Case 14
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm14
            Case 15
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm15
            Case 16
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm16
            Case 17
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm17
            Case 18
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm18
            Case 19
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm19
            Case 20
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm20
            Case 21
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm21
            Case 22
                FncPrint_Set_Name1 = gudt帳票ヘッダー項目Data(intP_Header).mstrHeaderNm22
        End Select

    End Function

    '//-------------------------------------------------------------------------
    '//期間の日付を設定
    '//-------------------------------------------------------------------------
    Private Sub subDate_SET()

        ' Turns the date entered in txt日付From into the period ranges. gobj日付管理 first resolves the
        ' year containing that date; then each of the twelve months from the year's start is
        ' resolved in turn into Hani_Date(1) to Hani_Date(12), followed by the current year in
        ' slot 15 and the previous year in slot 14.
        Dim intI As Integer
        Dim dtmWork As Date
        Dim intWork As Integer

        With gFrmプリント範囲

            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' Start and end are both set to the entered date with its slashes removed; the range
            ' routines work from that single date.
            gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

        End With

        With gobj日付管理

            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            intWork = .mintStart年日付
            For intI = 1 To 12

                dtmWork = CDate(Format(intWork, "0000/00/00")).AddMonths(intI - 1)

                .mintStartDate = Format(dtmWork, "yyyyMMdd")
                .mintEndDate = Format(dtmWork, "yyyyMMdd")
                .Fnc日付範囲取得()
                .Fnc年月範囲取得()

                Hani_Date(intI).intDate_S = .mintStart月日付
                Hani_Date(intI).intDate_E = .mintEnd月日付
                ' The month name comes from the end date: dividing by 100 drops the day and Mod
                ' 100 keeps the month, so a March end date gives "3 月". These names head the
                ' twelve month columns of the CSV.
                Hani_Date(intI).strName = Format(CInt(Int((.mintEnd月日付) / 100) Mod 100), "#0") & " 月"

            Next

            '当年の期間
            dtmWork = CDate(Format(intWork, "0000/00/00"))
            .mintStartDate = Format(dtmWork, "yyyyMMdd")
            .mintEndDate = Format(dtmWork, "yyyyMMdd")
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            Hani_Date(15).intDate_S = .mintStart年日付
            Hani_Date(15).intDate_E = .mintEnd年日付

            '前年
            dtmWork = CDate(Format(intWork, "0000/00/00")).AddYears(-1)
            ' The previous year is the year start moved back one year and resolved the same way,
            ' which gives period 14's range.
            .mintStartDate = Format(dtmWork, "yyyyMMdd")
            .mintEndDate = Format(dtmWork, "yyyyMMdd")
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            Hani_Date(14).intDate_S = .mintStart年日付
            Hani_Date(14).intDate_E = .mintEnd年日付

        End With

    End Sub
    ''' <summary>
    ''' Resets every radio type and checkbox flag, then reads the dialog only for groups whose
    ''' definition flag is 1; a group with any other flag keeps type 0 or all False. Within a radio
    ''' group the first checked button wins.
    ''' </summary>
    Private Sub SubRBox_CBox_Set()

        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0

        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False

        With gFrmプリント範囲

            'ラジオボックス
            'SET
            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then
                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_Type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_Type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_Type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then
                If .rbn2_1.Checked = True Then
                    gintRbn2_Type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_Type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_Type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_Type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then
                If .rbn3_1.Checked = True Then
                    gintRbn3_Type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_Type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_Type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_Type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_Type = 8
                End If
            End If

            'チェックボックス

            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then
                ' Each box sets its own flag, so several flags can be on at the same time.
                If .chk1_1.Checked = True Then
                    gblnChk1_Flag1 = True
                End If
                If .chk1_2.Checked = True Then
                    gblnChk1_Flag2 = True
                End If
                If .chk1_3.Checked = True Then
                    gblnChk1_Flag3 = True
                End If
                If .chk1_4.Checked = True Then
                    gblnChk1_Flag4 = True
                End If
                If .chk1_5.Checked = True Then
                    gblnChk1_Flag5 = True
                End If
                If .chk1_6.Checked = True Then
                    gblnChk1_Flag6 = True
                End If
                If .chk1_7.Checked = True Then
                    gblnChk1_Flag7 = True
                End If
                If .chk1_8.Checked = True Then
                    gblnChk1_Flag8 = True
                End If

            End If

            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then
                If .chk2_1.Checked = True Then
                    gblnChk2_Flag1 = True
                End If
                If .chk2_2.Checked = True Then
                    gblnChk2_Flag2 = True
                End If
                If .chk2_3.Checked = True Then
                    gblnChk2_Flag3 = True
                End If
                If .chk2_4.Checked = True Then
                    gblnChk2_Flag4 = True
                End If
                If .chk2_5.Checked = True Then
                    gblnChk2_Flag5 = True
                End If
                If .chk2_6.Checked = True Then
                    gblnChk2_Flag6 = True
                End If
                If .chk2_7.Checked = True Then
                    gblnChk2_Flag7 = True
                End If
                If .chk2_8.Checked = True Then
                    gblnChk2_Flag8 = True
                End If

            End If

        End With
    End Sub
End Class
