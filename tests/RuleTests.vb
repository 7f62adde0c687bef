Imports System.IO
Imports System.Text
Imports ca.renrevia
Imports Xunit

''' <summary>
''' These tests call the parsing, sanitizing and CSV types directly, without the form, using temp
''' files and XML literals.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub SanitizeReplacesEveryMarkerOfEachLine()
        Dim source = Path.GetTempFileName()
        ' The lines are joined with LF and written as UTF-16. The last line holds a prefix and
        ' ChrW(31) together, to show both replacements apply on one line.
        File.WriteAllText(source, String.Join(vbLf, "<ims:a imsscope:b/>", "<imsscope:c/>", "<imsrule:d/>",
                                              "<imschange:e/>", "x" & ChrW(31) & "y", "ims:" & ChrW(31)), Encoding.Unicode)
        ' Sanitize writes a new file and returns its path, so the source and the result are each
        ' deleted afterwards.
        Dim result = xmlSanitizer_Roles.Sanitize(source)

        Assert.Equal({"<a b/>", "<c/>", "<d/>", "<e/>", "x[::UnitSeperator::]y", "[::UnitSeperator::]"}, File.ReadAllLines(result))
        File.Delete(source)
        File.Delete(result)
    End Sub

    <Fact>
    Public Sub GetPxPoliciesTakesOnlyTheExactTypeDirectlyUnderTheRoot()
        Dim source = Path.GetTempFileName()
        ' Only "kept" should be returned. The type match is exact and case-sensitive, and an
        ' object nested inside Group is not a direct child of the root.
        Dim roles = <ImsTemplate>
                        <ManagedObject type="POLICY XPRESS EXPORT"><Attribute name="FriendlyName">kept</Attribute></ManagedObject>
                        <ManagedObject type="Policy Xpress Export"><Attribute name="FriendlyName">case</Attribute></ManagedObject>
                        <Group><ManagedObject type="POLICY XPRESS EXPORT"><Attribute name="FriendlyName">nested</Attribute></ManagedObject></Group>
                    </ImsTemplate>
        roles.Save(source)

        Dim policies = New xmlParser().GetPxPolicies(source)

        Assert.Equal({"kept"}, policies.Select(Function(p) p.Name))
        File.Delete(source)
    End Sub

    <Fact>
    Public Sub ParseReadsAttributesByNameInAnyCase()
        Dim policy As New PXObject
        ' Attribute names match in any case, and a later duplicate overwrites an earlier one, so
        ' Name ends as "second". The value "1" converts to True, Unknown is ignored, and a missing
        ' Priority keeps its default of -1.
        policy.Parse(<ManagedObject>
                         <Attribute name="FRIENDLYNAME">first</Attribute>
                         <Attribute name="friendlyname">second</Attribute>
                         <Attribute name="Enabled">1</Attribute>
                         <Attribute name="Unknown">x</Attribute>
                     </ManagedObject>)

        Assert.Equal("second", policy.Name)
        Assert.True(policy.IsEnabled)
        Assert.Equal(-1, policy.Priority)
        ' A non-numeric Priority is converted rather than tried, so Parse throws
        ' InvalidCastException instead of keeping -1.
        Assert.Throws(Of InvalidCastException)(Sub() policy.Parse(<ManagedObject><Attribute name="Priority">high</Attribute></ManagedObject>))
    End Sub

    <Fact>
    Public Sub ParseMakesOneEntryPerWhenToRunElement()
        Dim policy As New PXObject
        ' The CDATA holds two WhenToRun fragments with no shared root, and each fragment becomes
        ' one entry. type, step and eventname fill Type, Phase and Name in any case, and any that
        ' are missing stay Nothing.
        policy.Parse(<ManagedObject>
                         <Attribute name="WhenToRun"><%= New XCData("<WhenToRun><Attribute name=""TYPE"">Event</Attribute><Attribute name=""Step"">Pre</Attribute></WhenToRun>" &
                                                                    "<WhenToRun><Attribute name=""EventName"">Tick</Attribute></WhenToRun>") %></Attribute>
                     </ManagedObject>)

        Assert.Equal(2, policy.WhenToRun.Count)
        Assert.Equal({"Event", "Pre", Nothing}, {policy.WhenToRun(0).Type, policy.WhenToRun(0).Phase, policy.WhenToRun(0).Name})
        Assert.Equal({Nothing, Nothing, "Tick"}, {policy.WhenToRun(1).Type, policy.WhenToRun(1).Phase, policy.WhenToRun(1).Name})
    End Sub

    <Fact>
    Public Sub SaveFitsEachRecordToTheHeader()
        Dim target = Path.GetTempFileName()
        Dim csv As New csvFile
        csv.addField("a")
        csv.addField("b")
        ' The header has two fields. A one-value record is padded with an empty cell, and a
        ' three-value record loses its extra value.
        csv.addRecord({"short"})
        csv.addRecord({"1", "2", "extra"})
        csv.save(target)

        Assert.Equal("""a"",""b""" & vbCrLf & """short"",""""" & vbCrLf & """1"",""2""", File.ReadAllText(target))
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub LoadReadsBackWhatSaveWrites()
        Dim target = Path.GetTempFileName()
        Dim csv As New csvFile
        csv.addField("a")
        csv.addField("b")
        ' The cases cover an empty cell, a value with embedded quotes and a 33000-character value,
        ' all of which must come back unchanged.
        csv.addRecord({"", """q"""})
        csv.addRecord({New String("x"c, 33000), "z"})
        csv.save(target)
        ' The trailing CRLF must not become a row: height 3 counts the header plus two records.
        ' The indexer is (row, column) with the header at row 0.
        File.AppendAllText(target, vbCrLf)

        Dim loaded As New csvFile(target)

        Assert.Equal({3, 2}, {loaded.height, loaded.width})
        Assert.Equal({"a", "b", "", """q""", New String("x"c, 33000), "z"}, {loaded(0, 0), loaded(0, 1), loaded(1, 0), loaded(1, 1), loaded(2, 0), loaded(2, 1)})
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub ExportWritesNoRowWithoutWhenToRunAndEmptyCellsForMissingFields()
        Dim target = Path.GetTempFileName()
        ' "idle" has no WhenToRun entries, so it writes no row. "gap" has one empty entry, so its
        ' row shows defaults: False, False, empty text cells and -1. Skip(1) drops the header.
        Dim gap As New PXObject With {.Name = "gap"}
        gap.WhenToRun.Add(New PXObject.DataTypes.WhenToRun)
        PXObjectExport.ExportCSV(New List(Of PXObject) From {New PXObject With {.Name = "idle"}, gap}, target)

        Assert.Equal({"""False"",""False"","""","""","""","""",""-1"",""gap"","""""}, File.ReadAllLines(target).Skip(1))
        File.Delete(target)
    End Sub

End Class
