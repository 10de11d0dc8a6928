' Declares a public class with no fields, methods or behaviour of its own.
Namespace TARP
Public Class spreadRadiatorForm

End Class
End Namespace
