' Declares spreadHeaterForm as an empty public class within the TARP namespace.
Namespace TARP
Public Class spreadHeaterForm

End Class
End Namespace
