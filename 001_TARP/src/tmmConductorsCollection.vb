Namespace TARP
Partial Public Class ThermalModel
    Partial Public Class tmmConductorsCollection
        Inherits CollectionBase
#Region "Collection Routines"
        Public Sub Add(ByVal CondID As String)

            Dim TempConductor As New tmmConductor

            List.Add(TempConductor)

        End Sub
        ''' <summary>
        ''' CondID must be the conductor's Submodel, a dot, then CondNo. Only the first match is
        ''' removed, and a miss shows a message.
        ''' </summary>
        Public Sub Remove(ByVal CondID As String)
            Dim i As Integer
            Dim RemoveIndex As Integer
            For i = 0 To Count - 1
                If Me(i).Submodel & "." & Me(i).CondNo.ToString = CondID Then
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
        ''' Submodel, SubmodelI and SubmodelJ end with "." when set. CondType is "R" for a negative
        ''' CondNo and "L" otherwise. The index fields point into tmmSubmodels and tmmNodeList
        ''' (or the radk lists); -1 means not found.
        ''' </summary>
        Public Class tmmConductor
            Public PreceedingComment As String
            Public TrailingComment As String
            Public Submodel As String
            Public SubmodelIndex As Integer
            Public CondNo As Integer
            Public CondType As String
            Public CondGenerationType As String
            Public NodeI As Integer
            Public SubmodelI As String
            Public NodeIIndex As Integer
            Public IndexForNodeI As Integer
            Public NodeJ As Integer
            Public SubmodelJ As String
            Public NodeJIndex As Integer
            Public IndexForNodeJ As Integer
            Public CondExpression As String
            Public CondValue As Single
        End Class
    End Class
End Class
End Namespace
