''' <summary>
''' Provides CSV saving and loading for a DataTable, plus FixDataRow, an overridable hook with an
''' empty body. SaveTable writes one line of column names, then one line per row. Every field is
''' passed through General.ConvCSVFormat and the fields are joined with commas. LoadTable reads the
''' file back with General.SplitCSV and takes the first record as column names. It converts each
''' value to the type of the matching column and adds any unknown column to the table as a String
''' column. Both methods use General_TextEncoding.GetEncoding for the file's encoding.
''' </summary>
Public Class MSP_Base

        Public Overridable Sub FixDataRow(ByVal srcDR As DataRow, ByVal UnknownColumnName As String, ByRef dstDR As DataRow)
        End Sub
    Public Overridable Sub SaveTable(ByVal FilePath As String, ByVal DT As DataTable)

        ' Append is False, so an existing file is replaced rather than extended.
        Dim SW As New System.IO.StreamWriter(FilePath, False, General_TextEncoding.GetEncoding)
        Try

            Dim STR As String = General.ConvCSVFormat(DT.Columns(0).ColumnName)

            For index As Integer = 1 To DT.Columns.Count - 1
                STR = STR & "," & General.ConvCSVFormat(DT.Columns(index).ColumnName)
            Next

            SW.WriteLine(STR)

            For num_row As Integer = 0 To DT.Rows.Count - 1
                ' Values are written through ToString, so DBNull becomes an empty field and
                ' numbers use the current culture's text form.
                STR = General.ConvCSVFormat(DT.Rows(num_row)(0).ToString)
                For col_num As Integer = 1 To DT.Columns.Count - 1
                    STR = STR & "," & General.ConvCSVFormat(DT.Rows(num_row)(col_num).ToString)
                Next
                SW.WriteLine(STR)
            Next

        Finally
            SW.Close()
        End Try

        End Sub
    Public Overridable Sub LoadTable(ByVal FilePath As String, ByVal DT As DataTable)

        ' When General.GetFileStream returns Nothing, the method returns with the table untouched
        ' and shows no message.
        Dim FS As System.IO.FileStream = General.GetFileStream(FilePath)

        'ファイルが使用中の場合
        If IsNothing(FS) Then Exit Sub

        Dim SR As New System.IO.StreamReader(FS, General_TextEncoding.GetEncoding)
        Try

            Dim Columns() As String = General.SplitCSV(SR)

            ' Each pass takes one more record from SplitCSV until the reader has no characters
            ' left.
            While SR.Peek <> -1

                Dim CSVdata() As String = General.SplitCSV(SR)

                Dim DR As DataRow = DT.NewRow

                For index As Integer = 0 To CSVdata.Length - 1

                    '読み込みデータの各カラムの名前に一致する列が既存のテーブル（DT)に存在するか
                    If DT.Columns.Contains(Columns(index)) Then
                        Select Case DT.Columns.Item(Columns(index)).DataType.Name
                            Case "Int32", "Int16", "Double", "Single"
                                ' Val reads the leading numeric part of the text. For example,
                                ' "12.5" gives 12.5, "7kg" gives 7, and an empty or non-numeric
                                ' field gives 0. The row then converts that Double to the column's
                                ' type.
                                DR(Columns(index)) = Val(CSVdata(index))
                            Case "Boolean"
                                ' An empty field is stored as False. Any other text, such as
                                ' "True", is converted by the row.
                                If CSVdata(index) = "" Then
                                    DR(Columns(index)) = False
                                Else
                                    DR(Columns(index)) = CSVdata(index)
                                End If
                            Case Else
                                DR(Columns(index)) = CSVdata(index)
                        End Select
                    Else
                        ' The new column is added to DT itself, so later rows and a later
                        ' SaveTable include it as text.
                        Dim DC As New DataColumn(Columns(index), GetType(String))
                        DT.Columns.Add(DC)

                        DR(Columns(index)) = CSVdata(index)
                    End If

                Next

                Try
                    ' A row the table rejects, for example for a duplicate primary key, is
                    ' reported and skipped, and loading goes on with the next record.
                    DT.Rows.Add(DR)
                Catch ex As Exception
                    MessageBox.Show(FrmMain, ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End While

        Finally
            SR.Close()
            FS.Close()
        End Try

    End Sub

    End Class
