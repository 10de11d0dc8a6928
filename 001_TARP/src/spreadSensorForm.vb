' Declares the spreadSensorForm class in the TARP namespace; this declaration adds no members.
Namespace TARP
Public Class spreadSensorForm

End Class
End Namespace
