' Stores per-date design points for a component's requirements and for coating design elements,
' and writes them to or reads them from a session text stream as tagged blocks. Each numeric
' property is a list, and index i across every list together with DateModified(i) makes up one
' design point. SpreadRequirements writes a [SpreadRequirement] block: its unit lines come first,
' then one [DateEntry] section per date. ReadFromSession parses that layout back by opening a
' zero-filled entry at each [DateEntry] tag and filling it from the key: value lines that follow.
' SpreadDesigns is a base class whose To functions cast an instance to a derived design type.
' SpreadCoating, nested inside it, adds optical property lists and writes its own block.
Option Strict Off
Option Explicit On

Imports System.IO
Namespace TARP
Partial Public Class SpreadObjects
    'Interfaces with multiple design points - one for each date stamp
    'Use lists instead of arrays





    Public Class SpreadRequirements


        Public ComponentName As String

        Public PartNumber As String
        Public SerialNumber As String

        ''' <summary>
        ''' One timestamp per design point; its Count sets how many [DateEntry] sections
        ''' WriteToSession emits.
        ''' </summary>
        Public DateModified As New List(Of DateTime)


        ''' <summary>
        ''' These lists run in parallel with DateModified: item i of each belongs to the same design
        ''' point.
        ''' </summary>
        Public SurvLow As New List(Of Single)
        Public OpLow As New List(Of Single)
        Public OpHigh As New List(Of Single)
        Public SurvHigh As New List(Of Single)
        Public Stability As New List(Of Single)
        Public Gradient As New List(Of Single)
        Public CBE_Dissipation As New List(Of Single)
        Public MEV_Dissipation As New List(Of Single)
        Public PF_Qual_Low As New List(Of Single)
        Public PF_Qual_High As New List(Of Single)
        Public Mass As New List(Of Single)
        Public Cost As New List(Of Single)
        Public TRL As New List(Of Byte)

        ''' <summary>
        ''' Default unit labels; a session file's unit lines overwrite them on read.
        ''' </summary>
        Public SurvLowUnits As String = "C"
        Public OpLowUnits As String = "C"
        Public OpHighUnits As String = "C"
        Public SurvHighUnits As String = "C"
        Public StabilityUnits As String = "C"
        Public GradientUnits As String = "C"
        Public CBE_DissipationUnits As String = "W"
        Public MEV_DissipationUnits As String = "W"
        Public PF_QualLowUnits As String = "C"
        Public PF_QualHighUnits As String = "C"
        Public MassUnits As String = "kg"
        Public CostUnits As String = "$"

        ''' <summary>
        ''' Only the name is set, so the lists start empty and a fresh object writes no [DateEntry]
        ''' sections.
        ''' </summary>
        Public Sub New(ByVal CompName As String)

            ComponentName = CompName

        End Sub

        ''' <summary>
        ''' Every list is indexed by the same ix as DateModified, so each must hold at least
        ''' DateModified.Count items or the indexer throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

            With SessionTextStream
                .WriteLine("[SpreadRequirement]")

                .WriteLine("ComponentName: " & ComponentName)


                ' Only eight unit fields are written; ReadFromSession has cases for exactly these
                ' eight, so the dissipation and PF_Qual units keep their defaults after a round
                ' trip.
                .WriteLine("SurvLowUnits: " & SurvLowUnits)
                .WriteLine("OpLowUnits: " & OpLowUnits)
                .WriteLine("OpHighUnits: " & OpHighUnits)
                .WriteLine("SurvHighUnits: " & SurvHighUnits)
                .WriteLine("StabilityUnits: " & StabilityUnits)
                .WriteLine("GradientUnits: " & GradientUnits)
                .WriteLine("MassUnits: " & MassUnits)
                .WriteLine("CostUnits: " & CostUnits)

                Dim ix As Integer
                For ix = 0 To DateModified.Count - 1
                    .WriteLine("[DateEntry]")
                    .WriteLine("DateModified: " & DateModified(ix).ToString)

                    ' Single.ToString uses the current culture, and the implicit string
                    ' conversions in ReadFromSession do too, so values read back as written only
                    ' under the same culture settings.
                    .WriteLine("SurvLow: " & SurvLow(ix).ToString)
                    .WriteLine("OpLow: " & OpLow(ix).ToString)
                    .WriteLine("OpHigh: " & OpHigh(ix).ToString)
                    .WriteLine("SurvHigh: " & SurvHigh(ix).ToString)
                    .WriteLine("PF_Qual_Low: " & PF_Qual_Low(ix).ToString)
                    .WriteLine("PF_Qual_High: " & PF_Qual_High(ix).ToString)

                    .WriteLine("Stability: " & Stability(ix).ToString)
                    .WriteLine("Gradient: " & Gradient(ix).ToString)
                    .WriteLine("CBE_Dissipation: " & CBE_Dissipation(ix).ToString)
                    .WriteLine("MEV_Dissipation: " & MEV_Dissipation(ix).ToString)

                    .WriteLine("Mass: " & Mass(ix).ToString)
                    .WriteLine("Cost: " & Cost(ix).ToString)
                    .WriteLine("TRL: " & TRL(ix).ToString)
                    .WriteLine("[/DateEntry]")

                Next ix
                .WriteLine("[/SpreadRequirement]")

            End With


        End Sub

        ''' <summary>
        ''' Results go into CurReqmt rather than Me, and values are appended to its lists. Reading
        ''' into an object that already has entries adds the new ones after the existing ones.
        ''' </summary>
        Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, CurReqmt As SpreadRequirements)

            Dim Line As String

            Dim attribName As String
            Dim attribValue As String

            Do
                Line = SessionTextStream.ReadLine
                ' End of stream ends the loop, so a block with no closing tag still keeps
                ' everything read up to that point.
                If Line Is Nothing Then Exit Do
                Line = Line.Trim

                If Line = "[SpreadRequirement]" Then

                ElseIf Line = "[/SpreadRequirement]" Then
                    ' Stopping at the closing tag leaves the stream just after this block, ready
                    ' for the caller to read the next one.
                    Exit Do

                ElseIf Line = "[DateEntry]" Then
                    ' Tag lines set attribName directly and skip the key: value split, because
                    ' they contain no colon.
                    attribName = "DateEntry"

                ElseIf Line = "[/DateEntry]" Then
                    attribName = "/DateEntry"

                Else
                    ' Every non-tag line must contain a colon. Without one, IndexOf returns -1 and
                    ' Substring(0, -1) throws, and a blank line is no exception to this.
                    attribName = Line.Substring(0, Line.IndexOf(":")).Trim
                    attribValue = Line.Substring(Line.IndexOf(":") + 1).Trim
                    ' A line passes when its name is one of the listed text keys, its name
                    ' contains Units, Name, Type or Number, its value contains Heater or Control,
                    ' or Common.IsNumericPlus accepts the value.
                    If Not attribName = "DateEntry" AndAlso Not attribName = "DateModified" AndAlso
                        Not attribName.Contains("Units") AndAlso
                        Not attribName.Contains("Name") AndAlso
                        Not attribName.Contains("Type") AndAlso
                        Not attribName.Contains("Number") AndAlso
                        Not attribName = "HasEmbeddedPipes" AndAlso
                        Not attribName = "Coating" AndAlso
                        Not attribName = "WorkingFluid" AndAlso
                        Not attribName = "DualBore" AndAlso
                        Not attribName = "Mnemonic" AndAlso
                        Not attribName = "OuterLayer" AndAlso
                        Not attribName = "Component" AndAlso
                        Not attribName = "Material" AndAlso
                        Not attribValue.Contains("Heater") AndAlso
                        Not attribValue.Contains("Control") AndAlso
                        Not Common.IsNumericPlus(attribValue) Then
                        ' The warning skips the line, so the field keeps its current value.
                        MsgBox("Warning: Non-Numeric (" & attribValue & ") found for Requirements parameter " & attribName)
                        attribName = ""
                    End If

                End If

                ' An emptied or unknown attribName matches no case, so lines such as ComponentName
                ' are read but not stored.
                Select Case attribName
                    Case "SurvLowUnits" : CurReqmt.SurvLowUnits = attribValue
                    Case "OpLowUnits" : CurReqmt.OpLowUnits = attribValue
                    Case "OpHighUnits" : CurReqmt.OpHighUnits = attribValue
                    Case "SurvHighUnits" : CurReqmt.SurvHighUnits = attribValue
                    Case "StabilityUnits" : CurReqmt.StabilityUnits = attribValue
                    Case "GradientUnits" : CurReqmt.GradientUnits = attribValue
                    Case "MassUnits" : CurReqmt.MassUnits = attribValue
                    Case "CostUnits" : CurReqmt.CostUnits = attribValue
                    Case "DateEntry"

                        ' Now is only a placeholder; the DateModified line inside the entry
                        ' replaces it.
                        CurReqmt.DateModified.Add(Now)

                        ' Every list grows by one item here, so later lines can address the new
                        ' design point as SurvLow.Count - 1. For example, on an empty object the
                        ' first [DateEntry] gives Count 1 and "SurvLow: -20" sets index 0. A
                        ' second entry then writes to index 1.
                        CurReqmt.SurvLow.Add(0)
                        CurReqmt.OpLow.Add(0)
                        CurReqmt.OpHigh.Add(0)
                        CurReqmt.SurvHigh.Add(0)
                        CurReqmt.PF_Qual_Low.Add(0)
                        CurReqmt.PF_Qual_High.Add(0)

                        CurReqmt.Stability.Add(0)
                        CurReqmt.Gradient.Add(0)
                        CurReqmt.CBE_Dissipation.Add(0)
                        CurReqmt.MEV_Dissipation.Add(0)

                        CurReqmt.Mass.Add(0)
                        CurReqmt.Cost.Add(0)
                        ' TRL starts at 9 rather than 0 when the entry omits a TRL line.
                        CurReqmt.TRL.Add(9)

                    ' Option Strict Off lets the string attribValue be assigned to DateTime and
                    ' Single items through implicit conversion, which throws InvalidCastException
                    ' for text it cannot convert. A value line that arrives before any [DateEntry]
                    ' uses index -1 and throws.
                    Case "DateModified" : CurReqmt.DateModified(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "SurvLow" : CurReqmt.SurvLow(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "OpLow" : CurReqmt.OpLow(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "OpHigh" : CurReqmt.OpHigh(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "SurvHigh" : CurReqmt.SurvHigh(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "PF_Qual_Low" : CurReqmt.PF_Qual_Low(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "PF_Qual_High" : CurReqmt.PF_Qual_High(CurReqmt.SurvLow.Count - 1) = attribValue

                    Case "Stability" : CurReqmt.Stability(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "Gradient" : CurReqmt.Gradient(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "CBE_Dissipation" : CurReqmt.CBE_Dissipation(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "MEV_Dissipation" : CurReqmt.MEV_Dissipation(CurReqmt.SurvLow.Count - 1) = attribValue

                    Case "Mass" : CurReqmt.Mass(CurReqmt.SurvLow.Count - 1) = attribValue
                    Case "Cost" : CurReqmt.Cost(CurReqmt.SurvLow.Count - 1) = attribValue
                    ' CByte throws OverflowException for values outside 0 to 255 and rounds
                    ' fractional values.
                    Case "TRL" : CurReqmt.TRL(CurReqmt.SurvLow.Count - 1) = CByte(attribValue)

                End Select

            Loop

        End Sub

    End Class


    Partial Public Class SpreadDesigns

        ''' <summary>
        ''' Base for design elements: the name and type are fixed strings, while mass, cost and TRL
        ''' are kept per date like the requirement lists.
        ''' </summary>
        Public DesignElementName As String = ""
        Public DesignElementType As String = ""

        Public DateModified As New List(Of DateTime)

        Public Mass As New List(Of Single)
        Public Cost As New List(Of Single)
        Public TRL As New List(Of Byte)

        ''' <summary>
        ''' Part and serial numbers are single values shared by all design points.
        ''' </summary>
        Public PartNumber As String = ""
        Public SerialNumber As String = ""

        Public MassUnits As String = "kg"
        Public CostUnits As String = "$"

        ''' <summary>
        ''' This version has an empty body, and it is not Overridable. A call through a
        ''' SpreadDesigns reference therefore runs this method even when the object is a
        ''' SpreadCoating.
        ''' </summary>
        Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

        End Sub

        Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader)

        End Sub

        ''' <summary>
        ''' CType on Me succeeds only when the object's runtime type is SpreadCoating or derives
        ''' from it; otherwise it throws InvalidCastException. The other To functions follow the
        ''' same rule for their own types.
        ''' </summary>
        Public Function ToCoating() As SpreadCoating
            Return CType(Me, SpreadCoating)
        End Function

        Public Function ToHeatpipe() As SpreadHeatPipe
            Return CType(Me, SpreadHeatPipe)
        End Function

        Public Function ToRadiator() As SpreadRadiator
            Return CType(Me, SpreadRadiator)
        End Function

        Public Function ToHeaterBus() As SpreadHeaterBus
            Return CType(Me, SpreadHeaterBus)
        End Function

        Public Function ToHeater() As SpreadHeater
            Return CType(Me, SpreadHeater)
        End Function

        Public Function ToSensor() As SpreadSensor
            Return CType(Me, SpreadSensor)
        End Function

        Public Function ToInsulation() As SpreadInsulation
            Return CType(Me, SpreadInsulation)
        End Function

        Public Function ToInterfaceMaterial() As SpreadInterfaceMaterial
            Return CType(Me, SpreadInterfaceMaterial)
        End Function

        Public Function ToDoublerOrSpreader() As spreadDoublerOrSpreader
            Return CType(Me, spreadDoublerOrSpreader)
        End Function

        Partial Public Class SpreadCoating
            Inherits SpreadDesigns

            ''' <summary>
            ''' BOL and EOL pairs hold beginning-of-life and end-of-life values, one per design
            ''' point and indexed in step with DateModified.
            ''' </summary>
            Public BOL_Sol_Absorptivity As New List(Of Single)
            Public EOL_Sol_Absorptivity As New List(Of Single)

            Public BOL_Sol_Transmissivity As New List(Of Single)
            Public EOL_Sol_Transmissivity As New List(Of Single)

            Public BOL_Sol_PercentSpecularReflection As New List(Of Single)
            Public EOL_Sol_PercentSpecularReflection As New List(Of Single)

            Public BOL_Sol_PercentSpecularTransmission As New List(Of Single)
            Public EOL_Sol_PercentSpecularTransmission As New List(Of Single)

            Public BOL_IR_Emissivity As New List(Of Single)
            Public EOL_IR_Emissivity As New List(Of Single)
            Public BOL_IR_Transmissivity As New List(Of Single)
            Public EOL_IR_Transmissivity As New List(Of Single)

            Public BOL_IR_PercentSpecularReflection As New List(Of Single)
            Public EOL_IR_PercentSpecularReflection As New List(Of Single)
            Public BOL_IR_PercentSpecularTransmission As New List(Of Single)
            Public EOL_IR_PercentSpecularTransmission As New List(Of Single)

            ''' <summary>
            ''' The type string is fixed to "Coating", and the name goes into DesignElementName
            ''' inherited from SpreadDesigns.
            ''' </summary>
            Public Sub New(ComponentName As String)

                DesignElementName = ComponentName
                DesignElementType = "Coating"
            End Sub

            ''' <summary>
            ''' Hides the base WriteToSession rather than overriding it, so this block is written
            ''' only when the call is made through a SpreadCoating reference.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                With SessionTextStream
                    .WriteLine("[SpreadCoating]")
                    .WriteLine("DesignElementName: " & DesignElementName)
                    .WriteLine("DesignElementType: " & DesignElementType)
                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)

                    Dim ix As Integer
                    ' As in SpreadRequirements, each optical list, Mass, Cost and TRL must have at
                    ' least DateModified.Count items.
                    For ix = 0 To DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & DateModified(ix).ToString)
                        ' The written keys use "Solar" where the field names use "Sol", so any
                        ' reader must match these key spellings rather than the field names.
                        .WriteLine("BOL_Solar_Absorptivity: " & BOL_Sol_Absorptivity(ix).ToString)
                        .WriteLine("EOL_Solar_Absorptivity: " & EOL_Sol_Absorptivity(ix).ToString)
                        .WriteLine("BOL_Solar_Transmissivity: " & BOL_Sol_Transmissivity(ix).ToString)
                        .WriteLine("EOL_Solar_Transmissivity: " & EOL_Sol_Transmissivity(ix).ToString)
                        .WriteLine("BOL_Solar_PercentSpecularReflection: " & BOL_Sol_PercentSpecularReflection(ix).ToString)
                        .WriteLine("EOL_Solar_PercentSpecularReflection: " & EOL_Sol_PercentSpecularReflection(ix).ToString)
                        .WriteLine("BOL_Solar_PercentSpecularTransmission: " & BOL_Sol_PercentSpecularTransmission(ix).ToString)
                        .WriteLine("EOL_Solar_PercentSpecularTransmission: " & EOL_Sol_PercentSpecularTransmission(ix).ToString)

                        .WriteLine("BOL_IR_Emissivity: " & BOL_IR_Emissivity(ix).ToString)
                        .WriteLine("EOL_IR_Emissivity: " & EOL_IR_Emissivity(ix).ToString)
                        .WriteLine("BOL_IR_Transmissivity: " & BOL_IR_Transmissivity(ix).ToString)
                        .WriteLine("EOL_IR_Transmissivity: " & EOL_IR_Transmissivity(ix).ToString)
                        .WriteLine("BOL_IR_PercentSpecularReflection: " & BOL_IR_PercentSpecularReflection(ix).ToString)
                        .WriteLine("EOL_IR_PercentSpecularReflection: " & EOL_IR_PercentSpecularReflection(ix).ToString)
                        .WriteLine("BOL_IR_PercentSpecularTransmission: " & BOL_IR_PercentSpecularTransmission(ix).ToString)
                        .WriteLine("EOL_IR_PercentSpecularTransmission: " & EOL_IR_PercentSpecularTransmission(ix).ToString)

                        .WriteLine("Mass: " & Mass(ix).ToString)
                        .WriteLine("Cost: " & Cost(ix).ToString)
                        .WriteLine("TRL: " & TRL(ix).ToString)

                        ' PartNumber and SerialNumber are single strings, so the same values are
                        ' repeated in every [DateEntry] section.
                        .WriteLine("PartNumber: " & PartNumber.ToString)
                        .WriteLine("SerialNumber: " & SerialNumber.ToString)

                        .WriteLine("[/DateEntry]")

                    Next ix
                    .WriteLine("[/SpreadCoating]")

                End With


            End Sub

        End Class

    End Class


End Class
End Namespace
