' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): query tables, the
' text-file import. Refresh reads the delimited text file named in the connection ("TEXT;path") into
' the cells from the destination down and right, honouring the TextFile* settings (start row,
' delimiters, consecutive delimiters, text qualifier); numbers become numbers as in Excel's General
' format, other fields stay text.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Class QueryTables
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Items As New List(Of QueryTable)

        Friend Sub New(ByVal Owner As Worksheet)
            Sheet = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As QueryTable
            Get
                If TypeOf Index Is String Then
                    Dim q As QueryTable = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If q Is Nothing Then Throw New COMException("Invalid index.", &H8002000B)
                    Return q
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("Invalid index.", &H8002000B)
                Return Items(i - 1)
            End Get
        End Property

        Public Function Add(ByVal Connection As Object, ByVal Destination As Range, Optional ByVal Sql As Object = Nothing) As QueryTable
            Dim q As New QueryTable(Me, CStr(Connection), Destination)
            Items.Add(q)
            Return q
        End Function
    End Class

    Public Class QueryTable
        Private ReadOnly Owner As QueryTables
        Public Property Connection As Object
        Public Property Destination As Range
        Public Property Name As String = "ExternalData"
        Public Property FieldNames As Boolean = True
        Public Property RowNumbers As Boolean
        Public Property FillAdjacentFormulas As Boolean
        Public Property PreserveFormatting As Boolean = True
        Public Property RefreshOnFileOpen As Boolean
        Public Property RefreshStyle As XlCellInsertionMode = XlCellInsertionMode.xlInsertDeleteCells
        Public Property SavePassword As Boolean
        Public Property SaveData As Boolean = True
        Public Property AdjustColumnWidth As Boolean = True
        Public Property RefreshPeriod As Integer
        Public Property BackgroundQuery As Boolean = True
        Public Property TextFilePromptOnRefresh As Boolean
        Public Property TextFilePlatform As Object = XlPlatform.xlWindows
        Public Property TextFileStartRow As Integer = 1
        Public Property TextFileParseType As XlTextParsingType = XlTextParsingType.xlDelimited
        Public Property TextFileTextQualifier As XlTextQualifier = XlTextQualifier.xlTextQualifierDoubleQuote
        Public Property TextFileConsecutiveDelimiter As Boolean
        Public Property TextFileTabDelimiter As Boolean = True
        Public Property TextFileSemicolonDelimiter As Boolean
        Public Property TextFileCommaDelimiter As Boolean
        Public Property TextFileSpaceDelimiter As Boolean
        Public Property TextFileOtherDelimiter As String

        Friend Sub New(ByVal Collection As QueryTables, ByVal Conn As String, ByVal Dest As Range)
            Owner = Collection
            Connection = Conn
            Destination = Dest
        End Sub

        ''' <summary>Reads the text file into the sheet over what is there (always at once: there is no
        ''' background query). Numbers use the application's decimal and thousands separators.</summary>
        Public Function Refresh(Optional ByVal BackgroundQuery As Object = Nothing) As Boolean
            Dim conn As String = CStr(Connection)
            ' Any connection other than TEXT; fails here, whereas Excel also refreshes ODBC, OLE
            ' DB and URL connections.
            If Not conn.StartsWith("TEXT;", StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Only TEXT; connections can be refreshed.", &H800A03EC)
            Dim fileName As String = conn.Substring(5)
            If Not File.Exists(fileName) Then Throw New COMException("Cannot find the text file to refresh this external data range.", &H800A03EC)
            Dim sheet As Worksheet = Destination.Sheet
            Dim decSep As String = sheet.Application.DecimalSeparator, thSep As String = sheet.Application.ThousandsSeparator
            Dim lines() As String = File.ReadAllLines(fileName)
            Dim row As Integer = Destination.R1
            ' Each line is always split at delimiters and written over the cells:
            ' TextFileParseType, RefreshStyle and AdjustColumnWidth are never read, whereas Excel
            ' also imports fixed-width files, inserts or deletes cells to fit the data under
            ' xlInsertDeleteCells and sizes the columns to their contents.
            For li As Integer = Math.Max(TextFileStartRow, 1) - 1 To lines.Length - 1
                Dim fields As List(Of String) = SplitLine(lines(li))
                For fi As Integer = 0 To fields.Count - 1
                    Dim d As Double
                    If fields(fi) = "" Then
                        sheet.SetCell(row, Destination.C1 + fi, Nothing)
                    ElseIf CellText.ParseNumber(fields(fi), decSep, thSep, d) Then
                        sheet.SetCell(row, Destination.C1 + fi, d)
                    Else
                        sheet.SetCell(row, Destination.C1 + fi, "'" & fields(fi))
                    End If
                Next
                row += 1
            Next
            Return True
        End Function

        ''' <summary>Drops the query table; the imported cells stay.</summary>
        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub

        ''' <summary>Splits a line at the chosen delimiters (a run of them counts as one when
        ''' TextFileConsecutiveDelimiter is set), except inside the text qualifier, where a doubled
        ''' qualifier stands for one.</summary>
        Private Function SplitLine(ByVal Line As String) As List(Of String)
            Dim fields As New List(Of String)
            Dim delims As New List(Of Char)
            If TextFileTabDelimiter Then delims.Add(ControlChars.Tab)
            If TextFileSemicolonDelimiter Then delims.Add(";"c)
            If TextFileCommaDelimiter Then delims.Add(","c)
            If TextFileSpaceDelimiter Then delims.Add(" "c)
            If Not String.IsNullOrEmpty(TextFileOtherDelimiter) Then delims.Add(TextFileOtherDelimiter(0))
            Dim q As Char = ChrW(0)
            If TextFileTextQualifier = XlTextQualifier.xlTextQualifierDoubleQuote Then q = """"c
            If TextFileTextQualifier = XlTextQualifier.xlTextQualifierSingleQuote Then q = "'"c
            Dim cur As New Text.StringBuilder
            Dim inQuote As Boolean, lastWasDelim As Boolean
            Dim i As Integer = 0
            Do While i < Line.Length
                Dim ch As Char = Line(i)
                If q <> ChrW(0) AndAlso ch = q Then
                    If inQuote AndAlso i + 1 < Line.Length AndAlso Line(i + 1) = q Then
                        cur.Append(q)
                        i += 1
                    Else
                        inQuote = Not inQuote
                    End If
                    lastWasDelim = False
                ElseIf Not inQuote AndAlso delims.Contains(ch) Then
                    If Not (TextFileConsecutiveDelimiter AndAlso lastWasDelim) Then
                        fields.Add(cur.ToString())
                        cur.Clear()
                    End If
                    lastWasDelim = True
                Else
                    cur.Append(ch)
                    lastWasDelim = False
                End If
                i += 1
            Loop
            fields.Add(cur.ToString())
            Return fields
        End Function
    End Class

End Namespace
