' Declares the state of a partial Windows Forms dialog: shared plot, preference and flag fields
' common to the whole class, plus per-instance change flags, a Short series index and String
' arrays.
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Office.Interop

Namespace TARP
Partial Friend Class tarpPlot_Properties
    Inherits System.Windows.Forms.Form

    Public Shared Initializing As Boolean
    Public Shared InSeriesListSelection As Boolean
    ''' <summary>
    ''' Being Shared, both plot references hold one pair for the class, not one pair per open form.
    ''' </summary>
    Friend Shared CurrentPlot As tarpSession.tarpPlotCollection.tarpPlot
    Friend Shared OriginalPlot As tarpSession.tarpPlotCollection.tarpPlot
    Friend Shared CurrentPreferences As tarpSession.tarpPreference

#Region "Windows Form Designer generated code "

    Public Shared ImageComboChanged As Boolean

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
#End Region

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As tarpPlot_Properties
    Private Shared m_InitializingDefInstance As Boolean
#End Region

    Private SeriesPropertyChanged As Boolean
    Private PlotChanged As Boolean
    Private ActiveSeries As Short
    ''' <summary>
    ''' Each name written with () becomes a String array.
    ''' </summary>
    Private ColorNames(), SymbolNames() As String
    Private LineTypeNames(), WeightNames() As String
End Class
End Namespace
