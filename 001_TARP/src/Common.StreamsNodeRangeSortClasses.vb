' Holds file helpers, node-range matching and an in-place string sort. OpenStreamWriter hands back
' a StreamWriterPlus only when the target's parent folder exists. StreamReaderPlus and
' StreamWriterPlus record the path they opened. In NodeRange, StoreRange parses comma-separated
' text into node, submodel, range and sorted lookup arrays, and CheckRange reads them to decide
' whether one node name is inside the range; before any StoreRange call, CheckRange accepts every
' node. QuickSortStringInteger partitions a string array in place, swaps up to four parallel
' arrays in step, and recurses through the module's QuickSort with its own settings.
Imports System.IO
Imports TARP.Common
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Namespace TARP
Partial Module Common
#Region "SpecialFunctions"

#Region "StreamReader and StreamWriter"

    ''' <summary>
    ''' Returns Nothing if the writer cannot be created, so callers must check the result.
    ''' CheckAppPath is taken for the same call shape as OpenStreamReader.
    ''' </summary>
    Function OpenStreamWriter(ByVal Filename As String, Optional ByVal CheckSessionDir As Boolean = True, Optional ByVal CheckHomePath As Boolean = True, Optional ByVal CheckAppPath As Boolean = True) As StreamWriterPlus
        Dim FSO As New FSO2
        Try
            ' Only the parent folder is tested, so a path whose folder is missing yields Nothing
            ' instead of an exception from the writer constructor.
            If FSO.FolderExists(FSO.GetParentFolderName(Filename)) Then
            Else
                Return Nothing
            End If
            ' The file is written afresh: an existing file is overwritten.
            Return New tarpSession.StreamWriterPlus(Filename)

        Catch
            ' Any exception, whether from FSO2 or from creating the writer, is turned into a
            ' Nothing result.
            Return Nothing
        End Try
    End Function

#End Region

#End Region

#Region "CopyOfSinda85ConvergenceStructure"
    ''' <summary>
    ''' Groups a timestep, a submodel and a set of values, all kept as strings; seven fields carry a
    ''' _Node suffix next to the value of the same base name. The fields are declared with Dim, so
    ''' they are private to the class.
    ''' </summary>
    Public Class SINDA85_Convergence
        Dim Timestep As String
        Dim Submodel As String
        Dim DRLXCA As String
        Dim DRLXCC As String
        Dim DTMPCA As String
        Dim DTMPCC As String
        Dim ARLXCA As String
        Dim ARLXCC As String
        Dim ATMPCA As String
        Dim ATMPCC As String
        Dim EBLASA As String
        Dim EBLASC As String
        Dim EBLANA As String
        Dim EBLANC As String
        Dim CSGMAX As String
        Dim CSGMIN As String
        Dim DRLXCC_Node As String
        Dim DTMPCC_Node As String
        Dim ARLXCC_Node As String
        Dim ATMPCC_Node As String
        Dim EBLANC_Node As String
        Dim CSGMAX_Node As String
        Dim CSGMIN_Node As String
    End Class
#End Region

#Region "Custom Streamreader and Streamwriter"
    ''' <summary>
    ''' Adds the opened path, kept in Filename, to a plain StreamReader.
    ''' </summary>
    Public Class StreamReaderPlus : Inherits StreamReader
        Public Filename As String

        Public Sub New(ByVal Path As String)
            ' FileShare.ReadWrite lets the file be read while another process still has it open
            ' for writing; FileMode.Open makes the constructor throw if the file does not exist.
            MyBase.New(New System.IO.FileStream(Path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
            Filename = Path
        End Sub

    End Class

    ''' <summary>
    ''' Adds the opened path, kept in Filename, to a plain StreamWriter.
    ''' </summary>
    Public Class StreamWriterPlus : Inherits StreamWriter
        Public Filename As String
        Public Sub New(ByVal Path As String, Optional ByVal Overwrite As Boolean = False)
            ' This is StreamWriter's append flag. It is True only when the file exists and
            ' Overwrite is False, so Overwrite truncates an existing file.
            MyBase.New(Path, IIf(File.Exists(Path) And Not Overwrite, True, False))
            Filename = Path
        End Sub


    End Class
#End Region

#Region "NodeRangeClass"
    ''' <summary>
    ''' Parses a node range once and answers membership queries against it. A range is a
    ''' comma-separated list of numbers, number-number spans, SUB.number or SUB.* items, optionally
    ''' SUB.a-b spans, and group names.
    ''' </summary>
    Public Class NodeRange
        ''' <summary>
        ''' When False, CheckRange ignores any submodel prefix on the node it is given and matches
        ''' on the number alone.
        ''' </summary>
        Public UseSubmodels As Boolean = True

        ReadOnly Property TextRange() As String
            Get
                Return RangeText
            End Get
        End Property
        ''' <summary>
        ''' Must run before CheckRange gives a selective answer, because it fills every array
        ''' CheckRange reads. The optional group collection is the only way group names are
        ''' recognised; without it a group name is treated like any other item.
        ''' </summary>
        Sub StoreRange(ByVal Range As String, Optional ByVal tarpGroups As tarpSession.tarpGroupCollection = Nothing)
            Dim StringSplit As String()
            Dim Tempnode As String
            Dim NumberOfItems As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim n As Integer
            Dim Numberoftimes As Byte
            Dim z As Byte
            Dim s As Integer
            Dim q As Integer
            Dim TempArray(0) As String
            Dim TempCount As Integer = 0
            Dim IsGroup As Boolean

            RangeText = Range

            ' A blank range becomes the wildcard in every array; CheckRange's binary-search path
            ' treats three "*" values in the first range column as a match for everything.
            If Range.Trim = "" Then
                ReDim Submodels(0)
                Submodels(0) = "*"
                ReDim Nodes(0)
                Nodes(0) = "*"
                ReDim NodesToCheck(0)
                NodesToCheck(0) = "*"
                ReDim RangesToCheck(2, 0)
                RangesToCheck(0, 0) = "*"
                RangesToCheck(1, 0) = "*"
                RangesToCheck(2, 0) = "*"
            Else
                ' The loop uses NumberOfItems as the item count after this call. Nodes and
                ' Submodels get room for two entries per item because a span stores a start and an
                ' end; all arrays are trimmed after the loop.
                StringSplit = ParseString(Range, ",", NumberOfItems, True)
                ReDim Submodels(NumberOfItems * 2)
                ReDim Nodes(NumberOfItems * 2)
                ReDim NodesToCheck(NumberOfItems)
                ReDim RangesToCheck(2, NumberOfItems)
                'Check for any dashes
                j = 0
                k = 0
                n = 0
                For i = 0 To NumberOfItems - 1
                    'Check if this is a group name first
                    IsGroup = False
                    If Not IsNothing(tarpGroups) Then
                        For s = 0 To tarpGroups.Count - 1
                            ' The group match ignores case, and the item is rewritten to the
                            ' group's own spelling so the later equality tests against GroupName
                            ' succeed.
                            If StringSplit(i).ToUpper = tarpGroups(s).GroupName.ToUpper Then
                                StringSplit(i) = tarpGroups(s).GroupName
                                IsGroup = True
                                Exit For
                            End If
                        Next
                    End If

                    ' A dash splits an item into start and end only when it is not a group, so
                    ' group names may contain dashes. Example: "10-20" gives Tempnode "10" on the
                    ' first pass and "20" on the second.
                    If StringSplit(i).IndexOf("-") <> -1 And Not IsGroup Then
                        Numberoftimes = 2
                        Tempnode = StringSplit(i).Substring(0, StringSplit(i).IndexOf("-"))
                    Else
                        Numberoftimes = 1
                        Tempnode = StringSplit(i)
                    End If

                    'Check if submodels are present

                    For z = 1 To Numberoftimes
                        If z = 2 Then Tempnode = StringSplit(i).Substring(StringSplit(i).IndexOf("-") + 1)
                        ' Plain numeric part. Trace "10-20": Submodels gets "*" twice, Nodes gets
                        ' ">=10" and "<=20", and range column n holds start "10", end "20",
                        ' submodel "*". A single "5" lands in Nodes and NodesToCheck and also
                        ' fills a range column with start "5" and no end.
                        If IsNumericPlus(Tempnode) Then
                            If z = 1 Then
                                Submodels(j) = "*"
                            Else
                                ' The end of a span reuses the submodel chosen for its start, so
                                ' the two entries always stay paired.
                                Submodels(j) = Submodels(j - 1)
                            End If
                            If Numberoftimes = 1 Then
                                Nodes(j) = Tempnode
                                NodesToCheck(k) = Tempnode
                                k += 1
                            End If
                            If z = 1 Then
                                If Numberoftimes = 2 Then Nodes(j) = ">=" & Tempnode
                                RangesToCheck(0, n) = Tempnode
                                RangesToCheck(2, n) = "*"
                                If Numberoftimes = 1 Then n += 1
                            ElseIf z = 2 Then
                                Nodes(j) = "<=" & Tempnode
                                RangesToCheck(1, n) = Tempnode
                                n += 1
                            End If
                            j += 1
                        ElseIf StringSplit(i).IndexOf(".") <> -1 And Not IsGroup Then
                            If z = 1 Then
                                Submodels(j) = Tempnode.Substring(0, Tempnode.IndexOf(".")).ToUpper
                            Else
                                Submodels(j) = Submodels(j - 1)
                            End If
                            Tempnode = Tempnode.Substring(Tempnode.IndexOf(".") + 1)
                            ' Anything after the dot other than a number or "*" aborts parsing:
                            ' RangeText becomes "Error" and Nodes and Submodels are reset to one
                            ' empty element, while NodesToCheck and RangesToCheck keep what was
                            ' filled so far.
                            If Not IsNumericPlus(Tempnode) And Tempnode <> "*" Then
                                MsgBox("Illegal value entered for NodeRange: " & Range)
                                RangeText = "Error"
                                ReDim Nodes(0)
                                ReDim Submodels(0)
                                Exit Sub
                            End If
                            If Numberoftimes = 1 Then
                                '2002 1.3.2 Chg
                                If IsNumericPlus(Tempnode) Then
                                    Nodes(j) = Tempnode
                                    ' Single submodel nodes go to the lookup list in "SUB.number"
                                    ' form, the same shape CheckRange builds for its binary
                                    ' search.
                                    NodesToCheck(k) = Submodels(j) & "." & Tempnode
                                    k += 1
                                    '2002 1.3.2 End Chg
                                ElseIf Tempnode = "*" Then
                                    ' "SUB.*" becomes a range entry from -1 up to the fixed upper
                                    ' bound, tagged with that submodel.
                                    Nodes(j) = "*"
                                    RangesToCheck(0, n) = "-1"
                                    RangesToCheck(1, n) = "99999999"
                                    RangesToCheck(2, n) = Submodels(j)
                                    n += 1
                                End If
                            ElseIf z = 1 Then
                                Nodes(j) = ">=" & Tempnode
                                RangesToCheck(0, n) = Tempnode
                                RangesToCheck(2, n) = Submodels(j)
                            ElseIf z = 2 Then
                                Nodes(j) = "<=" & Tempnode
                                RangesToCheck(1, n) = Tempnode
                                n += 1
                            End If
                            j += 1
                        ElseIf IsGroup Then
                            If Numberoftimes = 1 Then
                                Nodes(j) = Tempnode
                            End If
                            For s = 0 To tarpGroups.Count - 1
                                If Nodes(j) = tarpGroups(s).GroupName Then
                                    ' Group member arrays are read from index 1, so their upper
                                    ' bound equals the member count. Example: the first group with
                                    ' three members grows TempArray from one slot to four and
                                    ' fills slots 0 to 2.
                                    ReDim Preserve TempArray(TempArray.GetUpperBound(0) + tarpGroups(s).NodesInGroup.GetUpperBound(0))
                                    For q = 1 To tarpGroups(s).NodesInGroup.GetUpperBound(0)
                                        TempArray(TempCount) = tarpGroups(s).NodesInGroup(q)
                                        TempCount += 1
                                    Next
                                ElseIf tarpGroups(s).GroupLevel > 1 AndAlso Not IsNothing(tarpGroups(s).ParentGroup) AndAlso Nodes(j) = tarpGroups(s).ParentGroup Then
                                    'Level 1 group inside of this level 2 group
                                    ReDim Preserve TempArray(TempArray.GetUpperBound(0) + tarpGroups(s).NodesInGroup.GetUpperBound(0))
                                    For q = 1 To tarpGroups(s).NodesInGroup.GetUpperBound(0)
                                        TempArray(TempCount) = tarpGroups(s).NodesInGroup(q)
                                        TempCount += 1
                                    Next
                                ElseIf tarpGroups(s).GroupLevel > 2 AndAlso Not IsNothing(tarpGroups(s).ParentGroup) AndAlso Not IsNothing(tarpGroups(tarpGroups(s).ParentGroup)) AndAlso Nodes(j) = tarpGroups(tarpGroups(s).ParentGroup).ParentGroup Then
                                    'Level 1 or 2 group inside of this level 3 group
                                    ReDim Preserve TempArray(TempArray.GetUpperBound(0) + tarpGroups(s).NodesInGroup.GetUpperBound(0))
                                    For q = 1 To tarpGroups(s).NodesInGroup.GetUpperBound(0)
                                        TempArray(TempCount) = tarpGroups(s).NodesInGroup(q)
                                        TempCount += 1
                                    Next
                                ElseIf tarpGroups(s).GroupLevel > 3 AndAlso Not IsNothing(tarpGroups(s).ParentGroup) AndAlso Not IsNothing(tarpGroups(tarpGroups(s).ParentGroup)) AndAlso Not IsNothing(tarpGroups(tarpGroups(tarpGroups(s).ParentGroup).ParentGroup)) AndAlso Nodes(j) = tarpGroups(tarpGroups(tarpGroups(s).ParentGroup).ParentGroup).ParentGroup Then
                                    'Level 1, 2, or 3 group inside of this level 4 group
                                    ReDim Preserve TempArray(TempArray.GetUpperBound(0) + tarpGroups(s).NodesInGroup.GetUpperBound(0))
                                    For q = 1 To tarpGroups(s).NodesInGroup.GetUpperBound(0)
                                        TempArray(TempCount) = tarpGroups(s).NodesInGroup(q)
                                        TempCount += 1
                                    Next
                                ElseIf tarpGroups(s).GroupLevel > 4 AndAlso Not IsNothing(tarpGroups(s).ParentGroup) AndAlso Not IsNothing(tarpGroups(tarpGroups(s).ParentGroup)) AndAlso Not IsNothing(tarpGroups(tarpGroups(tarpGroups(s).ParentGroup).ParentGroup)) AndAlso Not IsNothing(tarpGroups(tarpGroups(tarpGroups(tarpGroups(s).ParentGroup).ParentGroup).ParentGroup)) AndAlso Nodes(j) = tarpGroups(tarpGroups(tarpGroups(tarpGroups(s).ParentGroup).ParentGroup).ParentGroup).ParentGroup Then
                                    'Level 1, 2, 3, or 4 group inside of this level 5 group
                                    ReDim Preserve TempArray(TempArray.GetUpperBound(0) + tarpGroups(s).NodesInGroup.GetUpperBound(0))
                                    For q = 1 To tarpGroups(s).NodesInGroup.GetUpperBound(0)
                                        TempArray(TempCount) = tarpGroups(s).NodesInGroup(q)
                                        TempCount += 1
                                    Next
                                End If
                            Next
                        End If
                    Next
                Next

                ' The trims drop unused slots; if k is 0 the lookup list becomes an empty array
                ' instead of keeping stale entries.
                ReDim Preserve Nodes(j - 1)
                ReDim Preserve Submodels(j - 1)
                ReDim Preserve NodesToCheck(k - 1)
                If TempCount > 0 Then
                    ReDim Preserve NodesToCheck(k + TempCount - 1)
                    For i = 0 To TempCount - 1
                        NodesToCheck(k + i) = TempArray(i)
                    Next
                    k += TempCount
                End If
                ' The lookup list is sorted ascending so CheckRange can binary-search it.
                QuickSort(NodesToCheck, 0, k - 1, True, CompareOptions.LongThenString, "Unknown", False)
            End If
        End Sub

        ''' <summary>
        ''' Returns True if CheckNode is inside the stored range. The number part is taken from the
        ''' whole node or from the text after the dot. UseBinSearch picks the
        ''' sorted-list-and-range-table search; otherwise the Nodes and Submodels arrays are scanned
        ''' in order.
        ''' </summary>
        Function CheckRange(ByVal CheckNode As String, Optional ByVal UseBinSearch As Boolean = True) As Boolean
            Dim i As Integer
            Dim NOfileNode As Long
            Dim TempSubmodel As String

            ' A Nothing node never matches.
            If IsNothing(CheckNode) Then Return False

            ' A Nothing RangeText also compares equal to "", so a NodeRange that never had
            ' StoreRange called accepts every node.
            If RangeText = "" Then Return True

            If UseSubmodels And Not IsNumericPlus(CheckNode) Then
                ' With submodels on, a non-numeric node needs a dot; otherwise the function ends
                ' with its default False. This test comes first, so a "(a;b)" name without a dot
                ' is rejected before the pattern check below.
                If CheckNode.IndexOf(".") = -1 Then Exit Function
                TempSubmodel = CheckNode.Substring(0, CheckNode.IndexOf("."))
            Else
                TempSubmodel = "*"
            End If

            If IsNumericPlus(CheckNode) Then
                NOfileNode = CInt(CheckNode)
            Else
                ' Names in parenthesised "(x;y)" form, with or without a leading minus, are always
                ' accepted.
                If CheckNode.ToString Like "(*;*)*" Or CheckNode.ToString Like "[-](*;*)*" Then Return True
                If CheckNode.IndexOf(".") <> -1 Then
                    NOfileNode = CInt(CheckNode.Substring(CheckNode.IndexOf(".") + 1))
                Else
                    Exit Function
                End If
            End If

            ' Default result is False; each branch below only switches it to True.
            If UseBinSearch Then
                CheckRange = False
                If RangesToCheck(0, 0) = "*" And RangesToCheck(1, 0) = "*" And RangesToCheck(2, 0) = "*" Then
                    CheckRange = True
                Else
                    Dim NodeName As String
                    'Check the node as is first
                    Dim NodeFound1 As Boolean
                    Dim NodeFound2 As Boolean
                    If UseSubmodels Then
                        ' The number is rebuilt from the Long, so "SUB.007" is searched as
                        ' "SUB.7", matching how StoreRange stored a "SUB.7" item.
                        NodeName = TempSubmodel & "." & NOfileNode.ToString.Trim
                        NodeFound1 = BinarySearch(NodeName, NodesToCheck, CompareOptions.Text, -1, 0, -1) <> -1
                    Else
                        NodeFound1 = False
                    End If
                    If NodeFound1 Then
                        CheckRange = True
                    Else
                        'Now check it without the submodel if we're not using submodels
                        If Not UseSubmodels Then
                            NodeName = NOfileNode.ToString.Trim
                            NodeFound2 = BinarySearch(NodeName, NodesToCheck, CompareOptions.Text, -1, 0, -1) <> -1
                        Else
                            NodeFound2 = False
                        End If
                        If NodeFound2 Then
                            CheckRange = True
                        Else
                            ' Falls back to the range table. Columns never filled have a Nothing
                            ' start and are skipped. Example: node "SUB.12" against column
                            ' ("10","20","SUB") passes 12 >= 10 and 12 <= 20.
                            For i = 0 To RangesToCheck.GetUpperBound(1)
                                If IsNothing(RangesToCheck(0, i)) Then Continue For
                                If TempSubmodel = RangesToCheck(2, i) Or RangesToCheck(2, i) = "*" Or UseSubmodels = False Then
                                    If NOfileNode >= RangesToCheck(0, i) And NOfileNode <= RangesToCheck(1, i) Then
                                        CheckRange = True
                                        Exit For
                                    ElseIf NOfileNode = RangesToCheck(0, i) Then
                                        CheckRange = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                ' Linear path over the parallel Nodes and Submodels arrays built by StoreRange.
                For i = 0 To UBound(Nodes)
                    If UseSubmodels Then
                        ' A numeric CheckNode carries submodel "*" and so passes against any
                        ' entry; otherwise the submodel must equal the stored one ignoring case,
                        ' be "*", or match it as a Like pattern.
                        If TempSubmodel = "*" Or TempSubmodel.ToUpper = Submodels(i).ToUpper Or Submodels(i) = "*" Or TempSubmodel.ToUpper Like Submodels(i).ToUpper Then
                            If Nodes(i).StartsWith(">=") Then
                                ' A ">=" entry is always followed by its "<=" partner, so both
                                ' bounds are read as a pair and i is stepped past the end entry.
                                If NOfileNode >= CInt(Nodes(i).Substring(2)) And NOfileNode <= CInt(Nodes(i + 1).Substring(2)) Then
                                    CheckRange = True
                                    Exit For
                                End If
                                i += 1
                            Else
                                If Nodes(i) = "*" Then
                                    CheckRange = True
                                    Exit For
                                Else
                                    If NOfileNode = CInt(Nodes(i)) Then
                                        CheckRange = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Without submodels the same pair-or-single test runs on every entry
                        ' regardless of its submodel.
                        If Nodes(i).StartsWith(">=") Then
                            If NOfileNode >= CInt(Nodes(i).Substring(2)) And NOfileNode <= CInt(Nodes(i + 1).Substring(2)) Then
                                CheckRange = True
                                Exit For
                            End If
                            i += 1
                        Else
                            If Nodes(i) = "*" Then
                                CheckRange = True
                                Exit For
                            Else
                                If NOfileNode = CInt(Nodes(i)) Then
                                    CheckRange = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End Function

        ''' <summary>
        ''' Raw range text as last given to StoreRange, or "Error" after a parse failure.
        ''' </summary>
        Dim RangeText As String
        ''' <summary>
        ''' Sorted single nodes, in "number" or "SUB.number" form, plus the members of any groups
        ''' named in the range.
        ''' </summary>
        Dim NodesToCheck() As String
        ''' <summary>
        ''' One column per span or single node: row 0 is the start, row 1 the end, row 2 the
        ''' submodel or "*".
        ''' </summary>
        Dim RangesToCheck(,) As String
        ''' <summary>
        ''' Single nodes, "*", or "&gt;=start" and "&lt;=end" pairs, kept in order and parallel to
        ''' Submodels.
        ''' </summary>
        Dim Nodes() As String
        ''' <summary>
        ''' Submodel for each Nodes entry, upper-case, or "*" when the item had none.
        ''' </summary>
        Dim Submodels() As String
    End Class

#End Region

#Region "MsgBoxThreadClass"
    ''' <summary>
    ''' Keeps one message and shows it from Display. Display takes no arguments, the shape a
    ''' ThreadStart delegate needs, with the text given through the constructor.
    ''' </summary>
    Public Class MsgBoxThread
        Public Msg As String

        Public Sub New(ByVal Message As String)
            Msg = Message
        End Sub

        Public Sub Display()
            MsgBox(Msg)
        End Sub
    End Class
#End Region

#Region "QuickSortClass"
    ''' <summary>
    ''' The caller sets the fields, including the inclusive index span First to Last, then calls
    ''' SortStringWithInteger. The optional arrays are reordered together with SortArray so rows
    ''' stay aligned.
    ''' </summary>
    Public Class QuickSortStringInteger
        Public SortArray() As String
        Public First As Integer
        Public Last As Integer
        Public SortAscending As Boolean
        Public SecondArray() As Integer
        Public CompareMethod As CompareOptions
        Public thirdarray As Object = Nothing
        Public fourtharray As Object = Nothing
        Public FifthArray As Object = Nothing
        Public SortIndexFor2D As Short = -1
        Public KeepIndexesTogether As Boolean = False
        ''' <summary>
        ''' Shown in the error message so a failed sort can be traced to its caller.
        ''' </summary>
        Public CallingFunction As String = "Unknown"

        Public Sub SortStringWithInteger()
            Dim Low As Integer
            Dim High As Integer

            Dim StringMidPoint As String
            Dim StringArrayItemBuffer As String
            Dim IntegerArrayItemBuffer As String
            Dim Arraycount As Byte = 0
            Dim SortingIntegerArray As Boolean
            Dim SortingThirdArray As Boolean
            Dim SortingFourthArray As Boolean
            Dim SortingFifthArray As Boolean

            Arraycount += 1
            On Error GoTo ErrHandle
            ' A one-element span is already sorted.
            If First = Last Then Return
            If SortArray.Length < 1 Then Return

            If Not IsNothing(SecondArray) Then SortingIntegerArray = True
            If Not IsNothing(thirdarray) Then SortingThirdArray = True
            If Not IsNothing(fourtharray) Then SortingFourthArray = True
            If Not IsNothing(FifthArray) Then SortingFifthArray = True

            ' Low and High scan inward from the span's ends toward the pivot.
            Low = First
            High = Last

            If SortIndexFor2D = -1 Then
                ' The pivot is the middle element's value, not its index, so later swaps do not
                ' change it. CInt rounds half to even: a span of 0 to 3 picks index 2, and 0 to 5
                ' also picks index 2.
                StringMidPoint = SortArray(CInt((First + Last) / 2))
            Else
            End If

            Do
                If SortIndexFor2D = -1 Then
                    If SortAscending Then
                        ' Ascending order skips elements already on the correct side: Low passes
                        ' values below the pivot and High passes values above it. Equal values
                        ' stop both scans and get swapped.
                        While CompareValues(SortArray(Low), StringMidPoint, "<", CompareMethod)
                            Low += 1
                            If Low > SortArray.GetUpperBound(0) Then Stop
                        End While

                        While CompareValues(SortArray(High), StringMidPoint, ">", CompareMethod)
                            High -= 1
                            If High < SortArray.GetLowerBound(0) Then Stop
                        End While
                    Else
                        ' Descending order uses the same scans with the comparisons reversed.
                        While CompareValues(SortArray(Low), StringMidPoint, ">", CompareMethod)
                            Low += 1
                        End While

                        While CompareValues(SortArray(High), StringMidPoint, "<", CompareMethod)
                            High -= 1
                        End While
                    End If
                Else

                End If

                ' When the scans have not crossed, the two out-of-place elements are exchanged and
                ' both indexes step past them.
                If Low <= High Then
                    If SortIndexFor2D = -1 Then
                        StringArrayItemBuffer = SortArray(Low)
                        SortArray(Low) = SortArray(High)
                        SortArray(High) = StringArrayItemBuffer
                        ' Every supplied parallel array gets the same Low and High swap, which
                        ' keeps each row aligned with its key in SortArray.
                        If SortingIntegerArray Then
                            IntegerArrayItemBuffer = SecondArray(Low)
                            SecondArray(Low) = SecondArray(High)
                            SecondArray(High) = IntegerArrayItemBuffer
                        End If
                        If SortingThirdArray Then
                            IntegerArrayItemBuffer = thirdarray(Low)
                            thirdarray(Low) = thirdarray(High)
                            thirdarray(High) = IntegerArrayItemBuffer
                        End If
                        If SortingFourthArray Then
                            IntegerArrayItemBuffer = fourtharray(Low)
                            fourtharray(Low) = fourtharray(High)
                            fourtharray(High) = IntegerArrayItemBuffer
                        End If
                        If SortingFifthArray Then
                            IntegerArrayItemBuffer = FifthArray(Low)
                            FifthArray(Low) = FifthArray(High)
                            FifthArray(High) = IntegerArrayItemBuffer
                        End If
                    Else

                    End If

                    Low += 1
                    High -= 1
                End If
            Loop Until Low > High

            ' After the scans cross, First to High holds values on the pivot's left side and Low
            ' to Last those on its right. Each side with more than one element is sorted by a
            ' fresh call carrying the same settings.
            If First < High Then
                QuickSort(SortArray, First, High, SortAscending, CompareMethod, SecondArray, thirdarray, fourtharray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
            End If

            If Low < Last Then
                QuickSort(SortArray, Low, Last, SortAscending, CompareMethod, SecondArray, thirdarray, fourtharray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
            End If

            Exit Sub

ErrHandle:

            ' When any index has passed the array's upper bound, the message shows the bound and
            ' all four indexes for tracing.
            If First > SortArray.GetUpperBound(0) Or Last > SortArray.GetUpperBound(0) Or Low > SortArray.GetUpperBound(0) Or High > SortArray.GetUpperBound(0) Then
                MsgBox(SortArray.GetUpperBound(0) & vbCrLf & "First:" & First & vbCrLf & "Last:" & Last & vbCrLf & "Low:" & Low & vbCrLf & "High:" & High & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
            Else
                ' Any other error shows its description, plus the caller's name when
                ' CallingFunction was set.
                MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact Example Software at support@vendor.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
            End If

        End Sub

    End Class
    Partial Public Class QuickSortString
        ''' <summary>
        ''' Same sort settings as QuickSortStringInteger, with only one parallel Integer array and
        ''' no third to fifth arrays or 2D options.
        ''' </summary>
        Public SortArray() As String
        Public First As Integer
        Public Last As Integer
        Public SortAscending As Boolean
        ''' <summary>
        ''' Integer values kept in the same order as SortArray.
        ''' </summary>
        Public SecondArray() As Integer
        Public CompareMethod As CompareOptions
        Public CallingFunction As String = "Unknown"
    End Class

#End Region

End Module
End Namespace
