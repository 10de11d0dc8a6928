Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class ThermalModel
    ' This class holds all model object collections and information.
    '
    ' The model database is tree based, as described in the OpenTD documentation. For Example, the 
    ' OpenTD.Model object has a central collection for conductors that holds all conductor objects
    ' in the entire model.  The object also contains a submodel node collection, which is in turn 
    ' composed of node collections from each independent submodel.

    ' Nodes collections
    ' Conductor collection

    ' Model submodels
    Private SubmodelList() As String        ' contains the list of submodels to be analyzed
    ' Model identifier
    ' Conductor exclusion filters
    ' model initial radiation value

    Public SortedNodeList() As String       ' Sorted node name list, used in all displays
    Public SortedTempList() As Double       ' temperature list, used in all displays
End Class
End Namespace
