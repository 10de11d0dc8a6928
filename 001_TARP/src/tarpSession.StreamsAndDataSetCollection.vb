Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class tarpSession
    Inherits Control
    ''' <summary>
    ''' The reader OpenStreamReader hands out. It is a Common.StreamReaderPlus, so either name can
    ''' hold it.
    ''' </summary>
    Public Class StreamReaderPlus
        Inherits Common.StreamReaderPlus
        Public Sub New(ByRef Path As String)
            ' FileShare.ReadWrite lets the file be read while another program still has it open
            ' for writing. FileMode.Open throws if the file does not exist. Doubled backslashes
            ' are collapsed before opening, and Filename keeps the collapsed path.
            MyBase.New(CollapseDoubledSeparators(Path))
        End Sub
    End Class


    ''' <summary>
    ''' Doubled backslashes in the path are collapsed, and Filename keeps the collapsed path.
    ''' Without Append, an existing file is overwritten. OpenStreamWriter hands out this writer;
    ''' it is a Common.StreamWriterPlus, so either name can hold it.
    ''' </summary>
    Public Class StreamWriterPlus
        Inherits Common.StreamWriterPlus
#Region "Constructors"
        Public Sub New(ByRef Path As String)
            MyBase.New(CollapseDoubledSeparators(Path), True)
        End Sub

        Public Sub New(ByRef Path As String, ByVal Append As Boolean)
            MyBase.New(CollapseDoubledSeparators(Path), Not Append)
        End Sub

#End Region
    End Class

    Partial Public Class tarpDataSetCollection
        Inherits CollectionBase

#Region "Methods"
        ''' <summary>
        ''' A sheet name must be unused by every data set, plot, table, graphical table and
        ''' RadkCompare. On a clash a message is shown and nothing is added. The tree node is only
        ''' added when a TreeViewControl exists.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)

            For t As Integer = 0 To tarpDataSets.Count - 1
                If tarpDataSets(t).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                    End If
            Next
            For t As Integer = 0 To tarpPlots.Count - 1
                If tarpPlots(t).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub

                    End If
            Next
            For t As Integer = 0 To tarpTables.Count - 1
                If tarpTables(t).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub

                    End If
            Next
            For t As Integer = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(t).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub

                    End If
            Next
            For t As Integer = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(t).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next

            Dim DS As New tarpDataSet
            DS.SheetName = SheetName
            List.Add(DS)
            If Not IsNothing(TreeViewControl) Then
                GetNodeFromName("DataSets").Nodes.Add(SheetName)
            End If
        End Sub

        ''' <summary>
        ''' After the search, x equals Count only when no entry matched, which is also the case for
        ''' an empty collection. The tree node is removed before the list entry.
        ''' </summary>
        Public Sub Remove(ByVal SheetName As String)
            Dim x As Integer
            Dim RemoveIndex As Integer
            For x = 0 To Count - 1
                If Me(x).SheetName = SheetName Then
                    RemoveIndex = x
                    Exit For

                End If
            Next
            If x = Count Then
                MsgBox(SheetName & " is not defined as a DataSet")
            ElseIf RemoveIndex > Count - 1 Or RemoveIndex < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                If Not IsNothing(TreeViewControl) Then TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                List.RemoveAt(RemoveIndex)
            End If
        End Sub
#End Region
#Region "Properties"
        ''' <summary>
        ''' Returns Nothing rather than throwing for an index outside 0 to Count - 1.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Int32) As tarpDataSet
            Get
                If index < 0 Or index > Count - 1 Then
                    Return Nothing
                Else
                    Return DirectCast(List.Item(index), tarpDataSet)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the first data set with this SheetName. When none matches, a message is shown
        ''' and Nothing is returned, so callers must check for Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpDataSet
            Get
                For x As Integer = 0 To Count - 1
                    If DirectCast(List.Item(x), tarpDataSet).SheetName = SheetName Then
                        Return DirectCast(List.Item(x), tarpDataSet)
                    End If
                Next
                MsgBox("DataSet " & SheetName & " not found..")
                Return Nothing
            End Get
        End Property

#End Region

        Partial Public Class tarpDataSet
#Region "Variables"
            Public ReferencedNodesOnly As Boolean = True

            Public OutputNodeIndexes() As Integer
            Public NodeNosJ() As Integer
            Public NodeSubmodelsJ() As Short
#End Region
#Region "Constant & Varying Data"
            ''' <summary>
            ''' These arrays start with one element so they exist before any data is loaded.
            ''' </summary>
            Public ConstantNodeList(0) As String
            Public ConstantNodeIndexes(0) As Integer
            Public ConstantData(0) As Single
            Public ConstantDataD(0) As Double

            Public VaryingNodeList(0) As String
            Public VaryingNodeIndexes(0) As Integer
            Public VaryingData(0, 0) As Single
            Public VaryingDataD(0, 0) As Double

            Public LocalGroups As tarpGroupCollection
            Public LocalParameters As tarpParameterCollection
            Public LocalGroupData(0, 0) As Single
            Public LocalParameterData(0, 0) As Single

            Public LocalSubmodelGroups As tarpGroupCollection
            Public LocalSubmodelParameters As tarpParameterCollection
            Public LocalSubmodelData(0, 0) As Single
            Public LocalSubmodelParameterData(0, 0) As Single

            Public LocalSubmodelMaxOverLastCycle() As Single
            Public LocalSubmodelMinOverLastCycle() As Single
            Public LocalSubmodelParamMaxOverLastCycle() As Single
            Public LocalSubmodelParamMinOverLastCycle() As Single

            Public DataFormat As String
            Public NoOutputTimeSteps As Integer
            Public NoOutputNodes As Integer
            Public SSIndexFiltered As Integer
            Public LastCycleStartFiltered As Integer
            Public LastCycleEndFiltered As Integer

            Public DebugDataset As Boolean = False
#End Region
            Public Reload As Boolean

            Public ConversionArray(0, 0, 0, 0) As Single
            Public ConversionUnits(0, 0) As String

            Public Submodels() As SubmodelData

            Public submodelNames() As String
            Public SubmodelIndexes() As Integer

            Dim NodesInCurrentGroupForGroupCalcs() As String
            Dim GroupOrderIndexForGroupCalcs As Integer

#Region "Subs & Functions"

            ''' <summary>
            ''' Sets the defaults and seeds the identity conversions. Only when AdditionalFiles is
            ''' set does it then load the unit table and the preference units.
            ''' </summary>
            Public Sub New()
                Dim a, b, c, d, e, f, g, v As Integer
                Dim LineIn As String
                Dim sArrayConvert As Object
                Dim conversionFile As tarpSession.StreamReaderPlus
                Dim fso As Common.FSO2

                fso = New Common.FSO2

                ' These arrays start with one element so that UBound works on a data set that has
                ' no data yet.
                ReDim NodeList(0)
                ReDim LocalGroupList(0)
                ReDim LocalParameterList(0)
                ReDim TimeSteps(0)
                ReDim OutputTimeStepsBool(0)
                ReDim OutputTimeSteps(0)
                ReDim OutputNodeList(0)

                If DebugDataset Then MsgBox("Creating TARP DataSet")

                SourceFile = "" 'source file name
                SourceFormat = "" ' source format TRC, PLO, RMF, CSV
                SourceParameter = "" 'temperature, heat, area, basetemp. Used when converting from a data format that does not include a parameter (csv)
                SheetName = ""  'SheetName used by the dataset

                ConvertTimeFrom = 0 'unit used to calculate worksheet output time
                ConvertParam1From = 0 ' unit used in the conversion
                ConvertParam2From = 0 ' unit used in the conversion (not needed now)
                ConvertTimeTo = 0 'unit used to calculate worksheet output time
                ConvertParam1To = 0 ' unit used in the conversion
                ConvertParam2To = 0 ' unit used in the conversion (not needed now)

                IncludeMin = True 'used for output model 15/16
                IncludeMax = True 'used for output model 15/16
                IncludeAvg = True 'used for output model 15/16
                IncludeTimeMin = True 'used for output model 15/16
                IncludeTimeMax = True 'used for output model 15/16
                IncludeDelta = False 'used for output model 15/16
                ' Field initializers run before this body, so this overrides the True given at the
                ' declaration. A new data set starts with ReferencedNodesOnly False.
                ReferencedNodesOnly = False
                FilterOutput = False
                FilterCriteria = ""

                '-1 means not yet determined.. It should not remain at -1 during the life of the program...
                NoOutputTimeSteps = -1 ' the length of the output array.  All other arrays should be length one less than this..
                NoTimesteps = -1
                SSIndex = -1
                LastCycleStart = -1
                LastCycleEnd = -1
                SSIndexFiltered = -1
                LastCycleStartFiltered = -1
                LastCycleEndFiltered = -1

                ' The dimensions are unit type (0 Time to 5 Capacitance), from-unit slot, to-unit
                ' slot, and 0 for the multiplier or 1 for the offset. Every unit converts to
                ' itself with multiplier 1 and offset 0 unless the file says otherwise. Only slots
                ' 0 to 9 are seeded and searched.
                ReDim ConversionArray(5, 10, 10, 1)
                ReDim ConversionUnits(5, 10)
                For a = 0 To 5
                    For b = 0 To 9

                        ConversionArray(a, b, b, 0) = 1.0F  ' Multiplier
                        ConversionArray(a, b, b, 1) = 0.0F    ' OffSet

                    Next b
                Next a

                ' LocalGroups, LocalParameters and their submodel forms are only created inside
                ' this block. When AdditionalFiles is Nothing, or the constructor returns early
                ' below, they stay Nothing and the unit fields stay 0.
                If Not IsNothing(AdditionalFiles) Then
                    ' Dir returns an empty string for a missing file. A blank or missing
                    ' configured path therefore falls back to UnitConversion.csv in HomePath, if
                    ' that file exists.
                    If Trim(AdditionalFiles.UnitConversionFile) = "" Or Dir(AdditionalFiles.UnitConversionFile) = "" Then
                        If Dir(HomePath & "\UnitConversion.csv") <> "" Then
                            AdditionalFiles.UnitConversionFile = HomePath & "\UnitConversion.csv"
                        End If
                    End If

                    ' With no conversion file, only the identity conversions seeded above are
                    ' available.
                    If Not fso.FileExists(AdditionalFiles.UnitConversionFile) Then Exit Sub

                    conversionFile = OpenStreamReader(AdditionalFiles.UnitConversionFile, True, True, True)
                    Try
                    While True
                        LineIn = conversionFile.ReadLine
                        If IsNothing(LineIn) Then
                            Exit While
                        End If
                        ' c is used below as the number of fields in the row. The fields are type,
                        ' from unit, to unit, multiplier and offset.
                        sArrayConvert = ParseString(LineIn, ",", c, True)
                        ' Rows whose first field names none of the six unit types, such as a
                        ' header row, leave a at -1 and are skipped.
                        a = -1

                        Select Case sArrayConvert(0)
                            Case "Time"
                                a = 0
                            Case "Temperature"
                                a = 1
                            Case "Heat"
                                a = 2
                            Case "Area"
                                a = 3
                            Case "Conductance"
                                a = 4
                            Case "Capacitance"
                                a = 5
                        End Select
                        ' Unit names are matched as text. Bare F and C are stored as °F and °C so
                        ' they share a slot with rows already written that way. A field starting
                        ' with a question mark (code 63) has that first character replaced by °.
                        If a = 1 Then

                            'changes F or C to °F or °C
                            For b = 0 To c - 1
                                If sArrayConvert(b) = "F" Then
                                    sArrayConvert(b) = "°F"
                                End If
                                If sArrayConvert(b) = "C" Then
                                    sArrayConvert(b) = "°C"
                                End If
                                If CStr(sArrayConvert(b)) <> "" AndAlso Asc(sArrayConvert(b).substring(0, 1)) = 63 Then
                                    sArrayConvert(b) = "°" & sArrayConvert(b).substring(1)
                                End If
                            Next
                        End If

                        If a <> -1 Then

                            ' g becomes the slot that already holds the source unit name. If no
                            ' slot matches, it becomes the first empty slot. The loop leaves b at
                            ' 10 only when no slot matched, and only then is the new name stored.
                            g = -1
                            b = 0
                            Do
                                If sArrayConvert(1) = ConversionUnits(a, b) Then
                                    g = b
                                    Exit Do
                                ElseIf ConversionUnits(a, b) = "" And g = -1 Then
                                    g = b
                                End If
                                b = b + 1
                            Loop Until b > 9
                            If b = 10 Then
                                If g < 0 Or g > UBound(ConversionUnits, 2) Then
                                    MsgBox("Maximum number of units reached!  Please contact software vendor")
                                    Exit Sub
                                End If
                                ConversionUnits(a, g) = sArrayConvert(1)
                            End If

                            ' This is the same search as above, for the target unit, and it gives
                            ' v.
                            v = -1
                            b = 0
                            Do
                                If sArrayConvert(2) = ConversionUnits(a, b) Then
                                    v = b
                                    Exit Do
                                ElseIf ConversionUnits(a, b) = "" And v = -1 Then
                                    v = b
                                End If
                                b = b + 1
                            Loop Until b > 9
                            If b = 10 Then
                                If v < 0 Or v > UBound(ConversionUnits, 2) Then
                                    MsgBox("Maximum number of units reached!  Please contact software vendor")
                                    Exit Sub
                                End If
                                ConversionUnits(a, v) = sArrayConvert(2)
                            End If

                            ' Each row fills both directions of a unit pair. A later row for the
                            ' same pair, in either direction, overwrites what an earlier row set,
                            ' so the last row in the file wins.
                            If IsNumericPlus(sArrayConvert(3)) And IsNumericPlus(sArrayConvert(4)) Then

                                ConversionArray(a, g, v, 0) = sArrayConvert(3)

                                ConversionArray(a, g, v, 1) = sArrayConvert(4)
                                'the reverse calcs must be made as well
                                ConversionArray(a, v, g, 0) = 1 / CSng(sArrayConvert(3))
                                ConversionArray(a, v, g, 1) = -CSng(sArrayConvert(4)) / CSng(sArrayConvert(3))

                            Else
                                ' A non-numeric multiplier or offset resets both directions of
                                ' this pair to the identity, which undoes any earlier row for the
                                ' pair.
                                MsgBox("Non-numeric data found in Unit Conversion File.." & vbCrLf & "Defaulting to Multiplier of 1 and Offset of 0" & vbCrLf & "for UnitType=" & sArrayConvert(0) & ", FromUnits=" & sArrayConvert(1) & ", ToUnits=" & sArrayConvert(2) & vbCrLf & sArrayConvert(3) & ", " & IsNumericPlus(sArrayConvert(3)).ToString & "; " & sArrayConvert(4) & ", " & IsNumericPlus(sArrayConvert(4)).ToString())

                                ConversionArray(a, g, v, 0) = 1.0!
                                ConversionArray(a, g, v, 1) = 0.0!
                                ConversionArray(a, v, g, 0) = 1.0!
                                ConversionArray(a, v, g, 1) = 0.0!
                            End If
                        End If
                    End While
                    Finally
                        conversionFile.Close()
                    End Try
                    conversionFile = Nothing


                    ' The units come from the preferences only when a conversion file was read.
                    ' The Param2 units are set to -1 here, while Clear sets them to 0.
                    ConvertTimeFrom = tarpPreference.DefaultTimeUnits 'unit used to calculate worksheet output time
                    ConvertTimeTo = tarpPreference.DefaultTimeUnits 'unit used to calculate worksheet output time
                    ConvertParam1From = tarpPreference.DefaultTempUnits ' unit used in the conversion
                    ConvertParam1To = tarpPreference.DefaultTempUnits ' unit used in the conversion
                    ConvertParam2From = -1 ' unit used in the conversion (not needed now)
                    ConvertParam2To = -1 ' unit used in the conversion (not needed now)

                    LocalGroups = New tarpGroupCollection
                    LocalSubmodelGroups = New tarpGroupCollection

                    LocalParameters = New tarpParameterCollection
                    LocalSubmodelParameters = New tarpParameterCollection
                End If

                If DebugDataset Then MsgBox("TARP DataSet Created")
            End Sub

            ''' <summary>
            ''' Resets the settings and the -1 markers but keeps ConversionArray, ConversionUnits,
            ''' OutputNodeList and the Local collections. The unit fields go to 0, not to the
            ''' preference defaults the constructor uses. Once SheetName is cleared, lookups and
            ''' Remove by the old name no longer find this data set.
            ''' </summary>
            Public Sub Clear()
                ReDim NodeList(0)
                ReDim LocalGroupList(0)
                ReDim LocalParameterList(0)
                ReDim TimeSteps(0)
                ReDim OutputTimeStepsBool(0)
                ReDim OutputTimeSteps(0)

                SourceFile = "" 'source file name
                SourceFormat = "" ' source format TRC, PLO, RMF, CSV
                SourceParameter = "" 'temperature, heat, area, basetemp. Used when converting from a data format that does not include a parameter (csv)
                SheetName = ""  'SheetName used by the dataset

                ConvertTimeFrom = 0 'unit used to calculate worksheet output time
                ConvertParam1From = 0 ' unit used in the conversion
                ConvertParam2From = 0 ' unit used in the conversion (not needed now)
                ConvertTimeTo = 0 'unit used to calculate worksheet output time
                ConvertParam1To = 0 ' unit used in the conversion
                ConvertParam2To = 0 ' unit used in the conversion (not needed now)

                IncludeMin = True 'used for output model 15/16
                IncludeMax = True 'used for output model 15/16
                IncludeAvg = True 'used for output model 15/16
                IncludeTimeMin = True 'used for output model 15/16
                IncludeTimeMax = True 'used for output model 15/16
                IncludeDelta = False 'used for output model 15/16
                DoNotOutputNodalData = False 'used for output model 15/16
                ReferencedNodesOnly = False
                FilterOutput = False
                FilterCriteria = ""

                '-1 means not yet determined.. It should not remain at -1 during the life of the program...
                NoOutputTimeSteps = -1 ' the length of the output array.  All other arrays should be length one less than this..
                NoTimesteps = -1
                SSIndex = -1
                LastCycleStart = -1
                LastCycleEnd = -1
                SSIndexFiltered = -1
                LastCycleStartFiltered = -1
                LastCycleEndFiltered = -1

            End Sub
#End Region
        End Class

    End Class

End Class

End Namespace
