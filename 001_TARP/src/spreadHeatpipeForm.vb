' Declares a class in the TARP namespace; the body shown here defines no fields or methods.
Namespace TARP
Public Class spreadHeatpipeForm

End Class
End Namespace
