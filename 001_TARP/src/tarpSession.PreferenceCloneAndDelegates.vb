' Gives the preference class a Clone method and declares the session's delegate types, the
' parameter-kind enumeration and the private fields that hold the window callbacks. Clone builds a
' fresh tarpPreference and copies the listed settings from the current instance into it, one
' assignment at a time inside a With block. Value-typed members can then change in the copy and
' the source independently. The delegate types fix the signatures that the four callback fields
' must match.
Option Explicit On
Option Strict Off

Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices
Imports TARP.MCSFile
Imports TARP.TextFile
Imports System.Collections.Generic
Imports System.IO.Compression
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpPreference

        'these values belong to the system and are NOT saved within each session.  The same values
        'are maintained for all sessions defined on this system.

        'Application Paths

        'Debug Settings

        'Startup Folders

        'Node list options

        'File formats

        'Excel options

        'Plot, table and group options

        'Threading options

        'Variables used during start up to determine your initial session

        'Variables used at the start of each session

        'Graphics options

        'Thermal Desktop options

        Public Function Clone() As tarpSession.tarpPreference
            ' Clone starts from a default-constructed preference. Any member not assigned below
            ' keeps whatever the constructor gives it rather than the source's value, so a member
            ' added to the class also needs a line here or the copy will not carry it.
            Dim e As New tarpSession.tarpPreference
            With e
                ' Each assignment copies the value for value types and strings. For a
                ' reference-typed member only the reference is copied, so the clone and the source
                ' then share that one object.
                .DebugGUI = DebugGUI
                .StartupFolderInp = StartupFolderInp
                .StartupFolderExcel = StartupFolderExcel
                .StartupFolderLimit = StartupFolderLimit
                .StartupFolderWeighting = StartupFolderWeighting
                .StartupFolderTD = StartupFolderTD
                .StartupFolderSession = StartupFolderSession
                .ExcelPath = ExcelPath
                .TextEditorPath = TextEditorPath
                .PowerPointPath = PowerPointPath
                .SinapsXNetPath = SinapsXNetPath
                ' The four recent-file slots are copied slot for slot, so the clone keeps the same
                ' order from MRU1 through MRU4.
                .MRU1 = MRU1
                .MRU2 = MRU2
                .MRU3 = MRU3
                .MRU4 = MRU4
                .ShowNodesinWNL = ShowNodesinWNL
                .ShowGroupsinWNL = ShowGroupsinWNL
                .ShowParametersinWNL = ShowParametersinWNL
                .MaxNodesinWNL = MaxNodesinWNL
                .AddSelectedNodesToNewObject = AddSelectedNodesToNewObject
                .StartupFolderOut = StartupFolderOut
                .DebugDataset = DebugDataset
                .IncludeSINDA85 = IncludeSINDA85
                .IncludeFluint = IncludeFluint
                .IncludeSindaG = IncludeSindaG
                .IncludeCOVeR = IncludeCOVeR
                .IncludeESABLK = IncludeESABLK
                .IncludeESATBL = IncludeESATBL
                .IncludeTAK = IncludeTAK
                .IncludeTMG = IncludeTMG
                .IncludeTSS = IncludeTSS
                .IncludeDesktop = IncludeDesktop
                .IncludeMisc = IncludeMisc
                ' Default, working and display unit choices are separate members, and each set is
                ' copied on its own. The clone therefore matches the source in all three, not just
                ' the units currently shown.
                .DefaultTimeUnits = DefaultTimeUnits
                .DefaultTempUnits = DefaultTempUnits
                .DefaultHeatUnits = DefaultHeatUnits
                .DefaultAreaUnits = DefaultAreaUnits
                .DefaultCondUnits = DefaultCondUnits
                .DefaultCapUnits = DefaultCapUnits
                .SheetNameSameAsFileName = SheetNameSameAsFileName
                .OutputResultForUnitConversionInsteadOfFormula = OutputResultForUnitConversionInsteadOfFormula
                .UseAlternateGReadMethod = UseAlternateGReadMethod
                .FreezePanes = FreezePanes
                .DebugPlot = DebugPlot
                .RemoveNodeFromListAfterAddingToPlot = RemoveNodeFromListAfterAddingToPlot
                .DebugTable = DebugTable
                .RemoveNodeFromListAfterAddingToTable = RemoveNodeFromListAfterAddingToTable
                .RemoveNodeFromListAfterAddingToGroup = RemoveNodeFromListAfterAddingToGroup
                .ShowNodesInChildGroups = ShowNodesInChildGroups
                .PromoteSubGroupUponDelete = PromoteSubGroupUponDelete
                .ReturnUnweightedForZeroWeightingSum = ReturnUnweightedForZeroWeightingSum
                .RemoveDuplicateNodesFromSubsequentGroups = RemoveDuplicateNodesFromSubsequentGroups
                .DebugThermalModel = DebugThermalModel
                .DebugExcel = DebugExcel
                .DeleteLogFile = DeleteLogFile
                .RowChar = RowChar
                .ColChar = ColChar
                .ShowFullPath = ShowFullPath
                .EULA = EULA
                .RunInSeparateThread = RunInSeparateThread
                .RunAsLowPriority = RunAsLowPriority
                .CheckForLargeSortedBlockForConds = CheckForLargeSortedBlockForConds
                .OpenMultipleExcelInstances = OpenMultipleExcelInstances
                .UseMergeSort = UseMergeSort
                ' The TD-prefixed settings are copied like the rest, with no check on their
                ' values, so an out-of-range value in the source reaches the clone unchanged.
                .TDProcessAllEntities = TDProcessAllEntities
                .TDDoNotShowLoadWarning = TDDoNotShowLoadWarning
                .TDSaveMLISurfaceHandlesIfLoaded = TDSaveMLISurfaceHandlesIfLoaded
                .TDIgnoreMLINodesInSelection = TDIgnoreMLINodesInSelection
                ' StefanBoltzman is copied as a plain member, so the clone carries whatever value
                ' the source holds rather than a fixed constant.
                .StefanBoltzman = StefanBoltzman
                .DecimalFormat = DecimalFormat
                ' This working set of units, and the display set after it, are copied separately
                ' from the defaults above, so all three can differ within one preference.
                .TimeUnits = TimeUnits
                .TempUnits = TempUnits
                .HeatUnits = HeatUnits
                .CapUnits = CapUnits
                .LinCondUnits = LinCondUnits
                .RadCondUnits = RadCondUnits
                .DisplayTimeUnits = DisplayTimeUnits
                .DisplayTempUnits = DisplayTempUnits
                .DisplayHeatUnits = DisplayHeatUnits
                .DisplayCapUnits = DisplayCapUnits
                .DisplayLinCondUnits = DisplayLinCondUnits
                .DisplayRadCondUnits = DisplayRadCondUnits
                .IncludeTemperatures = IncludeTemperatures
                .IncludeHeats = IncludeHeats
                .IncludeEnvHeats = IncludeEnvHeats
                .IncludeBackloads = IncludeBackloads
                .IncludeSinks = IncludeSinks
                .IncludeCaps = IncludeCaps
                .GraphicsFontSize = GraphicsFontSize
                .GraphicsFont = GraphicsFont
                .ShowMatrixHeatFlows = ShowMatrixHeatFlows
                .LinkGroupSelection = LinkGroupSelection
                .SaveUndoActions = SaveUndoActions
                .HighlightVisibleConnectors = HighlightVisibleConnectors
                .DrawCompoundConnectors = DrawCompoundConnectors
                .ProcessHeatFlowsWithThreads = ProcessHeatFlowsWithThreads
                .AutoSaveInterval = AutoSaveInterval
                .CompactToolTip = CompactToolTip
                .RemoveEnvFromHeatToSpace = RemoveEnvFromHeatToSpace
                .DrawSpecialHeatToSpace = DrawSpecialHeatToSpace
                .CombineStructureAndInsulationBoxes = CombineStructureAndInsulationBoxes
            End With
            ' The caller gets the new instance, not Me, so later edits to the returned copy's
            ' value-typed members leave this instance as it was.
            Return e
        End Function
    End Class

    ''' <summary>
    ''' Signature for a callback that receives one data set by its name. RemoveDatasetDelegate below
    ''' has the same shape, so one name-taking method can serve either role.
    ''' </summary>
    Public Delegate Sub AddDatasetDelegate(ByVal DataSetName As String)

    ''' <summary>
    ''' Members are numbered from 1, so a ParameterTypes variable left at its default of 0 equals
    ''' none of the named values. Code that stores these as Integer relies on 1 to 5 keeping their
    ''' meaning.
    ''' </summary>
    Public Enum ParameterTypes As Integer
        Difference = 1
        MinNodes = 2
        MaxNodes = 3
        MinGroup = 4
        MaxGroup = 5
    End Enum

    Public Delegate Sub RemoveDatasetDelegate(ByVal DataSetName As String)
    ''' <summary>
    ''' Both take no arguments and return nothing, so the matching fields below can hold any
    ''' parameterless Sub.
    ''' </summary>
    Public Delegate Sub SetToCancelDelegate()
    Public Delegate Sub SetToMakeXLDelegate()

    ''' <summary>
    ''' The main window's callbacks, handed in by New: CreateWorkbook turns its button to Cancel
    ''' and back, and adds or removes the data sets it makes on the tree's thread.
    ''' </summary>
    Private _SetToCancel As SetToCancelDelegate
    Private _SetToMakeXL As SetToMakeXLDelegate
    Private _AddDataset As AddDatasetDelegate
    Private _RemoveDataset As RemoveDatasetDelegate
End Class
End Namespace
