' Flattens one timestep of a pairwise heat-flow table into HeatFlowMatrix for a chosen grouping
' level. The matrix is two-dimensional, with eight rows per record and one column for each group
' pair that carries flow. MakeHeatFlowMatrix handles levels 1 to 5 and 255 itself. It adds one to
' levels 10 to 15 and hands them to MakeHeatFlowMatrixSuper, which reads the major arrays for 11
' and the Super name and flow arrays for 12 to 15. Every branch allocates 101 columns, scans each
' unordered pair once, appends a column when the pair's three tested slots do not sum to zero,
' grows by 100 columns when full, then trims to the records written. A branch that runs replaces
' the matrix outright, while a level with no branch leaves the previous matrix in place.
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpBinaryHeatMap


            ''' <summary>
            ''' Builds HeatFlowMatrix for one grouping level and one timestep, where TimestepIndex
            ''' (default 1) selects the second dimension of each flow array. Levels outside 1 to 5,
            ''' 10 to 15 and 255 match nothing and return without touching the matrix. Each record
            ''' puts the two group names in rows 0 and 1, then fills rows 2 to 7 from flow slots 1,
            ''' 3, 0, 2, 5 and 4. Readers of the matrix must therefore use this row order, not the
            ''' slot order of the source arrays.
            ''' </summary>
            Public Sub MakeHeatFlowMatrix(GroupLevel As Byte, Optional TimestepIndex As Integer = 1)
                'GroupLevel 1=Major, 2=Minor, 3=Sub-group, 255=Submodel
                If GroupLevel + 1 >= 11 AndAlso GroupLevel + 1 <= 16 Then
                    MakeHeatFlowMatrixSuper(GroupLevel + 1, TimestepIndex)
                    Exit Sub
                End If

                Dim I As Integer
                Dim J As Integer
                ' HeatFlowIndex starts at 0 and serves as the next free column; after the loops it
                ' is the number of records written.
                Dim HeatFlowIndex As Integer
                ' Each case runs the same routine over a different pair of name and flow arrays.
                ' Changing the record layout means editing every case here and in
                ' MakeHeatFlowMatrixSuper alike.
                Select Case GroupLevel
                    Case 1 'major groups
                        ' Discards any earlier matrix and starts with room for 101 records,
                        ' columns 0 to 100. Records run along the second dimension because ReDim
                        ' Preserve can only resize the last dimension of an array.
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To MajorGroupNames.GetUpperBound(0)
                            For J = I + 1 To MajorGroupNames.GetUpperBound(0)
                                ' A pair is kept when slots 0, 2 and 4 sum to a nonzero value;
                                ' slots 1, 3 and 5 never affect the choice. Values that cancel,
                                ' such as 3, -3 and 0, sum to 0, so that pair is skipped.
                                If MajorGroupHeatFlows(0, TimestepIndex, I, J) + MajorGroupHeatFlows(2, TimestepIndex, I, J) + MajorGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = MajorGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = MajorGroupNames(J)
                                    ' Rows 2 and 3 take slots 1 and 3, rows 4 and 5 take the
                                    ' tested slots 0 and 2, row 6 takes slot 5 and row 7 takes the
                                    ' tested slot 4.
                                    HeatFlowMatrix(2, HeatFlowIndex) = MajorGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = MajorGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = MajorGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = MajorGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = MajorGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = MajorGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    ' Once the count passes the upper bound, 100 more columns are
                                    ' added and the data is kept. After the 101st record
                                    ' HeatFlowIndex is 101, above bound 100, so the matrix becomes
                                    ' (7, 201). The check runs after every write, so the next
                                    ' record always has a slot.
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ' Trims the unused columns so that GetUpperBound(1) is the record count
                        ' minus one; for example, 37 records leave bound 36. With no qualifying
                        ' pair HeatFlowIndex is 0 and the bound becomes -1, leaving eight rows and
                        ' no columns, which readers must handle.
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Same steps as case 1, over the MinorGroup name and flow arrays.
                    Case 2 'minor groups
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To MinorGroupNames.GetUpperBound(0)
                            For J = I + 1 To MinorGroupNames.GetUpperBound(0)
                                If MinorGroupHeatFlows(0, TimestepIndex, I, J) + MinorGroupHeatFlows(2, TimestepIndex, I, J) + MinorGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = MinorGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = MinorGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = MinorGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = MinorGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = MinorGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = MinorGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = MinorGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = MinorGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Sub-group level, with the same steps over the SubGroup arrays.
                    Case 3
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To SubGroupNames.GetUpperBound(0)
                            For J = I + 1 To SubGroupNames.GetUpperBound(0)
                                If SubGroupHeatFlows(0, TimestepIndex, I, J) + SubGroupHeatFlows(2, TimestepIndex, I, J) + SubGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = SubGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = SubGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = SubGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = SubGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = SubGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = SubGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = SubGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = SubGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Same steps over the Sub2Group arrays.
                    Case 4
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To Sub2GroupNames.GetUpperBound(0)
                            For J = I + 1 To Sub2GroupNames.GetUpperBound(0)
                                If Sub2GroupHeatFlows(0, TimestepIndex, I, J) + Sub2GroupHeatFlows(2, TimestepIndex, I, J) + Sub2GroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = Sub2GroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = Sub2GroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = Sub2GroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = Sub2GroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = Sub2GroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = Sub2GroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = Sub2GroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = Sub2GroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Same steps over the Sub3Group arrays.
                    Case 5
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To Sub3GroupNames.GetUpperBound(0)
                            For J = I + 1 To Sub3GroupNames.GetUpperBound(0)
                                If Sub3GroupHeatFlows(0, TimestepIndex, I, J) + Sub3GroupHeatFlows(2, TimestepIndex, I, J) + Sub3GroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = Sub3GroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = Sub3GroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = Sub3GroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = Sub3GroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = Sub3GroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = Sub3GroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = Sub3GroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = Sub3GroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Level 255 reads the MajorSubmodelGroup arrays; it reaches this case because
                    ' 256 lies outside the forwarding range tested above.
                    Case 255
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To MajorSubmodelGroupNames.GetUpperBound(0)
                            For J = I + 1 To MajorSubmodelGroupNames.GetUpperBound(0)
                                If MajorSubmodelGroupHeatFlows(0, TimestepIndex, I, J) + MajorSubmodelGroupHeatFlows(2, TimestepIndex, I, J) + MajorSubmodelGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = MajorSubmodelGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = MajorSubmodelGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = MajorSubmodelGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ' Same trim as the other cases; an empty result again has bounds (7, -1).
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                End Select
            End Sub

            ''' <summary>
            ''' Builds the same eight-row records for levels 11 to 15, with the same filter, growth
            ''' and trim, so readers need not know which method filled the matrix. It is normally
            ''' reached from MakeHeatFlowMatrix with the level already raised by one, but as a
            ''' Public method it can be called directly with the raised value. Any other level,
            ''' including 16, matches no case and leaves HeatFlowMatrix as it was.
            ''' </summary>
            Public Sub MakeHeatFlowMatrixSuper(GroupLevel As Integer, Optional TimestepIndex As Integer = 1)
                Dim I As Integer
                Dim J As Integer
                Dim HeatFlowIndex As Integer
                Select Case GroupLevel
                    ' Level 11, reached from caller level 10, reads the same MajorGroup arrays as
                    ' case 1 of MakeHeatFlowMatrix. Both levels therefore give identical matrices
                    ' for the same timestep.
                    Case 11
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To MajorGroupNames.GetUpperBound(0)
                            For J = I + 1 To MajorGroupNames.GetUpperBound(0)
                                If MajorGroupHeatFlows(0, TimestepIndex, I, J) + MajorGroupHeatFlows(2, TimestepIndex, I, J) + MajorGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = MajorGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = MajorGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = MajorGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = MajorGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = MajorGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = MajorGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = MajorGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = MajorGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Reads the MinorSuperGroup arrays, not the MinorGroup arrays used at caller
                    ' level 2; this case is reached from caller level 11.
                    Case 12 'minor groups
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To MinorSuperGroupNames.GetUpperBound(0)
                            For J = I + 1 To MinorSuperGroupNames.GetUpperBound(0)
                                ' Same filter as the other cases, and TimestepIndex must likewise
                                ' fall within the second dimension of this flow array.
                                If MinorSuperGroupHeatFlows(0, TimestepIndex, I, J) + MinorSuperGroupHeatFlows(2, TimestepIndex, I, J) + MinorSuperGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = MinorSuperGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = MinorSuperGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = MinorSuperGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = MinorSuperGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = MinorSuperGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = MinorSuperGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = MinorSuperGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = MinorSuperGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Reads the SubSuperGroup arrays and is reached from caller level 12.
                    Case 13
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To SubSuperGroupNames.GetUpperBound(0)
                            For J = I + 1 To SubSuperGroupNames.GetUpperBound(0)
                                If SubSuperGroupHeatFlows(0, TimestepIndex, I, J) + SubSuperGroupHeatFlows(2, TimestepIndex, I, J) + SubSuperGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = SubSuperGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = SubSuperGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = SubSuperGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = SubSuperGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = SubSuperGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = SubSuperGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = SubSuperGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = SubSuperGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Reads the Sub2SuperGroup arrays and is reached from caller level 13.
                    Case 14
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To Sub2SuperGroupNames.GetUpperBound(0)
                            For J = I + 1 To Sub2SuperGroupNames.GetUpperBound(0)
                                If Sub2SuperGroupHeatFlows(0, TimestepIndex, I, J) + Sub2SuperGroupHeatFlows(2, TimestepIndex, I, J) + Sub2SuperGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = Sub2SuperGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = Sub2SuperGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = Sub2SuperGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = Sub2SuperGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = Sub2SuperGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = Sub2SuperGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = Sub2SuperGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = Sub2SuperGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                    ' Reads the Sub3SuperGroup arrays and is reached from caller level 14. Caller
                    ' level 15 arrives as 16 and matches none of these cases.
                    Case 15
                        ReDim HeatFlowMatrix(7, 100)
                        For I = 0 To Sub3SuperGroupNames.GetUpperBound(0)
                            For J = I + 1 To Sub3SuperGroupNames.GetUpperBound(0)
                                If Sub3SuperGroupHeatFlows(0, TimestepIndex, I, J) + Sub3SuperGroupHeatFlows(2, TimestepIndex, I, J) + Sub3SuperGroupHeatFlows(4, TimestepIndex, I, J) <> 0 Then
                                    HeatFlowMatrix(0, HeatFlowIndex) = Sub3SuperGroupNames(I)
                                    HeatFlowMatrix(1, HeatFlowIndex) = Sub3SuperGroupNames(J)
                                    HeatFlowMatrix(2, HeatFlowIndex) = Sub3SuperGroupHeatFlows(1, TimestepIndex, I, J)
                                    HeatFlowMatrix(3, HeatFlowIndex) = Sub3SuperGroupHeatFlows(3, TimestepIndex, I, J)
                                    HeatFlowMatrix(4, HeatFlowIndex) = Sub3SuperGroupHeatFlows(0, TimestepIndex, I, J)
                                    HeatFlowMatrix(5, HeatFlowIndex) = Sub3SuperGroupHeatFlows(2, TimestepIndex, I, J)
                                    HeatFlowMatrix(6, HeatFlowIndex) = Sub3SuperGroupHeatFlows(5, TimestepIndex, I, J)
                                    HeatFlowMatrix(7, HeatFlowIndex) = Sub3SuperGroupHeatFlows(4, TimestepIndex, I, J)
                                    HeatFlowIndex += 1
                                    If HeatFlowIndex > HeatFlowMatrix.GetUpperBound(1) Then ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex + 100)
                                End If
                            Next
                        Next I
                        ' Final trim, as in every case: the record count equals HeatFlowIndex, and
                        ' zero records leave a bound of -1.
                        ReDim Preserve HeatFlowMatrix(7, HeatFlowIndex - 1)
                End Select
            End Sub

        End Class


    End Class

End Class
End Namespace
