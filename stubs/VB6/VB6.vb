' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which is in
' the .NET Framework reference pack but not in Mono: only the members the code calls.
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>The text shown for item Index of a list box or combo box.</summary>
        Public Function GetItemString(ByVal LB As ListControl, ByVal Index As Integer) As String
            If TypeOf LB Is ComboBox Then
                Dim cb As ComboBox = CType(LB, ComboBox)
                Return cb.GetItemText(cb.Items(Index))
            End If
            Dim lst As ListBox = CType(LB, ListBox)
            Return lst.GetItemText(lst.Items(Index))
        End Function

        ''' <summary>A copy of the array (same bounds, elements copied).</summary>
        Public Function CopyArray(ByVal Src As Array) As Array
            If Src Is Nothing Then Return Nothing
            Return CType(Src.Clone(), Array)
        End Function

    End Module

End Namespace
