Namespace TARP
Partial Public Class ThermalModel
    Partial Public Class tmmConductorsCollection
        Inherits CollectionBase
#Region "Collection Routines"
        Public Sub Add(ByVal CondID As String)

            List.Add(New tmmConductor)

        End Sub
        ''' <summary>
        ''' CondID must be the conductor's Submodel, a dot, then CondNo. Only the first match is
        ''' removed, and a miss shows a message.
        ''' </summary>
        Public Sub Remove(ByVal CondID As String)
            Dim i As Integer
            Dim RemoveIndex As Integer
            For i = 0 To Count - 1
                If Me(i).Submodel & Me(i).CondNo.ToString = CondID Then
                    RemoveIndex = i
                    Exit For
                End If

            Next
            If i = Count Then 'CondID not found in collection
                MsgBox(CondID & " is not defined as a Conductor")
            ElseIf RemoveIndex > Count - 1 Or RemoveIndex < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                List.RemoveAt(RemoveIndex)
            End If

        End Sub


        Default Public ReadOnly Property Item(ByVal index As Integer) As tmmConductor
            Get

                ' Out-of-range indexes return Nothing instead of throwing.
                If index < 0 Or index > Count - 1 Then
                    Return Nothing
                Else

                    Return CType(List.Item(index), tmmConductor)

                End If
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Only the indexes are stored: SubmodelIndex points into tmmSubmodels, NodeIIndex and
        ''' NodeJIndex into tmmNodeList (into tmmRadkSubmodels and tmmRadkNodeList for radk
        ''' conductors, CondType "K"); a negative index carries the node's minus sign. Submodel,
        ''' SubmodelI and SubmodelJ are read back from those lists and end with "." when set.
        ''' CondType is "R" for a negative CondNo and "L" otherwise.
        ''' </summary>
        Public Class tmmConductor
            Public PreceedingComment As String
            Public TrailingComment As String
            Public SubmodelIndex As Integer
            Public CondNo As Integer
            Public CondType As String
            Public CondGenerationType As String
            Public NodeIIndex As Integer
            Public IndexForNodeI As Integer
            Public NodeJIndex As Integer
            Public IndexForNodeJ As Integer
            Public CondExpression As String
            Public CondValue As Single
            Public ReadOnly Property Submodel As String
                Get
                    Dim Names() As String = If(CondType = "K", tmmRadkSubmodels, tmmSubmodels)
                    If IsNothing(Names) OrElse SubmodelIndex < 0 OrElse SubmodelIndex > Names.GetUpperBound(0) Then Return ""
                    Submodel = Names(SubmodelIndex).Trim
                    If Submodel <> "" And Not Submodel.EndsWith(".") Then Submodel &= "."
                End Get
            End Property
            Public ReadOnly Property SubmodelI As String
                Get
                    Return NodeName(NodeIIndex).Substring(0, NodeName(NodeIIndex).IndexOf(".") + 1)
                End Get
            End Property
            Public ReadOnly Property NodeI As Integer
                Get
                    Return Math.Sign(NodeIIndex + 0.5) * CInt(NodeName(NodeIIndex).Substring(NodeName(NodeIIndex).IndexOf(".") + 1))
                End Get
            End Property
            Public ReadOnly Property SubmodelJ As String
                Get
                    Return NodeName(NodeJIndex).Substring(0, NodeName(NodeJIndex).IndexOf(".") + 1)
                End Get
            End Property
            Public ReadOnly Property NodeJ As Integer
                Get
                    Return Math.Sign(NodeJIndex + 0.5) * CInt(NodeName(NodeJIndex).Substring(NodeName(NodeJIndex).IndexOf(".") + 1))
                End Get
            End Property
            ''' <summary>
            ''' The node list entry at the index without its sign, "WALL.12" or "12".
            ''' </summary>
            Private Function NodeName(ByVal Index As Integer) As String
                Return If(CondType = "K", tmmRadkNodeList, tmmNodeList)(Math.Abs(Index)).Replace("-", "")
            End Function
        End Class
    End Class
End Class
End Namespace
