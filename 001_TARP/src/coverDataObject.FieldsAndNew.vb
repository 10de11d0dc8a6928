' Sets up a COVeR processing object: public fields hold plot and heat-map tables, file names,
' processing and filter switches, and UI hooks, and private arrays hold conductor node links. The
' constructor first tries to delete the three scratch log files. It then opens a new log in the
' scratch directory, choosing the name by which of those files survived deletion. Finally it
' builds the object's own binary heat map, points the temperature, heat, conductance and
' capacitance members at its data sets, and sets default output options.
Imports System.IO

Namespace TARP
Partial Public Class coverDataObject
    Public PlotHeader(,) As String
    Public PlotData(,) As String
    Public HeatMapHeader(,) As String
    Public HeatMapData(,) As String
    Public CoverFilename As String
    Public PlotFileName As String
    Public AveragedData() As Boolean
    Public UseThreads As Boolean = True


    ''' <summary>
    ''' New sets this from the heat map's conductance data set, not from a session data set.
    ''' </summary>
    Public Conds As tarpSession.tarpDataSetCollection.tarpDataSet

    Public Radks As New ThermalModel

    Public ProcessTemps As Boolean = True
    Public ProcessHeats As Boolean = False
    Public ProcessConds As Boolean = False
    Public ProcessCaps As Boolean = False
    Public ProcessHeatFlows As Boolean = False
    Public ProcessEnvHeats As Boolean = False
    Public ProcessRadks As Boolean = False
    Public ProcessBackloads As Boolean = False
    Public ProcessSinks As Boolean = False
    Public OptimizePerformanceforTemp As Boolean = True
    Public OptimizePerformanceforHeat As Boolean = True
    Public OptimizePerformanceforCond As Boolean = True
    Public OptimizePerformanceforCap As Boolean = True
    Public OptimizePerformanceforNetwork As Boolean = True
    Public FilterOnlyForTMM As Boolean = False
    ''' <summary>
    ''' Stefan–Boltzmann constant and Celsius-to-Kelvin offset, both held as text rather than
    ''' numbers.
    ''' </summary>
    Public txtSigma As String = "5.67E-8"
    Public txtToffset As String = "273.15"
    Public TurnOnFilter As Boolean = False
    Public FilterTimesteps As Boolean = False
    Public Boundaries() As String
    Public FilterByNodes() As String
    Public FilterByTimesteps() As Boolean
    ''' <summary>
    ''' As a Byte this level count can only range from 0 to 255.
    ''' </summary>
    Public SubNetworkLevels As Byte = 5
    Public CoverFile As String
    Public OutputFile As String
    Public Inputfile As String = ""
    Public EnvHeatFile As String = ""
    Public RadkFile As String = ""
    Public GroupFile As String = ""
    Public FormOutput As Boolean = False
    Public Progress As ProgressBar = Nothing
    Public StatusListBox As ListBox = Nothing
    ''' <summary>
    ''' Radk filters handed to the model reader, and the submodel grouping options.
    ''' </summary>
    Public RadkTextFilter As String = ""
    Public MinRadkValue As Single = 0, MinRadkHFValue As Single = 0
    Public MLIOffset As Long = 0
    Public MakeTopLevelGroups As Boolean = False
    ''' <summary>
    ''' These node and index arrays stay unset here; only members declared elsewhere in the class
    ''' can fill them.
    ''' </summary>
    Private CondNodeIMaster() As String
    Private CondNodeJMaster() As String
    Private CondNodeICondIndex() As Integer
    Private CondNodeJCondIndex() As Integer
    Private CondLinks() As coverGlobals.CondLink

    Public Sub New()
        Dim FSO2 As New Common.FSO2

        Try
            ' Kill throws when the file is missing or locked. The empty Catch lets construction go
            ' on in either case, so none of the three deletions can stop the object from being
            ' built.
            Kill(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover.log"))
        Catch

        End Try
        Try
            Kill(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover1.log"))
        Catch

        End Try
        Try
            Kill(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover2.log"))
        Catch

        End Try
        ' A log still present after the deletions could not be removed. For example, if Cover.log
        ' is locked but Cover1.log is gone, the log opens as Cover1.log.
        If FSO2.FileExists(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover1.log")) Then
            coverGlobals.CoverLogStream = New Common.StreamWriterPlus(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover2.log"))
        ElseIf FSO2.FileExists(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover.log")) Then
            coverGlobals.CoverLogStream = New Common.StreamWriterPlus(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover1.log"))
        Else
            coverGlobals.CoverLogStream = New Common.StreamWriterPlus(IO.Path.Combine(tarpGlobals.COVeRScratchDirectory, "Cover.log"))
        End If
        ' The heat map is the object's own: COVeR's data and each user data set's heat-flow data
        ' are kept apart from the session's data sets, groups and heat maps.
        BHF = New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        BHF.ObjectName = "BHF"
        Temps = BHF.Temps
        Heats = BHF.Heats
        Conds = BHF.Conds
        Caps = BHF.Caps

        ' Defaults: plot, heat flows and plot data all go to Excel.
        OutputProperties = New OutputDocumentProperties
        With OutputProperties
            .OutputPlot = True
            .OutputHeatFlows = True
            .OutputPlotData = True
            .WhereToOutput = OutputDocumentProperties.coverWhereToOutput.OutputToExcel
        End With
    End Sub

End Class
End Namespace
