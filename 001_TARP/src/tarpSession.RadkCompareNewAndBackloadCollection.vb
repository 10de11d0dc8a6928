' Holds the default tolerances for comparing two radk files, and a collection of backload
' definitions keyed by sheet name that stays in step with a "Backloads" node in the session tree
' view. Adding a backload first checks the session's dataset, plot, table and graphical table
' collections for the same sheet name; it then stores the backload and adds its tree node. Each
' backload holds its file, format and scale settings, interpolates heat-rate data linearly in
' time, and writes its settings as one "[Backload]" section of a session text file.
Imports System.IO
Imports OpenTDv63.Data


Namespace TARP
Partial Public Class tarpSession
  Inherits System.Windows.Forms.Control

#Region "tarpRadkCompareCollection class --------------------------------------------"

  Partial Public Class tarpRadkCompareCollection
    Inherits System.Collections.CollectionBase

#Region "     tarpRadkCompare class  -----------------------------------------------"
    Partial Public Class tarpRadkCompare
      ''' <summary>
      ''' These initial values are assigned again in the constructor, so a change to a default must
      ''' be made in both places.
      ''' </summary>
      Public AllowableDelta As Single = 0.1
      Public AllowablePercentDelta As Single = 0.01
      Public AllowableDeltaTimesPercentDelta As Single = 0.01
      Public MinimumRadk As Single = 0.00001
      ''' <summary>
      ''' A Byte that holds a RadkCompareSortColumn value; the default sorts by the
      ''' delta-times-percent column.
      ''' </summary>
      Public SortBy As Byte = RadkCompareSortColumn.DeltaTimesPercent
      Public Sub New()
        RadkFilenameA = ""
        RadkFilenameB = ""
        AllowableDelta = 0.1
        AllowablePercentDelta = 0.01
        AllowableDeltaTimesPercentDelta = 0.01
        MinimumRadk = 0.00001
        SortBy = RadkCompareSortColumn.DeltaTimesPercent
      End Sub

    End Class
#End Region

  End Class
#End Region

#Region "tarpBackloadCollection class  ------------------------------------------------"

  Partial Public Class tarpBackloadCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Shows a message and returns without adding when the name is already used as a dataset, plot,
    ''' table or graphical table sheet, so these four kinds and backloads share one set of sheet
    ''' names.
    ''' </summary>
    Public Sub Add(ByVal SheetName As String)
      Dim i As Integer
      Dim NewBackload As tarpBackload
      For i = 0 To tarpSession.tarpDataSets.Count - 1
        If tarpSession.tarpDataSets(i).SheetName = SheetName Then
          MsgBox(SheetName & " is already defined as a DataSet", MsgBoxStyle.OkOnly)
          Exit Sub
        End If
      Next
      For i = 0 To tarpSession.tarpPlots.Count - 1
        If tarpSession.tarpPlots(i).SheetName = SheetName Then
          MsgBox(SheetName & " is already defined as a Plot", MsgBoxStyle.OkOnly)
          Exit Sub
        End If
      Next
      For i = 0 To tarpSession.tarpTables.Count - 1
        If tarpSession.tarpTables(i).SheetName = SheetName Then
          MsgBox(SheetName & " is already defined as a Table", MsgBoxStyle.OkOnly)
          Exit Sub
        End If
      Next
      For i = 0 To tarpSession.tarpGraphicalTables.Count - 1
        If tarpSession.tarpGraphicalTables(i).SheetName = SheetName Then
          MsgBox(SheetName & " is already defined as a GraphicalTable", MsgBoxStyle.OkOnly)
          Exit Sub
        End If
      Next
      NewBackload = New tarpBackload
      NewBackload.SheetName = SheetName
      List.Add(NewBackload)
      ' The child node must be added before the next call, which looks the new node up by name to
      ' expand its "Backloads" parent so the entry is visible.
      tarpSession.GetNodeFromName("Backloads").Nodes.Add(SheetName)
      tarpSession.GetNodeFromName(SheetName).Parent.Expand()
    End Sub

    ''' <summary>
    ''' Removes the tree node and then the list entry, so the tree and the collection stay in step.
    ''' </summary>
    Public Sub Remove(ByVal SheetName As String)
      Dim i As Integer, Index As Integer
      For i = 0 To Count - 1
        If Item(i).SheetName = SheetName Then
          Index = i
          Exit For
        End If
      Next
      ' A For loop that ends without Exit For leaves i equal to Count, which marks "not found"; on
      ' an empty collection the loop never runs and i = 0 = Count, so the message is shown.
      If i = Count Then
        MsgBox(SheetName & " is not defined as a Backload", MsgBoxStyle.OkOnly)
      ElseIf Index > Count - 1 Or Index < 0 Then
        MessageBox.Show("Invalid Index")
      Else
        tarpSession.TreeViewControl.Nodes.Remove(tarpSession.GetNodeFromName(SheetName))
        List.RemoveAt(Index)
      End If
    End Sub

    ''' <summary>
    ''' Indexes the underlying list directly, so an index outside 0 to Count - 1 throws instead of
    ''' showing a message.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As tarpBackload
      Get
        Return CType(List(index), tarpBackload)
      End Get
    End Property

    ''' <summary>
    ''' Returns the first backload whose SheetName matches; on no match it shows a message and
    ''' returns a fresh backload that is not in the collection, so changes made to it are not kept.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpBackload
      Get
        Dim i As Integer
        For i = 0 To Count - 1
          If CType(List(i), tarpBackload).SheetName = SheetName Then Return CType(List(i), tarpBackload)
        Next
        MsgBox("Backload " & SheetName & " not found..", MsgBoxStyle.OkOnly)
        Return New tarpBackload
      End Get
    End Property

#Region "     tarpBackload class  --------------------------------------------------"

    Partial Public Class tarpBackload
      Public SheetName As String
      Public TempOffset As Single
      Public StefanBoltzman As Single
      Public StartingArrayNo As Long
      Public StartingCondNo As Long
      Public StartingNodeNo As Long
      ''' <summary>
      ''' Defaults to 1.0; the constructor does not reset it.
      ''' </summary>
      Public DegradedEmissivity As Single = 1.0
      Public LowerTemperatureConstraint As Single
      ''' <summary>
      ''' These node-name arrays are read from index 1 up when written; index 0 is the empty slot
      ''' the constructor creates with ReDim (0).
      ''' </summary>
      Public BLNodes() As String
      Public DereferencedBLNodes() As String
      Public IgnoreSelfView As Boolean = True
      Public IgnoreNodes() As String
      Public UseTMMNodes() As String
      Public RadkFilename As String
      Public RadkFormat As String
      Public TempFormat As String
      Public TempFilename As String
      Public HeatRateFilename1 As String
      Public HeatRateFormat1 As String
      Public HeatRateFilename2 As String
      Public HeatRateFormat2 As String
      Public TMMFilename As String
      Public TMMFormat As String
      Public OutputFilename As String
      Public OutputFormat As String
      ''' <summary>
      ''' Scale factors are stored as strings and written to the session file unchanged; each
      ''' defaults to "1.0".
      ''' </summary>
      Public BLScale As String = "1.0"
      Public HeatRateScale1 As String = "1.0"
      Public HeatRateScale2 As String = "1.0"
      Public ValidationFilename As String
      Public OutputBackloadToExcel As Boolean = False
      Public OutputSinksToExcel As Boolean = False
      ''' <summary>
      ''' Indicates that the Node Mean Radiating Temperature (MRT) should be exact (based on TMM geometry, to preserve energy), or consistent with other TMM points. The default approach for TARP 1.x is ON (True). To match the softare to the original TARP 1.x release, use OFF (False).
      ''' </summary>
      ''' <remarks>Refer to Github issue #21 - 'New option for consistent MRT"</remarks>
      Public UseT4Average As Boolean = True
      Private BLNodeList() As String
      Private TempNodeList() As String
      Private BLHeats() As Single
      Private BLValueList(,) As Single
      Private TempIndexList() As Single
      Private SinkValueList(,) As Single
      Public CondSums() As Single
      Private TimeArray1() As Single
      Private HeatArray1() As Single
      Private TimeArray2() As Single
      Private HeatArray2() As Single
      Private TMM As New ThermalModel
      Public TempDataSet As tarpDataSetCollection.tarpDataSet
      Public Heat1DataSet As tarpDataSetCollection.tarpDataSet
      Public Heat2DataSet As tarpDataSetCollection.tarpDataSet
      Private SSIndex As Integer
      Private LastCycleStart As Integer
      Private LastCycleEnd As Integer

      ''' <summary>
      ''' Returns the value of column NodeIndex at TimeValue by linear interpolation in
      ''' Heat1DataSet, or in Heat2DataSet when Heat1 is False. If no interval contains the time,
      ''' for example a time before the first timestep, the loop runs to the end and the function
      ''' returns 0, its default value.
      ''' </summary>
      Private Function InterpolateInHeatArray(ByVal NodeIndex As Integer, ByVal TimeValue As Single, Optional ByVal Heat1 As Boolean = True) As Single
        Dim i As Long
        Dim Slope As Single
        Dim Intercept As Single
        If Heat1 Then
          With Heat1DataSet
            ' A dataset with a single timestep is treated as constant: its only value is returned
            ' for any time.
            If .NoTimesteps = 1 Then
              InterpolateInHeatArray = .GetDataPoint(NodeIndex, 0)
              Exit Function
            End If
            ' Times past the last timestep wrap cyclically, e.g. with a last time of 100, a time
            ' of 250 becomes 50; a time exactly equal to the last timestep is not wrapped.
            If TimeValue > CSng(.TimeSteps(.NoTimesteps - 1)) Then TimeValue = TimeValue Mod CSng(.TimeSteps(.NoTimesteps - 1))
            For i = IIf(IsNumeric(.TimeSteps(0)), 1, 2) To .NoTimesteps - 1
              ' The search starts at the interval from step 0 when step 0 is a time, else from
              ' step 1 (step 0 a steady state column), and passes over an interval whose two steps
              ' have the same time (a steady record before the transient one at that time). Both
              ' ends are inclusive. A time equal to a shared timestep matches the earlier
              ' interval first, and both intervals give the same value there.
              If CSng(.TimeSteps(i - 1)) <= TimeValue And CSng(.TimeSteps(i)) >= TimeValue And CSng(.TimeSteps(i - 1)) < CSng(.TimeSteps(i)) Then
                ' Straight line through the interval's two points, e.g. values 5 at t=10 and 15 at
                ' t=20 give a slope of 1 and an intercept of 15 - 1*20 = -5, so t=14 returns 9.
                Slope = (.GetDataPoint(NodeIndex, i) - .GetDataPoint(NodeIndex, i - 1)) / (CSng(.TimeSteps(i)) - CSng(.TimeSteps(i - 1)))
                Intercept = .GetDataPoint(NodeIndex, i) - Slope * CSng(.TimeSteps(i))
                Return Slope * TimeValue + Intercept
              End If
            Next
            If i = .NoTimesteps Then
              System.Diagnostics.Debugger.Break()
            End If
          End With
        Else
          ' Same search and interpolation as the Heat1 branch, applied to the second heat-rate
          ' dataset.
          With Heat2DataSet
            If .NoTimesteps = 1 Then
              InterpolateInHeatArray = .GetDataPoint(NodeIndex, 0)
              Exit Function
            End If
            If TimeValue > CSng(.TimeSteps(.NoTimesteps - 1)) Then TimeValue = TimeValue Mod CSng(.TimeSteps(.NoTimesteps - 1))
            For i = IIf(IsNumeric(.TimeSteps(0)), 1, 2) To .NoTimesteps - 1
              If .TimeSteps(i - 1) <= TimeValue And .TimeSteps(i) >= TimeValue And CSng(.TimeSteps(i - 1)) < CSng(.TimeSteps(i)) Then
                Slope = (.GetDataPoint(NodeIndex, i) - .GetDataPoint(NodeIndex, i - 1)) / (CSng(.TimeSteps(i)) - CSng(.TimeSteps(i - 1)))
                Intercept = .GetDataPoint(NodeIndex, i) - Slope * CSng(.TimeSteps(i))
                Return Slope * TimeValue + Intercept
              End If
            Next
            If i = .NoTimesteps Then
              System.Diagnostics.Debugger.Break()
            End If
          End With
        End If
      End Function

      ''' <summary>
      ''' TempOffset of 273.15 converts Celsius to Kelvin, so a LowerTemperatureConstraint of
      ''' -TempOffset is absolute zero in the user's units; StefanBoltzman is the Stefan-Boltzmann
      ''' constant in SI units (W/m²K⁴). TMMFilename and ValidationFilename are left as Nothing,
      ''' which WriteToSession writes as empty text.
      ''' </summary>
      Public Sub New()
        TempOffset = 273.15
        StefanBoltzman = 5.67 * 10 ^ -8
        LowerTemperatureConstraint = -TempOffset
        StartingArrayNo = 1
        StartingCondNo = 1
        StartingNodeNo = 1
        ' Each list starts with one empty element at index 0, so UBound is 0 and WriteToSession
        ' writes an empty list for it.
        ReDim BLNodes(0)
        ReDim DereferencedBLNodes(0)
        ReDim IgnoreNodes(0)
        ReDim UseTMMNodes(0)
        IgnoreSelfView = True
        TempFilename = ""
        TempFormat = ""
        HeatRateFilename1 = ""
        HeatRateFormat1 = ""
        HeatRateFilename2 = ""
        HeatRateFormat2 = ""
        RadkFilename = ""
        RadkFormat = ""
        OutputFilename = ""
        OutputFormat = ""
        TempDataSet = New tarpDataSetCollection.tarpDataSet
      End Sub

      ''' <summary>
      ''' Writes one "[Backload]" section of "  Key=Value" lines. Some keys differ from the field
      ''' names (BLScale is written as RadkScale, OutputBackloadToExcel as OutputBackloadsToExcel,
      ''' UseT4Average as UseT^4Average), so code that reads the session file must use the written
      ''' key names.
      ''' </summary>
      Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
        SessionTextStream.WriteLine("[Backload]")
        SessionTextStream.WriteLine("  SheetName=" & SheetName)
        Dim TEMPSTRING As String = "  BLNodes="
        Dim I As Integer
        ' Joins elements 1 to UBound with commas and then drops the trailing comma, e.g. {"", "A",
        ' "B"} gives "  BLNodes=A,B"; an empty list gives "  BLNodes=" with nothing to trim.
        For I = 1 To UBound(BLNodes)
          TEMPSTRING = TEMPSTRING & BLNodes(I) & ","
        Next
        If TEMPSTRING Like "*," Then TEMPSTRING = Mid$(TEMPSTRING, 1, Len(TEMPSTRING) - 1)
        SessionTextStream.WriteLine(TEMPSTRING)
        ' Numbers and Booleans are turned into text by string concatenation, so the decimal
        ' separator follows the current culture and Booleans appear as True or False.
        SessionTextStream.WriteLine("  TempOffset=" & TempOffset)
        SessionTextStream.WriteLine("  StefanBoltzman=" & StefanBoltzman)
        SessionTextStream.WriteLine("  StartingArrayNo=" & StartingArrayNo)
        SessionTextStream.WriteLine("  StartingCondNo=" & StartingCondNo)
        SessionTextStream.WriteLine("  StartingNodeNo=" & StartingNodeNo)
        SessionTextStream.WriteLine("  DegradedEmissivity=" & DegradedEmissivity)
        SessionTextStream.WriteLine("  LowerTemperatureConstraint=" & LowerTemperatureConstraint)
        TEMPSTRING = "  IgnoreNodes="
        For I = 1 To UBound(IgnoreNodes)
          TEMPSTRING = TEMPSTRING & IgnoreNodes(I) & ","
        Next
        If TEMPSTRING Like "*," Then TEMPSTRING = Mid$(TEMPSTRING, 1, Len(TEMPSTRING) - 1)
        SessionTextStream.WriteLine(TEMPSTRING)
        TEMPSTRING = "  UseTMMNodes="
        For I = 1 To UBound(UseTMMNodes)
          TEMPSTRING = TEMPSTRING & UseTMMNodes(I) & ","
        Next
        If TEMPSTRING Like "*," Then TEMPSTRING = Mid$(TEMPSTRING, 1, Len(TEMPSTRING) - 1)
        SessionTextStream.WriteLine(TEMPSTRING)
        SessionTextStream.WriteLine("  IgnoreSelfView=" & IgnoreSelfView)
        SessionTextStream.WriteLine("  RadkFilename=" & RadkFilename)
        SessionTextStream.WriteLine("  RadkFormat=" & RadkFormat)
        SessionTextStream.WriteLine("  RadkScale=" & BLScale)
        SessionTextStream.WriteLine("  TempFilename=" & TempFilename)
        SessionTextStream.WriteLine("  TempFormat=" & TempFormat)
        SessionTextStream.WriteLine("  HeatRateFilename1=" & HeatRateFilename1)
        SessionTextStream.WriteLine("  HeatRateFormat1=" & HeatRateFormat1)
        SessionTextStream.WriteLine("  HeatRateScale1=" & HeatRateScale1)
        SessionTextStream.WriteLine("  HeatRateFilename2=" & HeatRateFilename2)
        SessionTextStream.WriteLine("  HeatRateFormat2=" & HeatRateFormat2)
        SessionTextStream.WriteLine("  HeatRateScale2=" & HeatRateScale2)
        SessionTextStream.WriteLine("  TMMFilename=" & TMMFilename)
        SessionTextStream.WriteLine("  TMMFormat=" & TMMFormat)
        SessionTextStream.WriteLine("  OutputFilename=" & OutputFilename)
        SessionTextStream.WriteLine("  OutputFormat=" & OutputFormat)
        SessionTextStream.WriteLine("  ValidationFilename=" & ValidationFilename)
        SessionTextStream.WriteLine("  OutputBackloadsToExcel=" & OutputBackloadToExcel)
        SessionTextStream.WriteLine("  OutputSinksToExcel=" & OutputSinksToExcel)
        SessionTextStream.WriteLine("  UseT^4Average=" & UseT4Average)

        ' The blank line ends the section before the next one begins.
        SessionTextStream.WriteLine("")
      End Sub

    End Class
#End Region

  End Class
#End Region

End Class
End Namespace
