Namespace TARP
''' <summary>
''' Values SPREAD's forms and objects share: the session data that the SPREAD window creates and
''' the add, load and save code reads and fills.
''' </summary>
Public Module SpreadGlobals
    Public SpreadData As SpreadObjects
End Module
End Namespace
