Imports System.Data.OracleClient
Imports cls共通

''' <summary>The program's globals and the helpers its forms and report share.</summary>
Public Module modYD6011

    ''' <summary>
    ''' ***
    ''' </summary>
    Public Const gstrPGMID As String = "YD6011"

    Public Structure udtHani_Date
        Public intDate_S As Integer
        Public intDate_E As Integer
        Public strName As String
    End Structure

    Public Structure udtItemData
        Public intTenpo As Integer
        Public intBusyo As Integer
        Public lngITEM As Long
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    '// 共通クラス
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' Its mcnnMate connection, not the module's own mcnnMate above, is the one fncName_Get
    ''' queries. mFrmRptPrint stores the print number in it and takes the PDF file name from its
    ''' mstrCSV_Write_File_Name.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    Public gobjBunri As New clsBunri
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjSiire As New clsSiire
    Public gobjMaker As New clsMaker
    Public gobjSyohn As New clsSyohn
    Public gobjSyohn_h As New clsSyohn_h
    Public gobjSNAME As New clsSNAME
    ''' <summary>
    ''' Set mint締日, mint期首 and mintStartDate (yyyymmdd) before calling the range functions. For
    ''' example, with 締日 20, 期首 4 and start 20261216: Dec 16 is on or before Dec 20, so the month is
    ''' 20261121 to 20261220. December is at or after April, so the year is 2026. Its first month
    ''' ends Apr 20 2026, so the year runs from 20260321 to 20270320.
    ''' </summary>
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' These forms are created once, when the module is first used, and every caller shares them.
    ''' The message helpers below always write to gFrmプリント範囲's panel.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲

    '// 画面定義
    Public gudtCommandData(5) As udtCommandData
    ''' <summary>
    ''' VB array bounds are inclusive, so (23) gives 24 rows, 0 to 23. Likewise the command, check
    ''' box, radio box, header and Hani_Date arrays in this module hold 6, 3, 4, 5 and 16 elements.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    ''' <summary>
    ''' Each element is a structure of 30 strings, so assigning through the array changes the entry
    ''' in place. Copying an element to a local and changing the copy leaves the array untouched.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gHeaderTitle As String
    ''' <summary>
    ''' mFrmRptPrint gives this name to the report's printer when gintPrintType is 2.
    ''' </summary>
    Public gstrPrinterNm As String

    '// システム
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint処理タイプ As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSyohnTenpoLock As Integer

    '// 初期設定 (INI)
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    ''' <summary>
    ''' mFrmRptPrint adds one to this each time it is shown, before the report runs. It then copies
    ''' the new value to gobjCommDB.mintPrintSEQ_999 and to the XML print number, so a start value
    ''' of 0 makes the first output number 1.
    ''' </summary>
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    '// 集計
    Public Hani_Date(15) As udtHani_Date
    Public gItemData As udtItemData
    Public glngDate_S As Long
    Public glngDate_E As Long
    Public gdtbMain As New DataTable
    Public gdtbPrint As New DataTable
    Public gdtbSNAME As New DataTable
    ''' <summary>
    ''' mFrmRptPrint reads 1 as show in the viewer, 2 as print to gstrPrinterNm and close, and 3 as
    ''' PDF export and close. Any other value runs the report but leaves the form open with an empty
    ''' viewer.
    ''' </summary>
    Public gintPrintType As Integer
    Public gblnBusyo As Boolean
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintRbn1_Type, gintRbn2_Type, gintRbn3_Type As Integer
    Public gblnChk1_Flag1, gblnChk1_Flag2, gblnChk1_Flag3, gblnChk1_Flag4, gblnChk1_Flag5, gblnChk1_Flag6, gblnChk1_Flag7, gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1, gblnChk2_Flag2, gblnChk2_Flag3, gblnChk2_Flag4, gblnChk2_Flag5, gblnChk2_Flag6, gblnChk2_Flag7, gblnChk2_Flag8 As Boolean

    '// ファンクションキー色
    Public ReadOnly gcolB表示 As Color = Color.LightSkyBlue
    Public ReadOnly gcolF表示 As Color = Color.Black
    Public ReadOnly gcolB即印字 As Color = Color.LightGreen
    Public ReadOnly gcolF即印字 As Color = Color.Black
    Public ReadOnly gcolBＰＤＦ As Color = Color.Khaki
    Public ReadOnly gcolFＰＤＦ As Color = Color.Black
    Public ReadOnly gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public ReadOnly gcolFＣＳＶ As Color = Color.Black

    ''' <summary>
    ''' Looks up NAME by CD through a bound :cd parameter. A missing row (ExecuteScalar gives
    ''' Nothing) and a NULL NAME both become an empty string, so callers cannot tell the two apart.
    ''' strTable is pasted into the SQL text, so it has to be a plain table name, as the two
    ''' wrappers below pass.
    ''' </summary>
    Private Function fncName_Get(ByVal strTable As String, ByVal intCd As Integer) As String
        ' Runs on gobjCommDB.mcnnMate, which must already be open, because nothing here opens or
        ' closes it. Using disposes the command but leaves the connection as it was.
        Using cmd As New OracleCommand("SELECT NAME FROM " & strTable & " WHERE CD = :cd", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue(":cd", intCd)
            Dim objName As Object = cmd.ExecuteScalar()
            Return If(objName Is Nothing OrElse IsDBNull(objName), "", CStr(objName))
        End Using
    End Function

    ''' <summary>The name of store intCd (the report's TENPO key).</summary>
    Public Function fncColor_Nm_Get(ByVal intCd As Integer) As String
        ' Queries the TENGYO table; a code with no row there yields an empty string.
        Return fncName_Get("TENGYO", intCd)
    End Function

    ''' <summary>The name of department intCd (the report's BUSYO key).</summary>
    Public Function fncTenpo_Nm_Get(ByVal intCd As Integer) As String
        ' Queries the TENPO table by CD, with the same empty-string result for an unknown code.
        Return fncName_Get("TENPO", intCd)
    End Function

    ''' <summary>Shows message (a, b) in the function-key panel.</summary>
    Public Sub SubMSG_Display_1(ByVal intNo1 As Integer, ByVal intNo2 As Integer)
        ' If the message lookup fails, the panel text is left as it was but is still redrawn
        ' below, so the operator sees the previous message again.
        If gobjCommDB.FncGET_MSG(intNo1, intNo2) Then
            gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ' Refresh repaints the panel at once, so the message shows even while the caller goes on
        ' with work on the UI thread.
        gFrmプリント範囲.CntFP.Refresh()
    End Sub

    ''' <summary>Shows message (a, b) in the panel and in a box the operator acknowledges.</summary>
    Public Sub SubMSG_Display_2(ByVal intNo1 As Integer, ByVal intNo2 As Integer)
        SubMSG_Display_1(intNo1, intNo2)
        ' MsgBox is modal, so the caller waits here until the operator closes the box. The text is
        ' whatever the panel holds, which is an older message when the lookup in SubMSG_Display_1
        ' failed.
        MsgBox(gFrmプリント範囲.CntFP.mcntFPstrMsg)
    End Sub

End Module
