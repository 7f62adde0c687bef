''' <summary>
''' Shared string helpers: StripCdataTags removes CDATA markers so embedded XML text can be parsed
''' again, PrepForCSV quotes a field, and GetAppVersion reads the version from the executable's
''' manifest.
''' </summary>
Module Utilities
    Public Function StripCdataTags(ByVal Str As String) As String
        If Str.Contains("<![CDATA[") Then
            Str = Str.Replace("<![CDATA[", "")
            Str = Str.Replace("]]>", "")
        End If
        Return Str
    End Function
    'csv related
    Function PrepForCSV(ByVal value As String) As String
        ' Inner quotes are doubled before wrapping, so a"b becomes "a""b".
        Return String.Format("""{0}""", value.Replace("""", """"""))
    End Function
    Public Function GetAppVersion() As String
        Try
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(Application.ExecutablePath & ".manifest")
            Return "v" & xmlDoc.ChildNodes.Item(1).ChildNodes.Item(0).Attributes.GetNamedItem("version").Value
        Catch ex As Exception
        Finally
        End Try
        Return Nothing
    End Function
End Module
