Option Strict Off
Option Explicit On

Imports OPENTDv63.data_structures
Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Namespace TARP
Partial Public Module Common
    '************************************************************************************
    Public thermal_model_no_conds As Integer
    Public text_editor_loc As Object
    Public file_loc As Object
    Public cur_ini As ini_info
    Public thermal_ini_loc As String
    Public timed_ok As Boolean
    Public msgbox_duration As Integer
    ''' <summary>
    ''' Must be True together with QuickSort's TestForLargeSortedBlock argument for the sorted-run
    ''' shortcut to be tried.
    ''' </summary>
    Public GlobalTestForLarge As Boolean = True
    '************************************************************************************
    '* ParseString takes an input string and parses based on the value specified
    '* by Separator o return an array that represents each parsed piece of the string
    '* Separator is Variant and can take the following forms
    '*  Single Byte valued between 0-255
    '*      Single Integer valued fixed width specifier between 0-32767
    '*      Single Long valued fixed with specifier between 0 - 2 Billion
    '*  An Array of Bytes specifying fixed width field widths between 0-32767
    '*  An Array of Strings specifing different delimiters
    '**************************
    '*  CALL PARAMETERS
    '* Separator may be one of the following
    '*      Byte Field Width Indicator
    '*      Integer Field Width Indicator (absolute value of parameter w/0<value<32768
    '*      Long Integer Field Width Indicator (absolute value of parameter w/0<value<2 Billion
    '*      Array of Byte Fixed lenght field widths (sum of field widths should total input string width)
    '*      Array of Strings different patterns used to indicate break in string
    '*               These strings may be of different types
    '*          If two different patterns are found next to each other in the string
    '*          an empty item is returned between them
    '*          InputStr must match case of string array elements
    '*
    '* TrimValue indicates that the return items have leading and trailing blanks 
    '*          removed - otherwise leading and trailing blanks are maintained
    '*
    '* NoEntries is the number of indentified fields are ultimately identified in
    '* the InputStr per the Separator
    '*************************
    '* RETURN VALUE
    '* An array containing the parsed value of the input string
    '*
    '* Errors are returned as null value or -1 assigned to NoEntries
    '********************************************************************************************

    Public Function ParseString(ByRef InputStr As String, ByVal Separator As Object,
                                ByRef NoEntries As Integer, Optional ByRef TrimValues As Boolean = True) As String()
        Dim SepLen As Short : Dim OutputArr() As String : Dim NextLoc As Integer
        'loop variables
        Dim CurEntry As Integer, CurChar As Integer, NextChar As String, CurSeparator As Integer

        If Not IsArray(Separator) Then
            'if not an array, then can only be integer or long
            If TypeName(Separator) = "Byte" Or TypeName(Separator) = "Integer" _
                    Or TypeName(Separator) = "Long" Then
                SepLen = CShort(Separator)
                ' The count rounds up so a short final piece is kept. A length of 10 with width 4
                ' gives 2 + 1 = 3 fields of 4, 4 and 2 characters. The width is the divisor, so
                ' zero cannot be used.
                NoEntries = (Len(InputStr) \ SepLen) + CInt(IIf(Len(InputStr) Mod SepLen <> 0, 1, 0))
                ReDim OutputArr(0 To NoEntries - 1) 'pick up any remaining non delimited text
                For CurEntry = 0 To NoEntries - 1
                    OutputArr(CurEntry) = Mid(InputStr, CurEntry * SepLen + 1, SepLen)
                    If TrimValues Then OutputArr(CurEntry) = Trim(OutputArr(CurEntry))
                Next
                ParseString = OutputArr
            ElseIf TypeName(Separator) = "String" Then
                'do theparsing here all at once because it has to be faster
                OutputArr = Split(InputStr, Separator.ToString)
                NoEntries = UBound(OutputArr) + 1
                If TrimValues Then
                    For CurEntry = 0 To NoEntries - 1
                        OutputArr(CurEntry) = Trim(OutputArr(CurEntry))
                    Next
                End If
                ParseString = OutputArr
            Else
                MsgBox("Illegal delimiter type entered")
                ParseString = Nothing : NoEntries = -1
            End If
        Else
            'It is an array -
            'It can be fixed width - byte, integer or long value in element zero
            'or it can be string values indicating multicharacter delimiters
            If TypeName(Separator(0)) = "Byte" Or TypeName(Separator(0)) = "Integer" _
            Or TypeName(Separator(0)) = "Long" Then
                NoEntries = UBound(Separator) + 1 'how many elements will be extracted
                ReDim OutputArr(0 To NoEntries - 1)
                NextLoc = 1
                'dimension array to maximum possible extractions
                'array containing field width data
                For CurEntry = 0 To NoEntries - 1
                    If Not IsNumericPlus(CStr(Separator(CurEntry))) Then
                        MsgBox("Illegal value entered in Field Width Array")
                        ParseString = Nothing : NoEntries = -1 : Exit Function
                    End If
                    ' Mid returns a shorter or empty field once NextLoc passes the end of
                    ' InputStr. Fields in this branch are never trimmed, whatever TrimValues says.
                    OutputArr(CurEntry) = Mid(InputStr, NextLoc, CShort(Separator(CurEntry)))
                    NextLoc += Separator(CurEntry)
                Next
                ParseString = OutputArr
            ElseIf TypeName(Separator(0)) = "String" Then
                'It is and array of delimiters concatenated together
                ReDim OutputArr(0 To 20)
                NextLoc = 1
                NoEntries = 0
                For CurChar = 1 To Len(InputStr)     'loop thru entire string to be parsed
                    NextChar = Mid(InputStr, CurChar, 1)
                    ' Growing before each character keeps index NoEntries valid for both the
                    ' delimiter case and the last-field case.
                    If NoEntries > UBound(OutputArr) Then ReDim Preserve OutputArr(NoEntries + 20)
                    For CurSeparator = 0 To UBound(Separator) 'test for each separator
                        If TypeName(Separator(CurSeparator)) = "String" Then
                            ' Each delimiter is compared with one character, so only
                            ' single-character delimiters can match in this branch.
                            If NextChar = Separator(CurSeparator) Then
                                'found
                                OutputArr(NoEntries) = Mid(InputStr, NextLoc, CurChar - NextLoc)
                                If TrimValues Then OutputArr(NoEntries) = Trim(OutputArr(NoEntries))
                                NextLoc = CurChar + 1
                                NoEntries = NoEntries + 1
                                GoTo Next_Char
                            ElseIf CurChar = Len(InputStr) Then
                                'last entry is left out because no separator was found
                                'at the end of the InputStr
                                OutputArr(NoEntries) = Mid(InputStr, NextLoc, CurChar - NextLoc + 1)
                                If TrimValues Then OutputArr(NoEntries) = Trim(OutputArr(NoEntries))
                                'Note You do not increment NoEntries when you find the last entry
                            End If
                        End If
                    Next
Next_Char:
                Next
                'resize array to true size
                ReDim Preserve OutputArr(NoEntries)
                ParseString = OutputArr
            End If
        End If
End_Of_Sub:
    End Function

    '***************************************************************************************
    '* ReplaceString replaces all instances of Find with all instances of ReplaceWith in inputstr
    '*****************************
    '* CALL PARAMETERS
    '* InputStr - String variable acting as input output for function
    '* Find - string variable to be searched for occurrance (Case sensitive)
    '* ReplaceWith - string value that acts as replacement for found value
    '*****************************
    '* RETURN VALUE
    '* Returns InputStr with all instances of find replaced with replacewith string
    '***************************************************************************************
    Public Function ReplaceString(ByRef InputStr As String, ByVal Find As String, ByVal ReplaceWith As String) As String
        If Not IsArray(Find) Then
            If TypeName(Find) <> "String" Then
                MsgBox("Only string expressions are valid for the Find parameter") : Return Nothing
            End If
        End If
        If Not IsArray(ReplaceWith) Then
            If TypeName(ReplaceWith) <> "String" Then
                MsgBox("Only string expressions are valid for the ReplaceWith parameter") : Return Nothing
            End If
        End If
        ReplaceString = InputStr
        ' Replace compares case-sensitively by default. InputStr itself is not changed.
        ReplaceString = Replace(ReplaceString, Find, ReplaceWith)
    End Function
    '***************************************************************************************
    '* ReplaceString replaces all instances of Find with all instances of ReplaceWith in inputstr
    '*****************************
    '* CALL PARAMETERS
    '* InputStr - String variable acting as input output for function
    '* Find - string array containing all values to be searched for occurrances (Case sensitive)
    '*      The Find array must be the same dimensions as the ReplaceWith array and
    '*      with corresponding string values in each of their respective array elements
    '* ReplaceWith - string array containing all string value to be replaced as replacement for found values
    '*      The Find array must be the same dimensions as the ReplaceWith array and
    '*      with corresponding string values in each of their respective array elements
    
    '*****************************
    '* RETURN VALUE
    '* Returns InputStr with all instances of find replaced with replacewith string
    '***************************************************************************************
    Public Function ReplaceString(ByRef InputStr As String, ByVal Find() As String, ByVal ReplaceWith() As String) As String
        If Not IsArray(Find) Then
            If TypeName(Find) <> "String" Then
                MsgBox("Only string expressions are valid for the Find parameter") : Return Nothing
            End If
        End If
        If Not IsArray(ReplaceWith) Then
            If TypeName(ReplaceWith) <> "String" Then
                MsgBox("Only string expressions are valid for the ReplaceWith parameter") : Return Nothing
            End If
        End If
        If UBound(ReplaceWith) <> UBound(Find) Then
            MsgBox("The Find array and the ReplaceWith array must have the same dimensions")
        Else
            Dim CurPair As Integer
            ReplaceString = InputStr
            ' Pairs are applied in order, so a later Find can match text inserted by an earlier
            ' ReplaceWith. Unequal bounds return Nothing.
            For CurPair = 0 To UBound(Find)
                ReplaceString = Replace(ReplaceString, Find(CurPair), ReplaceWith(CurPair))
            Next
        End If
    End Function

    '************************************************************************************************
    '* The ReplaceRegister function searches an inputstring for the Registerstr
    '* bounded by the delimiters listed below (case insensitive).
    '* When found it is replaced with the value contained in REGISTERVALUE
    '*************************
    '* CALL PARAMETERS
    '* Inputstr is the string to be searched
    '* Registerstr is the register to be found and removed from InputStr
    '* RegisterValue is the value to be substituted for the register
    '**************************
    '* RETURN VALUE
    '* Returns Inputstr after alteration
    '*************************************************************************************************
    Public Function ReplaceRegister(ByVal Inputstr As String, ByVal RegisterStr As String, ByVal RegisterValue As String) As String
        Dim FrontIndex As Integer, EndIndex As Integer
        Dim RegFound As Integer
        Dim FrontChar(9) As String, EndChar(9) As String
        Dim NewExpression As String
        FrontChar(0) = " " : EndChar(0) = " "
        FrontChar(1) = "," : EndChar(1) = ","      'Beginning char is comma ending char is delimeter
        FrontChar(2) = "(" : EndChar(2) = ")"  'beg is incr pattern to end char
        FrontChar(3) = "+" : EndChar(3) = "+"           'symmetric arithmetic separators
        FrontChar(4) = "-" : EndChar(4) = "-"
        FrontChar(5) = "/" : EndChar(5) = "/"
        FrontChar(6) = "*" : EndChar(6) = "*"
        FrontChar(7) = "^" : EndChar(7) = "^"
        FrontChar(8) = "=" : EndChar(8) = ""    'but don't pass out an "=" in case a register value is also a register
        NewExpression = Inputstr
        ' Case-insensitive pre-check. Without any occurrence of the register the input is returned
        ' unchanged.
        If NewExpression.ToUpper.IndexOf(RegisterStr.ToUpper) = -1 Then
            ReplaceRegister = NewExpression
            Exit Function
        End If

ReSearch:
        RegFound = -1
        ' Every FrontChar is tried with every EndChar, 81 patterns in all, so mixed pairs such as
        ' "(T+" also match. A register is matched only when a delimiter precedes it.
        For FrontIndex = 0 To 8
            For EndIndex = 0 To 8
                RegFound = NewExpression.ToUpper.IndexOf(FrontChar(FrontIndex) & RegisterStr.ToUpper & EndChar(EndIndex))
                'case for end of string may not produce literal search string
                'see case for =T - EndChar is vacuous (blank) and is at the end of the string
                If EndIndex = 8 Then
                    If (RegFound + 1 + RegisterStr.Length) = NewExpression.Length Then
                        'Register at the end of the string - vacuous array entry compromised
                        'The stored pattern was not matched by the function containing the ""
                        'from the array
                    Else
                        ''find pattern using non-blank preceeding char
                        Dim SavePosn As Integer
                        SavePosn = RegFound
                        While SavePosn <> -1
                            RegFound = SavePosn
                            SavePosn = NewExpression.ToUpper.IndexOf(FrontChar(FrontIndex) & RegisterStr.ToUpper & _
                                EndChar(EndIndex), SavePosn + 1)
                        End While
                        If RegFound + 1 + RegisterStr.Length = NewExpression.Length Then
                            Exit For
                        Else
                            'no match found with non-blank preceeding char
                            RegFound = -1
                        End If
                    End If
                End If
                If RegFound <> -1 Then Exit For
            Next
            If RegFound <> -1 Then Exit For
        Next
        If RegFound <> -1 Then
            'then replace the register value at RegFound+1 in string
            'need to chuck the delimiter
            'RegFound indicates pattern found in the expression
            'there are two cases (a) Pattern at the end of the expression, and everyhing else
            '
            'Lop off all but the first char of pattern
            Dim EndStr As String
            If RegFound + 1 + RegisterStr.Length <> NewExpression.Length Then
                ' The front delimiter is kept and the end delimiter stays at the start of EndStr.
                ' "A+T+1" with T = 5 gives "A+5+1", and "+TEMP+" is left alone.
                EndStr = NewExpression.Substring(RegFound + RegisterStr.Length + 1)
            Else
                EndStr = ""
            End If
            If RegFound <> 0 Then
                NewExpression = NewExpression.Substring(0, RegFound + 1) & RegisterValue & EndStr
            Else
                NewExpression = NewExpression.Substring(0, 1) & RegisterValue & EndStr
            End If
            ' The search restarts after every replacement until no pattern remains. RegisterValue
            ' must not itself contain the register between delimiters, or the loop never ends.
            GoTo ReSearch
        Else
            'if no replacements are made, test to see if this has been a pass thru, then exit function
            If FrontIndex = 9 And EndIndex = 9 Then
                ReplaceRegister = NewExpression
                Exit Function
            End If
        End If
    End Function
    '***************************************************************************************
    '* SubStringCount
    '* Counts the number of iterations a given substring appears in an inputstr
    '********************
    '* CALL PARAMETERS
    '* InputStr - String to be searched
    '* SubString - Searching string to find in InputStr
    '***************************************************************************************
    Public Function SubstringCount(ByVal InputStr As String, ByVal SubString As String) As Integer
        Dim SearchStart As Integer = 1
        SubstringCount = 0
SearchAgain:
        ' InStr returns 0 when nothing is found, which makes SearchStart 1 and ends the loop.
        ' Otherwise the next search starts one past the match, so overlaps count: "aaa" holds "aa"
        ' twice.
        SearchStart = InStr(SearchStart, InputStr, SubString)
        SearchStart = SearchStart + 1
        If SearchStart <> 1 Then
            SubstringCount = SubstringCount + 1
            GoTo SearchAgain
        Else
            Exit Function
        End If
    End Function
    '****************************************************************************************************
    '* FormatPlus is a special purpose number formatting function to display floating point numbers.
    '* If the output is populated w/0's then
    '* FormatStr is augmented with one zero to the right of the decimal
    '* until a significant figure shows or FormatStr is longer than 20 characters
    '*****************
    '* CALL PARAMETERS
    '* InputStr is the value to be formatted
    '* FormatStr is a string value used to format a floating point value
    '* eg. ("0.000") means that the outputstr will be required to display a single
    '*      leading 0 and 3 trailing zeros to represent the fraction.
    '*(0 is a placeholder for one digit
    '* Default value for FormatStr is "0.0" and is equivalent
    '* to startup of FormatPlus with an empty parameter
    '****************
    '* RETURN VALUE
    '* Function returns the output as a formatted string
    '*****************************************************************************************************
    Public Function FormatPlus(ByVal InputStr As Object, Optional ByVal FormatStr As String = "") As String
        If FormatStr = "" Then FormatStr = "0.0"
        FormatPlus = Format(CSng(InputStr), FormatStr)
        ' A whole-number format for a value strictly between -1 and 1 stays "0" instead of being
        ' widened.
        If FormatPlus = "0" AndAlso CSng(InputStr) < 1.0# AndAlso CSng(InputStr) > -1.0# AndAlso FormatStr = "0" Then Return "0"
        ' A zero value returns "0.0" at once, since no added decimal places could make it
        ' non-zero.
        If CSng(InputStr) = "0.0" Then Return "0.0"
        ' One zero is added per pass until a digit appears or the format passes 20 characters.
        ' 0.004 with "0.0" goes "0.0", "0.00", "0.004".
        While CSng(FormatPlus) = 0  'appears to be fixed if CSng=0 and no chars in string
            FormatStr = FormatStr + "0"
            FormatPlus = Format(CSng(InputStr), FormatStr)
            If FormatStr.Length > 20 Then Exit While
        End While
        If FormatPlus.Length > 1 Then
            ' Results that start with "0." get one more decimal place. 0.004 ends as "0.0040", and
            ' 0.5 with "0.0" as "0.50". Negative values start with "-" and are left as they are.
            If FormatPlus.Substring(0, 2) = "0." Then
                'if we still display with no significant figures - add a zero on the right of the .
                'and display again
                FormatStr = FormatStr + "0"
                FormatPlus = Format(CSng(InputStr), FormatStr)
            End If
        End If
        'if more than one significant figure then return the string expression
    End Function

    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer,
                         Optional ByRef SortAscending As Boolean = True, Optional ByRef CompareMethod As CompareOptions = CompareOptions.LongThenString,
                         Optional ByVal CallingFunction As String = "Unknown",
                         Optional ByVal TestForLargeSortedBlock As Boolean = False)
        Dim startidx As Integer, Endidx As Integer, Ref As String, Switch As String
        Dim CurIdx As Integer
        Dim EndofSub As Byte = 0
        Dim Recursion As Byte = 0
        Dim DebugArr(0 To 0) As String

        ' The run-detection shortcut needs the module flag, the per-call flag, LongThenString
        ' and an ascending sort all set. Otherwise the normal sort below runs.
        If GlobalTestForLarge And TestForLargeSortedBlock AndAlso CompareMethod = CompareOptions.LongThenString AndAlso SortAscending Then
            'short circuit test if the array is already OPTMized
            'Test for the array already being sorted in a contiguous string
            'if the whole array is contigous then assume that this is the default sort and bail out of the Quicksort
            'otherwise only the material at the left of the period is sorted, and then the remainder
            'may not be sorted
            If (Last = SortArray.GetUpperBound(0)) AndAlso First < 1 AndAlso Not IsNothing(SortArray(First)) _
                AndAlso Not IsNothing((SortArray(Last))) AndAlso SortArray(First).IndexOf(".") <> -1 _
                AndAlso SortArray(Last).IndexOf(".") <> -1 Then
                'both first and last must have a delimiter
                Dim BestSortStart As Integer = 0, BestSortend As Integer = 0,
                    BestSortIdx As String = "", SortIdx As String = ""
                startidx = First
                Endidx = First
                ' The group key is the text before the first period, or the whole element when it
                ' has none. Only the two end elements are checked above for a period.
                SortIdx = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                For CurIdx = First + 1 To Last
                    If SortIdx <> Split(SortArray(CurIdx), ".")(0) Then
                        ' Endidx - startidx is the run length minus one. A later run replaces the
                        ' best one only when it is strictly longer, so ties keep the earliest run.
                        If (Endidx - startidx) > (BestSortend - BestSortStart) Then
                            BestSortStart = startidx
                            BestSortend = Endidx
                            BestSortIdx = SortIdx
                        End If
                        SortIdx = Split(SortArray(CurIdx), ".")(0)
                        startidx = CurIdx
                        Endidx = CurIdx
                    Else
                        Endidx = Endidx + 1
                    End If
                Next
                If (Endidx - startidx) > (BestSortend - BestSortStart) Then
                    BestSortStart = startidx
                    BestSortend = Endidx
                    BestSortIdx = SortIdx
                End If
                'only gain a shortcircut for those arrays where there is a sort of > 25% in a
                'sorted section, excluding the whole array as unsorted
                If BestSortend = Last And BestSortStart = First Then
                    'do nothing
                Else
                    Dim CheckSortAscending As Boolean = False
                    ' The run must span more than a quarter of the range. For First = 0 and Last =
                    ' 100 it needs Endidx - startidx > 25.
                    If (BestSortend - BestSortStart) > (Last - First) / 4 Then
                        'test to see if the result would be ascending or descending
                        CheckSortAscending = True
                        ' The shortcut is taken only if the run is already in order under ">" with
                        ' LongThenString. One out-of-order pair sends the call to the normal sort.
                        For CurIdx = BestSortStart + 1 To BestSortend
                            If CompareValues(SortArray(CurIdx - 1), SortArray(CurIdx), ">", CompareOptions.LongThenString) Then
                                CheckSortAscending = False
                                Exit For
                            End If
                        Next
                        ' Elements outside the run that sort strictly between its first and
                        ' last elements cannot go before or after it.
                        If KeyFallsInsideRun(SortArray, First, Last, BestSortStart, BestSortend, CompareOptions.LongThenString) Then CheckSortAscending = False
                    End If
                    If CheckSortAscending Then
                        Dim lowend As Integer = 0
                        Dim highend As Integer = 0
                        ' Both buffers are sized for every element outside the run, plus one
                        ' spare, because either side may receive all of them. They are trimmed to
                        ' lowend and highend before sorting.
                        Dim LowArray(Last - First - (BestSortend - BestSortStart)) As String
                        Dim Higharray(Last - First - (BestSortend - BestSortStart)) As String
                        ' Each element outside the run is split against the run's first element
                        ' only. Entries before the run go high if greater; entries after go high
                        ' if the run's first is smaller. The run is then kept as one block between
                        ' the two groups.
                        For CurIdx = First To BestSortStart - 1
                            If CompareValues(SortArray(CurIdx), SortArray(BestSortStart), ">", CompareOptions.LongThenString) Then
                                Higharray(highend) = SortArray(CurIdx)
                                highend = highend + 1
                            Else
                                LowArray(lowend) = SortArray(CurIdx)
                                lowend = lowend + 1
                            End If
                        Next
                        For CurIdx = BestSortend + 1 To Last
                            If CompareValues(SortArray(BestSortStart), SortArray(CurIdx), "<", CompareOptions.LongThenString) Then
                                Higharray(highend) = SortArray(CurIdx)
                                highend = highend + 1
                            Else
                                LowArray(lowend) = SortArray(CurIdx)
                                lowend = lowend + 1
                            End If
                        Next
                        If lowend > 0 Then
                            ReDim Preserve LowArray(0 To lowend - 1)
                            ' These calls leave TestForLargeSortedBlock at its default False, so
                            ' the pieces are sorted normally rather than searched for runs again.
                            QuickSort(LowArray, 0, lowend - 1, SortAscending, CompareMethod)
                        End If
                        If highend > 0 Then
                            ReDim Preserve Higharray(0 To highend - 1)
                            QuickSort(Higharray, 0, highend - 1, SortAscending, CompareMethod)
                        End If
                        If lowend = 0 Then
                            'easy output just substitute Higharrary values into the SortArray
                            If BestSortStart <> First Then
                                ' The run moves left to index 0, so copying upward reads each
                                ' source slot before it is overwritten.
                                For CurIdx = BestSortStart To BestSortend
                                    SortArray(CurIdx - BestSortStart) = SortArray(CurIdx)
                                Next
                            End If
                            For CurIdx = 0 To highend - 1
                                SortArray(CurIdx + (BestSortend - BestSortStart) + 1) = Higharray(CurIdx)
                            Next
                        ElseIf highend = 0 Then
                            'easy output just substitute the entries in lowarray for the entries in sort array
                            If BestSortend <> Last Then
                                ' Step backward, because the run moves toward the end of the array
                                ' and the source and target may overlap.
                                For CurIdx = BestSortend To BestSortStart Step -1
                                    SortArray(Last - (BestSortend - CurIdx)) = SortArray(CurIdx)
                                Next
                            End If
                            For CurIdx = 0 To lowend - 1
                                SortArray(CurIdx) = LowArray(CurIdx)
                            Next
                        ElseIf lowend - 1 >= BestSortStart Then
                            'move the higharray entries to the end of the sort array
                            Dim BlockLoc As Integer
                            BlockLoc = SortArray.GetUpperBound(0)
                            For CurIdx = 0 To highend - 1
                                SortArray(BlockLoc - CurIdx) = Higharray(highend - CurIdx - 1)
                            Next
                            'now move everything down by the size of the jumped over block in the higharray
                            BlockLoc = SortArray.GetUpperBound(0) - BestSortend
                            ' Copy the run from its last element downward, because the target
                            ' overlaps the source further right. Going upward would overwrite
                            ' entries not yet read.
                            For CurIdx = BestSortend - BestSortStart To 0 Step -1
                                SortArray(lowend + CurIdx) = SortArray(CurIdx + BestSortStart)
                            Next
                            For CurIdx = 0 To lowend - 1
                                SortArray(CurIdx) = LowArray(CurIdx)
                            Next
                        Else
                            'move the first BestSortStart entries in sort array out by the TotalBlockLoc-lowend downto
                            'the place of the BestSortStart entries in the original array and push the valuse where they
                            Dim BlockLoc As Integer
                            ' Here lowend <= BestSortStart, so the lows fill slots below the run's
                            ' old start, and the run can then be copied left in ascending order
                            ' without overwriting unread entries.
                            For CurIdx = 0 To lowend - 1
                                SortArray(CurIdx) = LowArray(CurIdx)
                            Next
                            'move the BestSortStart downto
                            BlockLoc = BestSortStart - lowend
                            For CurIdx = BestSortStart To BestSortend
                                SortArray(CurIdx - BlockLoc) = SortArray(CurIdx)
                            Next

                            For CurIdx = 0 To highend - 1
                                SortArray(CurIdx - BlockLoc + BestSortend + 1) = Higharray(CurIdx)
                            Next

                        End If
                        ' The array is fully placed, so the partition sort below is skipped.
                        Exit Sub
                    End If
                End If
            End If
        End If


        ' An arrays with at most 51 elements is copied before sorting so the error dump can show
        ' its original order. A larger array leaves a single empty entry, so only index 0 is
        ' dumped.
        DebugArr(0) = ""
        If UBound(SortArray) < 50 Then
            ReDim DebugArr(0 To UBound(SortArray))
            For CurIdx = 0 To UBound(SortArray)
                DebugArr(CurIdx) = SortArray(CurIdx)
            Next CurIdx
        End If

        ' A span over 2,000,000 covering the whole array is handed to QuickSortMT instead of this
        ' routine.
        If (Last - First > 2000000) And First = SortArray.GetLowerBound(0) And Last = SortArray.GetUpperBound(0) Then
            'for the full block full array then go to QuickSortMT because it's faster
            QuickSortMT(SortArray, First, Last, SortAscending, CompareMethod, CallingFunction, False)
        Else
            Recursion += 1
            ' Any runtime error from here on jumps to QuickErr, which reports the indices and
            ' offers the dump.
            On Error GoTo QuickErr
            'A quick sort cannot sort a list consisting of the same values Last=First
            If First = Last Then Exit Sub
            If SortArray.Length < 1 Then Exit Sub
            If First = SortArray.GetLowerBound(0) And Last < (First - 7) Then
                'Check to see if the array is already presorted
                Dim HighStart As Byte = First
                Dim HighEnd As Byte = Last
                While HighEnd - HighStart > 1
                    Dim LowMarker As Byte
                    Dim HighMarker As Byte
                    Dim LowChar As String = SortArray(HighStart)
                    LowMarker = HighStart
                    Dim HighChar As String = SortArray(HighEnd)
                    HighMarker = HighEnd
                    For CurIdx = HighStart To HighEnd
                        If CompareValues(SortArray(CurIdx), LowChar, "<", CompareOptions.LongThenString) Then
                            LowChar = SortArray(CurIdx)
                            LowMarker = CurIdx
                        End If
                        If CompareValues(SortArray(CurIdx), HighChar, ">", CompareOptions.LongThenString) Then
                            HighChar = SortArray(CurIdx)
                            HighMarker = CurIdx
                        End If
                    Next CurIdx
                    Switch = SortArray(HighStart)
                    SortArray(HighStart) = LowChar
                    SortArray(LowMarker) = Switch
                    Switch = SortArray(HighEnd)
                    If HighMarker <> LowMarker Then
                        SortArray(HighEnd) = HighChar
                        SortArray(HighMarker) = Switch
                        HighStart = HighStart + 1
                        HighEnd = HighEnd - 1
                    End If

                End While
                Exit Sub
            End If
            startidx = First             'the first element in the array to be compared. As we
            'increment the left marker will be measured against the
            'current value of the reference array. When the left
            'marker exceeds the reference value a switch is made
            Endidx = Last              'the last element in the array to be compared. As we
            'decrement the right marker will be measured agains the
            'current value of the reference array. When the right
            'marker exceeds the reference value a switch is made
            Ref = SortArray((First + Last) / 2)    'define the reference to key the sorting process

            Do
                If SortAscending Then
                    ' Ref's own value lies inside the range, so these scans stop at it or at an
                    ' element swapped past it, and cannot run outside First..Last.
                    While CompareValues(SortArray(startidx), Ref, "<", CompareMethod)
                        startidx = startidx + 1
                    End While
                    While CompareValues(SortArray(Endidx), Ref, ">", CompareMethod)
                        Endidx = Endidx - 1
                    End While
                Else
                    'Loop to find the first entry on the left side of the array
                    'that should be on the right side of the array
                    While CompareValues(SortArray(startidx), Ref, ">", CompareMethod)
                        startidx = startidx + 1
                    End While
                    While CompareValues(SortArray(Endidx), Ref, "<", CompareMethod)
                        Endidx = Endidx - 1
                    End While
                End If
                ' Swapping equal elements and stepping past them keeps both markers moving, so the
                ' loop ends even when many values equal Ref.
                If startidx <= Endidx Then
                    'now switch those array values
                    Switch = SortArray(startidx)
                    SortArray(startidx) = SortArray(Endidx)
                    SortArray(Endidx) = Switch
                    startidx = startidx + 1
                    Endidx = Endidx - 1
                End If
            Loop Until (startidx > Endidx)
            'rather than sort all the way throiugh the list in one iteration
            'recursively call this function, each time making it larger in scope
            If First < Endidx Then QuickSort(SortArray, First, Endidx, SortAscending, CompareMethod, CallingFunction)
            If startidx < Last Then QuickSort(SortArray, startidx, Last, SortAscending, CompareMethod, CallingFunction)
            Exit Sub
QuickErr:
            ' An index past the upper bound gets a message listing the bound and all four indices.
            ' Any other error gets the error description.
            If (First > SortArray.GetUpperBound(0)) Or (Last > SortArray.GetUpperBound(0)) Or (startidx > SortArray.GetUpperBound(0)) Or
                (Endidx > SortArray.GetUpperBound(0)) Then
                MsgBox(SortArray.GetUpperBound(0) & vbCrLf & "First:" & First & vbCrLf & "Last:" & Last & vbCrLf & "Low:" _
                   & startidx & vbCrLf & "High:" & Endidx & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " _
                    & CallingFunction, ""),
                    MsgBoxStyle.OkOnly)
                ' The dump is written only if the user answers Yes. It lists the saved copy and
                ' the current contents for the same indices, 0 to UBound(DebugArr).
                If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim SortStream As StreamWriterPlus = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                    Dim DebugDumpRef As String = ""
                    Dim SortDumpRef As String = ""
                    For CurIdx = 0 To UBound(DebugArr)
                        DebugDumpRef &= CurIdx & "," & DebugArr(CurIdx) & vbCrLf
                        SortDumpRef &= CurIdx & "," & SortArray(CurIdx) & vbCrLf
                    Next
                    SortStream.WriteLine("First: " & First & vbCrLf & _
                                         "Last: " & Last & vbCrLf & DebugDumpRef & SortDumpRef)
                    SortStream.Close()
                End If
            Else
                MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " _
                       & Err.Erl & vbCrLf & "Please contact Northwind Analysis Group at support@northwind-analysis.example" _
                       & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""),
                       MsgBoxStyle.OkOnly)
                If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim SortStream As StreamWriterPlus = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                    Dim DebugDumpRef As String = ""
                    Dim SortDumpRef As String = ""
                    For CurIdx = 0 To UBound(DebugArr)
                        DebugDumpRef &= CurIdx & "," & DebugArr(CurIdx) & vbCrLf
                        SortDumpRef &= CurIdx & "," & SortArray(CurIdx) & vbCrLf
                    Next
                    SortStream.WriteLine("First: " & First & vbCrLf & _
                                         "Last: " & Last & vbCrLf & DebugDumpRef & SortDumpRef)
                    SortStream.Close()
                End If
            End If
        End If
    End Sub
    End Module
End Namespace
