' Keeps a thermal model's nodes in insertion order on top of CollectionBase. GetNode fills it by
' adding an ID and then setting fields on the last entry. A node is found either by position,
' which returns Nothing out of range, or by NodeID through a linear scan. Remove and the string
' lookup act on the first matching NodeID and show a message when none matches.
Namespace TARP
Partial Public Class ThermalModel
    Public Class tmmNodesCollection
        Inherits CollectionBase
#Region "Collection Routines"
        ''' <summary>
        ''' Creates a node with only NodeID set, for the caller to fill; duplicate IDs are not
        ''' checked.
        ''' </summary>
        Public Sub Add(ByVal NodeID As String)

            Dim TempNode As New tmmNode
            TempNode.NodeID = NodeID

            List.Add(TempNode)

        End Sub
        Public Sub Remove(ByVal NodeID As String)
            Dim i As Integer
            Dim RemoveIndex As Integer
            For i = 0 To Count - 1
                If Me(i).NodeID = NodeID Then
                    RemoveIndex = i
                    Exit For
                End If

            Next
            ' i equals Count only when the loop ran to the end without a match, which includes an
            ' empty collection.
            If i = Count Then 'NodeID not found in collection
                MsgBox(NodeID & " is not defined as a Node")
            ElseIf RemoveIndex > Count - 1 Or RemoveIndex < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                List.RemoveAt(RemoveIndex)
            End If

        End Sub


        Default Public ReadOnly Property Item(ByVal index As Integer) As tmmNode
            Get

                If index < 0 Or index > Count - 1 Then
                    Return Nothing
                Else

                    Return CType(List.Item(index), tmmNode)

                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the first node whose NodeID matches exactly, case included; with no match it
        ''' shows a message and returns Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal NodeID As String) As tmmNode
            Get
                Dim i As Integer
                For i = 0 To Count - 1
                    If CType(List.Item(i), tmmNode).NodeID = NodeID Then Return CType(List.Item(i), tmmNode)
                Next
                MsgBox("Node " & NodeID & " not found..")
                Return Nothing
            End Get
        End Property
#End Region

        Public Class tmmNode
            Public PreceedingComment As String
            Public TrailingComment As String
            Public NodeID As String
            Public Submodel As String
            ''' <summary>
            ''' Keeps the sign of the record's number even where NodeID drops it.
            ''' </summary>
            Public NodeNo As Integer
            Public NodeType As String
            Public NodeGenerationType As String
            Public TempExpression As String
            Public TempValue As Single
            Public CapExpression As String
            Public CapValue As Single
            Public Location As New Pt3D
        End Class

    End Class
End Class
End Namespace
