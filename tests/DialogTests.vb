Imports YD6011

''' <summary>
''' xUnit runs the classes that share the "program" collection one after another, which these tests
''' need because they all drive the same process-wide globals and settings files.
''' </summary>
<Collection("program")>
Public Class DialogTests

    ''' <summary>
    ''' Takes the first Label anywhere under CntFP. AllControls yields each parent before its
    ''' children, so the search is depth-first.
    ''' </summary>
    Private Shared Function Message(ByVal dlg As Frmプリント範囲) As String
        Return ProgramDriver.AllControls(dlg.CntFP).OfType(Of Label).First.Text
    End Function

    <Fact>
    Public Sub RangeError_TurnsBothBoxesPinkAndBlocksOutput()
        ' Restores the shipped settings and fresh globals, so state left by an earlier test cannot
        ' change this one.
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        Dim pink, cleared As Boolean, msg As String = Nothing
        ' The driver runs each step only while the dialog is visible and no other form is open.
        ' Each step therefore starts after the previous step's key has been fully handled.
        d.Run(Sub(dlg)
                  dlg.txtカラーFrom.Text = "20"
                  dlg.txtカラーTo.Text = "10"
                  ' From 20 is greater than To 10. The test expects the error flag and both pink
                  ' colours as soon as the text is set, before any key is pressed.
                  pink = dlg.mblnERR_On AndAlso dlg.txtカラーFrom.BackColor = Drawing.Color.Pink AndAlso dlg.txtカラーTo.BackColor = Drawing.Color.Pink
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F5),
              Sub(dlg)
                  ' Read in the next step, so the message is the one left by F5 on the invalid
                  ' range.
                  msg = Message(dlg)
                  ' To 30 is not below From 20, so the range becomes valid and both the flag and
                  ' the colours are expected to clear.
                  dlg.txtカラーTo.Text = "30"
                  cleared = Not dlg.mblnERR_On AndAlso dlg.txtカラーFrom.BackColor <> Drawing.Color.Pink AndAlso dlg.txtカラーTo.BackColor <> Drawing.Color.Pink
                  ' F1 ends the program so that Run returns. Without it, Run waits for its
                  ' deadline and fails.
                  ProgramDriver.Press(dlg, Keys.F1)
              End Sub)
        Assert.True(pink)
        Assert.Equal("範囲指定に誤りがあります。", msg)
        ' No captured preview means F5 produced no output while the range was wrong.
        Assert.Empty(d.Previews)
        Assert.True(cleared)
    End Sub

    <Fact>
    Public Sub Keys_RaiseOutWhereOn_ShiftF1SetsTheOperator()
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        Dim raised As New List(Of Integer), header As String = Nothing
        ' Takes only a form titled 担当者. It types 42 into the form's only TextBox and clicks its
        ' only Button. Returning True stops later entries from handling the same form in that
        ' tick.
        d.Answers.Add(Function(f)
                          If f.Text <> "担当者" Then Return False
                          ProgramDriver.AllControls(f).OfType(Of TextBox).Single.Text = "42"
                          ProgramDriver.AllControls(f).OfType(Of Button).Single.PerformClick()
                          Return True
                      End Function)
        d.Run(Sub(dlg)
                  ' Attached before the keys, so the list keeps the event values in the order they
                  ' are raised. Three presses are made, but only two values are expected.
                  AddHandler dlg.Frmプリント範囲_Out, Sub(n) raised.Add(n)
                  ProgramDriver.Press(dlg, Keys.F9)
                  ProgramDriver.Press(dlg, Keys.F12)
                  ProgramDriver.Press(dlg, Keys.F1 Or Keys.Shift)
              End Sub,
              Sub(dlg)
                  ' Read in the next step, after the operator form has been answered. The typed 42
                  ' is expected back as "00042".
                  header = dlg.CntHP.mcntHP_NAME(8)
                  ProgramDriver.AllControls(dlg.CntFP).OfType(Of Button).First(Function(b) b.Text.StartsWith("F1")).PerformClick()
              End Sub)
        Assert.Equal({13, 1}, raised)
        Assert.Equal("00042", header)
        ' Read from the settings file after exit, which shows the new operator was also saved.
        Assert.Equal("00042", ProgramDriver.Setting("Xml担当者"))
    End Sub

    Private Shared Function Panel(ByVal dlg As Frmプリント範囲) As String()
        ' CRLF becomes "|", so a two-line caption compares as one string. Buttons without a
        ' caption stay "".
        Return ProgramDriver.AllControls(dlg.CntFP).OfType(Of Button).Select(Function(b) b.Text.Replace(vbCrLf, "|")).ToArray()
    End Function

    <Fact>
    Public Sub Shift_ShowsKeys13To24_AClickOnOneRunsIt()
        ProgramDriver.ResetProgram()
        Dim d As New ProgramDriver
        Dim shifted(), released() As String, opened As Boolean
        d.Answers.Add(Function(f)
                          If TypeOf f IsNot FrmYD6011_設定 Then Return False
                          opened = True
                          ProgramDriver.AllControls(f).OfType(Of Button).First(Function(b) b.Text = "キャンセル").PerformClick()
                          Return True
                      End Function)
        d.Run(Sub(dlg)
                  ' ShiftKey with the Shift modifier is how Windows Forms reports pressing Shift
                  ' alone.
                  ProgramDriver.Press(dlg, Keys.ShiftKey Or Keys.Shift)
                  shifted = Panel(dlg)
                  ' OnKeyUp is protected, so reflection calls it to release Shift.
                  GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {New KeyEventArgs(Keys.ShiftKey)})
                  released = Panel(dlg)
                  ProgramDriver.Press(dlg, Keys.ShiftKey Or Keys.Shift)
                  ' The raw shifted caption is "F5 " + CRLF + "設定". The trailing space in the
                  ' pattern matches only that caption and not the unshifted "F5" + CRLF + "表示".
                  ProgramDriver.AllControls(dlg.CntFP).OfType(Of Button).First(Function(b) b.Text.StartsWith("F5 ")).PerformClick()
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Assert.Equal({"F1 |担当者", "", "", "", "F5 |設定", "", "", "", "", "", "", ""}, shifted)
        Assert.Equal({"F1|終了", "", "F3|中止", "", "F5|表示", "F6|即印字", "F7|ＰＤＦ", "F8|ＣＳＶ", "", "", "", ""}, released)
        Assert.True(opened)
    End Sub

    <Fact>
    Public Sub Definition_Flag1ShowsAnItem_Flag10ChoosesFromAList()
        ProgramDriver.ResetProgram()
        ' This run only makes the program write the definition file, which ResetProgram deleted,
        ' and then exits.
        Call New ProgramDriver().Run(Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Dim xml As String = File.ReadAllText(ProgramDriver.DefinitionFile, ProgramDriver.Shift_JIS)
        ' Changes the field after 部門 from 0000 to 0001 and the field after 部署 from 0001 to 0010.
        xml = xml.Replace("部門*: 　　 　 ,0000,", "部門*: 　　 　 ,0001,").Replace("部署*: 　　　  ,0001,", "部署*: 　　　  ,0010,")
        File.WriteAllText(ProgramDriver.DefinitionFile, xml, ProgramDriver.Shift_JIS)
        ' keepFiles keeps the edited definition while the globals are renewed.
        ProgramDriver.ResetProgram(keepFiles:=True)

        Dim csv As String = Path.Combine(Path.GetTempPath(), "yd6011_" & Guid.NewGuid.ToString("N") & ".csv")
        Dim d As New ProgramDriver With {.SaveAs = csv}
        Dim shown As Boolean
        d.Answers.Add(Function(f)
                          If TypeOf f IsNot Frm店舗選択 Then Return False
                          Dim lst = ProgramDriver.AllControls(f).OfType(Of CheckedListBox).Single
                          ' IndexOf gives -1 if the item is missing, and SetItemChecked then
                          ' throws.
                          lst.SetItemChecked(lst.Items.IndexOf("00102 食品"), True)
                          CType(f, Form).AcceptButton.PerformClick()
                          Return True
                      End Function)
        d.Run(Sub(dlg)
                  shown = dlg.txt部門From.Visible AndAlso dlg.txt部門To.Visible AndAlso dlg.txt店舗From.ReadOnly AndAlso Not dlg.txt店舗To.Visible
                  GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.txt店舗From, {New KeyEventArgs(Keys.Enter)})
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F8),
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Assert.True(shown)
        ' Skips two header lines and collects the distinct values of the third column. Both 102
        ' and 99999 are expected.
        Dim departments = File.ReadAllLines(csv, ProgramDriver.Shift_JIS).Skip(2).Select(Function(l) l.Split(","c)(2)).Distinct()
        Assert.Equal({"102", "99999"}, departments)
    End Sub

End Class
