' Holds one policy object read from an exported XML element. Parse walks every descendant
' Attribute element and copies each value into a property chosen by its name attribute, compared
' case-insensitively. The whentorun attribute carries its schedule as XML text wrapped in CDATA.
' parseWhenToRun strips the CDATA markers, reloads that text as XML and appends one WhenToRun
' record for each WhenToRun element it finds. Properties keep their defaults when an attribute is
' absent.
Imports System.Xml
Imports System.IO

Public Class PXObject
    Public Property Name As String = String.Empty
    Public Property IsEnabled As Boolean = False

    Public Property Category As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property IsRunOnce As Boolean = False
    Public Property Priority As Integer = -1
    Public Property Type As String = String.Empty
    Public Property IsSystem As Boolean = False
    Public Property Template As String = String.Empty
    Public Property WhenToRun As New List(Of DataTypes.WhenToRun)

    Class DataTypes
        Class WhenToRun
            Public Property Type As String
            Public Property Name As String
            Public Property Phase As String
        End Class

    End Class

    Public Sub Parse(ByVal XMLElement As System.Xml.Linq.XElement)
        ' The ... axis matches Attribute elements at any depth, not only direct children, and a
        ' later duplicate name overwrites the earlier value.
        Dim attributes As IEnumerable(Of XElement) = From attrs In XMLElement...<Attribute>
        For Each attrPair As XElement In attributes
            Select Case attrPair.@name.ToLower
                Case Is = "friendlyname"
                    Me.Name = attrPair.Value
                Case Is = "enabled"
                    ' The Boolean and Integer properties rely on implicit conversion of the text:
                    ' "True", "False" or numeric text converts, and any other text throws an
                    ' InvalidCastException.
                    Me.IsEnabled = attrPair.Value
                Case Is = "category"
                    Me.Category = attrPair.Value
                Case Is = "description"
                    Me.Description = attrPair.Value
                Case Is = "runonce"
                    Me.IsRunOnce = attrPair.Value
                Case Is = "priority"
                    Me.Priority = attrPair.Value
                Case Is = "type"
                    Me.Type = attrPair.Value
                Case Is = "system"
                    Me.IsSystem = attrPair.Value
                Case Is = "template"
                    Me.Template = attrPair.Value
                ' Template data is matched but not stored, and names with no case here are skipped
                ' the same way.
                Case Is = "templatedata"
                Case Is = "whentorun"
                    parseWhenToRun(attrPair)
            End Select
        Next

    End Sub
    Private Sub parseWhenToRun(ByVal whenToRunElement As XElement)
        ' ToString keeps the CDATA section verbatim, so removing its markers turns the embedded
        ' text into real elements for XElement.Load to parse.
        Dim stringReader As New StringReader(StripCdataTags(whenToRunElement.ToString))
        Dim xel As XElement = XElement.Load(stringReader)
        Dim nodes As IEnumerable(Of XElement) = From element In xel...<WhenToRun> Select element

        Try
            For Each node As XElement In nodes
                Dim wtr As New DataTypes.WhenToRun
                Dim attributes As IEnumerable(Of XElement) = From attribs In node...<Attribute> Select attribs
                For Each attr In attributes
                    Select Case attr.@name.ToLower
                        Case Is = "type"
                            wtr.Type = attr.Value
                        Case Is = "step"
                            wtr.Phase = attr.Value
                        Case Is = "eventname"
                            wtr.Name = attr.Value
                        Case Else
                            ' An unknown name shows a message box and parsing continues, leaving
                            ' that field Nothing.
                            MsgBox("Unknown WhenToRun attribute in PXObject.parseWhenTorun [" & attr.@name & "] Value [" & attr.Value & "]", MsgBoxStyle.Information)
                    End Select
                Next
                ' Records are appended, so calling Parse twice on the same object duplicates the
                ' entries.
                Me.WhenToRun.Add(wtr)
            Next
            stringReader.Dispose()
        Catch ex As Exception
            stringReader.Dispose()
            Throw
        End Try
    End Sub
End Class
