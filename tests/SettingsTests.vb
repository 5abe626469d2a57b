Imports YD6011

<Collection("program")>
Public Class SettingsTests

    ''' <summary>
    ''' Builds an Answers entry that takes only the settings form. It sets the form's only ComboBox
    ''' and clicks the named button.
    ''' </summary>
    Private Shared Function Choose(ByVal printer As String, ByVal button As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If TypeOf f IsNot FrmYD6011_設定 Then Return False
                   ProgramDriver.AllControls(f).OfType(Of ComboBox).Single.Text = printer
                   ProgramDriver.AllControls(f).OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub ShiftF5_SavesThePrinter_CancelKeepsIt()
        ProgramDriver.ResetProgram()
        Dim printed As String = Path.Combine(ProgramDriver.AppDir, "PRINTER")
        If Directory.Exists(printed) Then Directory.Delete(printed, True)
        Dim d As New ProgramDriver
        Dim header As String = Nothing
        d.Answers.Add(Choose("経理プリンタ", "OK"))
        ' Shift+F5 opens the settings form, and the entry answers it with OK.
        d.Run(Sub(dlg) ProgramDriver.Press(dlg, Keys.F5 Or Keys.Shift),
              Sub(dlg)
                  ' Read in the next step, after the form has closed.
                  header = dlg.CntHP.mcntHP_NAME(11)
                  dlg.txtカラーTo.Text = "1"
                  ' The print file is expected to be named after the chosen printer.
                  ProgramDriver.Press(dlg, Keys.F6)
              End Sub,
              Sub(dlg) ProgramDriver.Press(dlg, Keys.F1))
        Assert.Equal("経理プリンタ", header)
        Assert.Single(Directory.GetFiles(printed, "経理プリンタ_*.txt"))
        ' The choice is also saved in the definition file.
        Assert.Contains("<Xmlプリンター>経理プリンタ</Xmlプリンター>", File.ReadAllText(ProgramDriver.DefinitionFile, ProgramDriver.Shift_JIS))

        ' Keeps the saved definition while renewing the globals, so atStart shows the printer
        ' being loaded from the file.
        ProgramDriver.ResetProgram(keepFiles:=True)
        d = New ProgramDriver
        Dim atStart As String = Nothing
        ' Cancel is expected to leave the header and gstrPrinterNm unchanged.
        d.Answers.Add(Choose("別のプリンタ", "キャンセル"))
        d.Run(Sub(dlg)
                  atStart = dlg.CntHP.mcntHP_NAME(11)
                  ProgramDriver.Press(dlg, Keys.F5 Or Keys.Shift)
              End Sub,
              Sub(dlg)
                  header = dlg.CntHP.mcntHP_NAME(11)
                  ProgramDriver.Press(dlg, Keys.F1)
              End Sub)
        Assert.Equal("経理プリンタ", atStart)
        Assert.Equal("経理プリンタ", header)
        Assert.Equal("経理プリンタ", gstrPrinterNm)
    End Sub

End Class
