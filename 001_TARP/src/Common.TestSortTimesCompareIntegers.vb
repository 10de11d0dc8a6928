' Reads a set of binary files from a results folder, builds a dotted "name.code" label for each
' tree entry, and times how long QuickSort and a sortedness check take on those labels. It shows
' both times in a message box. TestSortTimes drives the whole run. SIZES supplies the counts that
' size the arrays, RESULTSLIST fills parallel number and label arrays, and then either CONDTRE or
' NODTRE fills NodeList with labels and a category letter for each entry. CompareValues is a
' separate helper that compares two integers by numeric, length, dotted-text or comma-hierarchy
' rules, chosen by CompareOptions, and reports whether the named relation holds.
Imports System.Math
Imports System.IO
Imports System.Globalization
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Namespace TARP
Partial Module Common

    ''' <summary>
    ''' Runs one end-to-end timing test with fixed inputs: it reads the header, the results list and
    ''' one tree file in that order, then sorts and checks the labels, so each later step depends on
    ''' counts and arrays filled by the earlier ones.
    ''' </summary>
    Public Sub TestSortTimes()
        Dim fso As New FSO2
        On Error GoTo ErrHand

        ' Only the parent of this path is used, and every file below is opened from the folder
        ' that contains the SIZES entry, with doubled backslashes collapsed to one.
        Dim strDirectory As String = "C:\TARP\Customers\SampleCustomer\WFI_CSR\csr_TQG_TD.sav_csr\SIZES"
        Dim strOrderMethod As String = "G"
        Dim lngECT As Long ' No. of Element Code Types
        Dim lngNodes As Long
        Dim lngTimers As Long
        Dim lngNoeuds As Long ' No. of Masses (WFI_WFLibMLDefs.h: MaxNodes = 10000
        Dim lngEF As Long ' No of Elements
        Dim lngC As Long ' No. of constraints
        Dim lngR As Long ' No. of Restraints
        Dim lngTHL As Long ' Total History Count
        Dim lngNRL As Long ' No. of Results List
        Dim lngNDL As Long 'not used here
        Dim lngSSLength As Long

        Dim strParentFolder As String
        ' This is both the initial upper bound and the growth step for the results-list arrays.
        Const nbfilesHg As Long = 1000
        Dim ECx() As String
        Dim strRLNs() As String
        Dim lngRLNs() As Long
        Dim i As Long
        Dim lngECT1 As Long 'unique code values
        Dim lngNodes1 As Long
        Dim lngTimers1 As Long
        '<added 06/20/2011>
        Dim b_FileStream As FileStream
        Dim b_BinaryReader As BinaryReader
        Dim lngElCodeType As Long
        Dim lngNumElementCodes As Long
        Dim lngECHighestCode As Long
        Dim lngElementCodeLast As Long
        Dim lngNumElements As Long
        Dim lngNumConstraints As Long
        Dim lngNumRestraints As Long
        Dim lngMaxConstraintlines As Long
        Dim lngNumNodes As Long
        Dim lngNodeValue As Long
        Dim lngNumTimers As Long
        Dim lngResultsListRecord As Long
        Dim lngNumResultsList As Long
        Dim lngResultsListInfo As Double
        Dim lngNumDURecords As Long
        Dim lngUnitSetID As Long
        Dim lngNumSSRecords As Long
        Dim dblSizesValue As Double
        '</added 06/20/2011>

        strParentFolder = fso.GetParentFolderName(strDirectory)

        Dim FS As FileStream
        Dim BR As BinaryReader
        Dim lngCntr As Long
        Dim lngParentIdx As Long
        Dim lngKid As Long
        Dim lngSubTree As Long

        Dim strUnknown As String
        Dim lngNum As Long
        Dim lngIdx As Long
        Dim lngParseIdx As Long

        ' SIZES is a flat run of 64-bit integers with one Double in the 29th slot, and the values
        ' are read strictly in file order. Slots read into the same variable more than once only
        ' advance the position, so removing any read would shift every later field.
        FS = New FileStream((strParentFolder & "\" & "SIZES").Replace("\\", "\"), FileMode.Open)
        BR = New BinaryReader(FS)
        lngECT = BR.ReadInt64
        lngNodes = BR.ReadInt64
        lngTimers = BR.ReadInt64
        lngElCodeType = BR.ReadInt64 'leave for now
        lngElCodeType = BR.ReadInt64 'leave for now
        lngElCodeType = BR.ReadInt64 'leave for now
        lngElCodeType = BR.ReadInt64 'leave for now
        lngNoeuds = BR.ReadInt64
        lngEF = BR.ReadInt64
        lngC = BR.ReadInt64
        lngR = BR.ReadInt64
        lngSSLength = BR.ReadInt64
        lngSSLength = BR.ReadInt64
        lngTHL = BR.ReadInt64
        lngNRL = BR.ReadInt64
        lngNumElements = BR.ReadInt64
        lngElementCodeLast = BR.ReadInt64
        lngNumConstraints = BR.ReadInt64
        lngElCodeType = BR.ReadInt64
        lngNumRestraints = BR.ReadInt64
        lngECHighestCode = BR.ReadInt64
        lngMaxConstraintlines = BR.ReadInt64
        lngUnitSetID = BR.ReadInt64
        lngNumSSRecords = BR.ReadInt64
        lngNumNodes = BR.ReadInt64
        lngNodeValue = BR.ReadInt64
        lngNumTimers = BR.ReadInt64
        lngResultsListRecord = BR.ReadInt64
        dblSizesValue = BR.ReadDouble
        lngNumResultsList = BR.ReadInt64
        lngNumDURecords = BR.ReadInt64
        ' Slot 0 of ECx stays empty because both tree loops index element types from 1 to lngECT.
        ReDim ECx(0 To lngECT)

        BR.Close()
        FS.Close()
        ' Both arrays start with bounds 0 to nbfilesHg and are grown inside the loop as records
        ' arrive.
        ReDim lngRLNs(0 To nbfilesHg)
        ReDim strRLNs(0 To nbfilesHg)
        lngNum = 0

        FS = New FileStream((strParentFolder & "\" & "RESULTSLIST").Replace("\\", "\"), FileMode.Open)
        BR = New BinaryReader(FS)
        'Always skip first row
        FS.Position = 0
        ' The leading Int64 of RESULTSLIST is consumed and not used.
        lngResultsListInfo = BR.ReadInt64 'lngStartTime (howLoadcases)
        While FS.Position < FS.Length
            ' Each record is 72 bytes: an Int64 number, a Double kept as text, then seven Int64
            ' fields, of which only the fourth (part type) is tested. A truncated last record
            ' raises an end-of-stream error, which jumps to ErrHand.
            lngRLNs(lngNum) = BR.ReadInt64
            strRLNs(lngNum) = BR.ReadDouble.ToString
            lngResultsListInfo = BR.ReadInt64 'lngStartTime (howLoadcases)
            lngResultsListInfo = BR.ReadInt64 'lngTimeOffset (howLoadcases)
            lngResultsListInfo = BR.ReadInt64 'lngNodeTemp (howLoadcases) -- is not in prior versions of wide
            lngResultsListInfo = BR.ReadInt64 'lngPartType (howLoadcases) --not used
            ' A part type below 2 replaces the Double's text with "SS". For example, part type 1
            ' gives "SS", while part type 3 keeps the number's text.
            If lngResultsListInfo < 2 Then strRLNs(lngNum) = "SS"
            lngResultsListInfo = BR.ReadInt64 'lngTransType
            lngResultsListInfo = BR.ReadInt64 'lngDetailType
            lngResultsListInfo = BR.ReadInt64 'lngArcType
            lngNum = lngNum + 1
            ' lngNum is now the count of records read. Once it passes the upper bound, both arrays
            ' grow by another nbfilesHg slots: with a step of 1000, the first growth happens after
            ' record 1001 and gives bounds 0 to 2001.
            If lngNum > strRLNs.GetUpperBound(0) Then
                ReDim Preserve strRLNs(0 To lngNum + nbfilesHg)
                ReDim Preserve lngRLNs(0 To lngNum + nbfilesHg)
            End If
            If lngNum > lngRLNs.GetUpperBound(0) Then
                ReDim Preserve lngRLNs(0 To lngNum + nbfilesHg)
            End If
        End While
        ' Trimming to lngNum - 1 leaves exactly the records read, and lngNum is later recomputed
        ' from this bound.
        ReDim Preserve strRLNs(0 To lngNum - 1)
        ReDim Preserve lngRLNs(0 To lngNum - 1)
        BR.Close()
        FS.Close()

        Dim strNodes() As String
        Dim LRList() As String
        Dim LRListx() As String
        Dim lngEC() As Long
        Dim lngNumEl() As Long
        Dim lngECx() As Long
        Dim lngNumElx() As Long
        Dim lngNodeCodeHi_Array() As Long
        Dim lngNodCode_Hist() As Long
        Dim lngNodeCodeHier() As Long
        Dim lngNodeCodeTemp() As Long

        ' strOrderMethod picks the tree file: "G" reads CONDTRE with L/R labels, and any other
        ' value reads NODTRE with D/A/H/B labels.
        If strOrderMethod = "G" Then
            FS = New FileStream((strParentFolder & "\" & "CONDTRE").Replace("\\", "\"), FileMode.Open)
            BR = New BinaryReader(FS)

            lngCntr = 0
            ' NodeList gets lngEF slots from SIZES. The counts stored in CONDTRE must not add up
            ' to more than that, or a write at the running offset goes out of range and jumps to
            ' ErrHand.
            ReDim NodeList(0 To lngEF - 1)

            ReDim lngEC(0 To lngEF)
            ReDim lngNumEl(0 To lngEF)
            ReDim lngECx(0 To lngECT)
            ReDim lngNumElx(0 To lngECT)

            ReDim LRList(0 To lngEF - 1)
            ReDim LRListx(0 To lngEF - 1)

            FS.Position = 0
            ' The leading Int64 is read as a version word and is not checked.
            lngResultsListInfo = BR.ReadInt64 'version

            Do While FS.Position < FS.Length
                ' Each pass of the outer Do reads up to lngECT element-type blocks, and the Do
                ' repeats until the stream ends. lngCntr keeps running across passes, so later
                ' passes append after earlier ones.
                For lngIdx = 1 To lngECT
                    ECx(lngIdx) = New String(BR.ReadChars(32)) 'ele name
                    ECx(lngIdx) = ECx(lngIdx).Trim
                    ' A blank 32-character name ends the current pass before any counts are read
                    ' for it.
                    If ECx(lngIdx) = "" Then Exit For
                    lngECx(lngIdx) = BR.ReadInt64 'start of el codes
                    lngNumElx(lngIdx) = BR.ReadInt64

                    'accumulate to combine reading .Ends later

                    For lngParentIdx = 1 To lngECx(lngIdx) + lngNumElx(lngIdx)
                        ' Each entry is four Int64 values, and the first becomes the label suffix.
                        ' For example, type "BEAM" with code 17 gives "BEAM.17", stored at
                        ' position lngCntr + lngParentIdx - 1.
                        NodeList(lngParentIdx + lngCntr - 1) = ECx(lngIdx) & "." & BR.ReadInt64.ToString
                        ' Dropping the minus sign makes a negative code label the same as its
                        ' positive one: "BEAM.-17" becomes "BEAM.17".
                        NodeList(lngParentIdx + lngCntr - 1) = NodeList(lngParentIdx + lngCntr - 1).Replace(".-", ".")
                        LRListx(lngParentIdx + lngCntr - 1) = NodeList(lngParentIdx + lngCntr - 1)
                        ' Entries within the first count are marked "L" and the rest "R". With
                        ' counts 2 and 1, entries 1 and 2 are L and entry 3 is R.
                        If lngParentIdx < lngECx(lngIdx) + 1 Then
                            LRList(lngParentIdx + lngCntr - 1) = "L"
                        Else
                            LRList(lngParentIdx + lngCntr - 1) = "R"
                        End If
                        ' The second Int64 of the entry is skipped, and the third and fourth are
                        ' kept in lngEC and lngNumEl at the same position as the label.
                        lngResultsListInfo = BR.ReadInt64
                        lngEC(lngParentIdx + lngCntr - 1) = BR.ReadInt64
                        lngNumEl(lngParentIdx + lngCntr - 1) = BR.ReadInt64
                    Next lngParentIdx
                    ' Advancing by both counts places the next type's entries directly after this
                    ' type's.
                    lngCntr = lngCntr + (lngECx(lngIdx) + lngNumElx(lngIdx))
                Next lngIdx
            Loop

            BR.Close()
            FS.Close()

        Else
            ' In NODTRE, each block has four counts after the name, and each entry is two Int64
            ' values: the code and one skipped value. Here NodeList is sized by lngNoeuds from
            ' SIZES instead of lngEF.
            FS = New FileStream((strParentFolder & "\" & "NODTRE").Replace("\\", "\"), FileMode.Open)
            BR = New BinaryReader(FS)
            ReDim NodeList(0 To lngNoeuds - 1)

            ReDim lngNodeCodeHi_Array(0 To lngECT)
            ReDim lngNodCode_Hist(0 To lngECT)
            ReDim lngNodeCodeHier(0 To lngECT)
            ReDim lngNodeCodeTemp(0 To lngECT)

            ReDim LRList(0 To lngNoeuds - 1)
            ReDim LRListx(0 To lngNoeuds - 1)
            lngCntr = 0

            FS.Position = 0
            lngResultsListInfo = BR.ReadInt64 'version

            Do While FS.Position < FS.Length
                For lngIdx = 1 To lngECT
                    ECx(lngIdx) = New String(BR.ReadChars(32)) 'ele name
                    ECx(lngIdx) = ECx(lngIdx).Trim
                    lngNodeCodeHi_Array(lngIdx) = BR.ReadInt64
                    lngNodCode_Hist(lngIdx) = BR.ReadInt64
                    lngNodeCodeHier(lngIdx) = BR.ReadInt64
                    lngNodeCodeTemp(lngIdx) = BR.ReadInt64

                    'accumulate to combine reading .Ends later

                    For lngParentIdx = 1 To lngNodeCodeHi_Array(lngIdx) + lngNodCode_Hist(lngIdx) + lngNodeCodeTemp(lngIdx) + lngNodeCodeHier(lngIdx)
                        NodeList(lngParentIdx + lngCntr - 1) = ECx(lngIdx) & "." & BR.ReadInt64.ToString

                        LRListx(lngParentIdx + lngCntr - 1) = NodeList(lngParentIdx + lngCntr - 1)

                        'parse node tree by type at this point if you want to start using nodtre
                        If lngParentIdx < lngNodeCodeHi_Array(lngIdx) + 1 Then
                            ' Categories follow the count order Hi, Hist, Hier, Temp. With counts
                            ' 2, 1, 1 and 3, entries 1 and 2 are D, entry 3 is A, entry 4 is H,
                            ' and entries 5 to 7 are B.
                            LRList(lngParentIdx + lngCntr - 1) = "D" 'DOF
                        ElseIf lngParentIdx < lngNodeCodeHi_Array(lngIdx) + lngNodCode_Hist(lngIdx) + 1 Then
                            LRList(lngParentIdx + lngCntr - 1) = "A" 'load
                        ElseIf lngParentIdx < lngNodeCodeHi_Array(lngIdx) + lngNodCode_Hist(lngIdx) + lngNodeCodeHier(lngIdx) + 1 Then
                            LRList(lngParentIdx + lngCntr - 1) = "H" 'hierachy code
                        Else
                            LRList(lngParentIdx + lngCntr - 1) = "B" 'temp
                        End If

                        lngResultsListInfo = BR.ReadInt64
                    Next lngParentIdx
                    ' This sum adds the same four counts as the loop bound, so entries stay
                    ' contiguous across types.
                    lngCntr = lngCntr + (lngNodeCodeHi_Array(lngIdx) + lngNodCode_Hist(lngIdx) + lngNodeCodeTemp(lngIdx) + lngNodeCodeHier(lngIdx))
                Next lngIdx
            Loop

            BR.Close()
            FS.Close()
        End If

        ' Both counts are taken from the arrays actually filled, not from the SIZES header.
        lngNum = strRLNs.GetUpperBound(0) + 1
        lngNoeuds = NodeList.GetUpperBound(0) + 1

        ' Four copies of the labels are made, but only RLlngString is sorted and checked below.
        Dim RLlngString(0 To NodeList.GetUpperBound(0)) As String
        Dim RLlngSorted(0 To NodeList.GetUpperBound(0)) As String
        Dim RLlngSortedMatrix(0 To NodeList.GetUpperBound(0)) As String
        Dim RLlngStringLength(0 To NodeList.GetUpperBound(0)) As String

        Dim StartQuickSort As String = ""

        For lngParentIdx = 0 To NodeList.GetUpperBound(0)
            RLlngString(lngParentIdx) = NodeList(lngParentIdx)
            RLlngSorted(lngParentIdx) = NodeList(lngParentIdx)
            RLlngSortedMatrix(lngParentIdx) = NodeList(lngParentIdx)
            RLlngStringLength(lngParentIdx) = NodeList(lngParentIdx)
        Next

        StartQuickSort = "StartQuickSort:" & Now.ToString

        ' The stopwatch times only the QuickSort call, while the Now readings bracket it as
        ' wall-clock times for the message.
        Dim watch As New Stopwatch()
        Stopwatch.StartNew()
        watch.Start()
        ' RLlngString is sorted in place over its full range using the LongThenString comparison,
        ' with the remaining arguments passed as literals.
        QuickSort(RLlngString, 0, RLlngString.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", True)
        watch.Stop()
        StartQuickSort = StartQuickSort & vbCrLf & "End Quicksort:" & Now.ToString
        ' Elapsed milliseconds are divided by 1000 to give seconds, so 1534 ms is reported as
        ' "1.534 s for QuickSort".
        StartQuickSort = StartQuickSort & vbCrLf & CType(watch.ElapsedMilliseconds / 1000, String) & " s for QuickSort"

        Dim watch2 As New Stopwatch()
        Dim SortDetail2 As Boolean
        Dim CheckIfSort As CheckIfSorted

        Stopwatch.StartNew()
        watch2.Start()
        watch2.Restart()
        ' The check runs on the array QuickSort just produced, using the same ascending order and
        ' comparison option. Its result therefore shows whether the sorted output agrees with the
        ' checker.
        CheckIfSort = New CheckIfSorted
        CheckIfSort.SortAscending = True
        CheckIfSort.StringArray = RLlngString
        CheckIfSort.CompareOption = CompareOptions.LongThenString
        SortDetail2 = CType(CheckIfSort.CheckIfSorted(), Boolean)
        watch2.Stop()
        StartQuickSort = StartQuickSort & vbCrLf & CType(watch2.ElapsedMilliseconds / 1000, String) & " s for Sort Check:" & SortDetail2.ToString

        ' The message lists the start and end times of the sort, then both stopwatch durations and
        ' the check result.
        MsgBox(StartQuickSort)
        Exit Sub

' Any failure after On Error lands here, including a missing file, a short read or an index out of
' range. The current reader and stream are closed before leaving.
ErrHand:
        If Err.Number > 0 Then
            MsgBox("Error Reading C&R CSR directory...")
        End If
        If Not BR Is Nothing Then BR.Close()
        If Not FS Is Nothing Then FS.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns whether Value1 and Value2 satisfy the relation named in CompareType, which accepts
    ''' symbols or letter codes (GT, LT, GE, LE, EQ, NE, and also !=). Any other text gives False,
    ''' and equal inputs are decided before CompareMethod is looked at.
    ''' </summary>
    Public Function CompareValues(ByVal Value1 As Integer, ByVal Value2 As Integer, ByRef CompareType As String, ByRef CompareMethod As CompareOptions) As Boolean
        Dim blnMatch As Boolean
        Dim Node1Index As Integer
        Dim Node2Index As Integer
        Dim x As Integer, y As Integer, z As Integer
        Dim strSub1 As String, strSub2 As String
        Dim a As Integer, b As Integer
        Dim value1Array As Object, Value2Array As Object

        If Value1 = Value2 Then ' if exact match, the only True option is if compare type is "=" (ignore ">=","<=")
            ' Equal values satisfy only the inclusive relations, so "<>", "<" and ">" all return
            ' False here.
            If CompareType = "=" Or CompareType = ">=" Or CompareType = "<=" Or CompareType = "EQ" Or CompareType = "GE" Or CompareType = "LE" Then
                CompareValues = True
            Else
                CompareValues = False
            End If
        Else ' if inexact match, look for the first instance where they differ (or reach end of strings)
            ' numerically, compare items here and assign sort value
            ' for strings, compare strings here and assign sort value
            ' but only if the strings are numbers

            If IsNumericPlus(CType(Value1, String)) And IsNumericPlus(CType(Value2, String)) And CompareMethod = CompareOptions.LongThenString Or CompareMethod = CompareOptions.StringLength Then

                ' This branch is entered as (both numeric And LongThenString) Or StringLength,
                ' because And binds tighter than Or. StringLength compares digit counts: 7 against
                ' 12 becomes 1 against 2, so "<" is True, while 12 against 34 becomes 2 against 2,
                ' so "=" is True even though the values differ.
                If CompareMethod = CompareOptions.StringLength Then
                    Value1 = Len(CType(Value1, String))
                    Value2 = Len(CType(Value2, String))
                Else
                    ' The other methods that reach this branch compare the values themselves, so 5
                    ' against 3 gives True for "GT".
                    Value1 = CType(Value1, Long)
                    Value2 = CType(Value2, Long)
                End If

                CompareValues = False

                If (CompareType = ">" Or CompareType = "GT") And Value1 > Value2 Then
                    CompareValues = True
                ElseIf (CompareType = "<" Or CompareType = "LT") And Value1 < Value2 Then
                    CompareValues = True
                ElseIf (CompareType = ">=" Or CompareType = "GE") And Value1 >= Value2 Then
                    CompareValues = True
                ElseIf (CompareType = "<=" Or CompareType = "LE") And Value1 <= Value2 Then
                    CompareValues = True
                ElseIf (CompareType = "=" Or CompareType = "EQ") And Value1 = Value2 Then
                    CompareValues = True
                ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And Value1 <> Value2 Then
                    CompareValues = True
                End If

            ElseIf CompareMethod = CompareOptions.LongThenString Then
                ' In the text branch, if both values contain a dot, the parts before it are
                ' compared ignoring case; when they match, the parts after it decide numerically.
                ' Otherwise a text comparison decides.
                Dim strItem As String, strItem2 As String, lngItem As Integer, lngItem2 As Integer
                lngItem = 0
                lngItem2 = 0

                If IsNothing(Value1) Or IsNothing(Value2) Then
                    z = StrComp(Value2, Value1)
                ElseIf Not (Value2.ToString.IndexOf(".") = -1) And Not (Value1.ToString.IndexOf(".") = -1) Then
                    strItem = Value1.ToString.Substring(0, Value1.ToString.IndexOf("."))
                    strItem2 = Value2.ToString.Substring(0, Value2.ToString.IndexOf("."))
                    If strItem.ToUpper = strItem2.ToUpper Then
                        ' The suffixes are converted to Integer, so "A.10" against "A.9" compares
                        ' 10 with 9 and is greater, whereas as text "10" would sort before "9".
                        lngItem = Value1.ToString.Substring(Value1.ToString.IndexOf(".") + 1)
                        lngItem2 = Value2.ToString.Substring(Value2.ToString.IndexOf(".") + 1)

                        CompareValues = False

                        If (CompareType = ">" Or CompareType = "GT") And lngItem > lngItem2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<" Or CompareType = "LT") And lngItem < lngItem2 Then
                            CompareValues = True
                        ElseIf (CompareType = ">=" Or CompareType = "GE") And lngItem >= lngItem2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<=" Or CompareType = "LE") And lngItem <= lngItem2 Then
                            CompareValues = True
                        ElseIf (CompareType = "=" Or CompareType = "EQ") And lngItem = lngItem2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And lngItem <> lngItem2 Then
                            CompareValues = True
                        End If
                    Else
                        ' StrComp takes Value2 first, so z is -1 when Value1 sorts after Value2 as
                        ' text and 1 when it sorts before.
                        z = StrComp(Value2, Value1)
                    End If

                Else
                    z = StrComp(Value2, Value1)
                End If

                ' The text result z is used only when neither suffix was set to a nonzero number,
                ' so dotted values with matching prefixes skip this block unless both suffixes are
                ' 0.
                If lngItem = 0 And lngItem2 = 0 Then
                    CompareValues = False
                    ' Because StrComp's arguments are reversed, ">" holds on z = -1 and "<" on z =
                    ' 1. For example, Value1 "B" against Value2 "A" gives z = -1, so "GT" is True.
                    If (CompareType = ">" Or CompareType = "GT") And z = -1 Then
                        CompareValues = True
                    ElseIf (CompareType = "<" Or CompareType = "LT") And z = 1 Then
                        CompareValues = True
                    ElseIf (CompareType = ">=" Or CompareType = "GE") And z <= 0 Then
                        CompareValues = True
                    ElseIf (CompareType = "<=" Or CompareType = "LE") And z >= 0 Then
                        CompareValues = True
                    ElseIf (CompareType = "=" Or CompareType = "EQ") And z = 0 Then
                        CompareValues = True
                    ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And z <> 0 Then
                        CompareValues = True
                    End If
                End If
            ElseIf CompareMethod = CompareOptions.CommaSeparatedHeirarchy Then

                ' Both values are split on commas and compared part by part over the shorter part
                ' count, and the first unequal part decides. For example, "1,3" against "1,2"
                ' gives True for ">" at the second part.
                value1Array = ParseString(CType(Value1, String), ",", Node1Index, True)
                Value2Array = ParseString(CType(Value2, String), ",", Node2Index, True)
                ' below works the same in VB but not VBA
                For x = 1 To CType(IIf((Node1Index > Node2Index), Node2Index, Node1Index), Integer)
                    ' Each part is converted through Double into the Integer parameters, so any
                    ' fractional part is rounded before comparing.
                    Value1 = CType(value1Array(x - 1), Double)
                    Value2 = CType(Value2Array(x - 1), Double)
                    ' if index is not 0, return immediately on inequality
                    'if very first index, need to compare all of these


                    If Value1 <> Value2 Then


                        CompareValues = False


                        If (CompareType = ">=" Or CompareType = "GE") And Value1 >= Value2 Then
                            CompareValues = True
                        ElseIf (CompareType = ">" Or CompareType = "GT") And Value1 > Value2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<=" Or CompareType = "LE") And Value1 <= Value2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<" Or CompareType = "LT") And Value1 < Value2 Then
                            CompareValues = True
                        ElseIf (CompareType = "=" Or CompareType = "EQ") And Value1 = Value2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And Value1 <> Value2 Then
                            CompareValues = True
                        End If

                        ' Leaving here stops at the first unequal part, so later parts never
                        ' affect the result.
                        Exit Function
                    Else
                        ' If all shared parts match, the result after the loop is True when the
                        ' first value has no more parts than the second, and it is then negated
                        ' for any CompareType containing "<". So "1,2" against "1,2,3" gives True
                        ' for ">" and "=", but False for "<", "<=" and "<>".
                        CompareValues = False
                    End If
                Next x

                ' Exit for loop used to avoid this exit on first inequality
                '<Added 8/19/2010>
                ' something else is different
                ' evaluate the comparison and return
                ' one more thing - even if they don't differ, compare lengths

                CompareValues = CType(IIf((Node1Index > Node2Index), False, True), Boolean)
                ' here's the thing, they can all be different.  Only do this compare below
                'if comparetype is not =
                'if comparetype is = and values are not equal in the for loop above, no match
                ' so that is already evaluated.  So nothing needs to happen here

                If CompareType Like "*<*" Then
                    ' evaluate the comparison and return need to compare lengths
                    CompareValues = Not (CompareValues)
                End If
                '</Added 8/19/2010>


            End If
        End If
    End Function

End Module
End Namespace
