' Declares an empty class in the TARP namespace; it has no members.
Imports System.Windows.Forms
Namespace TARP
Public Class spreadInsulationForm

End Class
End Namespace
