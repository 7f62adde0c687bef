' Loads a roles XML file and turns each ManagedObject under the ImsTemplate root whose type
' attribute is exactly POLICY XPRESS EXPORT (case-sensitive) into a parsed PXObject; all other
' types are skipped.
Imports System.Xml

Public Class xmlParser
    Public Function GetPxPolicies(ByVal PathToRolesFile As String) As List(Of PXObject)
        Dim PxPols As New List(Of PXObject)

        Dim XmlDoc As Xml.Linq.XDocument = Xml.Linq.XDocument.Load(PathToRolesFile)
        Dim ManagedObjects = From ele In XmlDoc.<ImsTemplate>.<ManagedObject>
        For Each ele In ManagedObjects
            Select Case ele.@type
                Case Is = "POLICY XPRESS EXPORT"
                    Dim p As New PXObject
                    p.Parse(ele)
                    PxPols.Add(p)
            End Select
        Next
        Return PxPols

    End Function
End Class
