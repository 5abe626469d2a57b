Imports System.Data.OracleClient
Imports System.Reflection
Imports System.Text
Imports YD6011

''' <summary>
''' Starts the program's host form as Main does, on fresh settings, and plays the operator's steps
''' on its print-range dialog. Forms that open on the way are answered: the file dialog with SaveAs
''' (cancelled when Nothing), a message box closed with its text kept, the preview kept as text and
''' closed, and any form that an entry of Answers takes.
''' </summary>
Public Class ProgramDriver
    Public Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public Shared ReadOnly AppDir As String = Application.StartupPath
    Public Shared ReadOnly SettingsFile As String = Path.Combine(AppDir, "INI", "Default.xml")
    Public Shared ReadOnly DefinitionFile As String = Path.Combine(AppDir, "INI", "YD6011_損益計算書.xml")
    Private Shared ReadOnly mShipped As String = Path.Combine(AppDir, "Shipped", "Default.xml")

    Public SaveAs As String
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Previews As New List(Of String)
    Public ReadOnly Answers As New List(Of Func(Of Form, Boolean))
    Private ReadOnly mSteps As New Queue(Of Action(Of Frmプリント範囲))
    Private mBusy As Boolean
    Private mDeadline As Date
    ' Mono does not fire a timer again while its tick runs, so a step that waits in a modal loop
    ' leaves the answering to a second timer.
    Private WithEvents tmr As New Timer With {.Interval = 50}
    Private WithEvents tmrAnswer As New Timer With {.Interval = 50}

    ''' <summary>Fresh globals and the shipped settings, as a new start of the program has them.</summary>
    Public Shared Sub ResetProgram(Optional ByVal keepFiles As Boolean = False)
        If Not keepFiles Then
            File.Copy(mShipped, SettingsFile, True)
            File.Delete(DefinitionFile)
        End If
        mcnnMate = New OracleConnection
        gobjCommDB = New clsCommDB : gobjSNAME = New clsSNAME : gobjSystm = New clsSystm
        gobjTenpo = New clsTenpo : gobjBunri = New clsBunri : gobjBumon = New clsBumon : gobjTanto = New clsTanto
        gobjSiire = New clsSiire : gobjMaker = New clsMaker : gobjSyohn = New clsSyohn : gobjSyohn_h = New clsSyohn_h
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable : gdtbPrint = New DataTable : gdtbSNAME = New DataTable
    End Sub

    ''' <summary>Runs the program until it ends; each step runs while the dialog waits for the operator.</summary>
    Public Sub Run(ByVal ParamArray steps() As Action(Of Frmプリント範囲))
        For Each s In steps
            mSteps.Enqueue(s)
        Next
        mDeadline = Now.AddSeconds(120)
        Dim errors As New List(Of Exception)
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, onError
        tmr.Start()
        tmrAnswer.Start()
        Application.Run(New mFrmYD6011)
        tmr.Stop()
        tmrAnswer.Stop()
        RemoveHandler Application.ThreadException, onError
        If errors.Count > 0 Then Throw New Exception("the program failed", errors(0))
        Assert.True(Now <= mDeadline, "the program did not end")
        Assert.True(mSteps.Count = 0, "the program ended before all steps ran")
    End Sub

    ''' <summary>A key as the operator presses it on the dialog.</summary>
    Public Shared Sub Press(ByVal frm As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    Public Shared Function AllControls(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Sub tmrAnswer_Tick(sender As Object, e As EventArgs) Handles tmrAnswer.Tick
        For Each frm In Application.OpenForms.Cast(Of Form).ToList()
            If Not frm.Visible Then Continue For
            Select Case frm.GetType.Name
                Case "DialogForm"
                    Dim btns = AllControls(frm).OfType(Of Button)()
                    If SaveAs Is Nothing Then
                        btns.First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
                    Else
                        AllControls(frm).OfType(Of ComboBox)().First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = SaveAs
                        btns.First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                    End If
                Case "MessageBoxForm"
                    Messages.Add(CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                    frm.Close()
                Case "mFrmRptPrint"
                    Dim text As String = String.Join(vbLf, AllControls(frm).OfType(Of TextBox)().Select(Function(t) t.Text))
                    If text = "" Then Continue For
                    Previews.Add(text)
                    frm.Close()
                Case Else
                    For Each answer In Answers
                        If answer(frm) Then Exit For
                    Next
            End Select
        Next
        If Now > mDeadline Then
            For Each frm In Application.OpenForms.Cast(Of Form).ToList()
                frm.Enabled = True
                frm.Close()
            Next
        End If
    End Sub

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        If mBusy OrElse mSteps.Count = 0 OrElse Not gFrmプリント範囲.Visible Then Return
        If Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible AndAlso f IsNot gFrmプリント範囲 AndAlso TypeOf f IsNot mFrmYD6011) Then Return
        mBusy = True
        Try
            mSteps.Dequeue()(gFrmプリント範囲)
        Finally
            mBusy = False
        End Try
    End Sub

    ''' <summary>The settings file's value of one element.</summary>
    Public Shared Function Setting(ByVal name As String) As String
        Dim xml As New Xml.XmlDocument
        xml.LoadXml(File.ReadAllText(SettingsFile, Shift_JIS))
        Return xml.DocumentElement(name).InnerText
    End Function
End Class
