' Declares an empty public class in the TARP namespace; it has no fields, methods or state.
Namespace TARP
Public Class spreadInterfaceMaterialForm

End Class
End Namespace
