Module PXObjectExport

    Public Sub ExportCSV(ByVal PXObjects As List(Of PXObject), ByVal ExportFilePath As String)
        Dim csv As New csvFile
        'add the header columns to the table
        csv.addField("IsEnabled", "")
        csv.addField("IsRunOnce", "")
        csv.addField("Category", "")
        csv.addField("FireType", "")
        csv.addField("FirePhase", "")
        csv.addField("FireEventName", "")
        csv.addField("FirePriority", "")
        csv.addField("PxName", "")
        csv.addField("PxDescription", "")
        Dim record As String()

        ' Each WhenToRun entry yields one row that repeats the policy's fields. A policy with no
        ' entries writes no row.
        For Each pxObj In PXObjects
            Dim WhenToRun As PXObject.DataTypes.WhenToRun
            For Each WhenToRun In pxObj.WhenToRun
                'Format the objects data into a record to feed into the table
                record = {pxObj.IsEnabled.ToString, pxObj.IsRunOnce.ToString, _
                         pxObj.Category, _
                         WhenToRun.Type, _
                         WhenToRun.Phase, _
                         WhenToRun.Name, _
                         pxObj.Priority, _
                         pxObj.Name, _
                         pxObj.Description}
                'add the record to the table
                csv.addRecord(record)
            Next
        Next
        'output the csv file
        csv.save(ExportFilePath)
    End Sub

End Module
