Imports System.Collections.Generic

Namespace cls共通

    ''' <summary>
    ''' The three entry structures differ only in the name of the flag; the subclasses convert to
    ''' and from udtSEL_SET.
    ''' </summary>
    Public Structure udtTENPO_SET
        Public intCd As Integer
        Public strNm As String
        Public blnTSEL As Boolean
    End Structure

    Public Structure udtBUMON_SET
        Public intCd As Integer
        Public strNm As String
        Public blnBSEL As Boolean
    End Structure

    Public Structure udtSEL_SET
        Public intCd As Integer
        Public strNm As String
        Public blnSEL As Boolean
    End Structure

    ''' <summary>
    ''' A free-selection list: codes and names of one master table, each checked or not. OK keeps the
    ''' checks; Cancel leaves them as they were.
    ''' </summary>
    Public MustInherit Class Frm選択
        Inherits Form

        ''' <summary>
        ''' Must be set before the first showing, since Load queries with it when no entries are
        ''' stored.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Joined into the SELECT as the table name.
        ''' </summary>
        Private ReadOnly mstrTable As String
        Private ReadOnly lstSEL As New CheckedListBox With {.Left = 10, .Top = 10, .Width = 300, .Height = 330, .CheckOnClick = True}
        ''' <summary>
        ''' Its DialogResult closes the dialog after the click handler below has saved the checks.
        ''' </summary>
        Private WithEvents btnOK As New Button With {.Text = "OK", .Left = 150, .Top = 350, .DialogResult = DialogResult.OK}
        Private ReadOnly btnCancel As New Button With {.Text = "キャンセル", .Left = 235, .Top = 350, .DialogResult = DialogResult.Cancel}

        Protected Sub New(ByVal strTitle As String, ByVal strTable As String)
            mstrTable = strTable
            Text = strTitle
            ClientSize = New Size(320, 385)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Controls.AddRange({lstSEL, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' The base class reads and writes entries only through these two, so each subclass decides
        ''' where they are stored.
        ''' </summary>
        Protected MustOverride Sub subSet(ByVal udtList() As udtSEL_SET)
        Protected MustOverride Function fncGet() As udtSEL_SET()

        ''' <summary>Loads the codes and names on first use, keeping the checks already made.</summary>
        Private Sub Frm選択_Load(sender As Object, e As EventArgs) Handles Me.Load
            Dim udtList() As udtSEL_SET = fncGet()
            ' Only when no entries are stored is the table queried; later openings rebuild the
            ' list from the stored entries with their checks. An empty table is queried again each
            ' time.
            If udtList.Length = 0 Then
                Dim dtb As New DataTable
                Using cmd As New OracleCommand("SELECT CD, NAME FROM " & mstrTable & " ORDER BY CD", mcnnMate)
                    Using da As New OracleDataAdapter(cmd)
                        da.Fill(dtb)
                    End Using
                End Using
                ' With no rows the size is -1, which gives an empty array.
                ReDim udtList(dtb.Rows.Count - 1)
                For intI As Integer = 0 To dtb.Rows.Count - 1
                    udtList(intI).intCd = CInt(dtb.Rows(intI)("CD"))
                    udtList(intI).strNm = dtb.Rows(intI)("NAME").ToString
                Next
                subSet(udtList)
            End If
            lstSEL.Items.Clear()
            For Each udt In udtList
                ' Each line reads like "00005 name" and starts checked as stored.
                lstSEL.Items.Add(Format(udt.intCd, "00000") & " " & udt.strNm, udt.blnSEL)
            Next
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' List positions match array positions, because both come from the same fncGet order.
            Dim udtList() As udtSEL_SET = fncGet()
            For intI As Integer = 0 To udtList.Length - 1
                udtList(intI).blnSEL = lstSEL.GetItemChecked(intI)
            Next
            ' Saving happens only on OK, so Cancel drops unsaved checks and the next Load restores
            ' the stored ones.
            subSet(udtList)
        End Sub

    End Class

    Public Class Frm店舗選択
        Inherits Frm選択
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET = {}
        Public Sub New()
            MyBase.New("部署選択", "TENPO")
        End Sub
        Protected Overrides Sub subSet(ByVal udtList() As udtSEL_SET)
            mintTenpo_Max = udtList.Length
            ' ConvertAll builds new arrays, so fncGet hands out copies and changes take effect
            ' only through subSet.
            mudtTENPO_SET = Array.ConvertAll(udtList, Function(u) New udtTENPO_SET With {.intCd = u.intCd, .strNm = u.strNm, .blnTSEL = u.blnSEL})
        End Sub
        Protected Overrides Function fncGet() As udtSEL_SET()
            Return Array.ConvertAll(mudtTENPO_SET, Function(u) New udtSEL_SET With {.intCd = u.intCd, .strNm = u.strNm, .blnSEL = u.blnTSEL})
        End Function
    End Class

    Public Class Frm部門選択
        Inherits Frm選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udtBUMON_SET = {}
        Public Sub New()
            MyBase.New("部門選択", "BUMON")
        End Sub
        Protected Overrides Sub subSet(ByVal udtList() As udtSEL_SET)
            mintBumon_Max = udtList.Length
            mudtBUMON_SET = Array.ConvertAll(udtList, Function(u) New udtBUMON_SET With {.intCd = u.intCd, .strNm = u.strNm, .blnBSEL = u.blnSEL})
        End Sub
        Protected Overrides Function fncGet() As udtSEL_SET()
            Return Array.ConvertAll(mudtBUMON_SET, Function(u) New udtSEL_SET With {.intCd = u.intCd, .strNm = u.strNm, .blnSEL = u.blnBSEL})
        End Function
    End Class

    ''' <summary>The lists whose entries have blnSEL: 仕入先, メーカー and 季節.</summary>
    Public Class Frm一覧選択
        Inherits Frm選択
        Protected mudtList() As udtSEL_SET = {}
        Public Sub New(ByVal strTitle As String, ByVal strTable As String)
            MyBase.New(strTitle, strTable)
        End Sub
        Protected Overrides Sub subSet(ByVal udtList() As udtSEL_SET)
            ' The array passed in is stored as is, and fncGet returns that same array. OK's writes
            ' therefore land in the stored entries directly.
            mudtList = udtList
        End Sub
        Protected Overrides Function fncGet() As udtSEL_SET()
            Return mudtList
        End Function
    End Class

    Public Class Frm仕入選択
        Inherits Frm一覧選択
        Public Sub New()
            MyBase.New("仕入先選択", "SIIRE")
        End Sub
        Public ReadOnly Property mintSiire_Max As Integer
            Get
                ' Zero until the list has been loaded once.
                Return mudtList.Length
            End Get
        End Property
        Public ReadOnly Property mudtSiire_SET As udtSEL_SET()
            Get
                ' Returns the stored array itself, so a caller who changes an entry changes the
                ' saved checks.
                Return mudtList
            End Get
        End Property
    End Class

    Public Class Frmメーカー選択
        Inherits Frm一覧選択
        Public Sub New()
            MyBase.New("メーカー選択", "MAKER")
        End Sub
        Public ReadOnly Property mintmaker_Max As Integer
            Get
                Return mudtList.Length
            End Get
        End Property
        Public ReadOnly Property mudtmaker_SET As udtSEL_SET()
            Get
                Return mudtList
            End Get
        End Property
    End Class

    Public Class Frm季節選択
        Inherits Frm一覧選択
        Public Sub New()
            MyBase.New("季節選択", "KISETU")
        End Sub
        Public ReadOnly Property mintKisetu_Max As Integer
            Get
                Return mudtList.Length
            End Get
        End Property
        Public ReadOnly Property mudtKISETU_SET As udtSEL_SET()
            Get
                Return mudtList
            End Get
        End Property
    End Class

End Namespace
