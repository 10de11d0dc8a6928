#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control

        Partial Public Class tarpBinaryHeatMapCollection
            Inherits CollectionBase

            ''' <summary>
            ''' a class used mainly in the binary heat map
            ''' </summary>
            ''' <remarks></remarks>
            Partial Public Class tarpBinaryHeatMap

                ''' <summary>
                ''' pointer mapping conductors to nodes
                ''' </summary>
                ''' <remarks></remarks>
                Dim CondNodeIMaster() As String

                ''' <summary>
                ''' pointer mapping conductors to nodes
                ''' </summary>
                ''' <remarks></remarks>
                Dim CondNodeJMaster() As String

                ''' <summary>
                ''' pointer mapping conductor to condindex, used for porting data into the design sheet
                ''' </summary>
                ''' <remarks></remarks>
                Dim CondNodeICondIndex() As Integer

                ''' <summary>
                ''' pointer mapping conductor to condindex, used for porting data into the design sheet
                ''' </summary>
                ''' <remarks></remarks>
                Dim CondNodeJCondIndex() As Integer

                ''' <summary>
                ''' for saving information about conductor links in a PHS worksheet
                ''' </summary>
                ''' <remarks></remarks>
                Dim CondLinks() As CondLink


                ''' <summary>
                ''' binary heat THMM internal function
                ''' </summary>
                ''' <remarks></remarks>
                Public Sub MakeCondLinks(ByVal SortNodeIs As Boolean)

                    ' Without a network the arrays keep their previous contents, which may be
                    ' Nothing if the method has never run.
                    If IsNothing(TMMNetwork) = True Then
                        Exit Sub

                    Else
                        With TMMNetwork

                            Dim i As Integer
                            ' All five arrays are sized to the conductor count, so index i in any
                            ' of them refers to tmmConductors(i).
                            ReDim CondLinks(.tmmConductors.Count - 1)
                            ReDim CondNodeIMaster(.tmmConductors.Count - 1)
                            ReDim CondNodeICondIndex(.tmmConductors.Count - 1)
                            ReDim CondNodeJMaster(.tmmConductors.Count - 1)
                            ReDim CondNodeJCondIndex(.tmmConductors.Count - 1)
                            For i = 0 To .tmmConductors.Count - 1
                                ' Keys take the form "submodel.node", with dots removed from the
                                ' submodel and the minus sign removed from the node, e.g. submodel
                                ' "A.B " and node -5 give "AB.5", the same key as node 5.
                                CondNodeIMaster(i) = .tmmConductors(i).SubmodelI.Replace(".", "").Trim & "." & .tmmConductors(i).NodeI.ToString.Replace("-", "")
                                ' Each index starts as its own position, so after the key array is
                                ' sorted, the entry beside each key still names its source
                                ' conductor.
                                CondNodeICondIndex(i) = i
                                CondNodeJMaster(i) = .tmmConductors(i).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(i).NodeJ.ToString.Replace("-", "")
                                CondNodeJCondIndex(i) = i
                                ' The conductor key keeps any sign of CondNo; the lookup below
                                ' removes it.
                                CondLinks(i).CondNo = .tmmConductors(i).Submodel.Replace(".", "").Trim & "." & .tmmConductors(i).CondNo.ToString
                                CondLinks(i).NodeIIndex = Temps.GetNodeIndex(CondNodeIMaster(i))

                                ' A node key missing from Temps gives -1; execution stops here
                                ' only when a debugger is attached, and otherwise -1 is stored.
                                If CondLinks(i).NodeIIndex = -1 AndAlso Diagnostics.Debugger.IsAttached Then
                                    Diagnostics.Debugger.Break()
                                End If

                                CondLinks(i).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(i))

                                If CondLinks(i).NodeJIndex = -1 AndAlso Diagnostics.Debugger.IsAttached Then
                                    Diagnostics.Debugger.Break()
                                End If

                                ' Looks the key up with hyphens removed first, then with spaces
                                ' removed if that fails; -1 remains if neither form is found.
                                CondLinks(i).CondIndex = Conds.GetNodeIndex(CondLinks(i).CondNo.Replace("-", ""))
                                If CondLinks(i).CondIndex = -1 Then
                                    CondLinks(i).CondIndex = Conds.GetNodeIndex(CondLinks(i).CondNo.Replace(" ", ""))
                                End If

                                ' For "L" conductors, 0 is the default, 1 means NodeI is negative,
                                ' and 2 means only NodeJ is negative; NodeI is tested first.
                                If .tmmConductors(i).CondType = "L" Then
                                    CondLinks(i).CondType = 0

                                    If .tmmConductors(i).NodeI < 0 Then
                                        CondLinks(i).CondType = 1
                                    ElseIf .tmmConductors(i).NodeJ < 0 Then
                                        CondLinks(i).CondType = 2
                                    End If

                                ' Types other than "L", "R" and "Rk" leave CondType unassigned
                                ' here.
                                ElseIf .tmmConductors(i).CondType = "R" Then
                                    CondLinks(i).CondType = 5

                                ElseIf .tmmConductors(i).CondType = "Rk" Then
                                    CondLinks(i).CondType = 10

                                End If

                            Next

                            If SortNodeIs = True Then
                                QuickSort(CondNodeIMaster, 0, .tmmConductors.Count - 1, True, CompareOptions.LongThenString, CondNodeICondIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeCondLinks", False)

                            End If

                            QuickSort(CondNodeJMaster, 0, .tmmConductors.Count - 1, True, CompareOptions.LongThenString, CondNodeJCondIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeCondLinks", False)

                        End With

                    End If

                End Sub

            End Class

        End Class

    End Class

End Namespace
