' Reads a model's file settings from a session text stream, rebuilds the requirement and
' design-element name lists from given lists, connects to Thermal Desktop through OpenTD with the
' model drawing, and lets the user pick entities whose handles are added to or removed from a
' named requirement or design element. The name lists and handle lists are parallel: a name's
' handle list sits at that name's index, so AssignHandles depends on the two staying aligned. TD,
' which ConnectToTD creates, must be connected before AssignHandles asks it for a selection.
' SpreadPerformance holds file paths, node component definitions and per-case results, and the
' enums list sensor and heater kinds, control methods and redundancy schemes.
Imports System.IO
Imports OpenTDv63
Namespace TARP
Partial Public Class SpreadObjects

    Partial Public Class SpreadModel

        ''' <summary>
        ''' Fills CurModel from "Key: value" lines. Keys it does not know are ignored, so unknown
        ''' settings in the session are skipped.
        ''' </summary>
        Sub ReadFromSession(ByRef SessionTextStream As System.IO.StreamReader, CurModel As SpreadModel)
            Dim LineString As String
            Dim UseString As String
            Dim DataString As String

            While True
                ' The loop ends at "[/SpreadModel]" or at the end of the stream.
                LineString = SessionTextStream.ReadLine
                If LineString Is Nothing Then Exit While
                LineString = LineString.Trim

                ' On the opening tag UseString keeps its prior value. On the first pass it is
                ' Nothing, which VB compares as an empty string, so no case below matches.
                If LineString = "[SpreadModel]" Then
                Else
                    If LineString = "[/SpreadModel]" Then
                        Exit While
                    Else
                        ' Splits at the first colon, so a value may itself contain colons:
                        ' "ModelName: Box:v2" gives key "ModelName" and data "Box:v2". Every line
                        ' other than the two tags must contain a colon for this split.
                        UseString = LineString.Substring(0, LineString.IndexOf(":")).Trim
                        DataString = LineString.Substring(LineString.IndexOf(":") + 1).Trim
                    End If
                End If
                Select Case UseString
                    Case "ModelName"
                        CurModel.ModelName = DataString
                    Case "ModelFile"
                        CurModel.ModelFile = DataString
                    Case "BOLCoatingsFile"
                        CurModel.BOLCoatingsFile = DataString
                    Case "EOLCoatingsFile"
                        CurModel.EOLCoatingsFile = DataString
                    Case "MaterialsFile"
                        CurModel.MaterialsFile = DataString
                End Select
            End While
        End Sub
        ''' <summary>
        ''' A list not passed counts as empty. Only the name and type lists are rebuilt. RequirementsHandles and DesignElementsHandles are left
        ''' as they are, yet they are looked up by the same index as the names.
        ''' </summary>
        Sub SynchronizeRequirementsAndDesignElements(Optional ByVal Requirements As List(Of SpreadRequirements) = Nothing, Optional Designs As List(Of SpreadDesigns) = Nothing)

            RequirementsName.Clear()
            For Each CurSpreadRequirement As SpreadRequirements In If(Requirements, New List(Of SpreadRequirements))
                RequirementsName.Add(CurSpreadRequirement.ComponentName)
            Next
            DesignElementsName.Clear()
            DesignElementsType.Clear()
            ' Names and types are added in the same pass, so index i of both lists describes the
            ' same design.
            For Each CurSpreadDesign As SpreadDesigns In If(Designs, New List(Of SpreadDesigns))
                DesignElementsName.Add(CurSpreadDesign.DesignElementName)
                DesignElementsType.Add(CurSpreadDesign.DesignElementType)
            Next
        End Sub

        ''' <summary>
        ''' Each call replaces TD with a new ThermalDesktop instance that opens ModelFile. The
        ''' result is the connection state read after Connect.
        ''' </summary>
        Function ConnectToTD() As Boolean
            TD = New OpenTDv63.ThermalDesktop
            TD.ConnectConfig.DwgPathname = ModelFile
            TD.Connect()
            ConnectToTD = TD.IsConnected
        End Function
        ''' <summary>
        ''' Only one target is handled per call. When both names are given, RequirementName wins and
        ''' DesignElementName is ignored. RemoveSelection chooses between adding and removing the
        ''' picked handles.
        ''' </summary>
        Sub AssignHandles(Optional ByVal RequirementName As String = "", Optional ByVal DesignElementName As String = "", Optional ByVal RemoveSelection As Boolean = False)


            Dim SelectionOptions1 As SelectionOptions = New SelectionOptions()
            Dim AllowedDomains As List(Of DomainType) = New List(Of DomainType)()
            Dim selected As List(Of EntityDescriptor)
            Dim [handles] As List(Of String) = New List(Of String)
            Dim HandleAdded As Boolean
            Dim AllowedTypes As List(Of String)
            Dim CurType As String

            'for now lets only deal with radk entities
            If RequirementName = "" And DesignElementName = "" Then
                Exit Sub
            End If
            ' Selected entities count only if their upper-cased RawType is in this list. Entities
            ' of any other type are dropped without notice.
            AllowedTypes = New List(Of String) From {
                    "RCRECTANGLE", "RCDISK", "RCCYLINDER", "RCCONE", "RCSPHERE", "RCPARABOLOID", "RCTORUS", "RCELLIPSE", "RCELLIPSOID", "RCELLIPTICCONE", "RCELLIPTICCYLINDER", "RCELLIPTICCONE", "RCOFFSETPARABOLOID", "RCPARABOLICTROUGH", "RCOGIVE", "RCPOLYGON", "RCSCARFEDCYLINDER", "RCSCARFEDCONE", "RCMESHFD", "RCLINEARTRI2", "RCLINEARQUAD2", "RCQUADRATICTRI", "RCQUADRATICQUAD", "FDSOLIDBRICK", "FDSOLIDCONE", "FDSOLIDCYLINDER", "FDSOLIDSPHERE", "FDSOLIDELLIPSOID", "RCLINEARBRICK2", "RCLINEARPYRAMID2", "RCLINEARTET2", "RCLINEARWEDGE2", "RCQUADRATICBRICK", "RCQUADRATICPYRAMID", "RCQUADRATICTET", "RCQUADRATICWEDGE", "RCNODE", "RCHEATLOAD", "RCHEATER"
                }
            AllowedDomains.Add(DomainType.Geom)
            AllowedDomains.Add(DomainType.RCData)

            If RequirementName <> "" Then
                SelectionOptions1.Prompt = "Please select Surface, Node, or HeatLoad Entities to assign to Requirement " + RequirementName
            Else
                If DesignElementName <> "" Then
                    SelectionOptions1.Prompt = "Please select Surface, Node, or Heater Entities to assign to DesignElement " + DesignElementName
                End If
            End If
            ' The pick is limited to the Geom and RCData domains, with model browser, filter
            ' dialog and group selection turned off.
            SelectionOptions1.EnableModelBrowserSelection = False
            SelectionOptions1.EnableFilterDialog = False
            SelectionOptions1.EnableGroupSelection = False
            SelectionOptions1.EnableDomains = True
            SelectionOptions1.AllowedDomainTypes = AllowedDomains

            selected = TD.GetSelection(SelectionOptions1)

            For Each ent As EntityDescriptor In selected
                HandleAdded = False
                For Each CurType In AllowedTypes
                    If ent.RawType.ToString.ToUpper = CurType Then
                        HandleAdded = True
                        Exit For
                    End If
                Next
                If HandleAdded Then
                    [handles].Add(ent.Connection.Handle)
                End If
            Next
            ' Sorting before Distinct keeps the result sorted, because Distinct keeps first
            ' occurrences in order. For example, {"2A","1F","2A"} sorts to {"1F","2A","2A"}, and
            ' Distinct then gives {"1F","2A"}.
            [handles].Sort()
            [handles] = [handles].Distinct().ToList

            If RemoveSelection = False Then
                If RequirementName <> "" Then
                    ' IndexOf returns the first match, so a duplicated name always maps to its
                    ' first entry. RequirementsHandles must have an entry at that index.
                    If RequirementsName.Contains(RequirementName) Then
                        ' Union already drops duplicates but appends new handles after existing
                        ' ones, hence the sort that follows. For example, {"1F","3C"} united with
                        ' {"2A"} gives {"1F","3C","2A"}, which sorts to {"1F","2A","3C"}.
                        RequirementsHandles(RequirementsName.IndexOf(RequirementName)) = RequirementsHandles(RequirementsName.IndexOf(RequirementName)).Union([handles]).ToList.Distinct.ToList
                        RequirementsHandles(RequirementsName.IndexOf(RequirementName)).Sort()
                    Else
                        ' An unknown name leaves every handle list unchanged and only reports the
                        ' name.
                        MsgBox("Requirement name not found:" + RequirementName)
                    End If
                Else
                    If DesignElementName <> "" Then
                        If DesignElementsName.Contains(DesignElementName) Then
                            DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)) = DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)).Union([handles]).ToList.Distinct.ToList
                            DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)).Sort()
                        Else
                            MsgBox("DesignElement name not found:" + DesignElementName)
                        End If
                    End If
                End If
            Else
                If RequirementName <> "" Then
                    If RequirementsName.Contains(RequirementName) Then
                        For Each CurHandle As String In [handles]
                            ' The walk runs from the end so RemoveAt does not shift items not yet
                            ' visited. Every copy of a picked handle is removed, and handles not
                            ' in the list are ignored.
                            For I = RequirementsHandles(RequirementsName.IndexOf(RequirementName)).Count - 1 To 0 Step -1
                                If CurHandle = RequirementsHandles(RequirementsName.IndexOf(RequirementName))(I) Then
                                    RequirementsHandles(RequirementsName.IndexOf(RequirementName)).RemoveAt(I)
                                End If
                            Next
                        Next
                        RequirementsHandles(RequirementsName.IndexOf(RequirementName)).Sort()
                    Else
                        MsgBox("Requirement name not found:" + RequirementName)
                    End If
                Else
                    If DesignElementName <> "" Then
                        If DesignElementsName.Contains(DesignElementName) Then
                            For Each CurHandle As String In [handles]
                                ' Same backward removal as for requirements, applied to the design
                                ' element's handle list.
                                For I = DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)).Count - 1 To 0 Step -1
                                    If CurHandle = DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName))(I) Then
                                        DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)).RemoveAt(I)
                                    End If
                                Next
                            Next
                            DesignElementsHandles(DesignElementsName.IndexOf(DesignElementName)).Sort()
                        Else
                            MsgBox("DesignElement name not found:" + DesignElementName)
                        End If
                    End If
                End If
            End If
        End Sub


        Sub WriteToSession()

        End Sub

    End Class
    ''' <summary>
    ''' Holds one performance run's inputs, namely the model, coatings, materials and archive file
    ''' paths and the node component definitions, together with its per-case results.
    ''' </summary>
    Public Class SpreadPerformance
        Public PerformanceName As String
        Public ModelFile As String
        Public BOLCoatingsFile As String
        Public EOLCoatingsFile As String
        Public MaterialsFile As String
        Public ArchiveFile As String
        Public NodeComponentDefinitions As New List(Of String)
        Public Results As New List(Of SpreadResults)

        ''' <summary>
        ''' Only the name is set here. NodeComponentDefinitions and Results start as empty lists,
        ''' and the file fields start as Nothing.
        ''' </summary>
        Sub New(ByVal InputPerformanceName As String)
            PerformanceName = InputPerformanceName
        End Sub

        ''' <summary>
        ''' Pairs a case name with the data set holding that case's results.
        ''' </summary>
        Public Class SpreadResults
            Public CaseName As String
            Public DataResults As tarpSession.tarpDataSetCollection.tarpDataSet
        End Class
    End Class

    ''' <summary>
    ''' Every enum here fixes its values explicitly, so reordering members does not change the
    ''' number each one maps to.
    ''' </summary>
    Enum SensorType
        Thermistor = 0
        PRT = 1
        Thermocouple = 2
        SiliconDiode = 3
        Cernox = 4
        Other = 5
    End Enum

    ''' <summary>
    ''' Heater construction kinds, numbered 0 to 5, with Other as the last value.
    ''' </summary>
    Enum HeaterType
        SingleTrace_ThinFilm = 0
        DualTrace_ThinFilm = 1
        WireWound = 2
        Bar_Heater = 3
        CartridgeHeater = 4
        Other = 5
    End Enum

    ''' <summary>
    ''' Control methods run from 0 to 5, from mechanical thermostat through software PID.
    ''' </summary>
    Enum HeaterControlMethod
        MechanicalThermostat = 0
        ElectricalThermostat = 1
        SoftwareThermostatic = 2
        SoftwareProportional = 3
        SoftwarePI = 4
        SoftwarePID = 5
    End Enum

    ''' <summary>
    ''' Redundancy schemes numbered 0 to 2.
    ''' </summary>
    Enum HeaterRedundancy
        SingleString = 0
        SeriesRedundant = 1
        QuadRedundant = 2
    End Enum




End Class
End Namespace
