Imports OpenTDv63.Common
Imports TARP.tarpGroup
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region "TARP classes"
    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpDataSet


            Public NodeStrIndexes() As String
            Public LocalGroupLevel() As Byte


            Public LocalSubmodelList() As String
            Public LocalSubmodelLevel() As Byte
            Public LocalSubmodelParameterList() As String

            Public Function GetDataPointD(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer) As Double

                ' The constant list counts as absent when it is Nothing, empty or its first entry
                ' is Nothing. Then every index goes straight to VaryingDataD.
                If Not IsNothing(ConstantNodeList) AndAlso ConstantNodeList.GetUpperBound(0) <> -1 AndAlso Not IsNothing(ConstantNodeList(0)) Then
                    If NodeIndex > ConstantDataD.GetUpperBound(0) Then
                        Return VaryingDataD(NodeIndex - ConstantDataD.GetUpperBound(0) - 1, TimeStepIndex)
                    Else
                        Return ConstantDataD(NodeIndex)
                    End If
                Else
                    Return VaryingDataD(NodeIndex, TimeStepIndex)
                End If
            End Function


            ''' <summary>
            ''' This splits on ConstantData's bound without checking the constant list. It writes
            ''' the Single arrays, so the Double value is narrowed to Single.
            ''' </summary>
            Public Sub SetDataPoint(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer, ByVal Value As Double)
                If NodeIndex > ConstantData.GetUpperBound(0) Then
                    VaryingData(NodeIndex - ConstantData.GetUpperBound(0) - 1, TimeStepIndex) = Value
                Else
                    ConstantData(NodeIndex) = Value
                End If

            End Sub
            Public Sub SetDataPoint(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer, ByVal Value As Single)
                If NodeIndex > ConstantData.GetUpperBound(0) Then
                    VaryingData(NodeIndex - ConstantData.GetUpperBound(0) - 1, TimeStepIndex) = Value
                Else
                    ConstantData(NodeIndex) = Value
                End If
            End Sub

            Public Function GetNodeIndex(ByVal NodeStr As String) As Integer
                'Used to ESABLK and constant data to get the node index from a node string. 
                Dim CurrentNodeIndex As Integer = -1
                Dim MinusNodeStr As String

                ' Both sides of And are always evaluated, so SourceParameter must hold at least
                ' one character whatever SourceFormat is. VaryingNodeList and ConstantNodeList
                ' must be allocated, even if empty.
                If SourceFormat = "ESABLK" And SourceParameter.Substring(0, 1) = "G" Then
                    'Do the varying nodes first because they are in order as oppposed to constant nodes
                    'Enclosed in an if statement just in case there are no varying nodes. 
                    If VaryingNodeList.GetUpperBound(0) >= 0 Then
                        CurrentNodeIndex = BinarySearch(NodeStr, VaryingNodeList, , -1, 0, -1)
                        If CurrentNodeIndex = -1 Then
                            MinusNodeStr = "-" & NodeStr
                            ' A match on the "-" name is left as a raw varying position here. The
                            ' constant block below maps it through VaryingNodeIndexes, which only
                            ' happens when ConstantNodeList has at least one entry.
                            CurrentNodeIndex = BinarySearch(MinusNodeStr, VaryingNodeList, , -1, 0, -1)
                        Else
                            ' A varying match becomes a global index: the stored
                            ' VaryingNodeIndexes entry plus the number of constant nodes, because
                            ' constant nodes take the low indexes.
                            CurrentNodeIndex = VaryingNodeIndexes(CurrentNodeIndex) + IIf(IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)), 0, ConstantNodeIndexes.GetUpperBound(0) + 1)
                            GoTo ExitFunction
                        End If
                    End If

                    'Enclosed in an if statement just in case there are no constant nodes. 
                    If ConstantNodeList.GetUpperBound(0) >= 0 Then
                        If CurrentNodeIndex = -1 Then
                            ' A constant match returns the position found in ConstantNodeList
                            ' itself, not a ConstantNodeIndexes entry.
                            CurrentNodeIndex = BinarySearch(NodeStr, ConstantNodeList, , -1, 0, -1)
                        Else
                            CurrentNodeIndex = VaryingNodeIndexes(CurrentNodeIndex) + IIf(IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)), 0, ConstantNodeIndexes.GetUpperBound(0) + 1)
                            GoTo ExitFunction
                        End If

                        If CurrentNodeIndex = -1 Then
                            MinusNodeStr = "-" & NodeStr
                            CurrentNodeIndex = BinarySearch(MinusNodeStr, ConstantNodeList, , -1, 0, -1)
                        End If

                    End If

                Else
                    'Do varying data
                    'Enclosed in an if statement just in case there are no varying nodes. 
                    If VaryingNodeList.GetUpperBound(0) >= 0 Then
                        'Assume original sorting of complete node list (ie number before letters)
                        CurrentNodeIndex = BinarySearch(NodeStr, VaryingNodeList, CompareOptions.LongThenString, -1, 0, -1)

                        'Do the varying nodes first because they are in order as oppposed to constant nodes
                        If CurrentNodeIndex = -1 Then
                            'If node not found then look for the local alternative
                            MinusNodeStr = "-" & NodeStr
                            CurrentNodeIndex = BinarySearch(MinusNodeStr, VaryingNodeList, CompareOptions.LongThenString, -1, 0, -1)
                            If CurrentNodeIndex <> -1 Then
                                'The local node is found. Locate the global node
                                CurrentNodeIndex = VaryingNodeIndexes(CurrentNodeIndex) + IIf(IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)), 0, ConstantNodeIndexes.GetUpperBound(0) + 1)
                                GoTo ExitFunction
                            End If
                        Else
                            'The node is found. 
                            CurrentNodeIndex = VaryingNodeIndexes(CurrentNodeIndex) + IIf(IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)), 0, ConstantNodeIndexes.GetUpperBound(0) + 1) 'Dont forget to cater for the constant nodes
                            GoTo ExitFunction
                        End If


                    End If

                    If ConstantNodeList.GetUpperBound(0) >= 0 Then
                        'Enclosed in an if statement just in case there are no constant nodes. 
                        If CurrentNodeIndex = -1 Then
                            CurrentNodeIndex = BinarySearch(NodeStr, ConstantNodeList, CompareOptions.LongThenString, -1, 0, -1)
                        Else
                            CurrentNodeIndex = VaryingNodeIndexes(CurrentNodeIndex) + IIf(IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)), 0, ConstantNodeIndexes.GetUpperBound(0) + 1)
                            GoTo ExitFunction
                        End If

                        If CurrentNodeIndex = -1 Then
                            MinusNodeStr = "-" & NodeStr
                            CurrentNodeIndex = BinarySearch(MinusNodeStr, ConstantNodeList, CompareOptions.LongThenString, -1, 0, -1)
                        End If

                    End If
                End If

ExitFunction:
                Return CurrentNodeIndex
            End Function

            Public Function GetNodeStr(ByVal NodeIndex As Integer) As String
                Dim i As Integer, NewIndex As Integer
                ' The reverse map is built on first use and rebuilt whenever its size no longer
                ' matches NodeList. Names GetNodeIndex cannot find leave their slot Nothing. If
                ' two names resolve to the same index, the later one wins.
                If IsNothing(NodeStrIndexes) OrElse NodeStrIndexes.GetUpperBound(0) <> NodeList.GetUpperBound(0) Then
                    ReDim NodeStrIndexes(NodeList.GetUpperBound(0))
                    'Setup the index
                    For i = 0 To NodeList.GetUpperBound(0)
                        NewIndex = GetNodeIndex(NodeList(i))
                        If NewIndex <> -1 Then NodeStrIndexes(NewIndex) = NodeList(i)
                    Next
                End If

                GetNodeStr = NodeStrIndexes(NodeIndex)

            End Function

            Public Function GetGroupIndex(ByVal GroupStr As String, ByVal GroupLevel As Byte, Optional ByVal CaseSensitive As Boolean = False) As Integer
                Dim i As Integer
                GetGroupIndex = -1
                'This is not very fast & should only be used when setting up
                For i = 0 To LocalGroupList.GetUpperBound(0)
                    If CaseSensitive Then
                        ' Stored levels are one less than the argument: GroupLevel 1 matches
                        ' stored level 0, and GroupLevel 0 matches nothing.
                        If LocalGroupList(i) = GroupStr And LocalGroupLevel(i) = GroupLevel - 1 Then
                            GetGroupIndex = i
                            Exit For
                        End If
                    Else
                        ' The case-insensitive path upper-cases both sides, so an entry or
                        ' argument of Nothing throws here.
                        If LocalGroupList(i).ToUpper = GroupStr.ToUpper And LocalGroupLevel(i) = GroupLevel - 1 Then
                            GetGroupIndex = i
                            Exit For
                        End If
                    End If
                Next
            End Function

            Public Function GetSubmodelIndex(ByVal SubmodelStr As String, ByVal SubmodelLevel As Byte, Optional ByVal CaseSensitive As Boolean = False) As Integer
                Dim i As Integer
                GetSubmodelIndex = -1
                'This is not very fast & should only be used when setting up
                For i = 0 To LocalSubmodelList.GetUpperBound(0)
                    If CaseSensitive Then
                        If LocalSubmodelList(i) = SubmodelStr And LocalSubmodelLevel(i) = SubmodelLevel - 1 Then
                            GetSubmodelIndex = i
                            Exit For
                        End If
                    Else
                        If LocalSubmodelList(i).ToUpper = SubmodelStr.ToUpper And LocalSubmodelLevel(i) = SubmodelLevel - 1 Then
                            GetSubmodelIndex = i
                            Exit For
                        End If
                    End If
                Next
            End Function


            Public Function GetParameterIndex(ByVal ParamStr As String, Optional ByVal CaseSensitive As Boolean = False) As Integer
                Dim i As Integer
                GetParameterIndex = -1
                'This is not very fast & should only be used when setting up
                For i = 0 To LocalParameterList.GetUpperBound(0)
                    If CaseSensitive Then
                        If LocalParameterList(i) = ParamStr Then
                            GetParameterIndex = i
                            Exit For
                        End If
                    Else
                        If LocalParameterList(i).ToUpper = ParamStr.ToUpper Then
                            GetParameterIndex = i
                            Exit For
                        End If
                    End If
                Next
            End Function
            Public Function GetSubmodelParameterIndex(ByVal ParamStr As String, Optional ByVal CaseSensitive As Boolean = False) As Integer
                Dim i As Integer
                GetSubmodelParameterIndex = -1
                'This is not very fast & should only be used when setting up
                For i = 0 To LocalSubmodelParameterList.GetUpperBound(0)
                    If CaseSensitive Then
                        If LocalSubmodelParameterList(i) = ParamStr Then
                            GetSubmodelParameterIndex = i
                            Exit For
                        End If
                    Else
                        If LocalSubmodelParameterList(i).ToUpper = ParamStr.ToUpper Then
                            GetSubmodelParameterIndex = i
                            Exit For
                        End If
                    End If
                Next
            End Function

            Public Function InterpolateInArray(ByVal NodeIndex As Integer, ByVal TimeValue As Single) As Single
                'This function needs to find the month to the left and to the right
                'of the TimeValue. 
                Dim j As Long
                Dim TimeDiff As Single
                Dim DataDiff As Single
                Dim YVal As Single
                ' -99999 selects the steady-state column SSIndex instead of interpolating.
                If TimeValue = -99999 Then 'SSTime 
                    InterpolateInArray = GetDataPoint(NodeIndex, SSIndex)
                Else
                    If TimeValue > CSng(TimeSteps(NoTimesteps - 1)) Then
                        ' Times past the last step wrap round: with a last step of 12, a TimeValue
                        ' of 15 becomes 3. A time equal to the last step is not wrapped.
                        TimeValue = TimeValue Mod CSng(TimeSteps(NoTimesteps - 1))
                    End If
                    ' The first interval runs from step 0 to step 1, or from step 1 when step 0 is
                    ' not a number (a steady state step). An interval whose two steps have the same
                    ' time (a steady record before the transient one at that time) is passed over.
                    ' On a shared boundary the earlier interval matches first.
                    For j = IIf(IsNumeric(TimeSteps(0)), 1, 2) To NoTimesteps - 1
                        If CSng(TimeSteps(j - 1)) <= TimeValue And CSng(TimeSteps(j)) >= TimeValue And CSng(TimeSteps(j - 1)) < CSng(TimeSteps(j)) Then
                            TimeDiff = CSng(TimeSteps(j)) - CSng(TimeSteps(j - 1))
                            DataDiff = GetDataPoint(NodeIndex, j) - GetDataPoint(NodeIndex, j - 1)
                            DataDiff = DataDiff / TimeDiff
                            ' Straight line through the two steps: steps at 1 and 3 with values 10
                            ' and 20 give a slope of 5 and an intercept of 5, so time 2 returns
                            ' 15.
                            YVal = GetDataPoint(NodeIndex, j) - DataDiff * CSng(TimeSteps(j))
                            InterpolateInArray = DataDiff * TimeValue + YVal
                            Exit For
                        End If
                    Next
                    ' Reached only when no interval matched. Execution halts at Stop, and the
                    ' function returns 0 if resumed.
                    If j = NoTimesteps Then
                        Stop
                    End If
                End If

            End Function

        End Class

    End Class

#End Region


End Class
End Namespace
