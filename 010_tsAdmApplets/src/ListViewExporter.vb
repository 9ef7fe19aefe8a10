''' <summary>
''' Вспомогательный функционал для работы с CSV
''' </summary>
Friend NotInheritable Class ListViewExporter

    ''' <summary>
    ''' Сохраняет ListView в CSV формате
    ''' </summary>
    Public Function ExportToDefaultPath(ByVal lvw As ListView) As String
        ' Joins with a forward slash, which Windows paths accept; an existing file of that name is
        ' replaced.
        Dim sFilePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/exported.csv"
        Return ExportToPath(lvw, sFilePath)
    End Function
    Public Function ExportToPath(ByVal lvw As ListView, ByVal sFilePath As String) As String
        ' False leaves out columns whose width is zero, so hidden columns are not exported.
        Return ExportColumns(lvw, sFilePath, False)
    End Function
    Public Function ExportColumns(ByVal lvw As ListView, ByVal sFilePath As String, ByVal bExportAll As Boolean) As String

        Try
            Dim sContents As String = String.Empty
            Dim sTextQualifier As String = """"
            Dim sDelimiter As String = """;"

            ' The header starts with the literal field "{0}", then has one quoted field per column
            ' with spaces removed. Columns Name and Rate Date give "{0}";"Name";"RateDate"; and
            ' AddString then cuts the last semicolon.
            Dim sLine As String = sTextQualifier & "{0}" & sDelimiter

            'Write the Header First
            For i As Integer = 0 To lvw.Columns.Count - 1
                If bExportAll = True Or lvw.Columns(i).Width > 0 Then
                    sLine = sLine & sTextQualifier & _
                    Replace(lvw.Columns(i).Text, " ", "") & _
                    sDelimiter
                End If
            Next i
            sContents = sContents & AddString(sLine, 1) & vbCrLf

            'Write the Rest of the CSV
            For Each LVI As ListViewItem In lvw.Items
                ' Numbers go unquoted and end with a tab; text is quoted, with inner quotes
                ' doubled, and ends with a semicolon. Tag 5 with subitems Abc and 12 gives 5, tab,
                ' "Abc";12, tab, and AddString drops the final tab.
                sLine = IIf(IsNumeric(LVI.Tag), LVI.Tag & vbTab, sTextQualifier & LVI.Tag & sDelimiter)

                For j As Integer = 0 To LVI.SubItems.Count - 1
                    ' Subitem j is filtered by column j's width, so subitems beyond the column
                    ' count raise an error, which is returned as the message.
                    If bExportAll = True Or lvw.Columns(j).Width > 0 Then
                        sLine = sLine + IIf(IsNumeric(LVI.SubItems(j).Text), LVI.SubItems(j).Text & vbTab, sTextQualifier & Replace(LVI.SubItems(j).Text, """", """""") & sDelimiter)
                    End If
                Next j
                sContents = sContents & AddString(sLine, 1) & vbCrLf
            Next LVI
            Dim fpath As New IO.FileInfo(sFilePath)
            If (fpath.Exists() = True) Then
                ' Deleted first because FileMode.CreateNew fails when the file already exists.
                fpath.Delete()
            End If
            Using myFile As New IO.FileStream(sFilePath, IO.FileMode.CreateNew, IO.FileAccess.Write)
                Using writer As New IO.StreamWriter(myFile)
                    writer.Write(sContents)
                End Using
            End Using
            Return "Файл сохранен в " & sFilePath
        Catch ex As Exception
            ' Errors are not thrown; the caller gets the exception text instead of the saved-path
            ' message.
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Trim + обрезка справа
    ''' </summary>
    Private Shared Function AddString(ByVal s As String, ByVal i As Integer) As String
        Try
            ' Trim removes only spaces, so a trailing tab survives until Left cuts the last i
            ' characters. An empty string would give a negative length and fail.
            Dim s2 As String = Trim(LTrim(s))
            s2 = Left(s2, s2.Length - i)
            Return s2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
