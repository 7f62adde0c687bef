Imports System.IO
Imports Microsoft.VisualBasic.Strings

''' <summary>
''' Holds a CSV table as a list of rows of strings, with row 0 holding the field names. Adding,
''' inserting and deleting act on every row so that all rows keep the same length.
''' </summary>
Public Class csvFile
    '***only supports commas at the moment
    'Needs more robust file checking to ensure csv file conforms to csv file format

    'presumes that everything is a string

    Dim filename As String = Nothing
    Dim _valid As Boolean = False
    Dim _empty As Boolean = True

    Private _rows As New Generic.List(Of Generic.List(Of String))
    'if _rows is emtpy then there is no data associated with the table
    '_rows.count is the height of the table in number of rows
    'rows(x).count is the width of the table
    '_rows(0) is the row with the field names
    '_rows(x).count should always be the same for every x (you don't need to check)
    '_rows(0).count is the width of the table
    'could make _rows private and only provide access via records, fields
    '    -solved the problem of random data being entered.
    '    -When adding records or adding field names, a side-effect is that
    '     the table resizes to accomodate the addition(s) in the cross-direction
    '    -defer save-as until later

    Private _dataHeadersCaseSensitive As Boolean = True 'default is just to be as compatible as possible
    Public Sub New()
        'just here to create a default constructor
    End Sub

    ''' <summary>
    ''' height counts the header row, so New(3, 2) gives three empty field names and one record.
    ''' </summary>
    Public Sub New(ByVal width As Int16, ByVal height As Int16)
        For c As Int16 = 1 To width
            addColumn()
        Next
        For r As Int16 = 2 To height
            addRow()
        Next
    End Sub

    ''' <summary>
    ''' The 1-by-1 table gives csvDecode a header cell to fill with the first value.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        MyClass.New(1, 1) 'adds a cell for the table's header
        'Read in File
        Dim cell As Int16
        Me.csvDecode(System.IO.File.ReadAllText(filename))
        For cell = 0 To Me.width - 1
        Next
        Me.filename = filename
        Me._empty = False
        Me._valid = True
    End Sub

    Private Sub csvDecode(ByRef source As String)

        'Decode the values and store them where they should be

        Dim ch As Char
        Dim str As String
        Dim numAsc As Int16
        Dim row As Int16 = 0
        Dim col As Int16 = 0
        Dim maxWidth As Int16 = 0
        Dim CurrentVal As String = ""

        Dim submitValue As Boolean
        Dim createNewRow As Boolean

        Dim quoteStarted As Boolean = False
        Dim quoteEnded As Boolean = False

        createNewRow = False

        For charLoc As Integer = 1 To Len(source)
            ch = Mid(source, charLoc, 1)
            str = Mid(source, charLoc, 2)
            numAsc = Asc(ch)

            Select Case ch
                Case Chr(34) '"
                    If CurrentVal = "" AndAlso Not quoteStarted Then
                        'only start quote
                        quoteStarted = True
                    Else
                        If quoteStarted Then
                            If str = Chr(34) & Chr(34) Then
                                'escaped quote
                                CurrentVal = CurrentVal & Chr(34)
                                ' Moving the loop counter past the second quote of a doubled
                                ' pair makes "" inside a quoted value yield one quote
                                ' character.
                                charLoc = charLoc + 1
                                Continue For
                            Else
                                'end quote
                                quoteStarted = False
                                quoteEnded = True
                            End If
                        End If
                    End If

                Case Chr(44) ','
                    'if within a pair of quotes then ignore, otherwise coma-delimiter
                    If quoteStarted Then
                        CurrentVal = CurrentVal & ch
                    Else
                        submitValue = True
                    End If
                Case Chr(10) 'Line feed
                    'end of line, ignore when quoted
                    If quoteStarted Then
                        CurrentVal = CurrentVal & ch
                    Else
                        submitValue = True
                        createNewRow = True
                    End If

                ' Bare carriage returns are dropped, so CRLF and LF line endings both end a
                ' row on the line feed alone.
                Case Chr(13) 'cariage return
                    'ignore unless quoted
                    If quoteStarted Then
                        CurrentVal = CurrentVal & ch
                    End If

                Case Else
                    ' Once a quoted value has closed, characters up to the next comma or line
                    ' feed are dropped.
                    If quoteEnded Then

                    ElseIf numAsc = 13 Then

                    Else
                        CurrentVal = CurrentVal & ch
                    End If
            End Select

            ' The last character always submits the pending value, so a final line without a
            ' line feed still keeps its last cell.
            If charLoc = Len(source) Then
                submitValue = True
            End If

            If submitValue Then
                ' The file constructor has already created the header row with one empty cell,
                ' so the first value overwrites that cell and every later value is appended to
                ' the current row.
                If row = 0 AndAlso col = 0 Then 'Add to name object
                    Me._rows(0)(0) = CurrentVal

                Else
                    'Add to data object
                    Me._rows(row).Add(CurrentVal)
                End If
                col = col + 1
                submitValue = False
                quoteEnded = False
                quoteStarted = False
                CurrentVal = ""
            End If

            If createNewRow Then
                If col > maxWidth Then
                    maxWidth = col
                End If
                col = 0
                row = row + 1
                ' A line feed that ends the source opens no further row.
                If charLoc < Len(source) Then Me._rows.Add(New Generic.List(Of String))
                createNewRow = False
            End If

        Next

        ' Pads shorter rows with "" up to the widest row that ended in a line feed, so those
        ' rows share one width.
        For n As Int16 = 0 To _rows.Count - 1

            While _rows(n).Count < maxWidth
                'pads every row up to the widest row
                Me._rows(n).Add("")
            End While

        Next

    End Sub

    ''' <summary>
    ''' Every value is quoted, even an empty one. For example, He said "hi" becomes "He said
    ''' ""hi""", and an empty value becomes two quote characters.
    ''' </summary>
    Private Function csvEncode(ByVal source As String) As String
        'adds quotes around the source's value and doubles any quotes inside it
        Dim ch As String
        Dim sq As String = Chr(34) 'Sets source quotes as the ASCII character for quotes

        For charLoc As Integer = 1 To Len(source)
            ch = Mid(source, charLoc, 1)
            Select Case ch
                Case """"
                    sq = sq & """"""
                Case Else
                    sq = sq & ch
            End Select
        Next
        sq = sq & Chr(34)

        Return sq

    End Function

#Region "add/remove"
    Public Sub addColumn(Optional ByVal defaultValue As String = "")
        Me.addField("")
        For n As Int16 = 0 To _rows.Count - 1
            ' The loop starts at row 0, so the new field's name is also set to defaultValue.
            Me(n, Me.width - 1) = defaultValue
        Next
    End Sub

    ''' <summary>
    ''' Duplicate names are accepted; lookups by name find the first one.
    ''' </summary>
    Public Sub addField(ByVal name As String, Optional ByVal defaultValue As String = "")
        If _empty Then
            Me._rows.Add(New Generic.List(Of String))
            Me._empty = False
        End If
        Me._rows(0).Add(name)
        For n As Int16 = 1 To _rows.Count - 1
            Me._rows(n).Add(defaultValue)
        Next
        '    Me._rows(x).Count should always be the same for every x (you don't need to check)
        '    Me._rows(0).Count is the width of the table
    End Sub

    ''' <summary>
    ''' Returns the index of the new row; since row 0 holds the field names, the first record is
    ''' 1. Throws fieldNotFoundException while the table has no header row.
    ''' </summary>
    Public Function addRecord() As Int16
        addRecord = _rows.Count
        If Me._empty Then
            Throw New csvFile.fieldNotFoundException
        End If
        Me._rows.Add(New Generic.List(Of String))
        Dim c As Int16
        For c = 1 To _rows(0).Count
            _rows(addRecord).Add("")
        Next

        '    Me._rows(x).Count should always be the same for every x (you don't need to check)
        '    Me._rows(0).Count is the width of the table
    End Function

    ''' <summary>
    ''' Values past the table width are ignored and missing trailing values become "". A
    ''' zero-length array has UBound -1 and gives an all-empty record.
    ''' </summary>
    Public Function addRecord(ByVal data() As String) As Int16
        Dim n As Int16
        Dim c As Int16 = Me.addRecord
        For n = 0 To _rows(0).Count - 1
            If n > UBound(data) Then
                _rows(c)(n) = ""
            Else
                _rows(c)(n) = data(n)
            End If
        Next
        Return c
    End Function

    Public Sub addRow(Optional ByVal defaultValue As String = "")
        MyClass.addRecord()
        ' addRecord already filled the row with "", so there is nothing left to set.
        If defaultValue = "" Then Exit Sub 'Nothing to change
        For n As Int16 = 0 To Me.width - 1
            Me(_rows.Count - 1, n) = defaultValue
        Next
    End Sub

    ''' <summary>
    ''' The header cell is removed too, so all rows keep the same width.
    ''' </summary>
    Public Sub deleteColumn(ByVal col As Int16)
        'needs to shift the rest of the fields one field back (left)
        If col >= Me._rows(0).Count Then
            Throw New csvFile.deleteNonexistentColumnException
        End If

        For r As Int16 = 0 To Me._rows.Count - 1
            Me._rows(r).RemoveAt(col)
        Next

        '    Me._rows(x).Count should always be the same for every x (you don't need to check)
        '    Me._rows(0).Count is the width of the table
    End Sub

    Public Sub deleteField(ByVal name As String)
        Dim col As Int16 = Me.fieldColumnNumber(name)
        If col = -1 Then
            Throw New csvFile.fieldNotFoundException
        End If
        Me.deleteColumn(col)
    End Sub

    Public Sub deleteRecord(ByVal num As Int16)
        Me.deleteRow(num)
    End Sub

    ''' <summary>
    ''' Row 0 is the header, so deleting it turns the first record into the field names.
    ''' </summary>
    Public Sub deleteRow(ByVal num As Int16)
        'needs to shift the rest of the records one line up
        If num >= Me._rows.Count Then
            Throw New csvFile.readPastEndOfTableException
        End If

        Me._rows.RemoveAt(num)

        '    Me._rows.Count is the height of the table in number of rows

    End Sub

    Public Function fieldExists(ByVal st As String) As Boolean
        fieldExists = fieldColumnNumber(st) <> -1
    End Function

    ''' <summary>
    ''' Only an existing column index is accepted, so this cannot append; addColumn does that.
    ''' The header cell also receives defaultValue.
    ''' </summary>
    Public Sub insertColumn(ByVal before As Int16, Optional ByVal defaultValue As String = "")
        'Add a null column loc at before
        If before >= Me._rows(0).Count Then
            Throw New csvFile.modifyPastEndOfTableException
        End If
        For r As Int16 = 0 To Me._rows.Count - 1
            Me._rows(r).Insert(before, defaultValue)
        Next
    End Sub

    ''' <summary>
    ''' The new field goes to the left of the first field whose name matches before.
    ''' </summary>
    Public Sub insertField(ByVal name As String, ByVal before As String, Optional ByVal defaultValue As String = "")
        Dim col As Int16 = Me.fieldColumnNumber(before)
        If col = -1 Then
            Throw New csvFile.fieldNotFoundException
        End If
        Me._rows(0).Insert(col, name)

        For r As Int16 = 1 To Me._rows.Count - 1
            Me._rows(r).Insert(col, defaultValue)
        Next
    End Sub

    ''' <summary>
    ''' Row 0 is the header row, so before = 0 puts the new empty row ahead of it and that row
    ''' becomes the header. Appending past the last row is refused; addRecord does that.
    ''' </summary>
    Public Sub insertRecord(ByVal before As Int16)
        'Adds a null row at before
        If before >= Me._rows.Count Then
            Throw New csvFile.modifyPastEndOfTableException
        End If
        ' The width is read before the insert because inserting at 0 would make the new empty
        ' row _rows(0).
        Dim c As Int16 = Me._rows(0).Count
        Me._rows.Insert(before, New Generic.List(Of String))
        For n As Int16 = 1 To c
            Me._rows(before).Add("")
        Next
    End Sub

    Public Sub insertRecord(ByVal before As Int16, ByVal data() As String)
        'inserts a record and fills it with the values from the array
        insertRecord(before)
        For n As Int16 = 0 To Me._rows(0).Count - 1
            If n > UBound(data) Then
                Me._rows(before)(n) = ""
            Else
                Me._rows(before)(n) = data(n)
            End If
        Next
    End Sub

    Public Sub insertRow(ByVal before As Int16, Optional ByVal defaultValue As String = "")
        insertRecord(before)
        For n As Int16 = 0 To Me._rows(0).Count - 1
            Me._rows(before)(n) = defaultValue
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Throws filenameRequiredException when the table was neither loaded from nor saved to a
    ''' file.
    ''' </summary>
    Public Sub save()
        If Me.filename Is Nothing Then
            Throw New csvFile.filenameRequiredException
        End If
        Me.save(Me.filename)
    End Sub

    Public Sub save(ByVal filename As String)
        'save the data to the given filename
        'every value is written in quotes
        Dim content As String = ""
        Dim r As Int16
        Dim c As Int16


        ' height and width include the header row, so the field names are written as the first
        ' line.
        For r = 0 To Me.height - 1
            For c = 0 To Me.width - 1
                content = content & Me.csvEncode(Me._rows(r)(c))
                If c <> Me.width - 1 Then
                    content = content & ","
                End If
            Next

            ' No newline follows the last row, so reading the file back does not create an
            ' empty trailing row.
            If r <> Me.height - 1 Then
                content = content & vbNewLine
            End If

        Next

        System.IO.File.WriteAllText(filename, content)
        ' Keeps the name so a later save() without arguments writes to the same file.
        Me.filename = filename
    End Sub

    ''' <summary>
    ''' Reads past the table return Nothing instead of throwing, and writes past it are ignored.
    ''' Only the upper bounds are checked.
    ''' </summary>
    Default Public Property cell(ByVal row As Int16, ByVal col As Int16) As String
        Get
            If row >= Me._rows.Count OrElse col >= Me._rows(0).Count Then
                'added these two if statements because trying to check 
                '   table.cell(y,x) with y>table.height or x>table.width = "" throws an error.
                '   This causes any code that checks whether (for example) a column exists 
                '   or not to fail without going into the if statement and trapping for errors
                Return Nothing
            End If
            Return Me._rows(row)(col)
        End Get

        Set(ByVal value As String)
            If row < Me._rows.Count AndAlso col < Me._rows(0).Count Then
                Me._rows(row)(col) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Record 0 is the header row, so reading record 0 returns the field name itself; records
    ''' are addressed from 1.
    ''' </summary>
    Public Property data(ByVal field As String, ByVal record As Int16) As String
        Get
            If record >= Me._rows.Count Then
                Throw New csvFile.readPastEndOfTableException
            End If
            If Me.fieldColumnNumber(field) = -1 Then
                Throw New csvFile.fieldNotFoundException
            End If
            Return Me._rows(record)(Me.fieldColumnNumber(field))
        End Get

        Set(ByVal value As String)
            'trap for no existing table
            'serves as the add to ending of table sub

            If Me._empty Then
                Me.addField(field)
            End If

            'add records to expand the table's height if necessary
            If record >= Me._rows.Count Then
                ' The loop runs from the current height up to record inclusive, so record ends
                ' up as the last row. For example, a table holding only its header with record
                ' = 3 gains rows 1, 2 and 3.
                For rec As Int16 = Me._rows.Count To record
                    Me.addRecord()
                Next
            End If

            'need this to trap for the instance where a record is 
            '    added prior to the table's initiation 
            If Not Me.fieldExists(field) Then
                ' Adds the name to the header and gives every existing record an empty cell
                ' for it.
                Me.addField(field)
            End If

            Me._rows(record)(Me.fieldColumnNumber(field)) = value
        End Set
    End Property

    Public Property dbTableCaseSensitive() As Boolean
        Get
            Return Me._dataHeadersCaseSensitive
        End Get
        Set(ByVal value As Boolean)
            Me._dataHeadersCaseSensitive = value
        End Set
    End Property

    Private ReadOnly Property fieldColumnNumber(ByVal fieldName As String) As Int16
        Get
            For n As Int16 = 0 To Me._rows(0).Count - 1
                ' The third argument is ignoreCase, so names match regardless of case only
                ' when dbTableCaseSensitive is False. Returns the first match, or -1 when no
                ' header matches.
                If String.Compare(fieldName, Me._rows(0)(n), Not Me._dataHeadersCaseSensitive) = 0 Then
                    Return n
                End If
            Next
            Return -1
        End Get
    End Property


    ''' <summary>
    ''' Counts the header row as well as the records.
    ''' </summary>
    ReadOnly Property height() As Int16
        Get
            Return Me._rows.Count
        End Get
    End Property

    ReadOnly Property width() As Int16
        Get
            Return Me._rows(0).Count
        End Get
    End Property

    <Serializable()> Public Class deleteNonexistentColumnException
        Inherits System.Exception
    End Class

    <Serializable()> Public Class deleteNonexistentRowException
        Inherits System.Exception
    End Class

    <Serializable()> Public Class fieldNotFoundException
        Inherits System.Exception
    End Class

    <Serializable()> Public Class filenameRequiredException
        Inherits System.Exception
    End Class

    <Serializable()> Public Class modifyPastEndOfTableException
        Inherits System.Exception
    End Class

    <Serializable()> Public Class readPastEndOfTableException
        Inherits System.Exception
    End Class
End Class
