' Module-level state shared across the program: a reflected assembly, late-bound Object
' references, a Task, a status string and string arrays for handle and node ID lookups.
Namespace TARP
Partial Module OpenTD_Functions
    Public OpenTDRefl As System.Reflection.Assembly

    Public TD, CurrentRCEntity, CurrentSolidEntity, CurrentSolidFE, TDObject As Object

    Public LookupByHandle, ReturnByHandle, LookupByNodeID, ReturnByNodeID, MLINodeList As String()

    Public TD_Task As Task

    Public TDReadStatus As String

    ''' <summary>
    ''' These arrays start as Nothing, so reading them needs a Nothing check until they are
    ''' assigned.
    ''' </summary>
    Public LocalLookupByHandle As String() = Nothing
    Public LocalReturnByHandle As String() = Nothing
    Public LocalLookupByNodeID As String() = Nothing
    Public LocalReturnByNodeID As String() = Nothing
    Public LocalMLINodelist As String() = Nothing

    Public NodeAssociationComplete As Boolean = False

End Module
End Namespace
