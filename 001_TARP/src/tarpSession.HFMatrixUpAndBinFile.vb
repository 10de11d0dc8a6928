' Rolls a five-level hierarchy of group-to-group heat-flow matrices up from the finest level, and
' saves or restores all five levels in one binary file. PopulateHFMatrixUp takes
' Sub3GroupHeatFlows as its source and fills Sub2GroupHeatFlows, SubGroupHeatFlows,
' MinorGroupHeatFlows and MajorGroupHeatFlows in that order, each summed from the one built just
' before it, using Temps.LocalGroups to map each group to its parent. WriteGroupHeatFlowsToBIN
' stores the five arrays from Major down to Sub3, and ReadGroupHeatFlowsFromBIN reads them back in
' the same order and shape. Each array is indexed as (value slot, time index, first group, second
' group), and the group axes run parallel to the matching names array.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports OpenTDv63
Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Printing

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase


        Partial Public Class tarpBinaryHeatMap


            ''' <summary>
            ''' Each stage lowers currlevel by one, finds the coarser-level cell for both groups of
            ''' every ordered pair (i, j) at the finer level, and adds the finer cell into it. A
            ''' coarse cell therefore ends up as the sum of all fine cells whose two groups map to
            ''' it. Sub3GroupHeatFlows and all five names arrays must be filled before the call.
            ''' Each stage reads the array the previous stage built, so the four stages cannot be
            ''' reordered.
            ''' </summary>
            Public Sub PopulateHFMatrixUp()


                Dim i As Int32
                Dim j As Int32, intid As Int32
                Dim currgrp As String
                Dim pargrp As String
                Dim currlevel As Byte
                Dim currindex As Int32
                Dim parindex As Int32

                ' Starts at the finest level. Each stage decrements before it runs, so the stages
                ' target levels 4, 3, 2 and 1.
                currlevel = 5
                ' Any runtime error, such as an index outside an array's bounds, jumps to
                ' ErrorHandler. The arrays keep whatever the finished stages had put in them by
                ' then.
                On Error GoTo ErrorHandler


                ' ReDim without Preserve gives a fresh zero-filled array, and the additions below
                ' rely on that as their starting total. The group axes are sized from
                ' Sub2GroupNames. The time axis comes from Sub3GroupHeatFlows, as it does in every
                ' later stage.
                ReDim Sub2GroupHeatFlows(7, Sub3GroupHeatFlows.GetUpperBound(1), Sub2GroupNames.GetUpperBound(0), Sub2GroupNames.GetUpperBound(0))


                ' currlevel is now 4. A Sub3 group whose GroupLevel is 4 or less keeps its own
                ' name, and deeper groups are replaced by their ParentGroup.
                currlevel = currlevel - 1
                For i = 0 To Sub3GroupNames.GetUpperBound(0)
                    currgrp = Sub3GroupNames(i)
                    currindex = i

                    ' Only the exact spelling Misc skips the Temps.LocalGroups lookup. The check
                    ' below compares in upper case, so a ParentGroup named Misc in any casing also
                    ' lands in the Misc slot.
                    If currgrp = "Misc" Then
                        pargrp = "Misc"
                    Else
                        ' Example: with currlevel 4, a level-5 group whose ParentGroup is P maps
                        ' to P, while a group already at level 3 maps to itself. Such a shallow
                        ' group is carried into each coarser array under its own name, so that
                        ' name has to be present in the coarser names array for the lookup below.
                        If Temps.LocalGroups(currgrp).GroupLevel <= currlevel Then
                            pargrp = currgrp
                        Else
                            pargrp = Temps.LocalGroups(currgrp).ParentGroup
                        End If
                    End If
                    ' Misc always goes to the last slot of the coarser names array, which is why
                    ' the search below stops one entry short of that slot.
                    If pargrp.ToUpper = "MISC" Then
                        parindex = Sub2GroupNames.GetUpperBound(0)
                    Else

                        ' Looks up the parent's row among the coarser names up to the
                        ' second-to-last entry, leaving the final slot to Misc.
                        parindex = BinarySearch(pargrp, Sub2GroupNames, Common.CompareOptions.Binary, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)

                    End If

                    ' Applies the same parent mapping to the second group of the pair to get the
                    ' column parindex2.
                    For j = 0 To Sub3GroupNames.GetUpperBound(0)
                        intid = j
                        Dim currgrp2 As String
                        Dim pargrp2 As String
                        Dim currindex2 As Int32
                        Dim parindex2 As Int32
                        currgrp2 = Sub3GroupNames(j)
                        currindex2 = j
                        If currgrp2 = "Misc" Then
                            pargrp2 = "Misc"
                        Else
                            If Temps.LocalGroups(currgrp2).GroupLevel <= currlevel Then
                                pargrp2 = currgrp2
                            Else
                                pargrp2 = Temps.LocalGroups(currgrp2).ParentGroup
                            End If
                        End If
                        If pargrp2.ToUpper = "MISC" Then
                            parindex2 = Sub2GroupNames.GetUpperBound(0)
                        Else

                            parindex2 = BinarySearch(pargrp2, Sub2GroupNames, Common.CompareOptions.Binary, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)

                        End If


                        ' Or True makes this test always pass, so a group's flow with itself (i =
                        ' j) is summed too. Example: if Sub3 groups A and B share parent P and
                        ' cells (A,A)=1, (A,B)=2, (B,A)=3, (B,B)=4, all four add into (P,P),
                        ' giving 10 for that slot and time index.
                        If currgrp <> currgrp2 Or True Then
                            Dim k As Int32
                            Dim l As Int32
                            ' The time loop stops one short of the upper bound of dimension 1, so
                            ' the last time index of the coarse array stays zero. Only slots 0 to
                            ' 5 of the eight in dimension 0 are summed, so 6 and 7 stay zero.
                            For k = 0 To Sub3GroupHeatFlows.GetUpperBound(1) - 1
                                For l = 0 To 5
                                    Sub2GroupHeatFlows(l, k, parindex, parindex2) = Sub2GroupHeatFlows(l, k, parindex, parindex2) + Sub3GroupHeatFlows(l, k, currindex, currindex2)
                                Next
                            Next

                        End If

                    Next
                Next

                ' Second stage: the same mapping from Sub2 into Sub, with the time axis still
                ' sized from Sub3GroupHeatFlows.
                ReDim SubGroupHeatFlows(7, Sub3GroupHeatFlows.GetUpperBound(1), SubGroupNames.GetUpperBound(0), SubGroupNames.GetUpperBound(0))


                ' Level 3 now: Sub2 groups with GroupLevel 3 or less keep their own name, and the
                ' others take their ParentGroup.
                currlevel = currlevel - 1
                For i = 0 To Sub2GroupNames.GetUpperBound(0)
                    currgrp = Sub2GroupNames(i)
                    currindex = i

                    If currgrp = "Misc" Then
                        pargrp = "Misc"
                    Else
                        If Temps.LocalGroups(currgrp).GroupLevel <= currlevel Then
                            pargrp = currgrp
                        Else
                            pargrp = Temps.LocalGroups(currgrp).ParentGroup
                        End If
                    End If
                    ' As before, Misc takes the last SubGroupNames slot and is left out of the
                    ' search.
                    If pargrp.ToUpper = "MISC" Then
                        parindex = SubGroupNames.GetUpperBound(0)
                    Else

                        parindex = BinarySearch(pargrp, SubGroupNames, Common.CompareOptions.Binary, -1, SubGroupNames.GetUpperBound(0) - 1, -1)

                    End If

                    For j = 0 To Sub2GroupNames.GetUpperBound(0)
                        intid = j
                        Dim currgrp2 As String
                        Dim pargrp2 As String
                        Dim currindex2 As Int32
                        Dim parindex2 As Int32
                        currgrp2 = Sub2GroupNames(j)
                        currindex2 = j
                        If currgrp2 = "Misc" Then
                            pargrp2 = "Misc"
                        Else
                            If Temps.LocalGroups(currgrp2).GroupLevel <= currlevel Then
                                pargrp2 = currgrp2
                            Else
                                pargrp2 = Temps.LocalGroups(currgrp2).ParentGroup
                            End If
                        End If
                        If pargrp2.ToUpper = "MISC" Then
                            parindex2 = SubGroupNames.GetUpperBound(0)
                        Else

                            parindex2 = BinarySearch(pargrp2, SubGroupNames, Common.CompareOptions.Binary, -1, SubGroupNames.GetUpperBound(0) - 1, -1)

                        End If


                        ' Always true, so the diagonal cells of Sub2GroupHeatFlows are added in as
                        ' well.
                        If currgrp <> currgrp2 Or True Then
                            Dim k As Int32
                            Dim l As Int32
                            ' The bound is taken from Sub2GroupHeatFlows, which this method sized
                            ' from Sub3GroupHeatFlows, so the time range matches the first stage.
                            For k = 0 To Sub2GroupHeatFlows.GetUpperBound(1) - 1
                                For l = 0 To 5
                                    SubGroupHeatFlows(l, k, parindex, parindex2) = SubGroupHeatFlows(l, k, parindex, parindex2) + Sub2GroupHeatFlows(l, k, currindex, currindex2)
                                Next
                            Next

                        End If

                    Next
                Next

                ' Third stage: Sub into Minor, sized the same way.
                ReDim MinorGroupHeatFlows(7, Sub3GroupHeatFlows.GetUpperBound(1), MinorGroupNames.GetUpperBound(0), MinorGroupNames.GetUpperBound(0))


                ' Level 2: Sub groups with GroupLevel 2 or less map to themselves in
                ' MinorGroupNames.
                currlevel = currlevel - 1
                For i = 0 To SubGroupNames.GetUpperBound(0)
                    currgrp = SubGroupNames(i)
                    currindex = i

                    If currgrp = "Misc" Then
                        pargrp = "Misc"
                    Else
                        If Temps.LocalGroups(currgrp).GroupLevel <= currlevel Then
                            pargrp = currgrp
                        Else
                            pargrp = Temps.LocalGroups(currgrp).ParentGroup
                        End If
                    End If
                    ' Misc lands in the last MinorGroupNames slot, outside the searched range.
                    If pargrp.ToUpper = "MISC" Then
                        parindex = MinorGroupNames.GetUpperBound(0)
                    Else

                        parindex = BinarySearch(pargrp, MinorGroupNames, Common.CompareOptions.Binary, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)

                    End If

                    For j = 0 To SubGroupNames.GetUpperBound(0)
                        intid = j
                        Dim currgrp2 As String
                        Dim pargrp2 As String
                        Dim currindex2 As Int32
                        Dim parindex2 As Int32
                        currgrp2 = SubGroupNames(j)
                        currindex2 = j
                        If currgrp2 = "Misc" Then
                            pargrp2 = "Misc"
                        Else
                            If Temps.LocalGroups(currgrp2).GroupLevel <= currlevel Then
                                pargrp2 = currgrp2
                            Else
                                pargrp2 = Temps.LocalGroups(currgrp2).ParentGroup
                            End If
                        End If
                        If pargrp2.ToUpper = "MISC" Then
                            parindex2 = MinorGroupNames.GetUpperBound(0)
                        Else

                            parindex2 = BinarySearch(pargrp2, MinorGroupNames, Common.CompareOptions.Binary, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)

                        End If


                        If currgrp <> currgrp2 Or True Then
                            Dim k As Int32
                            Dim l As Int32
                            For k = 0 To SubGroupHeatFlows.GetUpperBound(1) - 1
                                For l = 0 To 5
                                    MinorGroupHeatFlows(l, k, parindex, parindex2) = MinorGroupHeatFlows(l, k, parindex, parindex2) + SubGroupHeatFlows(l, k, currindex, currindex2)
                                Next
                            Next

                        End If

                    Next
                Next

                ' Last stage: Minor into Major at level 1. A Minor group with GroupLevel 1 or less
                ' keeps its own name.
                ReDim MajorGroupHeatFlows(7, Sub3GroupHeatFlows.GetUpperBound(1), MajorGroupNames.GetUpperBound(0), MajorGroupNames.GetUpperBound(0))


                currlevel = currlevel - 1
                For i = 0 To MinorGroupNames.GetUpperBound(0)
                    currgrp = MinorGroupNames(i)
                    currindex = i

                    If currgrp = "Misc" Then
                        pargrp = "Misc"
                    Else
                        If Temps.LocalGroups(currgrp).GroupLevel <= currlevel Then
                            pargrp = currgrp
                        Else
                            pargrp = Temps.LocalGroups(currgrp).ParentGroup
                        End If
                    End If
                    If pargrp.ToUpper = "MISC" Then
                        parindex = MajorGroupNames.GetUpperBound(0)
                    Else

                        parindex = BinarySearch(pargrp, MajorGroupNames, Common.CompareOptions.Binary, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)

                    End If

                    For j = 0 To MinorGroupNames.GetUpperBound(0)
                        intid = j
                        Dim currgrp2 As String
                        Dim pargrp2 As String
                        Dim currindex2 As Int32
                        Dim parindex2 As Int32
                        currgrp2 = MinorGroupNames(j)
                        currindex2 = j
                        If currgrp2 = "Misc" Then
                            pargrp2 = "Misc"
                        Else
                            If Temps.LocalGroups(currgrp2).GroupLevel <= currlevel Then
                                pargrp2 = currgrp2
                            Else
                                pargrp2 = Temps.LocalGroups(currgrp2).ParentGroup
                            End If
                        End If
                        If pargrp2.ToUpper = "MISC" Then
                            parindex2 = MajorGroupNames.GetUpperBound(0)
                        Else

                            parindex2 = BinarySearch(pargrp2, MajorGroupNames, Common.CompareOptions.Binary, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)

                        End If


                        ' Always true, so Major diagonals include each Minor group's flow with
                        ' itself.
                        If currgrp <> currgrp2 Or True Then
                            Dim k As Int32
                            Dim l As Int32
                            For k = 0 To MinorGroupHeatFlows.GetUpperBound(1) - 1
                                For l = 0 To 5
                                    MajorGroupHeatFlows(l, k, parindex, parindex2) = MajorGroupHeatFlows(l, k, parindex, parindex2) + MinorGroupHeatFlows(l, k, currindex, currindex2)
                                Next
                            Next

                        End If

                    Next
                Next


                ' Exit Sub keeps the normal path from falling through into the handler.
                Exit Sub

' Shows the error text in a message box and returns normally, so no exception reaches the caller.
ErrorHandler:
                MsgBox("Error in PopulateHFMatrixUp:" & vbCrLf & Err.Description)
            End Sub


            ''' <summary>
            ''' Writes the five arrays to filename as one little-endian binary stream. The layout is
            ''' an Int32 time count, then, for each level from Major to Sub3, an Int32 upper group
            ''' index followed by six values per (time, first group, second group), with time
            ''' outermost. Example: with 3 time steps and four Major groups, the Major block is a
            ''' 4-byte bound plus 3 × 4 × 4 × 6 = 288 values, which is 1152 bytes if the values are
            ''' Single. ReadGroupHeatFlowsFromBIN depends on this exact order.
            ''' </summary>
            Public Sub WriteGroupHeatFlowsToBIN(ByVal filename As String)

                Dim fs As FileStream
                Dim w As BinaryWriter

                Dim lastnode As Int32
                Dim i, j, k As Int32

                Try
                ' Creates the file, or opens an existing one, and writes from its start.
                fs = New FileStream(filename, FileMode.OpenOrCreate)
                w = New BinaryWriter(fs)

                ' Header: the number of time steps every block below contains, read back as
                ' noregimes.
                w.Write(Temps.NoTimesteps)

                ' The upper bound of the group axes, which is the group count minus one. The
                ' reader passes it straight into ReDim.
                lastnode = MajorGroupHeatFlows.GetUpperBound(2)

                w.Write(lastnode)

                ' Slots 6 and 7 of dimension 0 are not written, so they come back as zero on
                ' reading.
                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            ' The reader uses ReadSingle for each of these six values, so the file
                            ' round-trips only while the arrays hold Single values.
                            w.Write(MajorGroupHeatFlows(0, j, i, k))
                            w.Write(MajorGroupHeatFlows(1, j, i, k))
                            w.Write(MajorGroupHeatFlows(2, j, i, k))
                            w.Write(MajorGroupHeatFlows(3, j, i, k))
                            w.Write(MajorGroupHeatFlows(4, j, i, k))
                            w.Write(MajorGroupHeatFlows(5, j, i, k))
                        Next
                    Next
                Next


                ' Minor block, same layout. Each level stores its own bound because the group
                ' counts differ between levels.
                lastnode = MinorGroupHeatFlows.GetUpperBound(2)

                w.Write(lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            w.Write(MinorGroupHeatFlows(0, j, i, k))
                            w.Write(MinorGroupHeatFlows(1, j, i, k))
                            w.Write(MinorGroupHeatFlows(2, j, i, k))
                            w.Write(MinorGroupHeatFlows(3, j, i, k))
                            w.Write(MinorGroupHeatFlows(4, j, i, k))
                            w.Write(MinorGroupHeatFlows(5, j, i, k))
                        Next
                    Next
                Next


                ' Sub block, with the bound written first as for every level.
                lastnode = SubGroupHeatFlows.GetUpperBound(2)

                w.Write(lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            w.Write(SubGroupHeatFlows(0, j, i, k))
                            w.Write(SubGroupHeatFlows(1, j, i, k))
                            w.Write(SubGroupHeatFlows(2, j, i, k))
                            w.Write(SubGroupHeatFlows(3, j, i, k))
                            w.Write(SubGroupHeatFlows(4, j, i, k))
                            w.Write(SubGroupHeatFlows(5, j, i, k))
                        Next
                    Next
                Next


                lastnode = Sub2GroupHeatFlows.GetUpperBound(2)

                w.Write(lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            w.Write(Sub2GroupHeatFlows(0, j, i, k))
                            w.Write(Sub2GroupHeatFlows(1, j, i, k))
                            w.Write(Sub2GroupHeatFlows(2, j, i, k))
                            w.Write(Sub2GroupHeatFlows(3, j, i, k))
                            w.Write(Sub2GroupHeatFlows(4, j, i, k))
                            w.Write(Sub2GroupHeatFlows(5, j, i, k))
                        Next
                    Next
                Next


                ' Sub3 block last, matching the read order.
                lastnode = Sub3GroupHeatFlows.GetUpperBound(2)

                w.Write(lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            w.Write(Sub3GroupHeatFlows(0, j, i, k))
                            w.Write(Sub3GroupHeatFlows(1, j, i, k))
                            w.Write(Sub3GroupHeatFlows(2, j, i, k))
                            w.Write(Sub3GroupHeatFlows(3, j, i, k))
                            w.Write(Sub3GroupHeatFlows(4, j, i, k))
                            w.Write(Sub3GroupHeatFlows(5, j, i, k))
                        Next
                    Next
                Next

                Finally
                ' The checks cover a constructor throwing before w or fs is assigned. The writer
                ' is closed first, which flushes it into the still-open stream.
                If Not IsNothing(w) Then
                    w.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try


            End Sub


            ''' <summary>
            ''' Reverses WriteGroupHeatFlowsToBIN: reads the header, then for each level from Major
            ''' down to Sub3 reads the bound, ReDims the array to (7, noregimes - 1, bound, bound),
            ''' and fills slots 0 to 5 in the order they were written. The loops run over
            ''' Temps.NoTimesteps, not the stored count, so Temps must hold the same time-step count
            ''' as when the file was written.
            ''' </summary>
            Public Sub ReadGroupHeatFlowsFromBIN(ByVal filename As String)

                Dim fs As FileStream
                Dim r As BinaryReader

                Dim lastnode, noregimes As Int32
                Dim i, j, k As Int32

                Try
                ' FileMode.Open throws if the file does not exist. There is no Catch, so the
                ' exception reaches the caller after Finally runs.
                fs = New FileStream(filename, FileMode.Open)
                r = New BinaryReader(fs)

                ' The stored time count, which sizes dimension 1 of every array below.
                noregimes = r.ReadInt32()

                ' The Major upper group index, which gives both group axes.
                lastnode = r.ReadInt32()

                ' ReDim replaces the old array. Slots 6 and 7 start at zero, since the file has no
                ' values for them.
                ReDim MajorGroupHeatFlows(7, noregimes - 1, lastnode, lastnode)

                ' Example: noregimes 3 and bound 3 give a (7, 2, 3, 3) array and 3 × 4 × 4 × 6 =
                ' 288 reads here.
                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            MajorGroupHeatFlows(0, j, i, k) = r.ReadSingle()
                            MajorGroupHeatFlows(1, j, i, k) = r.ReadSingle()
                            MajorGroupHeatFlows(2, j, i, k) = r.ReadSingle()
                            MajorGroupHeatFlows(3, j, i, k) = r.ReadSingle()
                            MajorGroupHeatFlows(4, j, i, k) = r.ReadSingle()
                            MajorGroupHeatFlows(5, j, i, k) = r.ReadSingle()
                        Next
                    Next
                Next


                ' Each level's bound is read right before its block, so the blocks must be
                ' consumed in the order they were written.
                lastnode = r.ReadInt32()

                ReDim MinorGroupHeatFlows(7, noregimes - 1, lastnode, lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            MinorGroupHeatFlows(0, j, i, k) = r.ReadSingle()
                            MinorGroupHeatFlows(1, j, i, k) = r.ReadSingle()
                            MinorGroupHeatFlows(2, j, i, k) = r.ReadSingle()
                            MinorGroupHeatFlows(3, j, i, k) = r.ReadSingle()
                            MinorGroupHeatFlows(4, j, i, k) = r.ReadSingle()
                            MinorGroupHeatFlows(5, j, i, k) = r.ReadSingle()
                        Next
                    Next
                Next


                ' Sub bound, then its block.
                lastnode = r.ReadInt32()

                ReDim SubGroupHeatFlows(7, noregimes - 1, lastnode, lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            SubGroupHeatFlows(0, j, i, k) = r.ReadSingle()
                            SubGroupHeatFlows(1, j, i, k) = r.ReadSingle()
                            SubGroupHeatFlows(2, j, i, k) = r.ReadSingle()
                            SubGroupHeatFlows(3, j, i, k) = r.ReadSingle()
                            SubGroupHeatFlows(4, j, i, k) = r.ReadSingle()
                            SubGroupHeatFlows(5, j, i, k) = r.ReadSingle()
                        Next
                    Next
                Next


                ' Sub2 bound, then its block.
                lastnode = r.ReadInt32()

                ReDim Sub2GroupHeatFlows(7, noregimes - 1, lastnode, lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            Sub2GroupHeatFlows(0, j, i, k) = r.ReadSingle()
                            Sub2GroupHeatFlows(1, j, i, k) = r.ReadSingle()
                            Sub2GroupHeatFlows(2, j, i, k) = r.ReadSingle()
                            Sub2GroupHeatFlows(3, j, i, k) = r.ReadSingle()
                            Sub2GroupHeatFlows(4, j, i, k) = r.ReadSingle()
                            Sub2GroupHeatFlows(5, j, i, k) = r.ReadSingle()
                        Next
                    Next
                Next


                ' Sub3 bound. This block is the last one in the file.
                lastnode = r.ReadInt32()

                ReDim Sub3GroupHeatFlows(7, noregimes - 1, lastnode, lastnode)

                For j = 0 To Temps.NoTimesteps - 1
                    For i = 0 To lastnode
                        For k = 0 To lastnode
                            Sub3GroupHeatFlows(0, j, i, k) = r.ReadSingle()
                            Sub3GroupHeatFlows(1, j, i, k) = r.ReadSingle()
                            Sub3GroupHeatFlows(2, j, i, k) = r.ReadSingle()
                            Sub3GroupHeatFlows(3, j, i, k) = r.ReadSingle()
                            Sub3GroupHeatFlows(4, j, i, k) = r.ReadSingle()
                            Sub3GroupHeatFlows(5, j, i, k) = r.ReadSingle()
                        Next
                    Next
                Next

                Finally
                ' Closing the reader also closes fs. The checks skip any object never assigned
                ' because a constructor threw.
                If Not IsNothing(r) Then
                    r.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try

            End Sub


        End Class

    End Class

End Class
End Namespace
