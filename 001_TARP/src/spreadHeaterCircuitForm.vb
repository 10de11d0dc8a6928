' Declares the public class spreadHeaterCircuitForm in the TARP namespace; this declaration adds
' no members.
Namespace TARP
Public Class spreadHeaterCircuitForm

End Class
End Namespace
