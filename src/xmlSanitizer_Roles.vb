' Copies a roles XML file line by line into a new temp file. Along the way it removes the ims,
' imsscope, imsrule and imschange prefixes and replaces the unit separator control character with
' a visible marker. The source file is left unchanged and the temp file is not deleted here; its
' path is returned.
Imports System.IO
Imports System.Text
Module xmlSanitizer_Roles

    Public Function Sanitize(ByVal SourceFilePath As String) As String
        Dim outfile As String = System.IO.Path.GetTempFileName
        ' Passing True lets the reader detect the input encoding from a byte order mark, while the
        ' output is written as UTF-8.
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(SourceFilePath, True)
        Dim writer As System.IO.StreamWriter = New System.IO.StreamWriter(outfile, False, System.Text.Encoding.UTF8)
        Try
            While (Not (reader.EndOfStream))

                Dim line = reader.ReadLine()
                ' Each marker is checked on its own, so a line holding several has them all
                ' replaced.
                If line.Contains("ims:") Then
                    line = line.Replace("ims:", "")
                End If
                If line.Contains(ChrW(31)) Then
                    ' Character 31 is not allowed in XML 1.0, so it must be replaced before any
                    ' parser reads the text.
                    line = line.Replace(ChrW(31), "[::UnitSeperator::]")
                End If
                If line.Contains("imsscope:") Then
                    line = line.Replace("imsscope:", "")
                End If
                If line.Contains("imsrule:") Then
                    line = line.Replace("imsrule:", "")
                End If
                If line.Contains("imschange:") Then
                    line = line.Replace("imschange:", "")
                End If
                writer.WriteLine(line)
            End While
        Catch ex As Exception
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
