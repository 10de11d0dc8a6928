' Holds the settings objects nested in tarpSession: a set of workbook flags, the file locations
' and per-node arrays for a session, and the application-wide preferences. The preferences live in
' Shared fields, so every tarpPreference instance reads and writes one common set. Creating a
' tarpPreference builds the TARP.ini path under the user's ApplicationData folder and calls
' LoadPreferences, which replaces the field defaults with any values found there. SavePreferences
' writes them back as "Key: value" lines under bracketed section headers. The two methods are
' paired only by key text, so a key renamed in one must be renamed in the other.
Imports System.IO

Imports TARP
Imports Common

Namespace TARP
Partial Public Class tarpSession
  Inherits Control

  ''' <summary>
  ''' Three workbook output switches with no constructor, so each starts False until a caller sets
  ''' it.
  ''' </summary>
  Public Class tarpWorkBookProperty
    Public IncludeDescription As Boolean
    Public HeatMap As Boolean
    Public CompareHeatMap As Boolean
  End Class 'END CLASS DEFINITION tarpWorkBookProperty

  ''' <summary>
  ''' Paths of the files tied to a session, plus node-keyed arrays; the constructor sets only the
  ''' path defaults and NoNodes, leaving every array Nothing until assigned.
  ''' </summary>
  Public Class tarpAdditionalFiles

    Public ExcelOutputFile As String
    Public InputFileA As String
    Public InputFileFormatA As String
    Public InputFileB As String
    Public InputFileFormatB As String
    Public LimitFile As String
    Public UnitConversionFile As String
    Public WeightingFile As String
    Public WeightingValues As Single()
    Public WeightingNodes As String()
    Public WeightingFileSinks As String
    Public WeightingValuesSinks As Single()
    Public WeightingNodesSinks As String()
    Public DescriptionFile As String
    Public DescriptionValues As String()
    Public DescriptionNodes As String()
    Public GroupLinkFile As String
    Public NoNodes As Integer

    '------------------------------
    ' TARP: Additional Files Class
    '------------------------------
    Sub New()

      'GET GLOBAL FILE SYSTEM OBJECT
      Dim tFSO As New FSO2

      'OPTIONAL MESSAGE BOX
      If tarpDebug Then MsgBox("Creating TARP Additional Files", MsgBoxStyle.OkOnly, Nothing)


      'INITIALIZE OUTPUT EXCEL FILE LOCATION
      Me.ExcelOutputFile = "C:\temp.xlsx"
      ' Both input paths start as empty strings rather than Nothing; the format fields beside them
      ' are left Nothing.
      Me.InputFileA = ""
      Me.InputFileB = ""

      Me.LimitFile = ""
      ' Built by plain concatenation, so a HomePath of D:\Tools\TARP gives
      ' D:\Tools\TARP\Unit_Conversion.csv.
      Me.UnitConversionFile = HomePath & "\" & "Unit_Conversion.csv"

      ' A missing conversion file only raises a message; construction carries on, and
      ' UnitConversionFile still holds the path that was not found.
      If Not tFSO.FileExists(UnitConversionFile) Then MsgBox("Please ensure than Unit_Conversion.csv exists in:" & vbCrLf & HomePath)

      ' NoNodes starts at zero while none of the arrays are sized here.
      Me.NoNodes = 0

      'OPTIONAL MESSAGE BOX
      If tarpDebug Then MsgBox("TARP Additional Files Created", MsgBoxStyle.OkOnly, Nothing)

    End Sub

  End Class 'END CLASS DEFINITION tarpAdditionalFiles


  Partial Public Class tarpPreference

    '===========
    ' GUI PREFS
    '===========
    Public PreferenceFile As String
    ''' <summary>
    ''' Every preference below is Shared, so LoadPreferences on any instance changes the values seen
    ''' by all; the literals are the defaults kept when TARP.ini lacks a key. Byte flags hold 1 for
    ''' on and 0 for off and are saved as True/False, while AddSelectedNodesToNewObject and
    ''' PromoteSubGroupUponDelete may also hold 2, saved as Prompt.
    ''' </summary>
    Public Shared DebugGUI As Byte = 1
    Public Shared StartupFolderInp As String = "C:\"
    Public Shared StartupFolderExcel As String = "C:\"
    Public Shared StartupFolderSession As String = "C:\"
    Public Shared StartupFolderLimit As String = "C:\"
    Public Shared StartupFolderWeighting As String = "C:\"
    Public Shared StartupFolderTD As String = "C:\"
    ''' <summary>
    ''' ExcelPath, TextEditorPath and PowerPointPath have no default and stay Nothing until loaded
    ''' or set; concatenating Nothing in SavePreferences writes an empty value. HHHelpPath is
    ''' neither saved nor loaded by this class.
    ''' </summary>
    Public Shared ExcelPath As String
    Public Shared TextEditorPath As String
    Public Shared HHHelpPath As String
    Public Shared PowerPointPath As String
    ''' <summary>
    ''' On save this path is written only if the file exists; otherwise the text FileNotFound is
    ''' written, and loading reads that text back as the path, so it persists until a real path is
    ''' set.
    ''' </summary>
    Public Shared SinapsXNetPath As String = ""
    Public Shared MRU1 As String = ""
    Public Shared MRU2 As String = ""
    Public Shared MRU3 As String = ""
    Public Shared MRU4 As String = ""
    Public Shared ShowNodesinWNL As Byte = 1
    Public Shared ShowGroupsinWNL As Byte = 1
    Public Shared ShowParametersinWNL As Byte = 1
    ''' <summary>
    ''' Saved as a plain number and read back with CLng; a non-numeric value stops the load at that
    ''' line.
    ''' </summary>
    Public Shared MaxNodesinWNL As Long = 50000
    Public Shared AddSelectedNodesToNewObject As Byte = 1
    ''' <summary>
    ''' Not sized here; LoadPreferences replaces it with a one-element array whose element 0 is a
    ''' blank series, and only elements from 1 upward are saved, one [PlotSeries] section each.
    ''' </summary>
    Public Shared DefaultSeriesCharacteristics As tarpPlotCollection.tarpPlotSeries()
    '==============
    ' DATASET PREFS
    '==============
    Public Shared StartupFolderOut As String = "C:\"
    Public Shared DebugDataset As Byte = 0
    Public Shared IncludeSINDA85 As Byte = 1
    Public Shared IncludeFluint As Byte = 1
    Public Shared IncludeSindaG As Byte = 1
    Public Shared IncludeCOVeR As Byte = 1
    Public Shared IncludeESABLK As Byte = 1
    Public Shared IncludeESATBL As Byte = 1
    Public Shared IncludeTAK As Byte = 1
    Public Shared IncludeTMG As Byte = 1
    Public Shared IncludeTSS As Byte = 1
    Public Shared IncludeDesktop As Byte = 1
    Public Shared IncludeMisc As Byte = 1
    Public Shared SheetNameSameAsFileName As Byte = 0
    ''' <summary>
    ''' The Default...Units bytes are numeric codes, written with CByte and read back with CByte
    ''' instead of as True/False, so the exact number survives a round trip.
    ''' </summary>
    Public Shared DefaultTimeUnits As Byte = 0
    Public Shared DefaultTempUnits As Byte = 0
    Public Shared DefaultHeatUnits As Byte = 0
    Public Shared DefaultAreaUnits As Byte = 0
    Public Shared DefaultCondUnits As Byte = 0
    Public Shared DefaultCapUnits As Byte = 0
    Public Shared OutputResultForUnitConversionInsteadOfFormula As Byte = 0
    Public Shared UseAlternateGReadMethod As Byte = 0
    Public Shared FreezePanes As Byte = 0
    '======================================================
    ' MISC PREFERENCES THAT USE TO BE ON THE 2ND FORM PAGE
    '======================================================
    Public Shared DebugPlot As Byte = 0
    Public Shared RemoveNodeFromListAfterAddingToPlot As Byte = 0
    Public Shared DebugTable As Byte = 0
    Public Shared RemoveNodeFromListAfterAddingToTable As Byte = 0
    Public Shared RepeatHeaders As Byte = 1                           'DEFAULTS ON FOR BACKWARD COMPATIBILITY
    Public Shared SheetsOnTop As Byte = 1                             'DEFAULTS ON FOR BACKWARD COMPATIBILITY
    Public Shared FormatBorders As Byte = 1                           'DEFAULTS ON FOR BACKWARD COMPATIBILITY
    Public Shared ConditionalsAreBold As Byte = 1                     'DEFAULTS ON FOR BACKWARD COMPATIBILITY
    Public Shared RemoveNodeFromListAfterAddingToGroup As Byte = 0
    Public Shared PromoteSubGroupUponDelete As Byte = 0
    Public Shared ShowNodesInChildGroups As Byte = 1
    ''' <summary>
    ''' ImportGroupsFromGroupLinkFile is not written by SavePreferences nor read by LoadPreferences,
    ''' so it keeps this default unless assigned in code.
    ''' </summary>
    Public Shared ImportGroupsFromGroupLinkFile As Byte = 1
    Public Shared RemoveDuplicateNodesFromSubsequentGroups As Byte = 1
    Public Shared ReturnUnweightedForZeroWeightingSum As Byte = 1
    Public Shared PropagateGroupLimitsToNodes As Byte = 1
    '===============
    ' MISC PREFENCES
    '===============
    Public Shared DebugThermalModel As Byte = 0
    Public Shared DebugExcel As Byte = 0
    Public Shared DeleteLogFile As Byte = 1
    Public Shared RowChar As String = "R"
    Public Shared ColChar As String = "C"
    Public Shared ShowFullPath As Byte = 1
    Public Shared RunInSeparateThread As Byte = 1
    Public Shared RunAsLowPriority As Byte = 1
    Public Shared HideExcelWorkbook As Byte = 1
    Public Shared CheckForLargeSortedBlockForConds As Byte = 1
    Public Shared OpenMultipleExcelInstances As Byte = 1
    Public Shared UseMergeSort As Byte = 1
    '===================
    ' COVER PREFERENCES
    '===================
    Public Shared StefanBoltzman As String = "5.67E-8"
    ''' <summary>
    ''' StefanBoltzman, the format and the unit fields are strings saved and loaded verbatim, with
    ''' no numeric parsing in this class.
    ''' </summary>
    Public Shared DecimalFormat As String = "0.0"
    Public Shared TimeUnits As String = "sec"
    Public Shared TempUnits As String = "°C"
    Public Shared HeatUnits As String = "W"
    Public Shared CapUnits As String = "J/K"
    Public Shared LinCondUnits As String = "W/K"
    Public Shared RadCondUnits As String = "m^2"
    Public Shared DisplayTimeUnits As String = "sec"
    Public Shared DisplayTempUnits As String = "°C"
    Public Shared DisplayHeatUnits As String = "W"
    Public Shared DisplayCapUnits As String = "J/K"
    Public Shared DisplayLinCondUnits As String = "W/K"
    Public Shared DisplayRadCondUnits As String = "m^2"
    Public Shared IncludeTemperatures As Byte = 1
    Public Shared IncludeHeats As Byte = 1
    Public Shared IncludeEnvHeats As Byte = 1
    Public Shared IncludeBackloads As Byte = 1
    Public Shared IncludeSinks As Byte = 1
    Public Shared IncludeCaps As Byte = 1
    '====================
    ' GRAPHICS PREFERENCES
    '====================
    Public Shared GraphicsFontSize As Integer = 10
    Public Shared GraphicsFont As String = "Arial"
    ''' <summary>
    ''' GraphicsBackColor and GraphicsForeColor are not among the saved or loaded keys, so they keep
    ''' these defaults unless assigned in code.
    ''' </summary>
    Public Shared GraphicsBackColor As String = "Gray"
    Public Shared GraphicsForeColor As String = "Gray"
    Public Shared ShowMatrixHeatFlows As Byte = 0
    Public Shared LinkGroupSelection As Byte = 1
    Public Shared SaveUndoActions As Byte = 1
    Public Shared HighlightVisibleConnectors As Byte = 1
    Public Shared DrawCompoundConnectors As Byte = 0
    Public Shared ProcessHeatFlowsWithThreads As Byte = 1
    ''' <summary>
    ''' A Byte: written with CInt but read back with CByte, so a stored value above 255 stops the
    ''' load at that line.
    ''' </summary>
    Public Shared AutoSaveInterval As Byte = 10
    Public Shared CompactToolTip As Byte = 0
    Public Shared RemoveEnvFromHeatToSpace As Byte = 0
    Public Shared DrawSpecialHeatToSpace As Byte = 0
    Public Shared CombineStructureAndInsulationBoxes As Byte = 0
    '=====================
    ' LEGAL USE PREFERENCE
    '=====================
    Public Shared EULA As Byte = 0
    '=========================
    ' THERMAL DESKTOP OPTIONS
    '=========================
    Public Shared TDProcessAllEntities As Byte = 1
    Public Shared TDDoNotShowLoadWarning As Byte = 0
    Public Shared TDSaveMLISurfaceHandlesIfLoaded As Byte = 1
    Public Shared TDIgnoreMLINodesInSelection As Byte = 1

    ''' <summary>
    ''' TARP Preferences
    ''' </summary>
    Sub New()

      If tarpDebug Then MsgBox("Creating TARP Preferences", MsgBoxStyle.OkOnly, Nothing)

      'ESTABLISH FILE SYSTEM OBJECT
      Dim tFSO As New FSO2

      'DETERMINE USER PREFERENCE DIRECTORY
      Dim tPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
      ' For example, if ApplicationData is C:\Users\someone\AppData\Roaming, the result is
      ' C:\Users\someone\AppData\Roaming\BRIRENEX\TARP.ini.
      tPath = Path.Combine(tPath, "BRIRENEX")
      ' PreferenceFile must be set before LoadPreferences runs, because the loader opens whatever
      ' path it holds; the BRIRENEX folder itself is not created here.
      Me.PreferenceFile = Path.Combine(tPath, "TARP.ini")

      'LOAD EXISTING PREFERENCES
      Call Me.LoadPreferences()

      If tarpDebug Then MsgBox("TARP Preferences Created", MsgBoxStyle.OkOnly, Nothing)

    End Sub

    ''' <summary>
    ''' Rewrites TARP.ini from the Shared fields. It opens a writer with up to two rounds of retries
    ''' spaced about two seconds apart, then writes the sections in a fixed order. Flags go out
    ''' through CBool, where any nonzero Byte becomes True, except the two tri-state flags that
    ''' write Prompt for 2. Nothing is written if no writer is obtained.
    ''' </summary>
    Sub SavePreferences()

      'DIM LOCAL VARIABLES
      Dim t As Integer

      'ESTABLISH FILE SYSTEM OBJECT
      Dim tFSO As New FSO2

      If tarpDebug Then MsgBox("Saving Preferences")

      'DETERMINE USER PREFERENCE DIRECTORY
      Dim tText As StreamWriter
      ' The path is rebuilt on every save. Any other value assigned to PreferenceFile is
      ' overwritten, so saving always targets TARP.ini under the BRIRENEX folder in
      ' ApplicationData.
      Dim tPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
      tPath = Path.Combine(tPath, "BRIRENEX")
      Me.PreferenceFile = Path.Combine(tPath, "TARP.ini")

      'INITIALIZE LOCAL VARIABLES
      tText = Nothing

      'OPEN PREFERENCE FILE
      Dim j As Integer = 1

      ' timer records the moment of the last open attempt; both retry loops compare it with Now to
      ' space their attempts.
      Dim timer As Date
      Dim ErrString As String
      Try
        tText = OpenStreamWriter(PreferenceFile, True, True, True)
        timer = Now()
        ' First round: while the writer is Nothing, retry until j reaches 10, which allows up to
        ' nine retries after the first attempt. The loop does not pause between passes; it keeps
        ' checking the clock.
        Do Until Not IsNothing(tText) Or j >= 10
          ' Skips the retry until DateDiff counts at least two whole seconds since the last
          ' attempt; Abs is needed because the interval from Now back to timer is negative.
          If Math.Abs(DateDiff(DateInterval.Second, Now, timer)) < 2 Then
            Continue Do
          End If
          tText = OpenStreamWriter(PreferenceFile, True, True, True)
          j += 1
          timer = Now()
        Loop
      Catch
        ' Reached only when an open attempt throws. The error text is kept for the message below,
        ' and a second round of up to five retries begins with j reset to 1; an exception raised
        ' by one of these retries is not caught here and leaves the method.
        ErrString = Err.Description
        Err.Clear()
        timer = Now()
        j = 1
        Do Until Not IsNothing(tText) Or j >= 6
          If Math.Abs(DateDiff(DateInterval.Second, Now, timer)) < 2 Then
            Continue Do
          End If
          tText = OpenStreamWriter(PreferenceFile, True, True, True)
          j += 1
          timer = Now()
        Loop
        ' When the second round also fails, the user sees the folder and the first error text, and
        ' the method returns without writing.
        If IsNothing(tText) Then
          MsgBox("Error Opening TextStream for TARP.ini file in " & tPath & vbCrLf & ErrString)
          Exit Sub
        End If
      End Try
      ' END TRY CATCH

      If IsNothing(tText) Then
        ' Reached when every attempt in the first round returned Nothing without throwing.
        MsgBox("Error Opening TextStream for TARP.ini file")

      Else
        'INITIALIZE LOCAL VARIABLES
        With tText

          '================================
          ' WRITE EULA PREFERENCES TO FILE
          '================================
          .WriteLine("EULA: " & CBool(Me.EULA))

          '==============================
          ' WRITE GUI PREFERENCES TO FILE
          '==============================
          .WriteLine("[GUI]")
          ' Each entry is written as the key, one colon and the value; LoadPreferences splits at
          ' the first colon, so no key text may contain a colon.
          .WriteLine("DebugGUI: " & CBool(Me.DebugGUI))
          .WriteLine("StartupFolderInp: " & Me.StartupFolderInp)
          .WriteLine("StartupFolderExcel: " & Me.StartupFolderExcel)
          .WriteLine("StartupFolderSession: " & Me.StartupFolderSession)
          .WriteLine("StartupFolderLimit: " & Me.StartupFolderLimit)
          .WriteLine("StartupFolderWeighting: " & Me.StartupFolderWeighting)
          .WriteLine("StartupFolderTD: " & Me.StartupFolderTD)
          .WriteLine("ExcelPath: " & Me.ExcelPath)
          .WriteLine("PowerPointPath: " & Me.PowerPointPath)
          .WriteLine("TextEditorPath: " & Me.TextEditorPath)
          If My.Computer.FileSystem.FileExists(Me.SinapsXNetPath) Then
            .WriteLine("SinapsXNetPath: " & Me.SinapsXNetPath)
          Else
            .WriteLine("SinapsXNetPath: FileNotFound")
          End If
          .WriteLine("MostRecentlyUsed1: " & Me.MRU1)
          .WriteLine("MostRecentlyUsed2: " & Me.MRU2)
          .WriteLine("MostRecentlyUsed3: " & Me.MRU3)
          .WriteLine("MostRecentlyUsed4: " & Me.MRU4)
          .WriteLine("ShowNodesInWorkingNodeList: " & CBool(Me.ShowNodesinWNL))
          .WriteLine("ShowGroupsInWorkingNodeList: " & CBool(Me.ShowGroupsinWNL))
          .WriteLine("ShowParametersInWorkingNodeList: " & CBool(Me.ShowParametersinWNL))
          .WriteLine("MaxNodesInWorkingNodeList: " & Me.MaxNodesinWNL)
          ' The value 2 means Prompt; CBool would turn it into True, so it is written as its own
          ' word, which PrefByte maps back to 2 on load.
          If Me.AddSelectedNodesToNewObject = 2 Then
            .WriteLine("AddSelectedNodesToNewObject: " & "Prompt")
          Else
            .WriteLine("AddSelectedNodesToNewObject: " & CBool(Me.AddSelectedNodesToNewObject))
          End If

          '=====================================
          ' WRITE DATASET PREFERENCES TO PF FILE
          '=====================================
          .WriteLine("[DataSets]")
          .WriteLine("StartupFolderOut: " & Me.StartupFolderOut)
          .WriteLine("DebugDataset: " & CBool(Me.DebugDataset))
          .WriteLine("IncludeSINDA85: " & CBool(Me.IncludeSINDA85))
          .WriteLine("IncludeFluint: " & CBool(Me.IncludeFluint))
          .WriteLine("IncludeSindaG: " & CBool(Me.IncludeSindaG))
          .WriteLine("IncludeCOVeR: " & CBool(Me.IncludeCOVeR))
          .WriteLine("IncludeESABLK: " & CBool(Me.IncludeESABLK))
          .WriteLine("IncludeESATBL: " & CBool(Me.IncludeESATBL))
          .WriteLine("IncludeTAK: " & CBool(Me.IncludeTAK))
          .WriteLine("IncludeTMG: " & CBool(Me.IncludeTMG))
          .WriteLine("IncludeTSS: " & CBool(Me.IncludeTSS))
          .WriteLine("IncludeDesktop: " & CBool(Me.IncludeDesktop))
          .WriteLine("IncludeMisc: " & CBool(Me.IncludeMisc))
          .WriteLine("FormatAndParameterTogether: " & CBool(Me.IncludeMisc))
          ' Written as numbers rather than booleans so the full code is kept; LoadPreferences
          ' reads these keys back with CByte.
          .WriteLine("DefaultTimeUnits: " & CByte(Me.DefaultTimeUnits))
          .WriteLine("DefaultTempUnits: " & CByte(Me.DefaultTempUnits))
          .WriteLine("DefaultHeatUnits: " & CByte(Me.DefaultHeatUnits))
          .WriteLine("DefaultAreaUnits: " & CByte(Me.DefaultAreaUnits))
          .WriteLine("DefaultCondUnits: " & CByte(Me.DefaultCondUnits))
          .WriteLine("DefaultCapUnits: " & CByte(Me.DefaultCapUnits))
          .WriteLine("SheetNameSameAsFileName: " & CBool(Me.SheetNameSameAsFileName))
          .WriteLine("OutputResultForUnitconversionInsteadOfFormula: " & CBool(Me.OutputResultForUnitConversionInsteadOfFormula))
          .WriteLine("UseAlternateGReadMethod: " & CBool(Me.UseAlternateGReadMethod))
          .WriteLine("FreezePanes: " & CBool(Me.FreezePanes))

          '========================================
          ' WRITE PLOT PREFERENCES TO PREFERNCE FILE
          '========================================
          .WriteLine("[Plot]")
          .WriteLine("DebugPlot: " & CBool(Me.DebugPlot))
          .WriteLine("RemoveNodeFromListAfterAddingToPlot: " & CBool(Me.RemoveNodeFromListAfterAddingToPlot))
          ' Starts at 1 so the blank placeholder at element 0 is never saved. Each series gets its
          ' own [PlotSeries] header, which LoadPreferences uses to append a new element before
          ' reading the Line and Marker entries that follow. The array is always sized by
          ' LoadPreferences first, even when no file exists.
          For t = 1 To Me.DefaultSeriesCharacteristics.GetUpperBound(0)
            .WriteLine("[PlotSeries]")
            With Me.DefaultSeriesCharacteristics(t)
              ' Indented, but the loader trims the key, so it still matches Line. The three fields
              ' are comma-joined in a fixed order; values 1, 3 and 2 give Line:1,3,2 and are split
              ' back into Linetype, Color and Weight.
              tText.WriteLine("  Line:" & .Linetype & "," & .Color & "," & .Weight)
              ' Six fields in the order the loader expects: type, fore colour, back colour, size,
              ' Shadow or NoShadow, frequency. Size and frequency are read back with CByte, so
              ' they must stay within 0 to 255.
              tText.WriteLine("  Marker:" & .MarkerType & "," & .MarkerForeColor & "," & .MarkerBackColor & "," & .MarkerSize.ToString & "," & IIf(.MarkerShadow, "Shadow", "NoShadow") & "," & .MarkerFrequency.ToString)
            End With
          Next

          '=========================================
          ' WRITE TABLE PREFERENCES TO PREFERNCE FILE
          '=========================================
          .WriteLine("[Table]")
          .WriteLine("DebugTable: " & CBool(Me.DebugTable))
          .WriteLine("RemoveNodeFromListAfterAddingToTable: " & CBool(Me.RemoveNodeFromListAfterAddingToTable))
          ' These keys contain spaces and a slash; the loader matches the whole text before the
          ' colon, so they must stay identical to their Case labels.
          .WriteLine("Repeat Headers on each Page: " & CBool(Me.RepeatHeaders))
          .WriteLine("SheetsOnTop/ParamsOnBottom: " & CBool(Me.SheetsOnTop))
          .WriteLine("Automatically Format Borders: " & CBool(Me.FormatBorders))
          .WriteLine("Conditionals Formats Are Bold: " & CBool(Me.ConditionalsAreBold))

          '==========================================
          ' WRITE GROUP PREFERENCES TO PREFERNCE FILE
          '==========================================
          .WriteLine("[Groups]")
          .WriteLine("RemoveNodeFromListAfterAddingToGroup: " & CBool(Me.RemoveNodeFromListAfterAddingToGroup))
          .WriteLine("ShowNodesInChildGroups: " & CBool(Me.ShowNodesInChildGroups))
          ' Same tri-state handling as AddSelectedNodesToNewObject: 2 is written as Prompt so it
          ' is not collapsed to True.
          If Me.PromoteSubGroupUponDelete = 2 Then
            .WriteLine("PromoteSubGroupUponDelete: " & "Prompt")
          Else
            .WriteLine("PromoteSubGroupUponDelete: " & CBool(Me.PromoteSubGroupUponDelete))
          End If
          .WriteLine("ReturnUnweightedForZeroWeightingSum: " & CBool(Me.ReturnUnweightedForZeroWeightingSum))
          .WriteLine("RemoveDuplicateNodesFromSubsequentGroups: " & CBool(Me.RemoveDuplicateNodesFromSubsequentGroups))
          .WriteLine("PropagateGroupLimitsToNodes: " & CBool(Me.PropagateGroupLimitsToNodes))

          '=============================================
          ' WRITE MISC PREFERENCES TO PREFERENCE PF FILE
          '=============================================
          .WriteLine("[Misc]")
          .WriteLine("DebugThermalModel: " & CBool(Me.DebugThermalModel))
          .WriteLine("DebugExcel: " & CBool(Me.DebugExcel))
          .WriteLine("DeleteLogFile: " & CBool(Me.DeleteLogFile))
          ' Trimmed before writing, and the loader trims values too, so leading or trailing spaces
          ' in these characters never survive a round trip.
          .WriteLine("XL Row Character: " & Me.RowChar.Trim)
          .WriteLine("XL Column Character: " & Me.ColChar.Trim)
          .WriteLine("ShowFullPath: " & CBool(Me.ShowFullPath))
          .WriteLine("RunInSeparateThread: " & CBool(Me.RunInSeparateThread))
          .WriteLine("RunAsLowPriority: " & CBool(Me.RunAsLowPriority))
          .WriteLine("HideExcelWorkbook: " & CBool(Me.HideExcelWorkbook))
          .WriteLine("CheckForLargeSortedBlockForConds: " & CBool(Me.CheckForLargeSortedBlockForConds))
          .WriteLine("OpenMultipleExcelInstances: " & CBool(Me.OpenMultipleExcelInstances))
          .WriteLine("UseMergeSort: " & CBool(Me.UseMergeSort))

          '=============================================
          ' WRITE THERMAL DESKTOP PREFERENCES TO PR FILE
          '=============================================
          .WriteLine("[TD]")
          .WriteLine("ProcessAllEntities: " & CBool(Me.TDProcessAllEntities))
          .WriteLine("DoNotShowLoadWarning: " & CBool(Me.TDDoNotShowLoadWarning))
          .WriteLine("SaveMLISurfaceHandlesIfLoaded: " & CBool(Me.TDSaveMLISurfaceHandlesIfLoaded))
          .WriteLine("IgnoreMLINodesInSelection: " & CBool(Me.TDIgnoreMLINodesInSelection))

          '================================================
          ' WRITE COVER CALCULATOR PREFERENCES TO PR FILE
          '================================================
          .WriteLine("[COVeR]")
          .WriteLine("StefanBoltzman: " & Me.StefanBoltzman)
          .WriteLine("DecimalFormat: " & Me.DecimalFormat)
          .WriteLine("TimeUnits: " & Me.TimeUnits)
          .WriteLine("TempUnits: " & Me.TempUnits)
          .WriteLine("HeatUnits: " & Me.HeatUnits)
          .WriteLine("CapUnits: " & Me.CapUnits)
          .WriteLine("LinCondUnits: " & Me.LinCondUnits)
          .WriteLine("RadCondUnits: " & Me.RadCondUnits)
          .WriteLine("DisplayTimeUnits: " & Me.DisplayTimeUnits)
          .WriteLine("DisplayTempUnits: " & Me.DisplayTempUnits)
          .WriteLine("DisplayHeatUnits: " & Me.DisplayHeatUnits)
          .WriteLine("DisplayCapUnits: " & Me.DisplayCapUnits)
          .WriteLine("DisplayLinCondUnits: " & Me.DisplayLinCondUnits)
          .WriteLine("DisplayRadCondUnits: " & Me.DisplayRadCondUnits)
          .WriteLine("IncludeTemperatures: " & CBool(Me.IncludeTemperatures))
          .WriteLine("IncludeHeats: " & CBool(Me.IncludeHeats))
          .WriteLine("IncludeEnvHeats: " & CBool(Me.IncludeEnvHeats))
          .WriteLine("IncludeBackloads: " & CBool(Me.IncludeBackloads))
          .WriteLine("IncludeSinks: " & CBool(Me.IncludeSinks))
          .WriteLine("IncludeCaps: " & CBool(Me.IncludeCaps))

          '================================================
          ' WRITE GRAPHICS PREFERENCES TO PR FILE
          '================================================
          .WriteLine("GraphicsFontSize: " & Me.GraphicsFontSize)
          ' The graphics keys follow the [COVeR] entries with no header of their own; the loader
          ' acts on no header except [PlotSeries], so reading is unaffected.
          .WriteLine("GraphicsFont: " & Me.GraphicsFont)
          .WriteLine("ShowMatrixHeatFlows: " & CByte(Me.ShowMatrixHeatFlows))
          .WriteLine("LinkGroupSelection: " & CBool(Me.LinkGroupSelection))
          .WriteLine("SaveUndoActions: " & CBool(Me.SaveUndoActions))
          ' The key is spelled HighlightVisisbleConnectors both here and in LoadPreferences; the
          ' two must change together or the saved value is skipped on load.
          .WriteLine("HighlightVisisbleConnectors: " & CBool(Me.HighlightVisibleConnectors))
          .WriteLine("DrawCompoundConnectors: " & CBool(Me.DrawCompoundConnectors))
          .WriteLine("ProcessHeatFlowsWithThreads: " & CBool(Me.ProcessHeatFlowsWithThreads))
          .WriteLine("AutoSaveInterval: " & CInt(Me.AutoSaveInterval))
          .WriteLine("CompactToolTip: " & CBool(Me.CompactToolTip))
          .WriteLine("RemoveEnvFromHeatToSpace: " & CBool(Me.RemoveEnvFromHeatToSpace))
          .WriteLine("DrawSpecialHeatToSpace: " & CBool(Me.DrawSpecialHeatToSpace))
          .WriteLine("CombineStructureAndInsulationBoxes: " & CBool(Me.CombineStructureAndInsulationBoxes))

        End With
        ' Closing flushes the StreamWriter's buffer, so the file is complete only after this call.
        tText.Close()

        If tarpDebug Then MsgBox("Preferences Saved")
      End If

    End Sub

    ''' <summary>
    ''' Reads the "Key: value" lines that SavePreferences writes back into the preferences they
    ''' name; the last line of a key wins and unknown keys are skipped. True/False become 1/0 and
    ''' Prompt becomes 2. Each [PlotSeries] section adds one default series after element 0. A
    ''' missing file leaves the defaults.
    ''' </summary>
    Sub LoadPreferences()

      'DIM LOCAL VARIABLES
      Dim tText As StreamReader, tLine As String, tKey As String, tValue As String
      ' tSeries is the index of the series that Line and Marker entries update; it stays 0 until
      ' the first [PlotSeries] header.
      Dim tParts() As String, tSeries As Integer = 0

      'ESTABLISH FILE SYSTEM OBJECT
      Dim tFSO As New FSO2

      ' Any error from here on, such as a non-numeric value given to CByte or a Line entry with
      ' fewer than three fields, jumps to LoadError; the rest of the file is not read, and fields
      ' set by earlier lines keep their new values.
      On Error GoTo LoadError

      ' The series array is reset before the file check, so even with no file it holds exactly one
      ' blank series at index 0.
      ReDim DefaultSeriesCharacteristics(0)
      DefaultSeriesCharacteristics(0) = New tarpPlotCollection.tarpPlotSeries
      If Not tFSO.FileExists(Me.PreferenceFile) Then Exit Sub

      ' Read line by line until ReadLine returns Nothing at the end of the file.
      tText = New StreamReader(Me.PreferenceFile)
      Do
        tLine = tText.ReadLine
        If IsNothing(tLine) Then Exit Do
        ' The header check comes before the colon test because [PlotSeries] has no colon and would
        ' otherwise be skipped.
        If tLine.Trim = "[PlotSeries]" Then
          ' One past the current upper bound: with only the placeholder, the first header gives 1
          ' and the second gives 2, matching the order SavePreferences wrote the series.
          tSeries = DefaultSeriesCharacteristics.GetUpperBound(0) + 1
          ReDim Preserve DefaultSeriesCharacteristics(tSeries)
          DefaultSeriesCharacteristics(tSeries) = New tarpPlotCollection.tarpPlotSeries
        End If
        ' Keys hold no colon, values may (C:\...), so the line splits at its first colon.
        If tLine.IndexOf(":") < 1 Then Continue Do
        ' For EULA: True the key is EULA and the value True; for StartupFolderInp: C:\Data the
        ' value keeps its colon as C:\Data.
        tKey = tLine.Substring(0, tLine.IndexOf(":")).Trim
        tValue = tLine.Substring(tLine.IndexOf(":") + 1).Trim

        ' Matches the exact key text, so each Case label must agree in spelling and case with what
        ' SavePreferences writes.
        Select Case tKey
          Case "EULA" : Me.EULA = PrefByte(tValue)
          '[GUI]
          Case "DebugGUI" : Me.DebugGUI = PrefByte(tValue)
          Case "StartupFolderInp" : Me.StartupFolderInp = tValue
          Case "StartupFolderExcel" : Me.StartupFolderExcel = tValue
          Case "StartupFolderSession" : Me.StartupFolderSession = tValue
          Case "StartupFolderLimit" : Me.StartupFolderLimit = tValue
          Case "StartupFolderWeighting" : Me.StartupFolderWeighting = tValue
          Case "StartupFolderTD" : Me.StartupFolderTD = tValue
          Case "ExcelPath" : Me.ExcelPath = tValue
          Case "PowerPointPath" : Me.PowerPointPath = tValue
          Case "TextEditorPath" : Me.TextEditorPath = tValue
          ' Read as is, so a saved FileNotFound becomes the path text.
          Case "SinapsXNetPath" : Me.SinapsXNetPath = tValue
          Case "MostRecentlyUsed1" : Me.MRU1 = tValue
          Case "MostRecentlyUsed2" : Me.MRU2 = tValue
          Case "MostRecentlyUsed3" : Me.MRU3 = tValue
          Case "MostRecentlyUsed4" : Me.MRU4 = tValue
          Case "ShowNodesInWorkingNodeList" : Me.ShowNodesinWNL = PrefByte(tValue)
          Case "ShowGroupsInWorkingNodeList" : Me.ShowGroupsinWNL = PrefByte(tValue)
          Case "ShowParametersInWorkingNodeList" : Me.ShowParametersinWNL = PrefByte(tValue)
          Case "MaxNodesInWorkingNodeList" : Me.MaxNodesinWNL = CLng(tValue)
          ' Goes through PrefByte, so a saved Prompt becomes 2 and the tri-state survives.
          Case "AddSelectedNodesToNewObject" : Me.AddSelectedNodesToNewObject = PrefByte(tValue)
          '[DataSets]
          Case "StartupFolderOut" : Me.StartupFolderOut = tValue
          Case "DebugDataset" : Me.DebugDataset = PrefByte(tValue)
          Case "IncludeSINDA85" : Me.IncludeSINDA85 = PrefByte(tValue)
          Case "IncludeFluint" : Me.IncludeFluint = PrefByte(tValue)
          Case "IncludeSindaG" : Me.IncludeSindaG = PrefByte(tValue)
          Case "IncludeCOVeR" : Me.IncludeCOVeR = PrefByte(tValue)
          Case "IncludeESABLK" : Me.IncludeESABLK = PrefByte(tValue)
          Case "IncludeESATBL" : Me.IncludeESATBL = PrefByte(tValue)
          Case "IncludeTAK" : Me.IncludeTAK = PrefByte(tValue)
          Case "IncludeTMG" : Me.IncludeTMG = PrefByte(tValue)
          Case "IncludeTSS" : Me.IncludeTSS = PrefByte(tValue)
          Case "IncludeDesktop" : Me.IncludeDesktop = PrefByte(tValue)
          Case "IncludeMisc" : Me.IncludeMisc = PrefByte(tValue)
          ' Numeric codes read with CByte rather than PrefByte, keeping the stored number
          ' unchanged.
          Case "DefaultTimeUnits" : Me.DefaultTimeUnits = CByte(tValue)
          Case "DefaultTempUnits" : Me.DefaultTempUnits = CByte(tValue)
          Case "DefaultHeatUnits" : Me.DefaultHeatUnits = CByte(tValue)
          Case "DefaultAreaUnits" : Me.DefaultAreaUnits = CByte(tValue)
          Case "DefaultCondUnits" : Me.DefaultCondUnits = CByte(tValue)
          Case "DefaultCapUnits" : Me.DefaultCapUnits = CByte(tValue)
          Case "SheetNameSameAsFileName" : Me.SheetNameSameAsFileName = PrefByte(tValue)
          Case "OutputResultForUnitconversionInsteadOfFormula" : Me.OutputResultForUnitConversionInsteadOfFormula = PrefByte(tValue)
          Case "UseAlternateGReadMethod" : Me.UseAlternateGReadMethod = PrefByte(tValue)
          Case "FreezePanes" : Me.FreezePanes = PrefByte(tValue)
          '[Plot] and [PlotSeries]
          Case "DebugPlot" : Me.DebugPlot = PrefByte(tValue)
          Case "RemoveNodeFromListAfterAddingToPlot" : Me.RemoveNodeFromListAfterAddingToPlot = PrefByte(tValue)
          ' Line and Marker entries fill the series at tSeries; one appearing before any
          ' [PlotSeries] header writes into the placeholder at index 0.
          Case "Line"
            ' Needs at least three comma-separated fields, and fewer raise an error that ends the
            ' load; a comma inside a value would shift the fields.
            tParts = tValue.Split(","c)
            With Me.DefaultSeriesCharacteristics(tSeries)
              .Linetype = tParts(0)
              .Color = tParts(1)
              .Weight = tParts(2)
            End With
          Case "Marker"
            tParts = tValue.Split(","c)
            With Me.DefaultSeriesCharacteristics(tSeries)
              .MarkerType = tParts(0)
              .MarkerForeColor = tParts(1)
              .MarkerBackColor = tParts(2)
              .MarkerSize = CByte(tParts(3))
              ' True only for the exact text Shadow; anything else, including NoShadow, gives
              ' False.
              .MarkerShadow = (tParts(4) = "Shadow")
              .MarkerFrequency = CByte(tParts(5))
            End With
          '[Table]
          Case "DebugTable" : Me.DebugTable = PrefByte(tValue)
          Case "RemoveNodeFromListAfterAddingToTable" : Me.RemoveNodeFromListAfterAddingToTable = PrefByte(tValue)
          Case "Repeat Headers on each Page" : Me.RepeatHeaders = PrefByte(tValue)
          Case "SheetsOnTop/ParamsOnBottom" : Me.SheetsOnTop = PrefByte(tValue)
          Case "Automatically Format Borders" : Me.FormatBorders = PrefByte(tValue)
          Case "Conditionals Formats Are Bold" : Me.ConditionalsAreBold = PrefByte(tValue)
          '[Groups]
          Case "RemoveNodeFromListAfterAddingToGroup" : Me.RemoveNodeFromListAfterAddingToGroup = PrefByte(tValue)
          Case "ShowNodesInChildGroups" : Me.ShowNodesInChildGroups = PrefByte(tValue)
          Case "PromoteSubGroupUponDelete" : Me.PromoteSubGroupUponDelete = PrefByte(tValue)
          Case "ReturnUnweightedForZeroWeightingSum" : Me.ReturnUnweightedForZeroWeightingSum = PrefByte(tValue)
          Case "RemoveDuplicateNodesFromSubsequentGroups" : Me.RemoveDuplicateNodesFromSubsequentGroups = PrefByte(tValue)
          Case "PropagateGroupLimitsToNodes" : Me.PropagateGroupLimitsToNodes = PrefByte(tValue)
          '[Misc]
          Case "DebugThermalModel" : Me.DebugThermalModel = PrefByte(tValue)
          Case "DebugExcel" : Me.DebugExcel = PrefByte(tValue)
          Case "DeleteLogFile" : Me.DeleteLogFile = PrefByte(tValue)
          Case "XL Row Character" : Me.RowChar = tValue
          Case "XL Column Character" : Me.ColChar = tValue
          Case "ShowFullPath" : Me.ShowFullPath = PrefByte(tValue)
          Case "RunInSeparateThread" : Me.RunInSeparateThread = PrefByte(tValue)
          Case "RunAsLowPriority" : Me.RunAsLowPriority = PrefByte(tValue)
          Case "HideExcelWorkbook" : Me.HideExcelWorkbook = PrefByte(tValue)
          Case "CheckForLargeSortedBlockForConds" : Me.CheckForLargeSortedBlockForConds = PrefByte(tValue)
          Case "OpenMultipleExcelInstances" : Me.OpenMultipleExcelInstances = PrefByte(tValue)
          Case "UseMergeSort" : Me.UseMergeSort = PrefByte(tValue)
          '[TD]
          Case "ProcessAllEntities" : Me.TDProcessAllEntities = PrefByte(tValue)
          Case "DoNotShowLoadWarning" : Me.TDDoNotShowLoadWarning = PrefByte(tValue)
          Case "SaveMLISurfaceHandlesIfLoaded" : Me.TDSaveMLISurfaceHandlesIfLoaded = PrefByte(tValue)
          Case "IgnoreMLINodesInSelection" : Me.TDIgnoreMLINodesInSelection = PrefByte(tValue)
          '[COVeR]
          Case "StefanBoltzman" : Me.StefanBoltzman = tValue
          Case "DecimalFormat" : Me.DecimalFormat = tValue
          Case "TimeUnits" : Me.TimeUnits = tValue
          Case "TempUnits" : Me.TempUnits = tValue
          Case "HeatUnits" : Me.HeatUnits = tValue
          Case "CapUnits" : Me.CapUnits = tValue
          Case "LinCondUnits" : Me.LinCondUnits = tValue
          Case "RadCondUnits" : Me.RadCondUnits = tValue
          Case "DisplayTimeUnits" : Me.DisplayTimeUnits = tValue
          Case "DisplayTempUnits" : Me.DisplayTempUnits = tValue
          Case "DisplayHeatUnits" : Me.DisplayHeatUnits = tValue
          Case "DisplayCapUnits" : Me.DisplayCapUnits = tValue
          Case "DisplayLinCondUnits" : Me.DisplayLinCondUnits = tValue
          Case "DisplayRadCondUnits" : Me.DisplayRadCondUnits = tValue
          Case "IncludeTemperatures" : Me.IncludeTemperatures = PrefByte(tValue)
          Case "IncludeHeats" : Me.IncludeHeats = PrefByte(tValue)
          Case "IncludeEnvHeats" : Me.IncludeEnvHeats = PrefByte(tValue)
          Case "IncludeBackloads" : Me.IncludeBackloads = PrefByte(tValue)
          Case "IncludeSinks" : Me.IncludeSinks = PrefByte(tValue)
          Case "IncludeCaps" : Me.IncludeCaps = PrefByte(tValue)
          'Graphics
          Case "GraphicsFontSize" : Me.GraphicsFontSize = CInt(tValue)
          Case "GraphicsFont" : Me.GraphicsFont = tValue
          Case "ShowMatrixHeatFlows" : Me.ShowMatrixHeatFlows = CByte(tValue)
          Case "LinkGroupSelection" : Me.LinkGroupSelection = PrefByte(tValue)
          Case "SaveUndoActions" : Me.SaveUndoActions = PrefByte(tValue)
          Case "HighlightVisisbleConnectors" : Me.HighlightVisibleConnectors = PrefByte(tValue)
          Case "DrawCompoundConnectors" : Me.DrawCompoundConnectors = PrefByte(tValue)
          Case "ProcessHeatFlowsWithThreads" : Me.ProcessHeatFlowsWithThreads = PrefByte(tValue)
          Case "AutoSaveInterval" : Me.AutoSaveInterval = CByte(tValue)
          Case "CompactToolTip" : Me.CompactToolTip = PrefByte(tValue)
          Case "RemoveEnvFromHeatToSpace" : Me.RemoveEnvFromHeatToSpace = PrefByte(tValue)
          Case "DrawSpecialHeatToSpace" : Me.DrawSpecialHeatToSpace = PrefByte(tValue)
          Case "CombineStructureAndInsulationBoxes" : Me.CombineStructureAndInsulationBoxes = PrefByte(tValue)
        End Select
      Loop
      tText.Close()

      If tarpDebug Then MsgBox("Preferences Loaded")
      ' Keeps the normal path from falling into the error handler below.
      Exit Sub

LoadError:
      ' Reports the error, the line being read and the file path; the preferences stay as the
      ' lines before it left them.
      MsgBox("Error in LoadPreferences method: " & Err.Description & vbCrLf & "Line: " & tLine & vbCrLf & Me.PreferenceFile)
    End Sub

    ''' <summary>
    ''' A saved flag as its Byte: True is 1, False is 0 and Prompt is 2.
    ''' </summary>
    Private Shared Function PrefByte(ByVal Value As String) As Byte
      ' Prompt is checked first because CBool cannot convert that text.
      If Value = "Prompt" Then Return 2
      ' CBool accepts True and False as written by SavePreferences, and numeric text where any
      ' nonzero value counts as True, so "0" gives 0 and "5" gives 1. Other text raises an error,
      ' which in LoadPreferences ends the load.
      Return IIf(CBool(Value), 1, 0)
    End Function

  End Class 'END CLASS DEFINITION tarpPreferences

End Class

End Namespace
