Imports System.IO
Imports System.Text
Module xmlSanitizer_Roles

    Public Function Sanitize(ByVal SourceFilePath As String) As String
        ' The caller receives this temp file path; nothing here deletes it.
        Dim outfile As String = System.IO.Path.GetTempFileName
        ' The input encoding is detected from the byte order mark, but the output is always
        ' written as UTF-8.
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(SourceFilePath, True)
        Dim writer As System.IO.StreamWriter = New System.IO.StreamWriter(outfile, False, System.Text.Encoding.UTF8)
        Try
            While (Not (reader.EndOfStream))

                Dim line = reader.ReadLine()
                ' Only the first matching case is applied to a line, so a line holding two
                ' different markers keeps the second one.
                If line.Contains("ims:") Then
                    line = line.Replace("ims:", "")
                ElseIf line.Contains(ChrW(31)) Then
                    ' Character 31 is the unit separator, which XML 1.0 does not allow, so it is
                    ' replaced with readable text.
                    line = line.Replace(ChrW(31), "[::UnitSeperator::]")
                ElseIf line.Contains("imsscope:") Then
                    line = line.Replace("imsscope:", "")
                ElseIf line.Contains("imsrule:") Then
                    line = line.Replace("imsrule:", "")
                ElseIf line.Contains("imschange:") Then
                    line = line.Replace("imschange:", "")
                End If
                writer.WriteLine(line)
            End While
        Catch ex As Exception
            ' Both files are closed before rethrowing; the partial temp file is left behind.
            writer.Flush()
            writer.Close()
            writer.Dispose()
            reader.Dispose()
            Throw
        End Try

        writer.Flush()
        writer.Close()
        writer.Dispose()
        reader.Dispose()

        Return outfile

    End Function

End Module
