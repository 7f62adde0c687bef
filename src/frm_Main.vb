''' <summary>
''' Lets the user pick a source roles XML file and a CSV destination, then sanitizes, parses and
''' exports the file to CSV. The browse buttons raise the form's own SourceFileChanged and
''' DestinationFileChanged events with the dialog's chosen path. The form handles those events
''' itself to fill the path text boxes and re-check the Export button. Export is enabled only while
''' both boxes are non-empty. Each step reports progress through statusMessage.
''' </summary>
Public Class frm_Main

    Public Event SourceFileChanged(sender As Object, FilePath As String)
    Public Event DestinationFileChanged(sender As Object, FilePath As String)

    ''' <summary>
    ''' Replaced by the parse result on each export, so it holds only the objects from the latest
    ''' run.
    ''' </summary>
    Public PXObjects As New List(Of PXObject)
    ''' <summary>
    ''' Set by the sanitizer on each export and used by the Finally block to delete that temporary
    ''' copy.
    ''' </summary>
    Public SanitizedXMLTempFilePath As String

    Private Sub frm_Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        statusMessage("******************************************************************************************" & vbCrLf &
                      " PX Objects to CSV [" & Utilities.GetAppVersion() & "] loaded..." & vbCrLf &
                      "   Please send bug reports and feature requests to: bugs@contact.example" & vbCrLf &
                      "******************************************************************************************")
        toggleExportButton()

    End Sub

    Private Sub btn_BrowseSource_Click(sender As Object, e As EventArgs) Handles btn_BrowseSource.Click
        ' Only an OK result raises the change event, so cancelling the dialog leaves the current
        ' path unchanged.
        If (ofd_Main.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            RE_SourceFileChanged()
        End If

    End Sub

    Private Sub btn_BrowseDestination_Click(sender As Object, e As EventArgs) Handles btn_BrowseDestination.Click
        If (sfd_Main.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            RE_DestinationFileChanged()
        End If

    End Sub

    ''' <summary>
    ''' Steps run in this order on the UI thread. The temporary file is deleted after the export,
    ''' or when parsing or exporting throws; any other step that throws stops the later steps.
    ''' </summary>
    Private Sub btn_Export_Click(sender As Object, e As EventArgs) Handles btn_Export.Click
        Dim mDirectory As String
        Dim mParser As New xmlParser
        ' Taken before the export so Explorer can later open the folder that holds the new CSV.
        mDirectory = IO.Path.GetDirectoryName(tb_DestinationFile.Text)

        statusMessage("Sanitizing XML...")
        SanitizedXMLTempFilePath = xmlSanitizer_Roles.Sanitize(tb_SourceFile.Text)
        Try
            statusMessage("Parcing Policy Xpress Objects")
            PXObjects = mParser.GetPxPolicies(SanitizedXMLTempFilePath)
            statusMessage("Parsed [" & PXObjects.Count.ToString & "] Policy Xpress Objects -- Now Exporting..")

            PXObjectExport.ExportCSV(PXObjects, tb_DestinationFile.Text)
        Finally
            statusMessage("Removing temporary file...")
            IO.File.Delete(SanitizedXMLTempFilePath)
        End Try

        statusMessage("Export completed." & vbCrLf & vbTab & "Opening [" & mDirectory & "]")

        ' Reached only when parsing and export succeed, because an exception inside the Try skips
        ' everything after the Finally.
        Process.Start("explorer.exe", mDirectory)

        statusMessage("Done.")

    End Sub

    Private Sub sourcePath_Changed(sender As Object, FilePath As String) Handles MyClass.SourceFileChanged
        tb_SourceFile.Text = FilePath
        statusMessage("Roles XML Source Path Updated.." & vbCrLf & vbTab & ofd_Main.FileName)
        toggleExportButton()

    End Sub

    Private Sub destinationPath_Changed(sender As Object, FilePath As String) Handles MyClass.DestinationFileChanged
        tb_DestinationFile.Text = FilePath
        statusMessage("CSV Export Destination Path Updated.." & vbCrLf & vbTab & sfd_Main.FileName)
        toggleExportButton()

    End Sub

    Private Sub RE_SourceFileChanged()
        'EventArgs of None
        RaiseEvent SourceFileChanged(Me, ofd_Main.FileName)
    End Sub

    Private Sub RE_DestinationFileChanged()
        'EventArgs of None
        RaiseEvent DestinationFileChanged(Me, sfd_Main.FileName)
    End Sub

    ''' <summary>
    ''' Update forces a repaint because the export runs on the UI thread, and the messages would
    ''' otherwise not show until the click handler returns.
    ''' </summary>
    Private Sub statusMessage(msg As String)
        tb_Status.AppendText(msg & vbCrLf)
        Me.Update()

    End Sub

    Private Sub toggleExportButton()
        ' For example, a source set with an empty destination gives "Not Ready" and disables
        ' Export.
        If ((tb_SourceFile.Text <> String.Empty) And
            (tb_DestinationFile.Text <> String.Empty)) Then
            btn_Export.Enabled = True
            tssl_Main.Text = "Ready"
        Else
            btn_Export.Enabled = False
            tssl_Main.Text = "Not Ready"
        End If
        Me.Update()

    End Sub

End Class
