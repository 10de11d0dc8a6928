' Turns one conductor record from a thermal model text deck into one or more entries of
' tmmConductors. Each entry gets a conductor number, the indices of its two end nodes in
' tmmNodeList or tmmRadkNodeList, a conductance expression and a type. GetConductor first reads
' past lines starting with C or FAC, moves any $ comment out of the line, strips spaces and splits
' the rest on commas. A numeric first field marks a plain record: either one four-field line, or a
' record continued over later lines until its field count is even. Otherwise a keyword such as SIV
' or GEN, joined to the conductor number, selects a single conductor or a generated set whose
' numbers advance by fixed steps. If the last entry has an unresolved node, every entry from the
' call is removed; run-time errors go to a handler that reports them and sets ErrorEncountered.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop
Namespace TARP
Partial Public Class ThermalModel
#Region "Subroutines"
    ''' <summary>
    ''' InputStr is the line the caller has already read. TextStream is read further whenever that
    ''' line is skipped or the record continues, so on return the stream sits past everything
    ''' consumed. CurrentSubmodel and CurrentComment are ByVal, so the dot appended below and the
    ''' comment split off the line stay local to this call. BuiltSubmodels is consulted only at the
    ''' end, to decide whether an unresolved node is dropped quietly or reported.
    ''' </summary>
    Public Sub GetConductor(ByVal InputStr As String, ByVal TextStream As tarpSession.StreamReaderPlus, Optional ByVal CurrentSubmodel As String = "", Optional ByVal CurrentComment As String = "", Optional ByVal Radk As Boolean = False, Optional ByRef BuiltSubmodels() As String = Nothing, Optional ByVal IsExtRadk As Boolean = False)
        'Radk=TRUE if this conductor was read in from a SINDA TMG SUBMODEL ..RADIATION section
        'IsExtRadk=TRUE if this is a conductor file containing 
        'IsExtRadk requires TMG conductor number be in cond number and temperature nodes should be ignored
        Dim i As Integer, stringHold As String
        Dim dataArray() As String, NoEntries As Integer
        ' Holds the count of tmmConductors on entry, taken before anything is read or added. The
        ' rollback at the end removes entries until the count is back to this value, which undoes
        ' every entry this call added, including every member of a generated set.
        Dim iStartCountTotal As Long
        ' Prefix and node number of the current entry's end nodes. The prefix keeps its trailing
        ' dot, for example "WALL." and 12 for "WALL.12", so prefix & number rebuilds the key
        ' searched in the node lists. These variables keep their last values after the loops, and
        ' the final unresolved-node check relies on that.
        Dim TempSubmodel As String, TempSubmodeli As String, TempNodeiNumber As Integer
        Dim TempSubmodelj As String, TempNodejNumber As Integer
        Dim IsFirstIteration As Boolean
        ' x holds the conductor number text taken after a keyword. tempStr and str1 keep the
        ' original node fields, with any minus sign, or the full key being matched in the node-j
        ' scan.
        Dim tempStr As String, str1 As String, x As String

        iStartCountTotal = tmmConductors.Count
        ' Any run-time error from here on, such as a failed numeric conversion or a Substring
        ' beyond the end of a short field, jumps to ErrorRoutine.
        On Error GoTo ErrorRoutine

        ' Turns a submodel name such as "WALL" into the prefix "WALL.". Every conductor key and
        ' node key is built as prefix followed by number, for example "WALL.12". An empty submodel
        ' stays empty, so the keys are bare numbers such as "12".
        If CurrentSubmodel <> "" Then CurrentSubmodel = CurrentSubmodel & "."

        ' If the given line starts with C in either case, that line and each following line
        ' starting with C are read past. The loop stops at the first line starting with anything
        ' else. A null read means the stream has ended, and the method returns without adding
        ' anything. Lines read here are trimmed before they are tested.
        Do While InputStr.Substring(0, 1).ToUpper = "C"
            InputStr = TextStream.ReadLine() 'read next line
            If IsNothing(InputStr) Then Exit Sub
            InputStr = InputStr.Trim()
            ' After each C line, any run of lines starting with FAC in either case is also read
            ' past before the outer test looks at the next line.
            Do While InputStr.ToUpper Like "FAC*"
                InputStr = TextStream.ReadLine() 'read next line
                If IsNothing(InputStr) Then Exit Sub
                InputStr = InputStr.Trim()
            Loop
        Loop
        ' Everything after the first $ becomes the comment and is cut from the data. Example: "12,
        ' 5, 6, 1.5 $ wall" leaves "12, 5, 6, 1.5" as data and "wall" as the comment.
        If InputStr.IndexOf("$") <> -1 Then
            CurrentComment = InputStr.Substring(InputStr.IndexOf("$") + 1).Trim
            InputStr = InputStr.Substring(0, InputStr.IndexOf("$")).Trim
        End If

        ' With spaces removed and letters upper-cased, fields such as "WALL.5" compare directly
        ' with the keys in the node lists and with the keywords tested below.
        InputStr = ReplaceString(InputStr, " ", "").ToUpper 'remove all spaces
        ' A comma right after a three-character non-numeric keyword is dropped, so the keyword and
        ' the conductor number form one field. Example: "SIV,12,5,6,G" becomes "SIV12,5,6,G", so
        ' field 0 is "SIV12" and the number is read from its fourth character on. A line shorter
        ' than four characters fails this Substring and goes to ErrorRoutine.
        If InputStr.Substring(3, 1) = "," And Not IsNumericPlus(InputStr.Substring(0, 3)) Then _
            InputStr = InputStr.Substring(0, 3) & InputStr.Substring(4)
        'remove extraneous comma at end of string.  This can happen if comment was removed above
        If InputStr Like "*," Then InputStr = InputStr.Substring(0, InputStr.Length - 1)
        ' Splits the text on commas into dataArray. Every later step reads fields by their
        ' position in it.
        dataArray = ParseString(InputStr, ",", NoEntries)
        ' While capacity is ten million or less, growth is left to Add. Above that, if one more
        ' entry would not fit, capacity is raised by another ten million and a garbage collection
        ' is forced. The test runs once per call, before any entry is added.
        If tmmConductors.Capacity > 10000000 Then
            If tmmConductors.Count + 1 > tmmConductors.Capacity Then
                With tmmConductors
                    .Capacity = .Capacity + 10000000
                End With
                GC.Collect()
            End If
        End If
        If Radk Then
            ' Radiation conductors are indexed against tmmRadkSubmodels. When that array does not
            ' exist yet, it is created with the current prefix as its only element, so the
            ' searches that follow have an array to look in.
            If IsNothing(tmmRadkSubmodels) Then
                ReDim tmmRadkSubmodels(0)
                tmmRadkSubmodels(0) = CurrentSubmodel
            End If
            Dim b As Integer = BinarySearch(CurrentSubmodel, tmmRadkSubmodels, )
            If b = -1 Then
                Dim tmpsubmodel As String = CurrentSubmodel.Replace(".", "")
                b = BinarySearch(tmpsubmodel, tmmRadkSubmodels, )
            End If
        Else
            ' The same seeding applies to tmmSubmodels, which ordinary conductors are indexed
            ' against.
            If IsNothing(tmmSubmodels) Then
                ReDim tmmSubmodels(0)
                tmmSubmodels(0) = CurrentSubmodel
            End If
            Dim b As Integer = BinarySearch(CurrentSubmodel, tmmSubmodels, )
            If b = -1 Then
                Dim tmpsubmodel As String = CurrentSubmodel.Replace(".", "")
                b = BinarySearch(tmpsubmodel, tmmSubmodels, )
            End If
        End If
        ' A numeric first field means the line starts with a bare conductor number and has no
        ' keyword. This path covers both radiation and ordinary lists. Otherwise the first field
        ' carries a keyword with the number after it.
        If IsNumericPlus(dataArray(0)) Then
            'this section handles CoP conductors (not in suport of TMG concatenated submodels)
            'form:  cond,node1,node2,conductance
            If dataArray.GetUpperBound(0) = 3 Then
                ' Exactly four fields, cond,node1,node2,conductance, make one entry keyed by
                ' prefix and conductor number, for example "WALL.12". The new entry is always the
                ' last one in tmmConductors, and the With block fills it in.
                tmmConductors.Add(CurrentSubmodel & dataArray(0))
                With tmmConductors(tmmConductors.Count - 1)
                    ' The field text is assigned to CondNo and converted by Visual Basic. The sign
                    ' of CondNo later decides CondType.
                    .CondNo = dataArray(0)
                    If Radk Then
                        ' The submodel is looked up first with its trailing dot and then without
                        ' it, so a list holding either "WALL." or "WALL" is matched. Radiation
                        ' entries look in tmmRadkSubmodels; all others look in tmmSubmodels.
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmRadkSubmodels)
                        If .SubmodelIndex = -1 Then
                            TempSubmodel = CurrentSubmodel.Replace(".", "")
                            .SubmodelIndex = BinarySearch(TempSubmodel, tmmRadkSubmodels)
                        End If
                    Else
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If .SubmodelIndex = -1 Then
                            TempSubmodel = CurrentSubmodel.Replace(".", "")
                            .SubmodelIndex = BinarySearch(TempSubmodel, tmmSubmodels)
                        End If
                    End If
                    ' The raw node fields are kept before their minus signs are stripped. The sign
                    ' is needed again after the lookups, because it is applied to the found index
                    ' rather than to the name that is searched.
                    Dim node1 As String = dataArray(1)
                    Dim node2 As String = dataArray(2)
                    dataArray(1) = dataArray(1).Replace("-", "")
                    dataArray(2) = dataArray(2).Replace("-", "")
                    IsFirstIteration = True
                    ' A bare node number belongs to the current submodel. A field such as "WALL.5"
                    ' is instead split at its first dot into the prefix "WALL." and the number 5.
                    If IsNumericPlus(dataArray(1)) Then
                        TempSubmodeli = CurrentSubmodel
                        TempNodeiNumber = CInt(dataArray(1))
                        ' When the previous entry used the same prefix and node number for its
                        ' first node, its NodeIIndex is copied and no search is done. Consecutive
                        ' conductors from one node therefore cost a single lookup. The copied
                        ' value carries whatever sign the previous entry stored.
                        If tmmConductors.Count > 1 Then
                            If (TempSubmodeli = tmmConductors(tmmConductors.Count - 2).SubmodelI) AndAlso (TempNodeiNumber = tmmConductors(tmmConductors.Count - 2).NodeI) Then
                                .NodeIIndex = tmmConductors(tmmConductors.Count - 2).NodeIIndex
                            Else
                                If Radk Then
                                    ' The key is looked up as prefix and number. If BinarySearch
                                    ' returns -1, it is tried again with a leading "-", for
                                    ' example "-WALL.5", which covers nodes listed under a
                                    ' negative name.
                                    .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                    If .NodeIIndex = -1 Then
                                        .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                    End If
                                Else
                                    .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                    If .NodeIIndex = -1 Then .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                End If
                            End If
                        Else
                            ' The first conductor in the list has no predecessor to copy from, so
                            ' its first node is always searched.
                            If Radk Then
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                If .NodeIIndex = -1 Then
                                    .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                End If
                            Else
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                If .NodeIIndex = -1 Then .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                        End If
                    Else
                        ' The prefix keeps its dot: "WALL.5" gives "WALL." and "5", and the text
                        ' is converted when it is assigned to the Integer. A field with no dot
                        ' yields an empty prefix and the whole field as the number. Text that
                        ' won't convert raises an error, which ErrorRoutine handles.
                        TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                        TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                        If tmmConductors.Count > 1 Then
                            ' The same reuse test applies to a prefixed node: both the prefix with
                            ' its dot and the converted number must equal the previous entry's
                            ' SubmodelI and NodeI.
                            If (TempSubmodeli = tmmConductors(tmmConductors.Count - 2).SubmodelI) AndAlso (TempNodeiNumber = tmmConductors(tmmConductors.Count - 2).NodeI) Then
                                .NodeIIndex = tmmConductors(tmmConductors.Count - 2).NodeIIndex
                            Else
                                If Radk Then
                                    .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                    If .NodeIIndex = -1 Then
                                        .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                    End If
                                Else
                                    .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                    If .NodeIIndex = -1 Then .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                End If
                            End If
                        Else
                            If Radk Then
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                If .NodeIIndex = -1 Then
                                    .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmRadkNodeList)
                                End If
                            Else
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                If .NodeIIndex = -1 Then .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                        End If
                    End If
                    ' The second node tries a short forward scan before it falls back to the
                    ' binary search. str1 is the full key, for example "WALL.8".
                    If IsNumericPlus(dataArray(2)) Then
                        TempSubmodelj = CurrentSubmodel
                        TempNodejNumber = CInt(dataArray(2))
                        str1 = TempSubmodelj & TempNodejNumber.ToString
                        If tmmConductors.Count > 1 AndAlso Not Radk Then
                            ' Only ordinary conductors scan. The 20 positions after the previous
                            ' entry's NodeJIndex in tmmNodeList are compared with str1. Example: a
                            ' previous NodeJIndex of 40 checks positions 41 to 60; a match at 43
                            ' sets NodeJIndex to 43, and Exit For leaves i at 3. Without a match,
                            ' the For ends with i at 21. The previous entry's own position is not
                            ' in the window, so a repeated second node goes to the search. The "-"
                            ' name is not tried during the scan.
                            For i = 1 To 20
                                ' Keeps each probe inside the array. A previous NodeJIndex made
                                ' negative by a minus sign puts the whole window below zero: for
                                ' example, -40 gives -39 to -20. No position is then probed, and i
                                ' reaches 21.
                                If i + tmmConductors(tmmConductors.Count - 2).NodeJIndex >= 0 AndAlso i + tmmConductors(tmmConductors.Count - 2).NodeJIndex <= tmmNodeList.GetUpperBound(0) Then
                                    If str1 = tmmNodeList(i + tmmConductors(tmmConductors.Count - 2).NodeJIndex) Then
                                        .NodeJIndex = i + tmmConductors(tmmConductors.Count - 2).NodeJIndex
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            ' With no earlier conductor, or for radiation nodes, there is no scan, so i is
                            ' forced to 21 to take the search below.
                            i = 21
                        End If
                        ' i equals 21 only when the scan found nothing or was skipped, so this
                        ' search runs exactly when NodeJIndex has not been set above.
                        If i = 21 Then
                            If Radk Then
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmRadkNodeList)
                                If .NodeJIndex = -1 Then
                                    .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmRadkNodeList)
                                End If
                            Else
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                If .NodeJIndex = -1 Then .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                        End If 'if previous node matched
                    Else
                        ' A prefixed second node is split at its dot just like the first node,
                        ' converted with CInt, and then goes through the same scan and search.
                        TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                        TempNodejNumber = CInt(dataArray(2).Substring(dataArray(2).IndexOf(".") + 1))
                        str1 = TempSubmodelj & TempNodejNumber.ToString
                        If tmmConductors.Count > 1 AndAlso Not Radk Then
                            For i = 1 To 20
                                If i + tmmConductors(tmmConductors.Count - 2).NodeJIndex >= 0 AndAlso i + tmmConductors(tmmConductors.Count - 2).NodeJIndex <= tmmNodeList.GetUpperBound(0) Then
                                    If str1 = tmmNodeList(i + tmmConductors(tmmConductors.Count - 2).NodeJIndex) Then
                                        .NodeJIndex = i + tmmConductors(tmmConductors.Count - 2).NodeJIndex
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            i = 21
                        End If
                        If i = 21 Then
                            If Radk Then
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmRadkNodeList)
                                If .NodeJIndex = -1 Then
                                    .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmRadkNodeList)
                                End If
                            Else
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                If .NodeJIndex = -1 Then .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                        End If 'if previous node matched
                    End If
                    ' A minus sign on the original field is carried over by negating the found
                    ' index. An index of -1 is left alone, so a failed lookup can still be told
                    ' apart at the end. Example: "-5" found at position 17 stores -17. A node
                    ' found at position 0 stays 0, because negating it changes nothing.
                    If node1.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                    If node2.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex

                    ' The fourth field is stored as the conductance text, with no submodel prefix
                    ' added on this path. The generation type is empty for plain conductors.
                    .CondExpression = dataArray(3)
                    .CondGenerationType = ""
                    ' A negative conductor number gives type "R", and any other gives "L". With
                    ' IsExtRadk set, "R" becomes "Rk". Example: CondNo -5 gives "R", or "Rk" when
                    ' read from an external radiation file; CondNo 5 gives "L".
                    .CondType = If(.CondNo < 0, "R", "L")
                    If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                    If (TempNodeiNumber < 0) And (TempNodejNumber > 0) Then
                    ElseIf (TempNodeiNumber > 0) And (TempNodejNumber < 0) Then
                    End If
                End With
            Else
                ' A numeric record with other than four fields may continue on the following
                ' lines. Both layouts handled below end with an even number of fields, so lines
                ' are appended while the count is odd. If the stream ends first, a message is
                ' shown and the method returns before any entry has been added.
                Do While (dataArray.GetUpperBound(0) + 1) Mod 2 <> 0
                    InputStr = InputStr.Trim
                    stringHold = TextStream.ReadLine() 'read next line
                    If IsNothing(stringHold) Then
                        MsgBox("End of file reached prior to multi-line conductor being completed")
                        Exit Sub
                    End If
                    stringHold = stringHold.Trim()
                    ' Only the part before $ is kept. Unlike the first line, a comment on a
                    ' continuation line is discarded rather than split off. Continuation text is
                    ' also not upper-cased.
                    If stringHold.IndexOf("$") <> -1 Then stringHold = stringHold.Substring(0, stringHold.IndexOf("$")).Trim
                    stringHold = ReplaceString(stringHold, " ", "")
                    'remove extraneous comma at end of string.  This can happen if comment was removed above
                    If stringHold Like "*," Then stringHold = stringHold.Substring(0, stringHold.Length - 1)
                    ' The whole joined text is split again on each pass, so the odd/even test sees
                    ' the new total. Example: "12,1,2,3,4" has five fields; appending a next line
                    ' of "0.5" gives six fields, which ends the loop.
                    InputStr = InputStr & "," & stringHold
                    dataArray = ParseString(InputStr, ",", NoEntries)
                Loop
                ' When FileType equals the value tested here and field 3 is not an integer, the
                ' record is read as groups of four, cond,node1,node2,expression, with one entry
                ' per group. Otherwise the record holds one conductor number, then node pairs,
                ' then a single expression at the end.
                If FileType = "SINDA/G" And Not IsInteger(dataArray(3)) Then
                    ' The group count is the field count divided by four. Example: eight fields
                    ' give groups 0 and 1, which read fields 0 to 3 and 4 to 7.
                    For i = 0 To CInt((dataArray.GetUpperBound(0) + 1) / 4) - 1
                        ' Each group's key uses CInt of its conductor field, so a field such as
                        ' "12.0" yields the key "12" after the prefix.
                        tmmConductors.Add(CurrentSubmodel & CInt(dataArray(i * 4)).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = dataArray(i * 4)
                            ' This layout looks only in tmmSubmodels and tmmNodeList, whatever
                            ' Radk is. It has no dot-less retry, no "-" retry and no minus-sign
                            ' handling.
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(4 * i + 1)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(4 * i + 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(4 * i + 1).Substring(0, dataArray(4 * i + 1).IndexOf(".") + 1)
                                TempNodeiNumber = dataArray(4 * i + 1).Substring(dataArray(4 * i + 1).IndexOf(".") + 1)
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(4 * i + 2)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(4 * i + 2))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(4 * i + 2).Substring(0, dataArray(4 * i + 2).IndexOf(".") + 1)
                                TempNodejNumber = dataArray(4 * i + 2).Substring(dataArray(4 * i + 2).IndexOf(".") + 1)
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            'Cond offset section
                            .CondExpression = dataArray(4 * i + 3)
                            ' An expression that starts with A and a digit, or with "A(" and a
                            ' digit, gets the submodel prefix. Example: "A12" in submodel WALL
                            ' becomes "WALL.A12", while "1.5" or "B3" stay unchanged. With no
                            ' submodel the prefix is empty, so nothing changes.
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        End With
                    Next
                Else
                    ' The fields between the conductor number and the final expression are node
                    ' pairs, so the pair count is (upper bound - 1) / 2. Example: "12,1,2,3,4,0.5"
                    ' has upper bound 5, giving 2 entries, for nodes 1-2 and 3-4. Both are keyed
                    ' "12" after the prefix, share CondNo 12 and use the expression "0.5".
                    For i = 1 To CInt((dataArray.GetUpperBound(0) - 1) / 2)
                        tmmConductors.Add(CurrentSubmodel & CInt(dataArray(0)).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = dataArray(0)
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(2 * i - 1)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(2 * i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(2 * i - 1).Substring(0, dataArray(2 * i - 1).IndexOf(".") + 1)
                                TempNodeiNumber = dataArray(2 * i - 1).Substring(dataArray(2 * i - 1).IndexOf(".") + 1)
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(2 * i)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(2 * i))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(2 * i).Substring(0, dataArray(2 * i).IndexOf(".") + 1)
                                TempNodejNumber = dataArray(2 * i).Substring(dataArray(2 * i).IndexOf(".") + 1)
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            'Cond offset section
                            .CondExpression = dataArray(dataArray.GetUpperBound(0))
                            ' The shared last field is prefixed separately for each entry, using
                            ' the same A-digit rule as the grouped layout.
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        End With
                    Next
                End If

            End If
        Else
            'this section handles TMG conductors (and SINDA conductors like CAL) in support of TMG concatenated submodels
            'for TMG-generated conductors conductors 
            'SIV,ds,np,nd,n1,n1i,n1j,n2,n2i,n2j,id,ip,em,e1,e1i,e1j,e2,e2i,e2j,CondOffset on 3 lines
            'SP V,ds,mp,nd,n1,n1i,n1j,n2,n2i,n2j,ld,cnop,sdp,cnos,ti,tf,to,c1,cnt,condno
            'SIVM same as SIV
            'SIM
            'SPM same as SIVM
            'SIMM same as SIV
            'SIMA same as SIV
            'SPMA same as SPVM
            'DIV
            'DPV same as DIV
            'DIM
            'DPM same as DIM
            'PIV
            'PIM
            x = dataArray(0).Substring(3).Trim
            ' Four-letter keywords ending in A or M would leave that letter in front of the
            ' number, so for them the number starts after the fourth character. Example: "SIVM12"
            ' gives x = "12" instead of "M12", while "SIV12" already gets "12" from the
            ' three-character cut. The comma test looks at the fifth character and skips one comma
            ' found there.
            If dataArray(0).Substring(0, 4) = "SIVA" Or dataArray(0).Substring(0, 4) = "SIVM" Or dataArray(0).Substring(0, 4) = "SPVA" Or dataArray(0).Substring(0, 4) = "SPVM" Or dataArray(0).Substring(0, 4) = "SIMA" Or dataArray(0).Substring(0, 4) = "SIMM" Or dataArray(0).Substring(0, 4) = "SPMA" Or dataArray(0).Substring(0, 4) = "SPMM" Then
                If dataArray(0).Substring(4, 1) = "," Then
                    x = dataArray(0).Substring(5).Trim
                Else
                    x = dataArray(0).Substring(4).Trim
                End If
            End If
            ' When the number part of a keyword line isn't numeric, the problem is reported and
            ' nothing is added. The final check is skipped too, because the method returns here.
            If Not IsNumericPlus(x) Then
                MsgBox("Illegal value found for Cond number.  Must be numeric.  Last line processed was" & vbCrLf & InputStr)
                Exit Sub
            End If
            ' The case is chosen by the first three characters only, so a SIVM line is handled by
            ' the SIV case and a SIMA line by the SIM case. A keyword that isn't listed adds no
            ' entry.
            Select Case dataArray(0).Substring(0, 3)
                Case "CAL"
                    ' CAL layout: fields 1 and 2 are the nodes, and fields 3 to 6 build the
                    ' expression. The generation type is set to "CAL".
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        ' The expression is built as text from four fields. Example: fields "2",
                        ' "3", "4", "5" give "2*3*4/5". No submodel prefix is added here.
                        .CondExpression = dataArray(3) & "*" & dataArray(4) & "*" & dataArray(5) & "/" & dataArray(6)
                        .CondGenerationType = "CAL"
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                    End With
                Case "GEN"
                    ' Generated set layout: x is the first conductor number, field 1 the count and
                    ' field 2 the step between conductor numbers. Fields 3 and 4 give the first i
                    ' node and its step, fields 5 and 6 the first j node and its step, and field 7
                    ' the expression. A negative start with a positive step has its step negated,
                    ' so every number in the set stays negative and keeps type "R".
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    ' Example: "GEN-10,3,1,5,1,20,2,0.4" gives conductors -10, -11 and -12 between
                    ' nodes 5-20, 6-22 and 7-24, each with the expression "0.4". A count of zero
                    ' adds nothing.
                    For i = 1 To CInt(dataArray(1))
                        ' The key and CondNo come from the same arithmetic, so the key text always
                        ' matches the stored number.
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                ' The step is added to the numeric part only. A prefixed start
                                ' such as "WALL.5" keeps "WALL." for every entry in the set: with
                                ' step 1, it gives "WALL.5", "WALL.6" and so on.
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            ' Unlike the single keyword cases, this generated set applies no
                            ' minus-sign handling and no "-" retry in the node search, and its
                            ' expression gets no submodel prefix.
                            .CondExpression = dataArray(7)
                            .CondGenerationType = "GEN"
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        End With
                    Next
                ' A single keyword conductor: nodes in fields 1 and 2, expression in field 3.
                ' Minus signs on the nodes are stripped for the lookup and applied to the found
                ' indices, as on the plain path. Only tmmSubmodels and tmmNodeList are used, and
                ' there is no "-" retry.
                Case "SIV", "SPV", "SIVM", "SPVM", "SIVA", "SPVA"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        tempStr = dataArray(1)
                        str1 = dataArray(2)
                        dataArray(1) = dataArray(1).Replace("-", "")
                        dataArray(2) = dataArray(2).Replace("-", "")
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        If tempStr.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                        If str1.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex
                        .CondExpression = dataArray(3)
                        If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                            .CondExpression = CurrentSubmodel & .CondExpression
                        End If
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        ' The generation type records the three-letter keyword, for example "SIV"
                        ' for an SIVM line, since only the first three characters are kept.
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' Generated like GEN, with the same field positions and the same negative-step
                ' rule, but the expression is the product of fields 7 and 8. Only the start of
                ' that text is tested and prefixed: fields "A3" and "A4" in submodel WALL give
                ' "WALL.A3*A4".
                Case "SIM", "SPM", "SIMM", "SPMM", "SIMA", "SPMA"
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    For i = 1 To CInt(dataArray(1))
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            .CondExpression = dataArray(7) & "*" & dataArray(8)
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                            .CondGenerationType = dataArray(0).Substring(0, 3)
                        End With
                    Next
                ' Single like SIV, with the same node and minus-sign handling. Field 3 is not
                ' read, and the expression is the product of fields 4 and 5.
                Case "DIV", "DPV"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        tempStr = dataArray(1)
                        str1 = dataArray(2)
                        dataArray(1) = dataArray(1).Replace("-", "")
                        dataArray(2) = dataArray(2).Replace("-", "")
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        If tempStr.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                        If str1.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex
                        .CondExpression = dataArray(4) & "*" & dataArray(5)
                        If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                            .CondExpression = CurrentSubmodel & .CondExpression
                        End If
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' A generated set with the GEN field positions and negative-step rule. Fields 7 to
                ' 10 supply two products that are combined below.
                Case "DIM", "DPM"
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    For i = 1 To CInt(dataArray(1))
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            ' Example: fields 7 to 10 of "2", "3", "4", "5" give "1./(1./(2*3) +
                            ' 1./(4*5))".
                            stringHold = dataArray(7) & "*" & dataArray(8)
                            If stringHold Like "A#*" Or stringHold Like "A(#*)" Then
                                stringHold = CurrentSubmodel & stringHold
                            End If
                            ' The two products are combined in series as 1/(1/(f7*f8) +
                            ' 1/(f9*f10)). Each product is qualified with the submodel prefix on
                            ' its own.
                            .CondExpression = "1./(1./(" & stringHold & ") + 1./("
                            stringHold = dataArray(9) & "*" & dataArray(10)
                            If stringHold Like "A#*" Or stringHold Like "A(#*)" Then
                                stringHold = CurrentSubmodel & stringHold
                            End If
                            .CondExpression = .CondExpression & stringHold & "))"
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                            .CondGenerationType = dataArray(0).Substring(0, 3)
                        End With
                    Next
                ' A single conductor with the same node and minus-sign handling as SIV. No
                ' expression field is read, and CondExpression is not assigned in this case.
                Case "BIV"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        tempStr = dataArray(1)
                        str1 = dataArray(2)
                        dataArray(1) = dataArray(1).Replace("-", "")
                        dataArray(2) = dataArray(2).Replace("-", "")
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        If tempStr.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                        If str1.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' A generated set with the GEN field positions and negative-step rule. As in BIV,
                ' no expression is assigned.
                Case "BIM"
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    For i = 1 To CInt(dataArray(1))
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                            .CondGenerationType = dataArray(0).Substring(0, 3)
                        End With
                    Next
                ' Same node and minus-sign handling as BIV, and likewise no expression is
                ' assigned.
                Case "PIV"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        tempStr = dataArray(1)
                        str1 = dataArray(2)
                        dataArray(1) = dataArray(1).Replace("-", "")
                        dataArray(2) = dataArray(2).Replace("-", "")
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        If tempStr.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                        If str1.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' Same generation as BIM: fields 1 to 6 give the count, the steps and the start
                ' nodes, and no expression is assigned.
                Case "PIM"
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    For i = 1 To CInt(dataArray(1))
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                            .CondGenerationType = dataArray(0).Substring(0, 3)
                        End With
                    Next
                ' Reads only the two nodes: no minus-sign handling, no "-" retry and no
                ' expression. The single cases SIT, CYC, DLT and CSP below follow the same
                ' pattern.
                Case "TVS"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' Handles nodes and minus signs like PIV and assigns no expression.
                Case "PER"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        tempStr = dataArray(1)
                        str1 = dataArray(2)
                        dataArray(1) = dataArray(1).Replace("-", "")
                        dataArray(2) = dataArray(2).Replace("-", "")
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        If tempStr.IndexOf("-") <> -1 AndAlso .NodeIIndex <> -1 Then .NodeIIndex = -.NodeIIndex
                        If str1.IndexOf("-") <> -1 AndAlso .NodeJIndex <> -1 Then .NodeJIndex = -.NodeJIndex
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                Case "SIT"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                Case "CYC"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                Case "DLT"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                Case "CSP"
                    tmmConductors.Add(CurrentSubmodel & x)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = x
                        .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                        If IsNumericPlus(dataArray(1)) Then
                            TempSubmodeli = CurrentSubmodel
                            TempNodeiNumber = CInt(dataArray(1))
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodeli = dataArray(1).Substring(0, dataArray(1).IndexOf(".") + 1)
                            TempNodeiNumber = dataArray(1).Substring(dataArray(1).IndexOf(".") + 1)
                            .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                        End If
                        If IsNumericPlus(dataArray(2)) Then
                            TempSubmodelj = CurrentSubmodel
                            TempNodejNumber = CInt(dataArray(2))
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        Else
                            TempSubmodelj = dataArray(2).Substring(0, dataArray(2).IndexOf(".") + 1)
                            TempNodejNumber = dataArray(2).Substring(dataArray(2).IndexOf(".") + 1)
                            .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                        End If
                        'Cond offset section
                        .CondType = If(.CondNo < 0, "R", "L")
                        If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                        .CondGenerationType = dataArray(0).Substring(0, 3)
                    End With
                ' Generated with the GEN field positions and negative-step rule. It is the only
                ' generated case whose node search retries with a "-" name. No sign is applied to
                ' the indices, and no expression is assigned.
                Case "CSM"
                    If CInt(x) < 0 AndAlso CInt(dataArray(2)) > 0 Then dataArray(2) = "-" & dataArray(2)
                    For i = 1 To CInt(dataArray(1))
                        tmmConductors.Add(CurrentSubmodel & (CInt(x) + ((i - 1) * CInt(dataArray(2)))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(x) + ((i - 1) * CInt(dataArray(2)))
                            .SubmodelIndex = BinarySearch(CurrentSubmodel, tmmSubmodels)
                            If IsNumericPlus(dataArray(3)) Then
                                TempSubmodeli = CurrentSubmodel
                                TempNodeiNumber = CInt(dataArray(3)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                ' Example: if the node key "WALL.7" is not found, it is retried as
                                ' "-WALL.7". If that is absent too, the index stays -1 and the
                                ' final check handles it.
                                If .NodeIIndex = -1 Then
                                    .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                End If
                            Else
                                TempSubmodeli = dataArray(3).Substring(0, dataArray(3).IndexOf(".") + 1)
                                TempNodeiNumber = CInt(dataArray(3).Substring(dataArray(3).IndexOf(".") + 1)) + (CInt(dataArray(4)) * (i - 1))
                                .NodeIIndex = BinarySearch(TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                If .NodeIIndex = -1 Then
                                    .NodeIIndex = BinarySearch("-" & TempSubmodeli & TempNodeiNumber.ToString, tmmNodeList)
                                End If
                            End If
                            If IsNumericPlus(dataArray(5)) Then
                                TempSubmodelj = CurrentSubmodel
                                TempNodejNumber = CInt(dataArray(5)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                If .NodeJIndex = -1 Then
                                    .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                End If
                            Else
                                TempSubmodelj = dataArray(5).Substring(0, dataArray(5).IndexOf(".") + 1)
                                TempNodejNumber = CInt(dataArray(5).Substring(dataArray(5).IndexOf(".") + 1)) + (CInt(dataArray(6)) * (i - 1))
                                .NodeJIndex = BinarySearch(TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                If .NodeJIndex = -1 Then
                                    .NodeJIndex = BinarySearch("-" & TempSubmodelj & TempNodejNumber.ToString, tmmNodeList)
                                End If
                            End If
                            .CondType = If(.CondNo < 0, "R", "L")
                            If .CondType = "R" And IsExtRadk Then .CondType = "Rk"
                            .CondGenerationType = dataArray(0).Substring(0, 3)
                        End With
                    Next
            End Select
        End If
        ' Only the last entry added by this call is checked. A node index of -1 means BinarySearch
        ' found neither the plain name nor the "-" prefixed name. TempSubmodeli and
        ' TempSubmodelj still hold that entry's two node prefixes, for example "WALL.", or the
        ' current submodel for bare node numbers.
        If tmmConductors(tmmConductors.Count - 1).NodeIIndex = -1 Or tmmConductors(tmmConductors.Count - 1).NodeJIndex = -1 Then
            ' An unresolved node is dropped quietly when either node's prefix is missing from
            ' BuiltSubmodels. Only when both prefixes are listed is the missing node shown as an
            ' error. For a bare node number, the prefix tested is the current submodel prefix,
            ' which may be empty.
            If BinarySearch(TempSubmodeli, BuiltSubmodels) = -1 Or BinarySearch(TempSubmodelj, BuiltSubmodels) = -1 Then
                ' Example: 100 entries on entry and a generated set of 3 bring the count to 103,
                ' and this loop removes three entries to return to 100.
                Do Until tmmConductors.Count = iStartCountTotal
                    tmmConductors.RemoveAt(tmmConductors.Count - 1)
                Loop
                Exit Sub
            Else
                ' The message includes the line being parsed. The same rollback then runs, so no
                ' partial set is left in tmmConductors.
                MsgBox("ERROR: Node referenced by conductor not found with new method." & vbCrLf & "This is likely the result of a node being found in Conductor Data" & vbCrLf & "but not being defined in Node Data.  This can occur with unbuilt" & vbCrLf & "submodels which are not handled by COVeR" & vbCrLf & "Please contact Contoso Support if this error occurs." & vbCrLf & "Line found where this occurs is:" & vbCrLf & InputStr.ToString)
                Do Until tmmConductors.Count = iStartCountTotal
                    tmmConductors.RemoveAt(tmmConductors.Count - 1)
                Loop
            End If
        End If
        ' Keeps the normal path out of the error handler that follows.
        Exit Sub
ErrorRoutine:
        ' Reached from any run-time error after On Error. The message gives the current InputStr,
        ' Err.Description and Err.Erl, and the same text goes to LogStream when it exists. Entries
        ' added before the error are not removed here.
        MsgBox("Error in ThermalModel.GetConductor.  Last line read was " & vbCrLf & InputStr & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        If Not IsNothing(LogStream) Then LogStream.WriteLine("Error in ThermalModel.GetConductor.  Last line read was " & vbCrLf & InputStr & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        ' Sets the shared ErrorEncountered flag. The method then ends without raising the error
        ' further.
        ErrorEncountered = True

    End Sub
#End Region
End Class
End Namespace
