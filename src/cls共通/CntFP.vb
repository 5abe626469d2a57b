Namespace cls共通

    ''' <summary>
    ''' The function-key panel: keys F1 to F12 (1 to 12; 13 to 24 are Shift+F1 to Shift+F12), a message
    ''' line and a progress bar. The twelve buttons show keys 1 to 12, or 13 to 24 while Shift is held
    ''' (cntsubFP_Shift); a click on one raises FP_Click with the number of the key it shows.
    ''' </summary>
    Public Class CntFP
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        Public mcntFPintPbar(1) As Integer

        Public Event FP_Click(ByVal intKey As Integer)

        Private ReadOnly mbtn(12) As Button
        Private ReadOnly lblMsg As New Label With {.Left = 10, .Top = 4, .Width = 700, .Height = 20}
        Private ReadOnly pbar As New ProgressBar With {.Left = 720, .Top = 4, .Width = 270, .Height = 16}
        Private mintShift As Integer

        Public Sub New()
            Height = 76
            Dock = DockStyle.Bottom
            Controls.Add(lblMsg)
            Controls.Add(pbar)
            For intI As Integer = 1 To 12
                Dim intKey As Integer = intI
                mbtn(intI) = New Button With {.Left = 10 + (intI - 1) * 82, .Top = 28, .Width = 78, .Height = 42}
                AddHandler mbtn(intI).Click, Sub() RaiseEvent FP_Click(intKey + mintShift)
                Controls.Add(mbtn(intI))
            Next
        End Sub

        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24)
            mcntFPstrMsg = ""
            cntsubFP_Disp(1)
        End Sub

        ''' <summary>1 shows the keys, 5 the message, 6 the progress (mcntFPintPbar: 0 range, 1 count).</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For intI As Integer = 1 To 12
                        Dim intKey As Integer = intI + mintShift
                        mbtn(intI).Text = If(mcntFPintF_FUNC(intKey), mcntFPstrL_NAME(intKey) & vbCrLf & mcntFPstrB_NAME(intKey), "")
                        mbtn(intI).Enabled = mcntFPintF_FUNC(intKey)
                        mbtn(intI).BackColor = If(mcntFPintF_FUNC(intKey) AndAlso Not mcntFPcolBColor(intKey).IsEmpty, mcntFPcolBColor(intKey), SystemColors.Control)
                        mbtn(intI).ForeColor = If(mcntFPcolFColor(intKey).IsEmpty, Color.Black, mcntFPcolFColor(intKey))
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                Case 6
                    pbar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    pbar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), pbar.Maximum))
            End Select
        End Sub

        ''' <summary>Shows keys 13 to 24 while Shift is held, keys 1 to 12 otherwise.</summary>
        Public Sub cntsubFP_Shift(ByVal blnShift As Boolean)
            If mintShift = If(blnShift, 12, 0) Then Return
            mintShift = If(blnShift, 12, 0)
            cntsubFP_Disp(1)
        End Sub

    End Class

End Namespace
