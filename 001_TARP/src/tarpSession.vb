' Holds the program's working state in shared fields: one collection per kind of dataset, plot,
' table, group, parameter and analysis, plus preferences, workbook properties and linked file
' names. It writes that state to a plain-text session file. Building a session replaces every
' shared collection with an empty one, so all code reading these fields sees the new, empty state.
' SaveSession backs up any existing file, writes a version line and two bracketed sections, then
' has each item of each collection append its own text in a fixed order. On a runtime error it
' restores the backup.
Imports System.IO, System.Runtime.InteropServices, System.Text, System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports IWshRuntimeLibrary
Namespace TARP
Partial Public Class tarpSession
    Inherits Windows.Forms.Control
    ''' <summary>
    ''' Shared rather than per instance, so every part of the program reads the same collections,
    ''' and the last session constructed sets them all.
    ''' </summary>
    Public Shared AdditionalFiles As tarpAdditionalFiles
    Public Shared tarpWorkBookProperties As tarpWorkBookProperty
    Public Shared tarpDataSets As tarpDataSetCollection
    Public Shared tarpDerivedDataSets As tarpDerivedDataSetCollection
    Public Shared tarpMinMaxDataSets As tarpMinMaxDataSetCollection
    Public Shared tarpUserDataSets As tarpUserDataSetCollection
    Public Shared tarpGroups As tarpGroupCollection
    Public Shared tarpGroupAlbums As tarpGroupAlbumCollection
    Public Shared tarpParameters As tarpParameterCollection
    Public Shared tarpPlots As tarpPlotCollection
    Public Shared tarpDynamicPlots As tarpDynamicPlotCollection
    Public Shared tarpStripCharts As tarpStripChartCollection
    Public Shared tarpTables As tarpTableCollection
    Public Shared tarpGraphicalTables As tarpGraphicalTableCollection

    Public Shared tarpRadkManipulations As tarpRadkManipulationCollection
    Public Shared tarpRadkCompares As tarpRadkCompareCollection
    Public Shared tarpBackloads As tarpBackloadCollection
    Public Shared tarpBinaryHeatmaps As tarpBinaryHeatMapCollection
    Public Shared tarpStaticHeatmaps As tarpStaticHeatMapCollection

    Public Shared tarpPreferences As tarpPreference

    ''' <summary>
    ''' Set by SaveSession to the path it was last asked to write, before any file work, so it holds
    ''' that path even when the save fails.
    ''' </summary>
    Public Shared SessionFilename As String

    ''' <summary>
    ''' Creates the preferences, the files and workbook properties and an empty collection of each
    ''' kind, and keeps the tree and the main window callbacks the session updates.
    ''' </summary>
    Public Sub New(ByVal TreeView As TreeView, ByVal SetToCancel As SetToCancelDelegate, ByVal SetToMakeXL As SetToMakeXLDelegate, ByVal AddDataset As AddDatasetDelegate, ByVal RemoveDataset As RemoveDatasetDelegate)
        ' The tree and the four delegates are only stored here; adding or removing datasets and
        ' toggling cancel or Excel actions go through them later.
        MyBase.New()
        TreeViewControl = TreeView
        _SetToCancel = SetToCancel
        _SetToMakeXL = SetToMakeXL
        _AddDataset = AddDataset
        _RemoveDataset = RemoveDataset

        ' Every shared field gets a fresh empty object, so items held by an earlier session are no
        ' longer reachable through these fields.
        tarpPreferences = New tarpPreference
        AdditionalFiles = New tarpAdditionalFiles
        tarpWorkBookProperties = New tarpWorkBookProperty
        tarpDataSets = New tarpDataSetCollection
        tarpDerivedDataSets = New tarpDerivedDataSetCollection
        tarpMinMaxDataSets = New tarpMinMaxDataSetCollection
        tarpUserDataSets = New tarpUserDataSetCollection
        tarpGroups = New tarpGroupCollection
        tarpGroupAlbums = New tarpGroupAlbumCollection
        tarpParameters = New tarpParameterCollection
        tarpPlots = New tarpPlotCollection
        tarpDynamicPlots = New tarpDynamicPlotCollection
        tarpStripCharts = New tarpStripChartCollection
        tarpTables = New tarpTableCollection
        tarpGraphicalTables = New tarpGraphicalTableCollection
        tarpRadkManipulations = New tarpRadkManipulationCollection
        tarpRadkCompares = New tarpRadkCompareCollection
        tarpBackloads = New tarpBackloadCollection
        tarpBinaryHeatmaps = New tarpBinaryHeatMapCollection
        tarpStaticHeatmaps = New tarpStaticHeatMapCollection
    End Sub

    ''' <summary>
    ''' Writes the whole session as text. The file is built in one pass: header, the two property
    ''' sections, then each collection's items in turn.
    ''' </summary>
    Public Sub SaveSession(ByVal SessionFile As String)
        Dim TextStream As StreamWriterPlus, X As Integer, FSO As New Common.FSO2, Debugstr As String


        ' Any runtime error below jumps to the handler at bye, which reports the last checkpoint
        ' and puts back the previous file.
        On Error GoTo bye

        SessionFilename = SessionFile

        ' Debugstr is overwritten at each checkpoint, so the error message names the last step
        ' reached; every failure after the stream opens reports "Text Stream Opened".
        Debugstr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Saving Session File"
        If tarpPreference.DebugGUI Then MsgBox(Debugstr)

        Debugstr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Opening Text Stream"
        If tarpPreference.DebugGUI Then MsgBox(Debugstr)

        Cursor.Current = Cursors.WaitCursor

        ' The existing file is copied to a .bak beside it before being overwritten, giving the
        ' handler something to restore.
        If FSO.FileExists(SessionFile) Then
            FileCopy(SessionFile, SessionFile + ".bak")
        End If

        TextStream = OpenStreamWriter(SessionFile, True, True, True)

        ' Returns with only a message when no writer could be opened; nothing is written.
        If IsNothing(TextStream) Then
            MsgBox("Error creating TextStream for writing TARP Session File:" + vbCrLf + SessionFile)
            Exit Sub
        End If

        Debugstr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Text Stream Opened"
        If tarpPreference.DebugGUI Then MsgBox(Debugstr)

        With TextStream
            ' With Major 3, Minor 1 and Revision 4 this writes "Version:3.1.4" as the first line.
            .WriteLine("Version:" + CStr(tarpGlobals.Major) + "." + CStr(tarpGlobals.Minor) + "." + CStr(tarpGlobals.Revision))

            .WriteLine("[WorkBook Properties]")
            .WriteLine("  IncDesc = " + CStr(tarpWorkBookProperties.IncludeDescription))
            .WriteLine("  HeatMap = " + CStr(tarpWorkBookProperties.HeatMap))
            .WriteLine("  CompareHeatMap = " + CStr(tarpWorkBookProperties.CompareHeatMap))

            .WriteLine("")
            .WriteLine("[Additional Files]")
            ' The key used depends on InputFileB: when it is set, both InputFileA and InputFileB
            ' are written. When it is empty, InputFileA's value goes under the single key
            ' InputFile.
            If AdditionalFiles.InputFileB <> "" Then
                .WriteLine("  InputFileA = " + AdditionalFiles.InputFileA)
                .WriteLine("  InputFileB = " + AdditionalFiles.InputFileB)
            Else
                .WriteLine("  InputFile = " + AdditionalFiles.InputFileA)
            End If
            .WriteLine("  LimitFile = " + AdditionalFiles.LimitFile)
            .WriteLine("  WeightingFile = " + AdditionalFiles.WeightingFile)
            .WriteLine("  DescriptionFile = " + AdditionalFiles.DescriptionFile)
            .WriteLine("  GroupLinkFile = " + AdditionalFiles.GroupLinkFile)
            .WriteLine("  UnitConversionFile = " + AdditionalFiles.UnitConversionFile)
            .WriteLine("  ExcelOutputFile = " + AdditionalFiles.ExcelOutputFile)

            .WriteLine("")
            ' Each item writes its own section through WriteToSession. The order here fixes the
            ' order of sections in the file. An empty collection has Count 0, so its loop runs
            ' zero times and it adds nothing.
            For X = 0 To tarpDataSets.Count - 1
                tarpDataSets(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpDerivedDataSets.Count - 1
                tarpDerivedDataSets(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpMinMaxDataSets.Count - 1
                tarpMinMaxDataSets(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpUserDataSets.Count - 1
                tarpUserDataSets(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpPlots.Count - 1
                tarpPlots(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpDynamicPlots.Count - 1
                tarpDynamicPlots(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpStripCharts.Count - 1
                tarpStripCharts(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpTables.Count - 1
                tarpTables(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpGraphicalTables.Count - 1
                tarpGraphicalTables(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpGroups.Count - 1
                tarpGroups(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpGroupAlbums.Count - 1
                tarpGroupAlbums(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpParameters.Count - 1
                tarpParameters(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpRadkManipulations.Count - 1
                tarpRadkManipulations(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpRadkCompares.Count - 1
                tarpRadkCompares(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpBackloads.Count - 1
                tarpBackloads(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpBinaryHeatmaps.Count - 1
                tarpBinaryHeatmaps(X).WriteToSession(TextStream)
            Next

            For X = 0 To tarpStaticHeatmaps.Count - 1
                tarpStaticHeatmaps(X).WriteToSession(TextStream)
            Next

        End With

        ' The stream is closed before the backup is removed, so the new file is complete on disk
        ' first.
        TextStream.Close()

        ' After a successful write the backup is no longer needed and is deleted.
        If FSO.FileExists(SessionFile + ".bak") Then
            Kill(SessionFile + ".bak")
        End If

        ' Leaves before the label so the error handler never runs after a successful save.
        Exit Sub

bye:
        MsgBox("Error occurred in tarpSession.SaveSession" + vbCrLf _
               + "Last known checkpoint was " + Debugstr + vbCrLf _
               + Err.Description + vbCrLf _
               + "Please contact Product Support at help@support.example" + vbCrLf _
               + "Restoring original session file")
        ' TextStream is still Nothing if the error struck before the writer was opened, so it is
        ' only closed when it exists.
        If Not IsNothing(TextStream) Then TextStream.Close()
        If FSO.FileExists(SessionFile + ".bak") Then
            ' The backup is copied back over the partly written file and then deleted. When no
            ' file existed before the save, there is no backup and the partial file stays.
            FileCopy(SessionFile + ".bak", SessionFile)
            Kill(SessionFile + ".bak")
        End If

    End Sub

End Class
End Namespace
