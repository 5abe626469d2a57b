Imports YD6011

<Collection("program")>
Public Class StartTests

    <Fact>
    Public Sub Start_OpensTheDialogAndSavesTheOperatorOnExit()
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        Dim title As String = Nothing, header As String = Nothing, shown As String = Nothing
        d.Run(Sub(dlg)
                  title = dlg.Text
                  header = String.Join("|", dlg.CntHP.mcntHP_NAME)
                  ' A control counts as shown if it is visible; a CheckBox must also be checked.
                  shown = String.Join(",", {dlg.txt店舗From, dlg.txt店舗To, dlg.txt日付From, dlg.txtカラーFrom, dlg.txtカラーTo, dlg.txt部門From, dlg.chk1_1, dlg.chk1_2, dlg.chk1_3}.Select(Function(c) c.Visible AndAlso (TypeOf c IsNot CheckBox OrElse CType(c, CheckBox).Checked)))
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Assert.Equal("YD6011損益計算書", title)
        Assert.StartsWith("損益計算書|本店|Ver 1.0.0.0|店舗番号:|1|端末番号:|1|担当者:|00001|", header)
        ' Only 部門From is expected hidden at start.
        Assert.Equal("True,True,True,True,True,False,True,True,True", shown)
        Assert.True(File.Exists(ProgramDriver.DefinitionFile))
        Assert.Equal("00001", ProgramDriver.Setting("Xml担当者"))
    End Sub

    <Fact>
    Public Sub BadDefinition_ShowsMessage90AndEnds()
        ProgramDriver.ResetProgram()
        ' An unclosed root element, so the definition cannot be parsed.
        File.WriteAllText(ProgramDriver.DefinitionFile, "<XmlData>", ProgramDriver.Shift_JIS)
        Dim d As New ProgramDriver
        ' No steps are given, because the program is expected to show the message and end by
        ' itself.
        d.Run()
        Assert.Equal({"画面定義ファイルが読み込めません。"}, d.Messages)
        ' The dialog global is expected to be Nothing when the definition fails.
        Assert.True(gFrmプリント範囲 Is Nothing)
    End Sub

    <Fact>
    Public Sub NoConnection_DBOpenFails()
        Dim db As New clsCommDB With {.mstrPATH = ProgramDriver.AppDir}
        Assert.True(db.pfc共通開始(Nothing))
        ' Changing the port makes pfcDBOpen fail.
        db.Xml初期設定.Xmlオラクル = db.Xml初期設定.Xmlオラクル.Replace("5433", "5439")
        Assert.False(db.pfcDBOpen())
        ' With the temp directory as the path, pfc共通開始 is expected to fail.
        db.mstrPATH = Path.GetTempPath()
        Assert.False(db.pfc共通開始(Nothing))
    End Sub

End Class
