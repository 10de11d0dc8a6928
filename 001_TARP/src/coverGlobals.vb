Option Strict Off
Option Explicit On

Namespace TARP
''' <summary>
''' Values COVeR shares between its form, its data object, its plot and the heat map canvases,
''' and with the binary heat map code that runs its heat flow threads.
''' </summary>
Public Module coverGlobals
    Public CoverData As coverDataObject
    Public CoverForm As COVeR
    Public CoverPlot As Plotting
    Public CoverLogStream As Common.StreamWriterPlus
    Public LoadForm As coverDataSelection
    Public CoverFilename As String

    ''' <summary>
    ''' Display unit factors, set from the unit combos (TimeUnits_TextChanged). Temperature also takes
    ''' TemperatureOffset. SigmaMultiplier is the chosen Stefan-Boltzmann constant over SigmaVal.
    ''' Toffset is the absolute temperature offset LoadFile picks for radiation.
    ''' </summary>
    Public TemperatureMultiplier As Single = 1, HeatMultiplier As Single = 1, CapacitanceMultiplier As Single = 1
    Public TimeMultiplier As Single = 1, LinCondMultiplier As Single = 1, RadCondMultiplier As Single = 1
    Public SigmaMultiplier As Single = 1, TemperatureOffset As Single
    Public Toffset As Single = 273.15, SigmaVal As Single = 0.0000000567

    ''' <summary>
    ''' The canvas shown and the canvases of each group and super group level.
    ''' </summary>
    Public CurrentGHM As GraphicalHMObjects
    Public MajorGHM As GraphicalHMObjects, MinorGHM As GraphicalHMObjects, SubGHM As GraphicalHMObjects
    Public Sub2GHM As GraphicalHMObjects, Sub3GHM As GraphicalHMObjects
    Public MajorSuperGHM As GraphicalHMObjects, MinorSuperGHM As GraphicalHMObjects, SubSuperGHM As GraphicalHMObjects
    Public Sub2SuperGHM As GraphicalHMObjects, Sub3SuperGHM As GraphicalHMObjects
    ''' <summary>
    ''' Undo rows (0 newest) of the five group canvases.
    ''' </summary>
    Public UndoGHMs(10, 5) As GraphicalHMObjects

    ''' <summary>
    ''' Rings of the last GUI events and keystrokes, written out with F12.
    ''' </summary>
    Public CoverGUIIndex As Integer, CoverGUILog(500) As String
    Public CoverKeystrokeIndex As Integer, CoverKeystrokeLog(500) As String

    Public StillInTempTreeSelect As Boolean
    Public LastTempTreeNodeSelection As String = "", LastTempTreeSubmodelSelection As String = ""
    Public LastTempTreeGroupSelection As String = "", LastTempTreeSuperGroupSelection As String = ""
    Public SuperGroupExpandedGroup As String = ""
    ''' <summary>
    ''' 0 node, 1 submodel, 2 to 6 group levels 1 to 5, 11 to 15 super group levels 1 to 5.
    ''' </summary>
    Public CurSelectionType As Integer
    Public CurNodeOrGroup As String = ""
    Public CurTimestep As String
    Public ShowTemperatures As Boolean = True, ShowConductances As Boolean = True, ShowHeatFlows As Boolean = True, ShowBij As Boolean = True
    Public HFCalculateGroups As Boolean, HFCalculateNodes As Boolean, HFCalculateSubmodels As Boolean
    Public PictureBoxRefreshing As Boolean
    Public StartTime As Date, EndTime As Date, LastSaveTime As Date

    ''' <summary>
    ''' Set while the submodel calculations of one kind run, so a second start waits.
    ''' </summary>
    Public LockSubmodelTempCalculations As Boolean, LockSubmodelHeatCalculations As Boolean
    Public LockSubmodelCapCalculations As Boolean, LockSubmodelEnvHeatCalculations As Boolean

    ''' <summary>
    ''' Heat flow threads, their progress in percent and the done flags of the submodel parts.
    ''' </summary>
    Public FirstGroupHFThread As Threading.Thread, SecondGroupHFThread As Threading.Thread
    Public ThirdGroupHFThread As Threading.Thread, FourthGroupHFThread As Threading.Thread
    Public FirstSubmodelHFThread As Threading.Thread, SecondSubmodelHFThread As Threading.Thread
    Public ThirdSubmodelHFThread As Threading.Thread, FourthSubmodelHFThread As Threading.Thread
    Public FifthSubmodelHFThread As Threading.Thread, SixthSubmodelHFThread As Threading.Thread
    Public SeventhSubmodelHFThread As Threading.Thread, EighthSubmodelHFThread As Threading.Thread
    Public NinthSubmodelHFThread As Threading.Thread, TenthSubmodelHFThread As Threading.Thread
    Public FirstGroupProgress As Integer, SecondGroupProgress As Integer, ThirdGroupProgress As Integer
    Public FourthGroupProgress As Integer, FifthGroupProgress As Integer, SixthGroupProgress As Integer
    Public SeventhGroupProgress As Integer, EighthGroupProgress As Integer, NinthGroupProgress As Integer
    Public TenthGroupProgress As Integer
    Public SubmodelAofJDone As Boolean, SubmodelBofJDone As Boolean, SubmodelCofJDone As Boolean
    Public SubmodelDofJDone As Boolean, SubmodelEofJDone As Boolean, SubmodelFofJDone As Boolean
    Public SubmodelGofJDone As Boolean, SubmodelHofJDone As Boolean, SubmodelIofJDone As Boolean
    Public SubmodelJofJDone As Boolean

    ''' <summary>
    ''' The box or connector whose summary the canvas shows, and where.
    ''' </summary>
    Public Structure ToolTipInfo
        Public X As Single
        Public Y As Single
        Public ToolTipObject As String
        Public ToolTipType As String
    End Structure
    Public ToolTipObject As ToolTipInfo

    ''' <summary>
    ''' The line colours the plot draws, in the order a click on the plot grid steps through them.
    ''' </summary>
    Public PlotColors() As Color = {Color.White, Color.Black, Color.Red, Color.Green, Color.Blue, Color.Yellow, Color.Turquoise, Color.Pink, Color.Orange, Color.Brown}

    ''' <summary>
    ''' Image and data ranges of the plot area.
    ''' </summary>
    Public Structure PlotCoordinates
        Public Xmin_Image As Single, Xmax_Image As Single, Ymin_Image As Single, Ymax_Image As Single
        Public Xmin_Actual As Single, Xmax_Actual As Single, Ymin_Actual As Single, Ymax_Actual As Single
    End Structure
    Public PlotCoords As PlotCoordinates

    ''' <summary>
    ''' One conductor's link between two nodes. CondIndex is -1 when the conductor is not found;
    ''' CondType is 0, 1 or 2 for linear, 5 for radiation and 10 for radk conductors.
    ''' </summary>
    Public Structure CondLink
        Public CondNo As String
        Public NodeIIndex As Integer
        Public NodeJIndex As Integer
        Public CondIndex As Integer
        Public CondType As Byte
    End Structure

    ''' <summary>
    ''' Type byte at the start of each block of a .cvr file.
    ''' </summary>
    Public Enum BFDataId As Byte
        BF_Temper = 0
        BF_Heat = 1
        BF_Conducts = 2
        BF_Network = 11
        BF_Caps = 12
        BF_EnvHeats = 13
        BF_Backload = 14
        BF_Sinks = 15
        BF_Macros = 16
        BF_Radks = 17
        BF_RadkNetwork = 18
        BF_FileRecord = 19
    End Enum

    Public Enum vbTSGTG
        None = 0
    End Enum

    Public Enum cSelectionType
        Void = 0
    End Enum

    Public Enum tarpSelectionType
        TARPNode = 0
        TARPSub = 1
    End Enum
End Module
End Namespace
