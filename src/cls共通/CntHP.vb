Namespace cls共通

    ''' <summary>
    ''' The header bar: slot 0 title, 1 name, 2 version, 3 to 8 store, terminal and operator captions
    ''' with their values, 9 and 10 free, 11 printer.
    ''' </summary>
    Public Class CntHP
        Inherits UserControl

        ''' <summary>
        ''' Slots 0 to 11 map to the labels of the same index, and mcntHP_Disp copies them across.
        ''' The dialog reads slot 8 as the operator code and writes it back there. Slot 11 takes the
        ''' printer name.
        ''' </summary>
        Public mcntHP_NAME(11) As String
        Private ReadOnly mlbl(11) As Label
        ''' <summary>
        ''' X position of each slot's label. Slots 9 and 10 sit at 0.
        ''' </summary>
        Private Shared ReadOnly mintX() As Integer = {10, 10, 900, 560, 625, 670, 735, 780, 830, 0, 0, 560}

        Public Sub New()
            Height = 44
            Dock = DockStyle.Top
            BackColor = Color.Navy
            For intI As Integer = 0 To 11
                ' Slots 1 and 11 go on the lower row at Top 24; every other slot is on the top
                ' row.
                mlbl(intI) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Left = mintX(intI), .Top = If(intI = 1 OrElse intI = 11, 24, 4)}
                Controls.Add(mlbl(intI))
            Next
            mlbl(0).Font = New Font(Font.FontFamily, 12, FontStyle.Bold)
        End Sub

        Public Sub mcntHP_Init()
            ' ReDim clears every slot to Nothing, so the following Disp blanks all twelve labels.
            ReDim mcntHP_NAME(11)
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlbl(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub

    End Class

End Namespace
