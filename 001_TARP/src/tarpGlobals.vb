Namespace TARP
''' <summary>
''' Values shared by the whole program: the main window and current session, the run flags, the
''' program and scratch folders, the log and the node lists the thermal model readers fill.
''' </summary>
Public Module tarpGlobals
    Public MainForm As tarpMain
    Public CurSession As tarpSession

    ''' <summary>
    ''' The main window, under the name the dialogs write through (TARP.DefInstance).
    ''' </summary>
    Public ReadOnly Property DefInstance() As tarpMain
        Get
            Return MainForm
        End Get
    End Property

    ''' <summary>
    ''' Set while a workbook run is in progress; a second press of Make workbook clears it.
    ''' </summary>
    Public IsRunning As Boolean
    ''' <summary>
    ''' Nothing sets this: TARP runs in demo mode.
    ''' </summary>
    Public ValidLicense As Boolean = False
    Public TARPGOVT As Boolean = False
    Public tarpDebug As Boolean = False

    Public Major As Integer, Minor As Integer, Revision As Integer

    ''' <summary>
    ''' AppPath is the program folder; HomePath holds Unit_Conversion.csv.
    ''' </summary>
    Public AppPath As String, HomePath As String
    Public TARPScratchDirectory As String, COVeRScratchDirectory As String
    Public OpenTDPath As String = ""
    Public CompileAs64Bit As Boolean = Environment.Is64BitProcess

    Public LogStream As Common.StreamWriterPlus
    Public LogFile As String
    Public ErrorEncountered As Boolean, WarningsEncountered As Boolean
    Public SessionChanged As Boolean
    Public FileWritten As Boolean

    ''' <summary>
    ''' Letters of R1C1 formulas, copied from tarpPreference.RowChar/ColChar before a run.
    ''' </summary>
    Public RowChar As String = "R", ColChar As String = "C"

    Public tmmNodeList() As String, tmmSubmodels() As String
    Public tmmRadkNodeList() As String, tmmRadkSubmodels() As String
    Public NodeList() As String
End Module
End Namespace
