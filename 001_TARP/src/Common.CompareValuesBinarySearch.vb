' Comparison and search helpers that order strings under several CompareOptions modes.
' CompareValues applies an operator, given as a symbol, a two-letter code or "!=", to two strings
' under one mode. KeyFallsInsideRun and the three BinarySearch overloads use it for their ordering
' tests. A search gives correct results only when the array is already sorted in the order
' CompareValues produces for the same CompareMethod. Runtime errors are caught by On Error
' handlers that show a message box and return a default value instead of raising.
Namespace TARP
Partial Module Common


    ''' <summary>
    ''' Any operator not recognised by the chosen branch leaves the result False. Values are
    ''' compared as given first, and only then is each mode's own test applied.
    ''' </summary>
    Public Function CompareValues(ByVal Value1 As String, ByVal Value2 As String, ByRef CompareType As String,
                                  ByRef CompareMethod As CompareOptions) As Boolean
        ' ****************************************************************************

        ' CompareValues
        '
        ' Purpose :  Compare two values. Use a passed compare operator to make
        '               decision. If it is true then return true. Else return false.
        '
        ' Inputs : Value1 - one of the values being compared
        '          Value2 - another value to be compared
        '          CompareType - compare operator (<, <=, =, >=, >, <>)
        '          CompareMethod - compare method (numeric comparison if both
        '                                     values are numeric)
        '                     (compare on string length of both values)
        '
        ' Outputs : returns value of the inequality expression
        '
        ' Calls : IsNumericPlus, IsInteger, ParseString
        '
        ' ****************************************************************************
        Dim StringComparison As Boolean

        ' An error anywhere below jumps to WayBad, which returns whatever CompareValues holds at
        ' that point, normally False.
        On Error GoTo WayBad
        ' A Nothing value gives False for every operator, including "<>".
        If IsNothing(Value1) Then Return False
        If IsNothing(Value2) Then Return False

        ' This exact-match shortcut runs before parentheses are stripped, so "(5)" and "5" still
        ' go on to the mode tests.
        If Value1 = Value2 Then
            If CompareType = "=" Or CompareType = ">=" Or CompareType = "<=" Or
                    CompareType = "EQ" Or CompareType = "GE" Or CompareType = "LE" Then CompareValues = True : Exit Function
            CompareValues = False : Exit Function
        End If

        ' For dotted names such as "ABC.2" and "ABD.1", the text before the first dot decides "<"
        ' and ">" at once ("ABC" < "ABD" makes "<" True) without reading the suffixes; other
        ' operators, including "LT" and "GT", and equal prefixes fall through to the full test.
        If CompareMethod = CompareOptions.LongThenString And Value1.ToUpper Like ("*[A-Z_][.][1-9]*") _
                           And Value2.ToUpper Like ("*[A-Z_][.][1-9]*") Then
            If Value1.Substring(0, Value1.IndexOf(".")) < Value2.Substring(0, Value2.IndexOf(".")) Then
                If CompareType = "<" Then CompareValues = True : Exit Function
                If CompareType = ">" Then CompareValues = False : Exit Function
            ElseIf Value1.Substring(0, Value1.IndexOf(".")) > Value2.Substring(0, Value2.IndexOf(".")) Then
                If CompareType = ">" Then CompareValues = True : Exit Function
                If CompareType = "<" Then CompareValues = False : Exit Function
            End If
        End If

        ' Parentheses are removed from both values, so "(12)" and "12" look the same to the
        ' numeric, length and suffix tests that follow.
        If Not IsNothing(Value1) Then Value1 = Value1.Replace(")", "").Replace("(", "")
        If Not IsNothing(Value2) Then Value2 = Value2.Replace(")", "").Replace("(", "")

        Dim i As Int64, x, y As Object
        ' This branch takes every StringLength call and every Values call where both strings pass
        ' IsNumericPlus; both sides become Doubles.
        If (CompareMethod = CompareOptions.Values AndAlso
          IsNumericPlus(Value1) AndAlso
          IsNumericPlus(Value2)) OrElse (CompareMethod = CompareOptions.StringLength) Then
            Dim N As Double, M As Double
            If CompareMethod = CompareOptions.StringLength Then
                ' StringLength compares only character counts: "abc" against "de" gives N = 3 and
                ' M = 2, so ">" is True.
                N = Len(Value1)
                M = Len(Value2)
            Else
                ' The numeric strings are converted implicitly to Double here.
                N = Value1
                M = Value2
            End If
            CompareValues = False
            If (CompareType = ">" OrElse CompareType = "GT") AndAlso N > M Then Return True
            If (CompareType = "<" OrElse CompareType = "LT") AndAlso N < M Then Return True
            If (CompareType = ">=" OrElse CompareType = "GE") AndAlso N >= M Then Return True
            If (CompareType = "<=" OrElse CompareType = "LE") AndAlso N <= M Then Return True
            If (CompareType = "=" OrElse CompareType = "EQ") AndAlso N = M Then Return True
            If (CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=") AndAlso N <> M Then Return True
        ElseIf CompareMethod = CompareOptions.LongThenString Then
            Dim CompareValue1 As String, CompareValue2 As String, sub_int1 As Integer = 0, sub_int2 As Integer = 0
            Dim CompareResult As Integer
            If IsNothing(Value1) OrElse IsNothing(Value2) Then
                CompareResult = StrComp(Value2, Value1)
            ElseIf Value2.IndexOf(".") = -1 OrElse Value1.IndexOf(".") = -1 Then
                ' If either value has no dot, the pair is compared purely as text.
                sub_int1 = 0 : sub_int2 = 0 : CompareResult = StrComp(Value2, Value1)

            Else
                ' InStrRev gives the 1-based position of the last dot, so subtracting 1 yields the
                ' prefix length: "A.B.7" has its last dot at 4, giving prefix "A.B" and suffix
                ' "7".
                CompareValue1 = Value1.Substring(0, InStrRev(Value1, ".") - 1)
                CompareValue2 = Value2.Substring(0, InStrRev(Value2, ".") - 1)
                If CompareValue1.ToUpper = CompareValue2.ToUpper AndAlso (Value1.IndexOf(".") = Value1.Length - 1 OrElse IsNumericPlus(Value1.Substring(InStrRev(Value1, ".")))) AndAlso
                        (Value2.IndexOf(".") = Value2.Length - 1 OrElse IsNumericPlus(Value2.Substring(InStrRev(Value2, ".")))) Then
                    ' The suffix after the last dot is converted to Integer (a non-numeric
                    ' suffix takes plain text order). For example, "N.3" and "N.12" share the prefix, so
                    ' "<" compares 3 with 12 and gives True, although "N.12" sorts first as text.
                    ' A name ending in its only dot keeps suffix 0.
                    If Not Value1.IndexOf(".") = Value1.Length - 1 Then sub_int1 = Value1.Substring(InStrRev(Value1, "."))
                    If Not Value2.IndexOf(".") = Value2.Length - 1 Then sub_int2 = Value2.Substring(InStrRev(Value2, "."))
                    If IsInteger(sub_int1) AndAlso IsInteger(sub_int2) Then
                        CompareValues = False
                        If (CompareType = ">" OrElse CompareType = "GT") AndAlso sub_int1 > sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        ElseIf (CompareType = "<" OrElse CompareType = "LT") AndAlso sub_int1 < sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        ElseIf (CompareType = ">=" OrElse CompareType = "GE") AndAlso sub_int1 >= sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        ElseIf (CompareType = "<=" OrElse CompareType = "LE") AndAlso sub_int1 <= sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        ElseIf (CompareType = "=" OrElse CompareType = "EQ") AndAlso sub_int1 = sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        ElseIf (CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=") AndAlso Not sub_int1 = sub_int2 Then
                            CompareValues = True ' ( IF CHANGING RETURN STRUCTURE WATCH OUT!! )
                        End If
                    Else
                        sub_int1 = 0 : sub_int2 = 0 : CompareResult = StrComp(Value2, Value1)
                    End If
                Else
                    sub_int1 = 0 : sub_int2 = 0 : CompareResult = StrComp(Value2, Value1)
                End If
            End If

            ' CompareResult holds StrComp(Value2, Value1) with the arguments reversed, so -1 means
            ' Value1 sorts after Value2. For "B" against "A", StrComp("A", "B") is -1 and ">" is
            ' True.
            If sub_int1 = 0 AndAlso sub_int2 = 0 Then
                CompareValues = False
                If (CompareType = ">" OrElse CompareType = "GT") AndAlso CompareResult = -1 Then Return True
                If (CompareType = "<" OrElse CompareType = "LT") AndAlso CompareResult = 1 Then Return True
                If (CompareType = ">=" OrElse CompareType = "GE") AndAlso Not CompareResult > 0 Then Return True
                If (CompareType = "<=" OrElse CompareType = "LE") AndAlso Not CompareResult < 0 Then Return True
                If (CompareType = "=" OrElse CompareType = "EQ") AndAlso CompareResult = 0 Then Return True
                If (CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=") AndAlso CompareResult <> 0 Then Return True
            End If
        ElseIf CompareMethod = CompareOptions.Values AndAlso IsNumericPlus(Value1) AndAlso IsNumericPlus(Value2) Then
            CompareValues = False
            If (CompareType = ">" OrElse CompareType = "GT") AndAlso CSng(Value1) > CSng(Value2) Then Return True
            If (CompareType = ">=" OrElse CompareType = "GE") AndAlso CSng(Value1) >= CSng(Value2) Then Return True
            If (CompareType = "<=" OrElse CompareType = "LE") AndAlso CSng(Value1) <= CSng(Value2) Then Return True
            If (CompareType = "<" OrElse CompareType = "LT") AndAlso CSng(Value1) < CSng(Value2) Then Return True
            If (CompareType = "=" OrElse CompareType = "EQ") AndAlso CSng(Value1) = CSng(Value2) Then Return True
            If (CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=") AndAlso Not CSng(Value1) = CSng(Value2) Then Return True
        ElseIf CompareMethod = CompareOptions.CommaSeparatedHeirarchy Then
            ' *********************************
            ' find logic which reports all true.
            ' *********************************
            ' Then do search for false.
            ' *********************************
            ' if all true then return true.
            ' *********************************
            ' else return false.
            ' *********************************
            Dim StrLength1 As Integer, StrLength2 As Integer
            ' Each value is split on commas into levels, and StrLength receives the number of
            ' levels, which bounds the loop below.
            x = ParseString(Value1, ",", StrLength1, True)
            y = ParseString(Value2, ",", StrLength2, True)
            Dim MinLength As Integer = IIf(StrLength1 > StrLength2, StrLength2, StrLength1)
            Dim Level1 As Double, Level2 As Double
            ' Levels are compared left to right as Doubles, and the first unequal pair decides.
            ' For "1,3" against "1,2,9", level 2 gives 3 > 2, so ">" and "<>" are True.
            For M = 1 To MinLength
                ' A level that CDbl cannot convert raises an error and goes to WayBad.
                Level1 = CDbl(x(M - 1)) : Level2 = CDbl(y(M - 1))
                If Level1 = Level2 Then
                    CompareValues = False
                Else
                    CompareValues = False
                    If (CompareType = ">" OrElse CompareType = "GT") AndAlso Level1 > Level2 Then Return True
                    If (CompareType = "<" OrElse CompareType = "LT") AndAlso Level1 < Level2 Then Return True
                    If (CompareType = ">=" OrElse CompareType = "GE") AndAlso Not Level1 < Level2 Then Return True
                    If (CompareType = "<=" OrElse CompareType = "LE") AndAlso Not Level1 > Level2 Then Return True
                    If (CompareType = "=" OrElse CompareType = "EQ") AndAlso Level1 = Level2 Then Return True
                    If (CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=") AndAlso Level1 <> Level2 Then Return True
                    ' At the first unequal level, "=" and any unrecognised operator return False.
                    Return CompareValues
                End If
            Next
            ' Every shared level is equal here, so the lists are equal only when they have as many
            ' levels. Otherwise the result is True when the first list has no more levels than the
            ' second, and operators containing "<" get the inverse. For example, "1,2" against
            ' "1,2,3" gives True for ">" and "<>", and False for "<", "<=" and "=".
            CompareValues = IIf(StrLength1 > StrLength2, False, True)
            If CompareType = "=" OrElse CompareType = "EQ" Then Return StrLength1 = StrLength2
            If CompareType = "<>" OrElse CompareType = "NE" OrElse CompareType = "!=" Then Return StrLength1 <> StrLength2
            If CompareType Like "*<*" Then Return Not CompareValues
        ElseIf CompareMethod = CompareOptions.NodePair Then
            ' *********************************
            ' find logic which reports all true.
            ' *********************************
            ' Then do search for false.
            ' *********************************
            ' if all true then return true.
            ' *********************************
            ' else return false.
            ' *********************************
            Dim StrLength1 As Integer, StrLength2 As Integer
            ' A node pair is split on semicolons. When the first parts are equal, the second parts
            ' decide; otherwise the first parts decide.
            x = ParseString(Value1, ";", StrLength1, True)
            y = ParseString(Value2, ";", StrLength2, True)
            If x(0) = y(0) Then

                Value1 = x(1) : Value2 = y(1)
            Else
                Value1 = x(0) : Value2 = y(0)
            End If
            ' The chosen parts are compared with LongThenString. For "A;B.2" against "A;B.10", the
            ' first parts match, so "B.2" is compared with "B.10", and with numeric suffixes 2 <
            ' 10 makes "<" True.
            Return CompareValues(Value1, Value2, CompareType, CompareOptions.LongThenString)
        End If


        ' Reached when no branch returned; the result is the value set so far, False when the
        ' operator matched no test.
        Exit Function

' Shows both values and returns the function value as it stood before the error.
WayBad:     MsgBox("Error in CompareValues (String)" & vbCrLf & Value1 & vbCrLf & Value2)
        Exit Function
    End Function

    ''' <summary>
    ''' True when a key in First..Last outside the run RunFirst..RunLast sorts strictly between
    ''' the run's first and last keys, so it fits on neither side of the run and the sorts'
    ''' sorted-run shortcut can't be taken.
    ''' </summary>
    Public Function KeyFallsInsideRun(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer,
                                      ByVal RunFirst As Integer, ByVal RunLast As Integer, ByVal CompareMethod As CompareOptions) As Boolean
        For i As Integer = First To Last
            ' Indexes inside the run are skipped, and the bounds are strict. For a run from "B" to
            ' "D", a key "C" returns True, while a key equal to "B" or "D" does not.
            If (i < RunFirst OrElse i > RunLast) AndAlso CompareValues(SortArray(i), SortArray(RunFirst), ">", CompareMethod) _
                AndAlso CompareValues(SortArray(i), SortArray(RunLast), "<", CompareMethod) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Searches column LookupIndexFor2D of the first dimension. The integers reach CompareValues as
    ''' strings, so with the default LongThenString mode, dotless numbers compare as text and 10
    ''' sorts before 9. The column must be sorted in that same order.
    ''' </summary>
    Public Function BinarySearch(ByRef TestValue As Integer, ByRef LookupedArray(,) As Integer,
                                 Optional ByVal CompareMethod As CompareOptions = CompareOptions.LongThenString,
                                 Optional ByRef LookupIndexFor2D As Int16 = 0,
                                 Optional ByRef IndexLocation As Integer = -1) As Integer

        On Error GoTo WayBadError
        Dim LookupArrayUpperBound As Integer, Pass As Integer, i As Integer, Compare1, Compare2 As Long, VarToFind As String
        Dim JumpSize As Integer = 1
        ' JumpSize becomes the smallest power of two above the upper bound. For an upper bound of
        ' 10, it goes 1, 2, 4, 8, 16, and the first probe is i = 8.
        LookupArrayUpperBound = UBound(LookupedArray)
        Do While (LookupArrayUpperBound >= JumpSize)
            JumpSize = JumpSize * 2
        Loop
        LookupArrayUpperBound = UBound(LookupedArray)

        i = JumpSize / 2
        Pass = JumpSize / 2

        If LookupIndexFor2D = -1 Then
        Else
            ' Row 0 is checked first because the halving steps can round down onto index 0 on the
            ' last pass without testing it. From bound 10, the probes 8, 4, 2, 1 move to 0 just as
            ' Pass reaches 0.
            If LookupedArray(0, LookupIndexFor2D) = TestValue Then i = 0 : Return 0
        End If
        Do
            If LookupIndexFor2D = -1 Then
            Else
                ' An upper probe can pass the bound, for example 8 + 4 = 12 when the bound is 10.
                ' Stepping back by half the pass brings it to 10.
                If i > LookupArrayUpperBound Then
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i, LookupIndexFor2D), TestValue, "<", CompareMethod) Then
                    i = i + (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i, LookupIndexFor2D), TestValue, ">", CompareMethod) Then
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i, LookupIndexFor2D), TestValue, "=", CompareMethod) Then
                    Return i
                Else
                    ' When none of "<", ">" or "=" holds, for example because CompareValues caught
                    ' an error, the search restarts from the middle of the bound.
                    i = LookupArrayUpperBound / 2
                    Pass = LookupArrayUpperBound / 2
                End If
            End If
        Loop Until Pass <= 1 / 4
        ' On a miss, IndexLocation receives the last index probed, but only when the caller passed
        ' it in as 0.
        If IndexLocation = 0 Then IndexLocation = i
        Return -1
' After the message, the function returns 0, the Integer default.
WayBadError:  MsgBox("Error in BinarySearch" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact CalteBex at support@company.example")
    End Function
    ''' <summary>
    ''' Same halving search over a one-dimensional Integer array, with the same text-order default
    ''' for CompareMethod.
    ''' </summary>
    Public Function BinarySearch(ByRef TestValue As Integer, ByRef LookupedArray() As Integer,
                            Optional ByVal CompareMethod As CompareOptions = CompareOptions.LongThenString,
                            Optional ByRef LookupIndexFor2D As Int16 = -1,
                            Optional ByRef MaxSearchIndex As Integer = 0,
                            Optional ByRef IndexLocation As Integer = -1) As Integer

        ' A zero-length array has upper bound -1 and returns -1 before any probing.
        If LookupedArray.GetUpperBound(0) = -1 Then Return -1
        On Error GoTo WayBadError
        Dim LookupArrayUpperBound As Integer, Pass As Integer, i As Integer, VarToFind As String, Answer As Integer
        Dim JumpSize As Integer = 1
        ' Any nonzero MaxSearchIndex limits the search to indexes 0 through MaxSearchIndex; 0
        ' searches the whole array.
        If MaxSearchIndex Then
            LookupArrayUpperBound = MaxSearchIndex
        Else
            LookupArrayUpperBound = UBound(LookupedArray)
        End If
        Do While (LookupArrayUpperBound >= JumpSize)
            JumpSize = JumpSize * 2
        Loop
        If MaxSearchIndex Then
            LookupArrayUpperBound = MaxSearchIndex
        Else
            LookupArrayUpperBound = UBound(LookupedArray)
        End If

        i = JumpSize / 2
        Pass = JumpSize / 2

        If LookupIndexFor2D = -1 Then
            ' Index 0 is tested directly for the same rounding reason as in the two-dimensional
            ' overload.
            If LookupedArray(0) = TestValue Then i = 0 : Return 0
        End If

        Do
            If LookupIndexFor2D = -1 Then
                ' ********
                ' EXIT SUB IF EQUAL..... TEST FOR > <
                ' ********
                If i > LookupArrayUpperBound Then
                    ' Trace with bound 10 and the match at 5: probe 8 is greater, so 8 - 4 = 4;
                    ' probe 4 is smaller, so 4 + 2 = 6; probe 6 is greater, so 6 - 1 = 5, which
                    ' matches.
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, "<", CompareMethod) Then
                    i = i + (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, ">", CompareMethod) Then
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, "=", CompareMethod) Then
                    Return i
                Else
                    ' The loop restarts from the middle when no comparison holds, as in the other
                    ' overloads.
                    i = LookupArrayUpperBound / 2
                    Pass = LookupArrayUpperBound / 2
                End If
            Else
            End If
        Loop Until Pass <= 1 / 4
        ' IndexLocation is written only when it came in as 0.
        If IndexLocation = 0 Then IndexLocation = i

        Return -1

WayBadError:
        MsgBox("Error in BinarySearch" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact CalteBex at support@company.example")
    End Function

    ''' <summary>
    ''' String overload. With the default mode, the array must follow CompareValues' dotted-suffix
    ''' order, for example "N.3" before "N.12".
    ''' </summary>
    Public Function BinarySearch(ByRef TestValue As String, ByRef LookupedArray() As String,
                            Optional ByVal CompareMethod As CompareOptions = CompareOptions.LongThenString,
                            Optional ByRef LookupIndexFor2D As Int16 = -1,
                            Optional ByRef MaxSearchIndex As Integer = 0,
                            Optional ByRef IndexLocation As Integer = -1) As Integer

        ' A Nothing array, an empty array or a Nothing TestValue returns -1 without searching.
        If IsNothing(LookupedArray) Then Return -1
        If LookupedArray.GetUpperBound(0) = -1 Then Return -1
        If IsNothing(TestValue) Then Return -1
        On Error GoTo WayBadError
        Dim LookupArrayUpperBound As Integer, Pass As Integer, i As Integer, VarToFind As String, Answer As Integer
        Dim JumpSize As Integer = 1
        If MaxSearchIndex Then
            LookupArrayUpperBound = MaxSearchIndex
        Else
            LookupArrayUpperBound = UBound(LookupedArray)
        End If
        Do While (LookupArrayUpperBound >= JumpSize)
            JumpSize = JumpSize * 2
        Loop
        If MaxSearchIndex Then
            LookupArrayUpperBound = MaxSearchIndex
        Else
            LookupArrayUpperBound = UBound(LookupedArray)
        End If

        i = JumpSize / 2
        Pass = JumpSize / 2

        If LookupIndexFor2D = -1 Then
            ' The index-0 shortcut uses plain string equality rather than CompareValues, so it
            ' matches only identical text.
            If LookupedArray(0) = TestValue Then i = 0 : Return 0
        Else
        End If

        Do
            If LookupIndexFor2D = -1 Then
                ' ********
                ' EXIT SUB IF EQUAL..... TEST FOR > <
                ' ********
                If i > LookupArrayUpperBound Then
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, "<", CompareMethod) Then
                    i = i + (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, ">", CompareMethod) Then
                    i = i - (Pass / 2)
                    Pass = Pass / 2
                ElseIf CompareValues(LookupedArray(i), TestValue, "=", CompareMethod) Then
                    Return i
                Else
                    ' When no comparison holds, the search restarts from the middle of the bound.
                    i = LookupArrayUpperBound / 2
                    Pass = LookupArrayUpperBound / 2
                End If
            Else
            End If
        Loop Until Pass <= 1 / 4
        ' On a miss, the last probe index is reported only to a caller that passed IndexLocation
        ' as 0.
        If IndexLocation = 0 Then IndexLocation = i

        Return -1

WayBadError:
        MsgBox("Error in BinarySearch" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact CalteBex at support@company.example")
    End Function


End Module
End Namespace
