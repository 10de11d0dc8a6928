' Rolls a square heat-flow matrix up a group hierarchy in four passes: Sub3 groups into Sub2, then
' Sub, Minor and finally Major groups. Each pass rebuilds its target array. It maps every source
' group to itself or to its ParentGroup in Temps.LocalSubmodelGroups, using a level limit that
' drops by one per pass, and adds each source cell into the cell of the two mapped groups. Each
' pass reads the array the pass before it built, so the Sub3 array and all five name arrays must
' be filled before the call, and the passes must run in this order. Groups named Misc bypass the
' hierarchy and collect in the last slot of each name array.
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region "  tarpBinaryHeatMap subclasses "

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpBinaryHeatMap

#Region "populate submodel groups"
            ''' <summary>
            ''' Heat flows are indexed as (state, second index, row group, column group). For each
            ''' source pair (x, y), the value at source(s, i, x, y) is added to target(s, i, map(x),
            ''' map(y)). Flows between children of one parent therefore merge, and flows between two
            ''' such children land on that parent's diagonal cell.
            ''' </summary>
            Public Sub PopulateSubmodelHFMatrixUp()
                Dim x As Integer
                Dim y As Integer
                Dim i1 As Integer
                Dim i2 As Integer
                Dim strSub3Group As String
                Dim strSub2Group As String
                Dim strSubGroup As String
                Dim strMinorGroup As String
                Dim strMajorGroup As String
                Dim lngSub3 As Integer
                Dim lngSub2 As Integer
                Dim lngSub As Integer
                Dim lngMinor As Integer
                Dim lngMajor As Integer
                ' AllStates bounds the first index, so only states 0 to 5 are summed. The ReDims
                ' give that dimension 0 to 7, so indices 6 and 7 stay zero in every target array.
                Const AllStates As Byte = 5
                ' The level limit starts at 5 and is decremented before each pass, giving 4, 3, 2
                ' and 1 for the Sub2, Sub, Minor and Major passes.
                Dim intMaxLevel As Byte = 5

                ' Any runtime error, such as a lookup that fails or an index outside a target
                ' array, jumps to the handler. Arrays already rebuilt keep whatever they hold at
                ' that point.
                On Error GoTo ErrHandler

                'populate 2nd order submodel groups
                ReDim Sub2SubmodelGroupHeatFlows(7, Sub3SubmodelGroupHeatFlows.GetUpperBound(1), Sub2SubmodelGroupNames.GetUpperBound(0), Sub2SubmodelGroupNames.GetUpperBound(0))
                ' The ReDim above has no Preserve, so it discards the old Sub2 array and starts
                ' every cell at zero. The += below therefore builds fresh totals, and a second
                ' call does not double them. The second dimension takes its size from the Sub3
                ' array.
                intMaxLevel = intMaxLevel - 1
                For x = 0 To Sub3SubmodelGroupNames.GetUpperBound(0)
                    strSub3Group = Sub3SubmodelGroupNames(x)
                    lngSub3 = x
                    ' Only the exact spelling Misc skips the group lookup. Any other name,
                    ' whatever its case, is looked up in Temps.LocalSubmodelGroups.
                    If strSub3Group = "Misc" Then
                        strSub2Group = "Misc"
                    Else
                        ' A group at or below the limit keeps its own name, and a deeper group is
                        ' replaced by its ParentGroup, one level up only. Example with limit 4: a
                        ' level 3 group maps to itself, and a level 5 group maps to its parent.
                        If Temps.LocalSubmodelGroups(strSub3Group).GroupLevel <= intMaxLevel Then
                            strSub2Group = strSub3Group
                        Else
                            strSub2Group = Temps.LocalSubmodelGroups(strSub3Group).ParentGroup
                        End If
                    End If
                    ' This test ignores case, so a resolved name of MISC or misc also goes to the
                    ' last slot of the target name array, where every Misc group collects.
                    If strSub2Group.ToUpper = "MISC" Then
                        lngSub2 = Sub2SubmodelGroupNames.GetUpperBound(0)
                    Else
                        ' Other names are found by BinarySearch over the target names, with binary
                        ' comparison and an upper argument one below the Misc slot. As with any
                        ' binary search, the name array must be sorted in that comparison order.
                        lngSub2 = BinarySearch(strSub2Group, Sub2SubmodelGroupNames, Common.CompareOptions.Binary, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                    End If
                    ' The inner loop maps the column group the same way, so each source pair
                    ' resolves to a target row and column. Example: if A1 and A2 are both under
                    ' parent A, the cells (A1, A2), (A2, A1), (A1, A1) and (A2, A2) all add into
                    ' (A, A).
                    For y = 0 To Sub3SubmodelGroupNames.GetUpperBound(0)
                        strSubGroup = Sub3SubmodelGroupNames(y)
                        lngSub = y
                        If strSubGroup = "Misc" Then
                            strMinorGroup = "Misc"
                        Else
                            If Temps.LocalSubmodelGroups(strSubGroup).GroupLevel <= intMaxLevel Then
                                strMinorGroup = strSubGroup
                            Else
                                strMinorGroup = Temps.LocalSubmodelGroups(strSubGroup).ParentGroup
                            End If
                        End If
                        If strMinorGroup.ToUpper = "MISC" Then
                            lngMinor = Sub2SubmodelGroupNames.GetUpperBound(0)
                        Else
                            lngMinor = BinarySearch(strMinorGroup, Sub2SubmodelGroupNames, Common.CompareOptions.Binary, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End If
                        ' The condition always holds, so every pair is summed, including a group
                        ' paired with itself.
                        If strSub3Group <> strSubGroup Or True Then
                            ' The second index stops one short of its upper bound, so the last
                            ' entry in that dimension is not copied and stays zero in the target.
                            For i1 = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(1) - 1
                                For i2 = 0 To AllStates
                                    Sub2SubmodelGroupHeatFlows(i2, i1, lngSub2, lngMinor) += Sub3SubmodelGroupHeatFlows(i2, i1, lngSub3, lngSub)
                                Next i2
                            Next i1
                        End If
                    Next y
                Next x

                'populate 3rd order submodel groups
                ReDim SubSubmodelGroupHeatFlows(7, Sub3SubmodelGroupHeatFlows.GetUpperBound(1), SubSubmodelGroupNames.GetUpperBound(0), SubSubmodelGroupNames.GetUpperBound(0))
                ' From here the Sub2 array is the source and SubSubmodelGroupHeatFlows is the
                ' target, with the limit now 3. The local variables are reused in new roles, so
                ' read them by their position in the assignment, not by their names.
                intMaxLevel = intMaxLevel - 1
                For x = 0 To Sub2SubmodelGroupNames.GetUpperBound(0)
                    strSub2Group = Sub2SubmodelGroupNames(x)
                    lngSub2 = x
                    If strSub2Group = "Misc" Then
                        strSubGroup = "Misc"
                    Else
                        If Temps.LocalSubmodelGroups(strSub2Group).GroupLevel <= intMaxLevel Then
                            strSubGroup = strSub2Group
                        Else
                            strSubGroup = Temps.LocalSubmodelGroups(strSub2Group).ParentGroup
                        End If
                    End If
                    If strSubGroup.ToUpper = "MISC" Then
                        lngSub = SubSubmodelGroupNames.GetUpperBound(0)
                    Else
                        lngSub = BinarySearch(strSubGroup, SubSubmodelGroupNames, Common.CompareOptions.Binary, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                    End If
                    For y = 0 To Sub2SubmodelGroupNames.GetUpperBound(0)
                        strMinorGroup = Sub2SubmodelGroupNames(y)
                        lngMinor = y
                        If strMinorGroup = "Misc" Then
                            strMajorGroup = "Misc"
                        Else
                            If Temps.LocalSubmodelGroups(strMinorGroup).GroupLevel <= intMaxLevel Then
                                strMajorGroup = strMinorGroup
                            Else
                                strMajorGroup = Temps.LocalSubmodelGroups(strMinorGroup).ParentGroup
                            End If
                        End If
                        If strMajorGroup.ToUpper = "MISC" Then
                            lngMajor = SubSubmodelGroupNames.GetUpperBound(0)
                        Else
                            lngMajor = BinarySearch(strMajorGroup, SubSubmodelGroupNames, Common.CompareOptions.Binary, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End If
                        If strSub2Group <> strMinorGroup Or True Then
                            ' The bound comes from the Sub2 array, whose second dimension was
                            ' sized from the Sub3 array, so every pass covers the same range.
                            For i1 = 0 To Sub2SubmodelGroupHeatFlows.GetUpperBound(1) - 1
                                For i2 = 0 To AllStates
                                    SubSubmodelGroupHeatFlows(i2, i1, lngSub, lngMajor) += Sub2SubmodelGroupHeatFlows(i2, i1, lngSub2, lngMinor)
                                Next i2
                            Next i1
                        End If
                    Next y
                Next x

                'populate 4th order submodel groups
                ReDim MinorSubmodelGroupHeatFlows(7, Sub3SubmodelGroupHeatFlows.GetUpperBound(1), MinorSubmodelGroupNames.GetUpperBound(0), MinorSubmodelGroupNames.GetUpperBound(0))
                ' Third pass: the Sub array feeds the Minor array with limit 2. Here lngMinor and
                ' lngSub2 are the target row and column, and lngSub and lngMajor are the source
                ' row and column.
                intMaxLevel = intMaxLevel - 1
                For x = 0 To SubSubmodelGroupNames.GetUpperBound(0)
                    strSubGroup = SubSubmodelGroupNames(x)
                    lngSub = x
                    If strSubGroup = "Misc" Then
                        strMinorGroup = "Misc"
                    Else
                        If Temps.LocalSubmodelGroups(strSubGroup).GroupLevel <= intMaxLevel Then
                            strMinorGroup = strSubGroup
                        Else
                            strMinorGroup = Temps.LocalSubmodelGroups(strSubGroup).ParentGroup
                        End If
                    End If
                    If strMinorGroup.ToUpper = "MISC" Then
                        lngMinor = MinorSubmodelGroupNames.GetUpperBound(0)
                    Else
                        lngMinor = BinarySearch(strMinorGroup, MinorSubmodelGroupNames, Common.CompareOptions.Binary, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                    End If
                    For y = 0 To SubSubmodelGroupNames.GetUpperBound(0)
                        strMajorGroup = SubSubmodelGroupNames(y)
                        lngMajor = y
                        If strMajorGroup = "Misc" Then
                            strSub2Group = "Misc"
                        Else
                            If Temps.LocalSubmodelGroups(strMajorGroup).GroupLevel <= intMaxLevel Then
                                strSub2Group = strMajorGroup
                            Else
                                strSub2Group = Temps.LocalSubmodelGroups(strMajorGroup).ParentGroup
                            End If
                        End If
                        If strSub2Group.ToUpper = "MISC" Then
                            lngSub2 = MinorSubmodelGroupNames.GetUpperBound(0)
                        Else
                            lngSub2 = BinarySearch(strSub2Group, MinorSubmodelGroupNames, Common.CompareOptions.Binary, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End If
                        If strSubGroup <> strMajorGroup Or True Then
                            For i1 = 0 To SubSubmodelGroupHeatFlows.GetUpperBound(1) - 1
                                For i2 = 0 To AllStates
                                    MinorSubmodelGroupHeatFlows(i2, i1, lngMinor, lngSub2) += SubSubmodelGroupHeatFlows(i2, i1, lngSub, lngMajor)
                                Next i2
                            Next i1
                        End If
                    Next y
                Next x

                'populate major submodelgroups
                ReDim MajorSubmodelGroupHeatFlows(7, Sub3SubmodelGroupHeatFlows.GetUpperBound(1), MajorSubmodelGroupNames.GetUpperBound(0), MajorSubmodelGroupNames.GetUpperBound(0))
                ' Last pass: the Minor array feeds the Major array with limit 1, so any Minor
                ' group deeper than level 1 is folded into its parent.
                intMaxLevel = intMaxLevel - 1
                For x = 0 To MinorSubmodelGroupNames.GetUpperBound(0)
                    strMinorGroup = MinorSubmodelGroupNames(x)
                    lngMinor = x
                    If strMinorGroup = "Misc" Then
                        strSub2Group = "Misc"
                    Else
                        If Temps.LocalSubmodelGroups(strMinorGroup).GroupLevel <= intMaxLevel Then
                            strSub2Group = strMinorGroup
                        Else
                            strSub2Group = Temps.LocalSubmodelGroups(strMinorGroup).ParentGroup
                        End If
                    End If
                    If strSub2Group.ToUpper = "MISC" Then
                        lngSub2 = MajorSubmodelGroupNames.GetUpperBound(0)
                    Else
                        lngSub2 = BinarySearch(strSub2Group, MajorSubmodelGroupNames, Common.CompareOptions.Binary, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                    End If
                    For y = 0 To MinorSubmodelGroupNames.GetUpperBound(0)
                        strSubGroup = MinorSubmodelGroupNames(y)
                        lngSub = y
                        If strSubGroup = "Misc" Then
                            strMajorGroup = "Misc"
                        Else
                            If Temps.LocalSubmodelGroups(strSubGroup).GroupLevel <= intMaxLevel Then
                                strMajorGroup = strSubGroup
                            Else
                                strMajorGroup = Temps.LocalSubmodelGroups(strSubGroup).ParentGroup
                            End If
                        End If
                        If strMajorGroup.ToUpper = "MISC" Then
                            lngMajor = MajorSubmodelGroupNames.GetUpperBound(0)
                        Else
                            lngMajor = BinarySearch(strMajorGroup, MajorSubmodelGroupNames, Common.CompareOptions.Binary, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End If
                        If strMinorGroup <> strSubGroup Or True Then
                            For i1 = 0 To MinorSubmodelGroupHeatFlows.GetUpperBound(1) - 1
                                For i2 = 0 To AllStates
                                    ' lngSub2 and lngMajor are the target row and column here, and
                                    ' lngMinor and lngSub are the source row and column.
                                    MajorSubmodelGroupHeatFlows(i2, i1, lngSub2, lngMajor) += MinorSubmodelGroupHeatFlows(i2, i1, lngMinor, lngSub)
                                Next i2
                            Next i1
                        End If
                    Next y
                Next x

                ' Exit Sub keeps the normal path from falling into the handler.
                Exit Sub
ErrHandler:
                ' The handler shows the error text in a message box, and then the Sub returns
                ' normally, leaving any partly built arrays in place.
                MsgBox("Error in PopulateHFMatrixUp:" & vbCrLf & Err.Description)
            End Sub
#End Region

        End Class

    End Class



#End Region
End Class
End Namespace
