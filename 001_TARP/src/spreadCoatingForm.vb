' Declares spreadCoatingForm in the TARP namespace, with no members of its own.
Namespace TARP
Public Class spreadCoatingForm


End Class
End Namespace
