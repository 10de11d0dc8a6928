' Adds up, for three consecutive tenths of a thermal model's conductor list, the conductance and
' heat flow that each conductor carries between two different node groups at every output
' timestep. Each of the three methods walks its own slice by position (the seventh, eighth and
' ninth tenths). For each conductor it maps both end nodes to groups through a sorted name search
' backed by a cache local to the method. It then reads node temperatures from Temps and
' conductances from Conds, and adds linear or radiative results into its own four-dimensional
' array: G, H or I. Apart from the log and the PercentCompleteSubmodel reset, the methods write
' separate arrays and separate done flags, so none depends on another having run first. Each sets
' its flag whether it finishes or fails.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Tarp.MDIParent
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap
            ''' <summary>
            ''' Fills Sub3SubmodelGroupHeatFlowsG from the seventh tenth of
            ''' TMMNetwork.tmmConductors. It only adds to what the array already holds, so the array
            ''' must be dimensioned, and zeroed if fresh totals are wanted, before the call. The
            ''' first index selects the quantity: 0/1 are linear conductance/flow, 2/3 are R and 4/5
            ''' are Rk. The second index is the output step J, and the last two are the from and to
            ''' groups.
            ''' </summary>
            Sub MakeSubmodelHeatFlowsGofJ()
                Dim NI As Integer 'Node Row index for first node
                Dim NJ As Integer 'Node Row index for second node
                Dim QK As Single 'holds current heatflow across node/cond
                Dim CondFactor As Single ' holds current cond
                Dim NIVal As Single 'holds current temp for node
                Dim NJVal As Single 'holds current temp for node
                Dim I As Integer 'time step indicator
                Dim J As Integer 'Data Point Value Counter
                Dim L As Integer 'Conductor Counter
                Dim CT As Integer 'Submodel group Number dim
                Dim foundat As Integer
                Dim CondArrayIndex As Integer
                Dim CurSGroup As Integer
                ' Progress is reset to zero at the start; nothing below advances it.
                PercentCompleteSubmodel = 0
                ' The log line is written and flushed before On Error is armed, so a failure while
                ' writing it is not caught by HandleError.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                On Error GoTo HandleError
                Dim SubModelConductorTypes() As String = New String(14) {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                Dim CurCondKey As String = ""
                Dim CurKeyI As String = ""
                Dim CurKeyJ As String = ""
                ' Holds one cached group number per node index, 0 to Temps.NoNodes; -1 marks a
                ' node whose group is not yet resolved. The cache is local, so each call starts
                ' empty.
                Dim NodeSubmodelGroup(Temps.NoNodes) As Integer
                For I = 0 To Temps.NoNodes
                    NodeSubmodelGroup(I) = -1
                Next
                ' With no network loaded nothing is accumulated, but the done flag is still set.
                If Not IsNothing(TMMNetwork) Then
                    ' /////////////////////////////////////////////////
                    ' /////////////////////////////////////////////////
                    For L = CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 6) + 1 To CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 7)
                        ' The For above takes the seventh tenth by position: with Count 101,
                        ' (100/10)*6=60 and (100/10)*7=70 give L=61 to 70. The division is
                        ' floating point and CLng rounds half to even, so with Count 96 the bounds
                        ' are 58 to 66 (66.5 rounds to 66) and the H method starts at 67.
                        ' Neighbouring methods compute the shared bound with the same expression,
                        ' so their slices meet without gap or overlap.
                        Dim C As ThermalModel.tmmConductorsCollection.tmmConductor
                        C = TMMNetwork.tmmConductors.Item(L)
                        ' A negative node number flags that end. Because of the ElseIf, NodeJ's
                        ' sign is examined only when NodeI is not negative, so at most one flag is
                        ' set.
                        Dim IZero As Boolean = False
                        Dim JZero As Boolean = False
                        If C.NodeI < 0 Then
                            IZero = True
                        ElseIf C.NodeJ < 0 Then
                            JZero = True
                        End If
                        ' Each key joins the trimmed submodel name with the node number stripped
                        ' of its sign. For example, submodel "WALL " and node -12 give "WALL12",
                        ' so a negative end still finds its node row.
                        CurKeyI = C.SubmodelI.Trim & C.NodeI.ToString.Replace("-", "")
                        CurKeyJ = C.SubmodelJ.Trim & C.NodeJ.ToString.Replace("-", "")
                        If CurCondKey <> CurKeyI Then
                            'if key has changed since last reading do new find
                            NI = Temps.GetNodeIndex(CurKeyI)
                            CurCondKey = ""
                        End If
                        ' NJ is first guessed as the row after the previous NJ, which holds when
                        ' successive conductors run to consecutive nodes. Otherwise, or when NJ+1
                        ' equals Temps.NoNodes, a full lookup is made. NJ starts at 0, so the
                        ' first guess is row 1; after a failed lookup (-1) the guess is row 0.
                        If NJ + 1 <> Temps.NoNodes Then
                            If CurKeyJ = Temps.GetNodeStr(NJ + 1) Then
                                NJ = NJ + 1 'NJ is index for J node
                            Else
                                NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                            End If
                        Else
                            NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                        End If
                        ' A conductor with either end missing from Temps is skipped. If NI was
                        ' just looked up, CurCondKey stays empty, so the next conductor repeats
                        ' that lookup.
                        If NI <> -1 And NJ <> -1 Then
                            If CurCondKey <> CurKeyI Then
                                ' The group comes from the cache or from a binary search of the
                                ' sorted NodeSubmodelGroupNames. A hit maps through
                                ' NodeSubmodelGroupIndexes to a column of
                                ' NodeSubmodelGroupAssignments, whose row 4 holds the group
                                ' number. A miss puts the node in the last slot of
                                ' Sub3SubmodelGroupNames, for example slot 7 when its bounds are 0
                                ' to 7.
                                If NodeSubmodelGroup(NI) = -1 Then
                                    foundat = BinarySearch(CurKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If foundat <> -1 Then
                                        CurSGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                    Else
                                        CurSGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NodeSubmodelGroup(NI) = CurSGroup
                                Else
                                    CurSGroup = NodeSubmodelGroup(NI)
                                End If
                                CurCondKey = CurKeyI
                            End If
                            ' Node J's group is resolved for every conductor through the same
                            ' cache, so a node already seen as either end needs no further search.
                            If NodeSubmodelGroup(NJ) = -1 Then
                                foundat = BinarySearch(CurKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If foundat <> -1 Then
                                    CT = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                Else
                                    CT = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                NodeSubmodelGroup(NJ) = CT
                            Else
                                CT = NodeSubmodelGroup(NJ)
                            End If
                            ' Only conductors joining two different groups are recorded; links
                            ' inside one group add nothing.
                            If CurSGroup <> CT Then
                                ' The conductor's data row is sought first under its unsigned
                                ' number and then under the signed one. If neither exists, the
                                ' user is told and Continue For skips the conductor; it applies to
                                ' the For L loop because the time loop has not yet begun.
                                CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & Abs(C.CondNo))
                                If CondArrayIndex = -1 Then
                                    CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & C.CondNo)
                                End If
                                If CondArrayIndex = -1 Then
                                    MsgBox("Conductor: " & C.Submodel.Trim & C.CondNo & " not found...")
                                    Continue For
                                End If
                                ' J counts only the timesteps flagged for output and indexes the
                                ' data columns. For example, flags True, False, True give J=0 at
                                ' I=0 and J=1 at I=2, so output rows match output steps, not raw
                                ' steps.
                                J = 0
                                For I = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(I) = True Then
                                        ' Temperatures pass through ToString and back to Single by
                                        ' the implicit conversion that Option Strict Off allows.
                                        NIVal = Temps.GetDataPoint(NI, J).ToString
                                        NJVal = Temps.GetDataPoint(NJ, J).ToString
                                        'CondFactor is M_seconds
                                        If J >= Conds.NoTimesteps Then
                                            ' When Conds has fewer steps than the output, column 0
                                            ' is reused, so a Conds set with a single timestep
                                            ' gives a constant conductance for every J.
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, 0)
                                        Else
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, J)
                                        End If
                                        If C.CondType = "L" Then
                                            QK = (-CondFactor * (NIVal - NJVal))
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsG(0, J, CurSGroup, CT) += CondFactor
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsG(1, J, CurSGroup, CT) += QK
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsG(0, J, CT, CurSGroup) += CondFactor
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsG(1, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "R" Then
                                            ' A one-way end is reported once per conductor, at the
                                            ' first output step. The radiative sums are still
                                            ' written in both directions whatever the flags.
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            ' Radiative flow is the difference of the fourth
                                            ' powers of the Toffset-shifted temperatures, scaled
                                            ' by SigmaVal and the conductance. The ^ operator
                                            ' works in Double and the result is narrowed to Single
                                            ' when stored in QK.
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsG(2, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsG(3, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsG(2, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsG(3, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "Rk" Then
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            ' Rk uses the same formula as R but writes slots 4 and
                                            ' 5, keeping the two radiative kinds apart. A CondType
                                            ' other than L, R or Rk adds nothing, though J still
                                            ' advances.
                                            Sub3SubmodelGroupHeatFlowsG(4, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsG(5, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsG(4, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsG(5, J, CT, CurSGroup) -= QK
                                        End If
                                        J = J + 1
                                    End If
                                Next I
                            End If
                        End If
                        C = Nothing
                    Next L
                End If
                ' This flag is set on both the normal and the error exit, so it marks that the
                ' method has stopped, not that it succeeded.
                SubmodelGofJDone = True
                ' Exit Sub keeps the normal path from falling into HandleError.
                Exit Sub
' Any runtime error after On Error lands here.
HandleError:
                ' After an error, the sums already added stay in Sub3SubmodelGroupHeatFlowsG and
                ' cover only part of the slice.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsGofJ" & Err.Description)
                SubmodelGofJDone = True
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
            End Sub
            ''' <summary>
            ''' Runs the same steps as MakeSubmodelHeatFlowsGofJ on the eighth tenth of the
            ''' conductor list, adds into Sub3SubmodelGroupHeatFlowsH and finishes by setting
            ''' SubmodelHofJDone.
            ''' </summary>
            Sub MakeSubmodelHeatFlowsHofJ()
                Dim NI As Integer 'Node Row index for first node
                Dim NJ As Integer 'Node Row index for second node
                Dim QK As Single 'holds current heatflow across node/cond
                Dim CondFactor As Single ' holds current cond
                Dim NIVal As Single 'holds current temp for node
                Dim NJVal As Single 'holds current temp for node
                Dim I As Integer 'time step indicator
                Dim J As Integer 'Data Point Value Counter
                Dim L As Integer 'Conductor Counter
                Dim CT As Integer 'Submodel group Number dim
                Dim foundat As Integer
                Dim CondArrayIndex As Integer
                Dim CurSGroup As Integer
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                On Error GoTo HandleError
                Dim SubModelConductorTypes() As String = New String(14) {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                Dim CurCondKey As String = ""
                Dim CurKeyI As String = ""
                Dim CurKeyJ As String = ""
                Dim NodeSubmodelGroup(Temps.NoNodes) As Integer
                For I = 0 To Temps.NoNodes
                    NodeSubmodelGroup(I) = -1
                Next
                If Not IsNothing(TMMNetwork) Then
                    ' /////////////////////////////////////////////////
                    ' /////////////////////////////////////////////////
                    For L = CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 7) + 1 To CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 8)
                        ' The For above covers the eighth tenth: with Count 101 it runs L=71 to
                        ' 80, starting one past where the G method ends.
                        Dim C As ThermalModel.tmmConductorsCollection.tmmConductor
                        C = TMMNetwork.tmmConductors.Item(L)
                        Dim IZero As Boolean = False
                        Dim JZero As Boolean = False
                        If C.NodeI < 0 Then
                            IZero = True
                        ElseIf C.NodeJ < 0 Then
                            JZero = True
                        End If
                        CurKeyI = C.SubmodelI.Trim & C.NodeI.ToString.Replace("-", "")
                        CurKeyJ = C.SubmodelJ.Trim & C.NodeJ.ToString.Replace("-", "")
                        If CurCondKey <> CurKeyI Then
                            'if key has changed since last reading do new find
                            NI = Temps.GetNodeIndex(CurKeyI)
                            CurCondKey = ""
                        End If
                        ' NJ carries over between conductors, so how often the guess hits depends
                        ' on the order of the conductor list. A guess is accepted only when
                        ' GetNodeStr matches the key, so a poor order costs extra lookups but not
                        ' wrong rows.
                        If NJ + 1 <> Temps.NoNodes Then
                            If CurKeyJ = Temps.GetNodeStr(NJ + 1) Then
                                NJ = NJ + 1 'NJ is index for J node
                            Else
                                NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                            End If
                        Else
                            NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                        End If
                        ' And evaluates both sides; both indexes must be valid before either is
                        ' used to index NodeSubmodelGroup.
                        If NI <> -1 And NJ <> -1 Then
                            If CurCondKey <> CurKeyI Then
                                If NodeSubmodelGroup(NI) = -1 Then
                                    foundat = BinarySearch(CurKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If foundat <> -1 Then
                                        CurSGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                    Else
                                        CurSGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NodeSubmodelGroup(NI) = CurSGroup
                                Else
                                    CurSGroup = NodeSubmodelGroup(NI)
                                End If
                                CurCondKey = CurKeyI
                            End If
                            If NodeSubmodelGroup(NJ) = -1 Then
                                foundat = BinarySearch(CurKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If foundat <> -1 Then
                                    CT = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                Else
                                    CT = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                NodeSubmodelGroup(NJ) = CT
                            Else
                                CT = NodeSubmodelGroup(NJ)
                            End If
                            ' For example, with CurSGroup=2 and CT=5 this conductor adds into
                            ' cells (...,2,5) and (...,5,2) of the H array.
                            If CurSGroup <> CT Then
                                CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & Abs(C.CondNo))
                                If CondArrayIndex = -1 Then
                                    CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & C.CondNo)
                                End If
                                If CondArrayIndex = -1 Then
                                    MsgBox("Conductor: " & C.Submodel.Trim & C.CondNo & " not found...")
                                    Continue For
                                End If
                                J = 0
                                For I = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(I) = True Then
                                        NIVal = Temps.GetDataPoint(NI, J).ToString
                                        NJVal = Temps.GetDataPoint(NJ, J).ToString
                                        'CondFactor is M_seconds
                                        If J >= Conds.NoTimesteps Then
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, 0)
                                        Else
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, J)
                                        End If
                                        If C.CondType = "L" Then
                                            QK = (-CondFactor * (NIVal - NJVal))
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsH(0, J, CurSGroup, CT) += CondFactor
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsH(1, J, CurSGroup, CT) += QK
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsH(0, J, CT, CurSGroup) += CondFactor
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsH(1, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "R" Then
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsH(2, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsH(3, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsH(2, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsH(3, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "Rk" Then
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsH(4, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsH(5, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsH(4, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsH(5, J, CT, CurSGroup) -= QK
                                        End If
                                        J = J + 1
                                    End If
                                Next I
                            End If
                        End If
                        C = Nothing
                    Next L
                End If
                ' Marks the H array as finished on either exit.
                SubmodelHofJDone = True
                Exit Sub
HandleError:
                ' The message names the H method, so a failure can be traced to this slice.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsHofJ" & Err.Description)
                SubmodelHofJDone = True
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
            End Sub
            ''' <summary>
            ''' Runs the same steps again on the ninth tenth, adding into
            ''' Sub3SubmodelGroupHeatFlowsI and setting SubmodelIofJDone. Together with the G and H
            ''' methods it covers positions from just past six tenths of Count-1 up to nine tenths,
            ''' rounded.
            ''' </summary>
            Sub MakeSubmodelHeatFlowsIofJ()
                Dim NI As Integer 'Node Row index for first node
                Dim NJ As Integer 'Node Row index for second node
                Dim QK As Single 'holds current heatflow across node/cond
                Dim CondFactor As Single ' holds current cond
                Dim NIVal As Single 'holds current temp for node
                Dim NJVal As Single 'holds current temp for node
                Dim I As Integer 'time step indicator
                Dim J As Integer 'Data Point Value Counter
                Dim L As Integer 'Conductor Counter
                Dim CT As Integer 'Submodel group Number dim
                Dim foundat As Integer
                Dim CondArrayIndex As Integer
                Dim CurSGroup As Integer
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                On Error GoTo HandleError
                Dim SubModelConductorTypes() As String = New String(14) {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
                Dim CurCondKey As String = ""
                Dim CurKeyI As String = ""
                Dim CurKeyJ As String = ""
                Dim NodeSubmodelGroup(Temps.NoNodes) As Integer
                For I = 0 To Temps.NoNodes
                    ' -1 serves as the unresolved marker, so a group number of 0 can be cached
                    ' like any other.
                    NodeSubmodelGroup(I) = -1
                Next
                If Not IsNothing(TMMNetwork) Then
                    ' /////////////////////////////////////////////////
                    ' /////////////////////////////////////////////////
                    For L = CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 8) + 1 To CLng(((TMMNetwork.tmmConductors.Count - 1) / 10) * 9)
                        ' With Count 101 this slice is L=81 to 90. With Count 1, all three methods
                        ' get bounds 1 to 0 and run no iterations; with Count 0 the bounds are 0
                        ' to -1.
                        Dim C As ThermalModel.tmmConductorsCollection.tmmConductor
                        C = TMMNetwork.tmmConductors.Item(L)
                        Dim IZero As Boolean = False
                        Dim JZero As Boolean = False
                        If C.NodeI < 0 Then
                            IZero = True
                        ElseIf C.NodeJ < 0 Then
                            JZero = True
                        End If
                        CurKeyI = C.SubmodelI.Trim & C.NodeI.ToString.Replace("-", "")
                        CurKeyJ = C.SubmodelJ.Trim & C.NodeJ.ToString.Replace("-", "")
                        If CurCondKey <> CurKeyI Then
                            'if key has changed since last reading do new find
                            NI = Temps.GetNodeIndex(CurKeyI)
                            CurCondKey = ""
                        End If
                        If NJ + 1 <> Temps.NoNodes Then
                            If CurKeyJ = Temps.GetNodeStr(NJ + 1) Then
                                NJ = NJ + 1 'NJ is index for J node
                            Else
                                NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                            End If
                        Else
                            NJ = Temps.GetNodeIndex(CurKeyJ)  'NJ is index for J node
                        End If
                        If NI <> -1 And NJ <> -1 Then
                            ' CurSGroup always belongs to the conductor that last resolved node I,
                            ' because CurCondKey matches only after that resolution has completed.
                            If CurCondKey <> CurKeyI Then
                                If NodeSubmodelGroup(NI) = -1 Then
                                    foundat = BinarySearch(CurKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If foundat <> -1 Then
                                        CurSGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                    Else
                                        CurSGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NodeSubmodelGroup(NI) = CurSGroup
                                Else
                                    CurSGroup = NodeSubmodelGroup(NI)
                                End If
                                CurCondKey = CurKeyI
                            End If
                            If NodeSubmodelGroup(NJ) = -1 Then
                                foundat = BinarySearch(CurKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If foundat <> -1 Then
                                    CT = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(foundat))
                                Else
                                    CT = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                NodeSubmodelGroup(NJ) = CT
                            Else
                                CT = NodeSubmodelGroup(NJ)
                            End If
                            If CurSGroup <> CT Then
                                CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & Abs(C.CondNo))
                                If CondArrayIndex = -1 Then
                                    CondArrayIndex = Conds.GetNodeIndex(C.Submodel.Trim & C.CondNo)
                                End If
                                If CondArrayIndex = -1 Then
                                    MsgBox("Conductor: " & C.Submodel.Trim & C.CondNo & " not found...")
                                    Continue For
                                End If
                                J = 0
                                ' Each pass reads column J of Temps and writes row J of the
                                ' output. Both must therefore hold at least as many entries as
                                ' there are flagged output steps.
                                For I = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(I) = True Then
                                        NIVal = Temps.GetDataPoint(NI, J).ToString
                                        NJVal = Temps.GetDataPoint(NJ, J).ToString
                                        'CondFactor is M_seconds
                                        If J >= Conds.NoTimesteps Then
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, 0)
                                        Else
                                            CondFactor = Conds.GetDataPoint(CondArrayIndex, J)
                                        End If
                                        If C.CondType = "L" Then
                                            QK = (-CondFactor * (NIVal - NJVal))
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsI(0, J, CurSGroup, CT) += CondFactor
                                            If Not IZero Then Sub3SubmodelGroupHeatFlowsI(1, J, CurSGroup, CT) += QK
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsI(0, J, CT, CurSGroup) += CondFactor
                                            If Not JZero Then Sub3SubmodelGroupHeatFlowsI(1, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "R" Then
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsI(2, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsI(3, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsI(2, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsI(3, J, CT, CurSGroup) -= QK
                                        ElseIf C.CondType = "Rk" Then
                                            If (IZero Or JZero) And J = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            QK = -CondFactor * SigmaVal * (((NIVal) + Toffset) ^ 4 - ((NJVal) + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsI(4, J, CurSGroup, CT) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsI(5, J, CurSGroup, CT) += QK
                                            Sub3SubmodelGroupHeatFlowsI(4, J, CT, CurSGroup) += CondFactor
                                            Sub3SubmodelGroupHeatFlowsI(5, J, CT, CurSGroup) -= QK
                                        End If
                                        J = J + 1
                                    End If
                                Next I
                            End If
                        End If
                        C = Nothing
                    Next L
                End If
                ' Set on the success path after every conductor in the slice has been handled.
                SubmodelIofJDone = True
                Exit Sub
HandleError:
                ' The error path also sets SubmodelIofJDone, but only after the message box is
                ' dismissed, because MsgBox blocks until then.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsIofJ" & Err.Description)
                SubmodelIofJDone = True
                ' /////////////////////////////////////////////////
                ' /////////////////////////////////////////////////
            End Sub
        End Class
    End Class
End Class
End Namespace
