Namespace cls共通

    ''' <summary>What every master class is handed by the program: the connection and the common DB class.</summary>
    Public Class clsMaster
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB
    End Class

    Public Class clsTenpo
        Inherits clsMaster
    End Class

    Public Class clsBunri
        Inherits clsMaster
    End Class

    Public Class clsBumon
        Inherits clsMaster
    End Class

    Public Class clsTanto
        Inherits clsMaster
    End Class

    Public Class clsSiire
        Inherits clsMaster
    End Class

    Public Class clsMaker
        Inherits clsMaster
    End Class

    Public Class clsSyohn
        Inherits clsMaster
        Public mintSyohnTenpoLock As Integer
    End Class

    Public Class clsSyohn_h
        Inherits clsMaster
    End Class

    ''' <summary>The system table SYSTM: 期首 (first month of the fiscal year) and 締日 (closing day, 0 month end).</summary>
    Public Class clsSystm
        Inherits clsMaster

        Public Structure udtSYSTM
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        ''' <summary>Reads the row of mudtSYSTM(0).mintKAISYA; False when it is missing.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As New DataTable
            Using cmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
                cmd.Parameters.AddWithValue(":KAISYA", mudtSYSTM(0).mintKAISYA)
                Using da As New OracleDataAdapter(cmd)
                    da.Fill(dtb)
                End Using
            End Using
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("SIME"))
            Return True
        End Function
    End Class

    ''' <summary>Only the connection is handed to it.</summary>
    Public Class FrmMs_Get
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class

End Namespace
