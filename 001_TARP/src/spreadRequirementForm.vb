' Declares a public class with no members within the TARP namespace.
Namespace TARP
Public Class spreadRequirementForm

End Class
End Namespace
