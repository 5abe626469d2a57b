Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace cls共通

    ''' <summary>
    ''' Common services of every program: settings, database connection, messages and the file
    ''' dialog with line writer used for CSV and PDF output.
    ''' </summary>
    Public Class clsCommDB

        ''' <summary>The settings file INI\Default.xml. Field names are XML element names.</summary>
        Public Structure udtXml初期設定
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
            Public XmlTotalPage As String
        End Structure

        ''' <summary>
        ''' mstrPATH must be set before the settings are read or written, because the file path is
        ''' built from it.
        ''' </summary>
        Public mstrPATH As String
        Public Xml初期設定 As udtXml初期設定
        Public mcnnMate As OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        ''' <summary>
        ''' Shift_JIS is used both for the settings file and for every line written by
        ''' pfcCSV_Write_Item.
        ''' </summary>
        Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Private ReadOnly serializer As New XmlSerializer(GetType(udtXml初期設定))

        Private Function fnc設定File() As String
            Return Path.Combine(mstrPATH, "INI", "Default.xml")
        End Function

        ''' <summary>Reads the settings file beside the program; False when it can't be read.</summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            ' Any failure, such as a missing file or malformed XML, returns False and leaves
            ' Xml初期設定 as it was.
            Try
                Using sr As New StreamReader(fnc設定File(), Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(sr), udtXml初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the settings back.</summary>
        Public Sub psb共通終了()
            ' Overwrites the whole file. Unlike the read, errors are not caught here and reach the
            ' caller.
            Using sw As New StreamWriter(fnc設定File(), False, Shift_JIS)
                serializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate from the Xmlオラクル setting; False when it can't.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                ' Xmlオラクル is used as the connection string as it stands. On failure, mcnnMate may
                ' be assigned but not open.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The database server's date (yyyyMMdd) and time (HHmmss).</summary>
        Public Sub pfcGetSysdate()
            ' Uses the server clock, so every terminal gets the same date. The 14 characters split
            ' into 8 for the date and 6 for the time.
            Using cmd As New OracleCommand("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDDHH24MISS') FROM DUAL", mcnnMate)
                Dim strNow As String = CStr(cmd.ExecuteScalar())
                mintSYSDATE = CInt(strNow.Substring(0, 8))
                ' CInt drops leading zeros, so a time of "093015" becomes 93015.
                mintSYSDATE_Time = CInt(strNow.Substring(8, 6))
            End Using
        End Sub

        ''' <summary>Reads message (a, b) of the message table into mstrMsg_1; False when none.</summary>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            ' Cleared first, so any failure leaves an empty message.
            mstrMsg_1 = ""
            Try
                Using cmd As New OracleCommand("SELECT MSG FROM MSGTB WHERE MSGNO1 = :no1 AND MSGNO2 = :no2", mcnnMate)
                    cmd.Parameters.AddWithValue(":no1", intNo1)
                    cmd.Parameters.AddWithValue(":no2", intNo2)
                    Dim objMsg As Object = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row matches and DBNull when MSG is null,
                    ' and both count as not found.
                    If objMsg Is Nothing OrElse IsDBNull(objMsg) Then Return False
                    mstrMsg_1 = CStr(objMsg)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Asks for the output file. Status 0 chosen, 1 no file name, 2 cancelled, 9 error.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            ' Cleared first, so a cancelled or failed dialog leaves no file name to write to.
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog()
                    dlg.Title = mstrCSV_Write_Title
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.FileName = mstrCSV_Write_Name
                    ' InitialDirectory is set only when the remembered folder still exists, so a
                    ' stale path falls back to the dialog's default.
                    If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 2
                        Return
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If Path.GetFileName(mstrCSV_Write_File_Name) = "" Then
                    mintCSV_Write_Status = 1
                    Return
                End If
                ' The check ignores case. With Filter_Chk ".CSV", the name "data" becomes
                ' "data.csv", while "DATA.Csv" is kept as it is.
                If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk.ToLower
                End If
                ' The chosen folder is remembered as the starting folder for the next dialog.
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>
        ''' Writes one line to the chosen file, a new file unless blnAppend; False on a write error.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                ' The file is opened and closed on every call. The first line is written with
                ' blnAppend False to start the file, and later lines with True.
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    ' Trailing CR and LF are stripped so WriteLine adds exactly one line break.
                    sw.WriteLine(strData.TrimEnd(ControlChars.Cr, ControlChars.Lf))
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
