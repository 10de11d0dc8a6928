' Saves design elements and model settings to a plain-text session format and reads the design
' elements back. The format uses bracketed section tags and "Name: value" lines. Each design
' writes its unit strings once, then one [DateEntry] block per index of its parallel per-date
' lists. A reader appends one default slot to every list when it meets [DateEntry], and later
' field lines overwrite that newest slot, so a block's values bind by position rather than by the
' closing tag. SpreadModel keeps requirement and design names in lists that run in parallel with
' per-item handle and node lists, and writes only its file paths to the session.
Option Explicit On
Imports System.IO
Imports System.IO.File

Imports Microsoft.VisualBasic.FileIO
Imports TD = OpenTDv63.ThermalDesktop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Namespace TARP
Partial Public Class SpreadObjects
    Partial Public Class SpreadDesigns

        Partial Public Class SpreadInterfaceMaterial
            Inherits SpreadDesigns

            ''' <summary>
            ''' Writes the interface material as one section. The unit strings appear once, then one
            ''' block for each entry in DateModified. Every per-date list indexed in the loop must
            ''' hold at least as many items as DateModified, because the loop bound comes from
            ''' DateModified alone.
            ''' </summary>
            Public Overloads Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                With SessionTextStream
                    .WriteLine("[SpreadInterfaceMaterial]")
                    .WriteLine("DesignElementName: " & Me.DesignElementName)
                    .WriteLine("DesignElementType: " & Me.DesignElementType)
                    .WriteLine("ThicknessUnits: " & Me.ThicknessUnits)
                    .WriteLine("HeatTransferCoefficientUnits: " & Me.HeatTransferCoefficientUnits)
                    .WriteLine("MassUnits: " & Me.MassUnits)
                    .WriteLine("CostUnits: " & Me.CostUnits)


                    ' Each index X is one dated entry. For example, with two DateModified items
                    ' the loop writes two [DateEntry] blocks, and each block takes item X from
                    ' every list.
                    For X = 0 To Me.DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & Me.DateModified(X).ToString)
                        .WriteLine("Thickness: " & Me.Thickness(X).ToString)
                        .WriteLine("HeatTransferCoefficient: " & Me.HeatTransferCoefficient(X).ToString)
                        .WriteLine("Material: " & Me.Material(X).ToString)
                        .WriteLine("Mass: " & Me.Mass(X).ToString)
                        .WriteLine("Cost: " & Me.Cost(X).ToString)
                        .WriteLine("TRL: " & Me.TRL(X).ToString)
                        ' PartNumber and SerialNumber are single values rather than lists, so the
                        ' same text repeats in every block, and on reading the last block's value
                        ' is the one kept.
                        .WriteLine("PartNumber: " & Me.PartNumber.ToString)
                        .WriteLine("SerialNumber: " & Me.SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next
                    .WriteLine("[/SpreadInterfaceMaterial]")
                End With

            End Sub

            ''' <summary>
            ''' Fills CurIF, not the instance this is called on. The loop ends at the closing tag or
            ''' at the end of the stream.
            ''' </summary>
            Public Overloads Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurIF As SpreadInterfaceMaterial)

                ' Line is checked against the closing tag by the loop condition, so it must keep
                ' the trimmed text of the last line read.
                Dim Line As String = ""
                Dim fieldName As String
                Dim fieldValue As String
                Do
                    Line = SessionTextStream.ReadLine
                    ' The end of the stream stops reading quietly, and CurIF keeps whatever was
                    ' filled so far.
                    If Line Is Nothing Then Exit Sub
                    ' Trimming lets indented or padded lines match the tags and field names
                    ' exactly.
                    Line = Line.Trim
                    ' The opening tag is consumed without setting a field.
                    If Line = "[SpreadInterfaceMaterial]" Then
                    ElseIf Line = "[/SpreadInterfaceMaterial]" Then
                        Exit Sub
                    ElseIf Line = "[DateEntry]" Then
                        fieldName = "DateEntry"
                    ElseIf Line = "[/DateEntry]" Then
                        ' "/DateEntry" matches no Case below, so the closing tag has no effect;
                        ' the next [DateEntry] starts the next slot.
                        fieldName = "/DateEntry"
                    Else
                        ' Only the first colon splits name from value, so a value such as a time
                        ' of day keeps its own colons in fieldValue.
                        fieldName = Line.Substring(0, Line.IndexOf(":")).Trim
                        fieldValue = Line.Substring(Line.IndexOf(":") + 1).Trim
                        ' Text fields and units are exempt from this check. A value that fails it
                        ' is skipped after the warning, so the field keeps its default.
                        If fieldName <> "DateEntry" AndAlso fieldName <> "DateModified" AndAlso
                        Not fieldName.Contains("Units") AndAlso
                        Not fieldName.Contains("Name") AndAlso
                        Not fieldName.Contains("Type") AndAlso
                        Not fieldName.Contains("Number") AndAlso
                        fieldName <> "HasEmbeddedPipes" AndAlso
                        fieldName <> "Coating" AndAlso
                        fieldName <> "WorkingFluid" AndAlso
                        fieldName <> "DualBore" AndAlso
                        fieldName <> "Mnemonic" AndAlso
                        fieldName <> "OuterLayer" AndAlso
                        fieldName <> "Component" AndAlso
                        fieldName <> "Material" AndAlso
                        Not fieldValue.Contains("Heater") AndAlso
                        Not fieldValue.Contains("Control") AndAlso
                        Not IsNumericPlus(fieldValue) Then
                            ' Clearing fieldName after the warning makes the Select below match
                            ' nothing, so the bad value is dropped and the slot keeps its default.
                            MsgBox("Warning: Non-Numeric (" & fieldValue & ") found for InterfaceMaterial parameter " & fieldName)
                            fieldName = ""
                        End If
                    End If
                    ' Dispatches on the field name; names with no Case, such as DesignElementType,
                    ' are read and discarded.
                    Select Case fieldName
                        ' The stored name is consumed without assignment, so CurIF keeps the name
                        ' it was given before reading.
                        Case "DesignElementName"
                        Case "ThicknessUnits"
                            CurIF.ThicknessUnits = fieldValue
                        Case "HeatTransferCoefficientUnits"
                            CurIF.HeatTransferCoefficientUnits = fieldValue
                        Case "MassUnits"
                            CurIF.MassUnits = fieldValue
                        Case "CostUnits"
                            CurIF.CostUnits = fieldValue
                        ' Appends one slot to each per-date list so they all stay the same length.
                        ' Numeric slots start as Nothing, the default of their element type,
                        ' Material starts empty, TRL starts at 9, and DateModified starts at the
                        ' current time until a DateModified line replaces it.
                        Case "DateEntry"
                            CurIF.DateModified.Add(Now)
                            CurIF.Thickness.Add(Nothing)
                            CurIF.HeatTransferCoefficient.Add(Nothing)
                            CurIF.Material.Add("")
                            CurIF.Mass.Add(Nothing)
                            CurIF.Cost.Add(Nothing)
                            CurIF.TRL.Add(9)
                            CurIF.PartNumber = ""
                            CurIF.SerialNumber = ""
                        Case "DateModified"
                            ' Thickness.Count - 1 serves as the cursor for the current entry
                            ' because every list grew together at the last [DateEntry]. For
                            ' example, after the second block opens, Thickness.Count is 2 and the
                            ' index is 1. A field line before any [DateEntry] would index -1, so
                            ' blocks must open before their fields.
                            CurIF.DateModified(CurIF.Thickness.Count - 1) = CDate(fieldValue)
                        Case "Thickness"
                            ' CSng parses the text with current culture rules, so the value should
                            ' be written and read under the same culture.
                            CurIF.Thickness(CurIF.Thickness.Count - 1) = CSng(fieldValue)
                        Case "HeatTransferCoefficient"
                            CurIF.HeatTransferCoefficient(CurIF.Thickness.Count - 1) = CSng(fieldValue)
                        Case "Material"
                            ' Material is exempt from the numeric check above, so any text is
                            ' stored as is.
                            CurIF.Material(CurIF.Thickness.Count - 1) = fieldValue
                        Case "Mass"
                            CurIF.Mass(CurIF.Thickness.Count - 1) = CSng(fieldValue)
                        Case "Cost"
                            CurIF.Cost(CurIF.Thickness.Count - 1) = CSng(fieldValue)
                        Case "TRL"
                            ' CByte only accepts values in 0 through 255; larger or negative TRL
                            ' text raises an overflow here.
                            CurIF.TRL(CurIF.Thickness.Count - 1) = CByte(fieldValue)
                        Case "PartNumber"
                            CurIF.PartNumber = fieldValue
                        Case "SerialNumber"
                            CurIF.SerialNumber = fieldValue

                    End Select
                Loop Until Line = "[/SpreadInterfaceMaterial]"

            End Sub
        End Class

        ''' <summary>
        ''' Holds a doubler or spreader design as parallel lists, with one item per dated entry,
        ''' plus unit strings that apply to every entry.
        ''' </summary>
        Class spreadDoublerOrSpreader
            Inherits SpreadDesigns

            ''' <summary>
            ''' Length, Width, Thickness and Material are indexed by entry, in step with
            ''' DateModified.
            ''' </summary>
            Public Length As New List(Of Single)
            Public Width As New List(Of Single)
            Public Thickness As New List(Of Single)
            Public Material As New List(Of String)
            Public LengthUnits As String = "m"
            Public WidthUnits As String = "m"
            ''' <summary>
            ''' ThicknessUnits has no default, unlike the other units, so it stays Nothing until it
            ''' is set or read.
            ''' </summary>
            Public ThicknessUnits As String

            ''' <summary>
            ''' Temperature limits, stability and gradient per entry, all in step with the dimension
            ''' lists above.
            ''' </summary>
            Public SurvLow As New List(Of Single)
            Public OpLow As New List(Of Single)
            Public OpHigh As New List(Of Single)
            Public SurvHigh As New List(Of Single)
            Public Stability As New List(Of Single)
            Public Gradient As New List(Of Single)
            Public PF_Qual_Low As New List(Of Single)
            Public PF_Qual_High As New List(Of Single)

            ''' <summary>
            ''' Each temperature field has its own unit string, so units can differ per field,
            ''' though all default to "C".
            ''' </summary>
            Public SurvLowUnits As String = "C"
            Public OpLowUnits As String = "C"
            Public OpHighUnits As String = "C"
            Public SurvHighUnits As String = "C"
            Public StabilityUnits As String = "C"
            Public GradientUnits As String = "C"
            Public PF_QualLowUnits As String = "C"
            Public PF_QualHighUnits As String = "C"

            ''' <summary>
            ''' Sets the type string that AssignRequirementsAndDesignElements later copies into
            ''' SpreadModel.DesignElementsType.
            ''' </summary>
            Public Sub New(ComponentName As String)
                Me.DesignElementName = ComponentName
                Me.DesignElementType = "Doubler/Spreader"
            End Sub

            ''' <summary>
            ''' Mirrors the interface material writer under the [SpreadDoubler] tag. StabilityUnits,
            ''' GradientUnits and the two PF_Qual unit strings are not written, so an instance read
            ''' back keeps their "C" defaults.
            ''' </summary>
            Public Overloads Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                With SessionTextStream
                    .WriteLine("[SpreadDoubler]")
                    .WriteLine("DesignElementName: " & Me.DesignElementName)
                    .WriteLine("DesignElementType: " & Me.DesignElementType)
                    .WriteLine("SurvLowUnits: " & Me.SurvLowUnits)
                    .WriteLine("OpLowUnits: " & Me.OpLowUnits)
                    .WriteLine("OpHighUnits: " & Me.OpHighUnits)
                    .WriteLine("SurvHighUnits: " & Me.SurvHighUnits)
                    .WriteLine("LengthUnits: " & Me.LengthUnits)
                    .WriteLine("WidthUnits: " & Me.WidthUnits)
                    .WriteLine("ThicknessUnits: " & Me.ThicknessUnits)
                    .WriteLine("MassUnits: " & Me.MassUnits)
                    .WriteLine("CostUnits: " & Me.CostUnits)


                    ' Every list indexed here needs at least DateModified.Count items; within a
                    ' block the reader does not depend on field order, only on [DateEntry] coming
                    ' first.
                    For X = 0 To Me.DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & Me.DateModified(X).ToString)
                        .WriteLine("Length: " & Me.Length(X).ToString)
                        .WriteLine("Width: " & Me.Width(X).ToString)
                        .WriteLine("Thickness: " & Me.Thickness(X).ToString)
                        .WriteLine("Material: " & Me.Material(X).ToString)
                        .WriteLine("SurvLow: " & Me.SurvLow(X).ToString)
                        .WriteLine("OpLow: " & Me.OpLow(X).ToString)
                        .WriteLine("OpHigh: " & Me.OpHigh(X).ToString)
                        .WriteLine("SurvHigh: " & Me.SurvHigh(X).ToString)
                        .WriteLine("PF_Qual_Low: " & Me.PF_Qual_Low(X).ToString)
                        .WriteLine("PF_Qual_High: " & Me.PF_Qual_High(X).ToString)
                        .WriteLine("Stability: " & Me.Stability(X).ToString)
                        .WriteLine("Gradient: " & Me.Gradient(X).ToString)
                        .WriteLine("Mass: " & Me.Mass(X).ToString)
                        .WriteLine("Cost: " & Me.Cost(X).ToString)
                        .WriteLine("TRL: " & Me.TRL(X).ToString)
                        .WriteLine("PartNumber: " & Me.PartNumber.ToString)
                        .WriteLine("SerialNumber: " & Me.SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next
                    .WriteLine("[/SpreadDoubler]")
                End With

            End Sub

            ''' <summary>
            ''' Fills CurSpr, not the instance this is called on, and stops at [/SpreadDoubler] or
            ''' at the end of the stream, like the interface material reader.
            ''' </summary>
            Public Overloads Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurSpr As spreadDoublerOrSpreader)

                Dim Line As String = ""
                Dim fieldName As String
                Dim fieldValue As String
                Do
                    Line = SessionTextStream.ReadLine
                    If Line Is Nothing Then Exit Sub
                    Line = Line.Trim
                    ' The opening tag is consumed without setting a field.
                    If Line = "[SpreadDoubler]" Then
                    ElseIf Line = "[/SpreadDoubler]" Then
                        Exit Sub
                    ElseIf Line = "[DateEntry]" Then
                        fieldName = "DateEntry"
                    ElseIf Line = "[/DateEntry]" Then
                        fieldName = "/DateEntry"
                    Else
                        ' Only the first colon splits the name from the value, as in the interface
                        ' material reader.
                        fieldName = Line.Substring(0, Line.IndexOf(":")).Trim
                        fieldValue = Line.Substring(Line.IndexOf(":") + 1).Trim
                        ' This exemption list matches the interface material reader, so text
                        ' fields such as Material and any name containing Units, Name, Type or
                        ' Number skip the numeric check.
                        If fieldName <> "DateEntry" AndAlso fieldName <> "DateModified" AndAlso
                        Not fieldName.Contains("Units") AndAlso
                        Not fieldName.Contains("Name") AndAlso
                        Not fieldName.Contains("Type") AndAlso
                        Not fieldName.Contains("Number") AndAlso
                        fieldName <> "HasEmbeddedPipes" AndAlso
                        fieldName <> "Coating" AndAlso
                        fieldName <> "WorkingFluid" AndAlso
                        fieldName <> "DualBore" AndAlso
                        fieldName <> "Mnemonic" AndAlso
                        fieldName <> "OuterLayer" AndAlso
                        fieldName <> "Component" AndAlso
                        fieldName <> "Material" AndAlso
                        Not fieldValue.Contains("Heater") AndAlso
                        Not fieldValue.Contains("Control") AndAlso
                        Not IsNumericPlus(fieldValue) Then
                            ' After the warning, the empty fieldName matches no Case below, so the
                            ' value is dropped and the slot keeps its default.
                            MsgBox("Warning: Non-Numeric (" & fieldValue & ") found for SpreaderDoubler parameter " & fieldName)
                            fieldName = ""
                        End If
                    End If
                    ' DesignElementType, StabilityUnits, GradientUnits and the PF_Qual unit names
                    ' have no Case and are discarded.
                    Select Case fieldName
                        Case "DesignElementName"
                        Case "SurvLowUnits"
                            CurSpr.SurvLowUnits = fieldValue
                        Case "OpLowUnits"
                            CurSpr.OpLowUnits = fieldValue
                        Case "OpHighUnits"
                            CurSpr.OpHighUnits = fieldValue
                        Case "SurvHighUnits"
                            CurSpr.SurvHighUnits = fieldValue
                        Case "LengthUnits"
                            CurSpr.LengthUnits = fieldValue
                        Case "WidthUnits"
                            CurSpr.WidthUnits = fieldValue
                        Case "ThicknessUnits"
                            CurSpr.ThicknessUnits = fieldValue
                        Case "MassUnits"
                            CurSpr.MassUnits = fieldValue
                        Case "CostUnits"
                            CurSpr.CostUnits = fieldValue
                        ' Adds one slot to each of the sixteen per-date lists so they stay equal
                        ' in length, with TRL defaulting to 9 and DateModified to the current
                        ' time.
                        Case "DateEntry"
                            CurSpr.DateModified.Add(Now)
                            CurSpr.SurvLow.Add(Nothing)
                            CurSpr.OpLow.Add(Nothing)
                            CurSpr.OpHigh.Add(Nothing)
                            CurSpr.SurvHigh.Add(Nothing)
                            CurSpr.PF_Qual_Low.Add(Nothing)
                            CurSpr.PF_Qual_High.Add(Nothing)
                            CurSpr.Stability.Add(Nothing)
                            CurSpr.Gradient.Add(Nothing)
                            CurSpr.Length.Add(Nothing)
                            CurSpr.Width.Add(Nothing)
                            CurSpr.Thickness.Add(Nothing)
                            CurSpr.Material.Add("")
                            CurSpr.Mass.Add(Nothing)
                            CurSpr.Cost.Add(Nothing)
                            CurSpr.TRL.Add(9)
                            CurSpr.PartNumber = ""
                            CurSpr.SerialNumber = ""
                        Case "DateModified"
                            ' SurvLow.Count - 1 is the current entry index. This holds because
                            ' SurvLow grows at each [DateEntry] exactly like the other lists.
                            CurSpr.DateModified(CurSpr.SurvLow.Count - 1) = CDate(fieldValue)
                        Case "SurvLow"
                            CurSpr.SurvLow(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "OpLow"
                            CurSpr.OpLow(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "OpHigh"
                            CurSpr.OpHigh(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "SurvHigh"
                            CurSpr.SurvHigh(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "PF_Qual_Low"
                            CurSpr.PF_Qual_Low(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "PF_Qual_High"
                            CurSpr.PF_Qual_High(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Stability"
                            CurSpr.Stability(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Gradient"
                            CurSpr.Gradient(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Length"
                            CurSpr.Length(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Width"
                            CurSpr.Width(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Thickness"
                            CurSpr.Thickness(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Material"
                            CurSpr.Material(CurSpr.SurvLow.Count - 1) = fieldValue
                        Case "Mass"
                            CurSpr.Mass(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "Cost"
                            CurSpr.Cost(CurSpr.SurvLow.Count - 1) = CSng(fieldValue)
                        Case "TRL"
                            ' TRL text must parse to a whole value from 0 to 255 for CByte to
                            ' succeed.
                            CurSpr.TRL(CurSpr.SurvLow.Count - 1) = CByte(fieldValue)
                        Case "PartNumber"
                            CurSpr.PartNumber = fieldValue
                        Case "SerialNumber"
                            CurSpr.SerialNumber = fieldValue

                    End Select
                Loop Until Line = "[/SpreadDoubler]"

            End Sub

        End Class

    End Class

    Partial Public Class SpreadModel
        ''' <summary>
        ''' Names this model; the constructor sets it, and WriteToSession writes it.
        ''' </summary>
        Public ModelName As String
        Public ModelFile As String
        Public BOLCoatingsFile As String
        Public EOLCoatingsFile As String
        Public MaterialsFile As String
        Public ArchiveFile As String
        ''' <summary>
        ''' DesignElementsName, DesignElementsType, DesignElementsHandles and DesignElementsNodes
        ''' are parallel, so index i in each refers to the same design.
        ''' </summary>
        Public DesignElementsName As New List(Of String)
        Public DesignElementsType As New List(Of String)
        ''' <summary>
        ''' Each design gets its own inner list of handle strings, so item i holds every handle tied
        ''' to design i.
        ''' </summary>
        Public DesignElementsHandles As New List(Of List(Of String))
        Public DesignElementsNodes As New List(Of List(Of String))
        ''' <summary>
        ''' RequirementsName, RequirementsHandles and RequirementsNodes are parallel in the same way
        ''' as the design lists.
        ''' </summary>
        Public RequirementsName As New List(Of String)
        Public RequirementsHandles As New List(Of List(Of String))
        Public RequirementsNodes As New List(Of List(Of String))

        Public NodeComponentDefinitions As New List(Of String)
        ''' <summary>
        ''' Holds a ThermalDesktop instance through the TD import alias.
        ''' </summary>
        Public TD As TD

        Public Sub New(InputModelName As String)
            Me.ModelName = InputModelName
        End Sub

        ''' <summary>
        ''' A missing argument is treated as an empty list. For each requirement or design, the
        ''' method adds a name and one empty inner list each for handles and nodes, which keeps the
        ''' index aligned across the parallel lists.
        ''' </summary>
        Public Sub AssignRequirementsAndDesignElements(Optional ByVal Requirements As List(Of SpreadRequirements) = Nothing,
                                                       Optional ByVal Designs As List(Of SpreadDesigns) = Nothing)

            ' The requirement names are cleared first, so each call rebuilds them from the given
            ' list.
            Me.RequirementsName.Clear()
            For Each SR As SpreadRequirements In If(Requirements, New List(Of SpreadRequirements))
                Me.RequirementsName.Add(SR.ComponentName)
                Me.RequirementsHandles.Add(New List(Of String))
                Me.RequirementsNodes.Add(New List(Of String))
            Next
            Me.DesignElementsName.Clear()
            Me.DesignElementsType.Clear()
            ' Copies each design's name and type as they stand when this method runs; later
            ' renames of a design are not reflected here.
            For Each SD As SpreadDesigns In If(Designs, New List(Of SpreadDesigns))
                Me.DesignElementsName.Add(SD.DesignElementName)
                Me.DesignElementsType.Add(SD.DesignElementType)
                Me.DesignElementsHandles.Add(New List(Of String))
                Me.DesignElementsNodes.Add(New List(Of String))
            Next

        End Sub

        ''' <summary>
        ''' Writes only the model name and the four file paths. The archive path and the requirement
        ''' and design lists are not part of this section.
        ''' </summary>
        Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

            With SessionTextStream
                .WriteLine("[SpreadModel]")
                .WriteLine("ModelName: " & Me.ModelName)
                .WriteLine("ModelFile: " & Me.ModelFile)
                .WriteLine("BOLCoatingsFile: " & Me.BOLCoatingsFile)
                .WriteLine("EOLCoatingsFile: " & Me.EOLCoatingsFile)
                .WriteLine("MaterialsFile: " & Me.MaterialsFile)
                .WriteLine("[/SpreadModel]")
            End With

        End Sub


    End Class

End Class
End Namespace
