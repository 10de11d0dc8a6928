Option Strict Off
Option Explicit On

Namespace TARP
Module coverGlobals
    ''' <summary>
    ''' One conductor's link between two nodes. CondIndex is -1 when the conductor is not found;
    ''' CondType is 0, 1 or 2 for linear, 5 for radiation and 10 for radk conductors.
    ''' </summary>
    Public Structure CondLink
        Public CondNo As String
        Public NodeIIndex As Integer
        Public NodeJIndex As Integer
        Public CondIndex As Integer
        Public CondType As Byte
    End Structure
End Module
End Namespace
