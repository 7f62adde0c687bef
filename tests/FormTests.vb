Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ca.renrevia
Imports Xunit

''' <summary>
''' Each test builds a fresh frm_Main and drives it through its own controls and non-public
''' handlers. Every check is made on what the user would see: the status log, the status strip
''' label, the Export button's Enabled state and the written CSV.
''' </summary>
Public Class FormTests

    ' The Browse buttons open modal dialogs, so a test sets the dialog's FileName and goes on
    ' from the step that follows the dialog's OK.
    Private Shared Sub Choose(form As frm_Main, dialog As FileDialog, stepAfterOk As String, path As String)
        ' The path goes into the dialog before the handler runs, because the handler takes the
        ' path from the dialog. The assertions on tb_SourceFile and tb_DestinationFile later show
        ' the path arriving there.
        dialog.FileName = path
        ' stepAfterOk must name a non-public, parameterless instance method of frm_Main, since
        ' GetMethod looks only at those binding flags and Invoke passes no arguments.
        GetType(frm_Main).GetMethod(stepAfterOk, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
    End Sub

    <Fact>
    Public Sub StartShowsBannerAndIsNotReady()
        Using form As New frm_Main
            ' Show creates the window and raises the form's Load event, so the start-up state
            ' exists before the status controls are read.
            form.Show()
            ' Only the text on each side of the brackets is checked, so whatever the form writes
            ' between them does not affect the test.
            Assert.Contains("PX Objects to CSV [", form.tb_Status.Text)
            Assert.Contains("] loaded...", form.tb_Status.Text)
            Assert.Equal("Not Ready", form.tssl_Main.Text)
            Assert.False(form.btn_Export.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingBothPathsMakesExportReady()
        Using form As New frm_Main
            form.Show()
            Choose(form, form.ofd_Main, "RE_SourceFileChanged", "/tmp/x_roles.xml")
            ' With only the source chosen, export stays disabled and the label still reads Not
            ' Ready. Both paths are needed before the form reports Ready.
            Assert.False(form.btn_Export.Enabled)
            Assert.Equal("Not Ready", form.tssl_Main.Text)

            Choose(form, form.sfd_Main, "RE_DestinationFileChanged", "/tmp/x.csv")
            Assert.Equal("/tmp/x_roles.xml", form.tb_SourceFile.Text)
            Assert.Equal("/tmp/x.csv", form.tb_DestinationFile.Text)
            ' Each status entry is a label, then CRLF, then a tab, then the path. That is why the
            ' expected text is built from vbCrLf and vbTab rather than a plain space.
            Assert.Contains("Roles XML Source Path Updated.." & vbCrLf & vbTab & "/tmp/x_roles.xml", form.tb_Status.Text)
            Assert.Contains("CSV Export Destination Path Updated.." & vbCrLf & vbTab & "/tmp/x.csv", form.tb_Status.Text)
            Assert.True(form.btn_Export.Enabled)
            Assert.Equal("Ready", form.tssl_Main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesOneRowPerWhenToRunEntry()
        ' A random folder name under the temp path keeps parallel or repeated runs from sharing
        ' files. The folder is removed recursively at the end.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim source = Path.Combine(folder, "test_roles.xml")
        Dim destination = Path.Combine(folder, "out.csv")
        ' The fixture holds two POLICY XPRESS EXPORT objects and one ROLE object, which must not
        ' reach the CSV. The first object has two WhenToRun entries, a ChrW(31) inside Category
        ' and double quotes inside Description. The second has one entry and leaves out Enabled,
        ' Category, Priority and Description.
        File.WriteAllText(source,
            "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf &
            "<ims:ImsTemplate xmlns:ims=""urn:test"">" & vbLf &
            "<ManagedObject type=""POLICY XPRESS EXPORT"">" & vbLf &
            "<Attribute name=""FriendlyName"">First</Attribute>" & vbLf &
            "<Attribute name=""Enabled"">true</Attribute>" & vbLf &
            "<Attribute name=""Category"">A" & ChrW(31) & "B</Attribute>" & vbLf &
            "<Attribute name=""Description"">Says ""hi""</Attribute>" & vbLf &
            "<Attribute name=""Priority"">5</Attribute>" & vbLf &
            "<Attribute name=""WhenToRun""><![CDATA[<WhenToRun><Attribute name=""type"">Event</Attribute><Attribute name=""step"">Pre</Attribute><Attribute name=""eventname"">CreateUser</Attribute></WhenToRun>" &
            "<WhenToRun><Attribute name=""type"">Event</Attribute><Attribute name=""step"">Post</Attribute><Attribute name=""eventname"">DeleteUser</Attribute></WhenToRun>]]></Attribute>" & vbLf &
            "</ManagedObject>" & vbLf &
            "<ManagedObject type=""POLICY XPRESS EXPORT"">" & vbLf &
            "<Attribute name=""FriendlyName"">Second</Attribute>" & vbLf &
            "<Attribute name=""RunOnce"">true</Attribute>" & vbLf &
            "<Attribute name=""WhenToRun""><![CDATA[<WhenToRun><Attribute name=""type"">Timer</Attribute><Attribute name=""step"">Now</Attribute><Attribute name=""eventname"">Tick</Attribute></WhenToRun>]]></Attribute>" & vbLf &
            "</ManagedObject>" & vbLf &
            "<ManagedObject type=""ROLE""><Attribute name=""FriendlyName"">Other</Attribute></ManagedObject>" & vbLf &
            "</ims:ImsTemplate>")

        Using form As New frm_Main
            form.Show()
            Choose(form, form.ofd_Main, "RE_SourceFileChanged", source)
            Choose(form, form.sfd_Main, "RE_DestinationFileChanged", destination)
            ' PerformClick runs the Export handler on the test thread, so the file is complete
            ' when the next line reads it.
            form.btn_Export.PerformClick()

            ' There is one row per WhenToRun entry, and a policy's own fields repeat on each of
            ' its rows, giving 2 + 1 = 3 data rows. Missing fields come out as False, an empty
            ' cell and -1. Quotes are doubled, and ChrW(31) becomes the [::UnitSeperator::]
            ' marker. Rows are joined by CRLF with no line break after the last one.
            Assert.Equal("""IsEnabled"",""IsRunOnce"",""Category"",""FireType"",""FirePhase"",""FireEventName"",""FirePriority"",""PxName"",""PxDescription""" & vbCrLf &
                         """True"",""False"",""A[::UnitSeperator::]B"",""Event"",""Pre"",""CreateUser"",""5"",""First"",""Says """"hi""""""" & vbCrLf &
                         """True"",""False"",""A[::UnitSeperator::]B"",""Event"",""Post"",""DeleteUser"",""5"",""First"",""Says """"hi""""""" & vbCrLf &
                         """False"",""True"","""",""Timer"",""Now"",""Tick"",""-1"",""Second"",""""",
                         File.ReadAllText(destination))
            ' The sanitized copy of the source, made during export, must be gone once the export
            ' finishes.
            Assert.False(File.Exists(form.SanitizedXMLTempFilePath))
            ' TrimEnd drops any line break the log adds after its last entry before the ending is
            ' compared.
            Assert.EndsWith("Done.", form.tb_Status.Text.TrimEnd())
        End Using
        Directory.Delete(folder, True)
    End Sub

End Class
