Namespace cls共通

    ''' <summary>The name table その他名称 (KAISYA, MAIN, SUB, NM, NM2, VALUE1, VALUE2).</summary>
    Public Class clsSNAME

        Public Structure udtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mstrNM As String
            Public mstrNM2 As String
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB
        Public mudtSNAME(0) As udtSNAME

        Public Sub subその他名_Clear_All()
            mudtSNAME(0) = New udtSNAME
        End Sub

        ''' <summary>Reads entry (KAISYA, MAIN, SUB) into mudtSNAME(0); False when it is missing.</summary>
        Public Function fncその他名_get() As Boolean
            Dim dtb As New DataTable
            FncSQL_DataTable_Get(dtb, fncSNAME_Select() & " AND SUB = :SUB")
            If dtb.Rows.Count = 0 Then Return False
            With mudtSNAME(0)
                .mstrNM = dtb.Rows(0)("NM").ToString
                .mstrNM2 = dtb.Rows(0)("NM2").ToString
                .mdecVALUE1 = CDec(dtb.Rows(0)("VALUE1"))
                .mdecVALUE2 = CDec(dtb.Rows(0)("VALUE2"))
            End With
            Return True
        End Function

        ''' <summary>The entries of table MAIN; the values come from mudtSNAME(0) as parameters.</summary>
        Public Function fncSNAME_Select() As String
            Return "SELECT SUB, NM, NM2, VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN"
        End Function

        ''' <summary>Fills dtb from strSQL, binding :KAISYA, :MAIN and :SUB from mudtSNAME(0).</summary>
        Public Function FncSQL_DataTable_Get(ByVal dtb As DataTable, ByVal strSQL As String) As Boolean
            Using cmd As New OracleCommand(strSQL, mcnnMate)
                cmd.Parameters.AddWithValue(":KAISYA", mudtSNAME(0).mintKAISYA)
                cmd.Parameters.AddWithValue(":MAIN", mudtSNAME(0).mintMAIN)
                cmd.Parameters.AddWithValue(":SUB", mudtSNAME(0).mlngSUB)
                Using da As New OracleDataAdapter(cmd)
                    dtb.Clear()
                    da.Fill(dtb)
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
