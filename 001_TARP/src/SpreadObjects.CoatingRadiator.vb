' Reads a coating's tagged session text back into a SpreadCoating and writes a radiator's settings
' out in the same tagged layout. The text is line based: an opening and a closing tag for each
' object, "Name: value" lines for settings that apply to the whole object, and [DateEntry] ...
' [/DateEntry] blocks that each hold one history entry. Each per-entry value lives in a parallel
' list with one element per block, so all lists grow together and are read and written at a shared
' index. The reader appends a fresh element to every coating list on [DateEntry] and fills that
' last element from the lines that follow, while the radiator writer walks its lists by index up
' to the count of DateModified.
Option Strict Off
Option Explicit On
Imports System.IO

Namespace TARP
Partial Public Class SpreadObjects

    Partial Public Class SpreadDesigns

        Partial Public Class SpreadCoating
            Inherits SpreadDesigns

            ''' <summary>
            ''' Consumes lines from the caller's reader, so the stream is left just after
            ''' [/SpreadCoating], or at its end, for the caller to continue from. Values are stored
            ''' into CurCoating, not into the instance the method is called on.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, CurCoating As SpreadCoating)
                Dim readval As String
                Dim Param As String
                Dim Value As String

                'read the coating from the session file
                Do
                    ' The loop ends at the closing [/SpreadCoating] tag or at the end of the
                    ' stream.
                    readval = SessionTextStream.ReadLine
                    If readval Is Nothing Then Exit Sub
                    ' Trimming lets indented or padded lines still match the tags exactly.
                    readval = readval.Trim
                    If readval = "[SpreadCoating]" Then
                        'start of the coating definition
                    ElseIf readval = "[/SpreadCoating]" Then
                        Exit Sub 'the end of the coating definition was reached (quietly exit)
                    ElseIf readval = "[DateEntry]" Then
                        Param = "DateEntry"
                    ElseIf readval = "[/DateEntry]" Then
                        ' "/DateEntry" matches no Case below, so the closing tag changes nothing,
                        ' and any field line after it still writes to the last entry.
                        Param = "/DateEntry"
                    Else
                        ' Splits at the first colon only, so a value that itself contains colons
                        ' stays whole; "DateModified: 10:15:00" gives Param "DateModified" and
                        ' Value "10:15:00".
                        Param = readval.Substring(0, readval.IndexOf(":")).Trim
                        Value = readval.Substring(readval.IndexOf(":") + 1).Trim

                        ' Text-valued parameters are exempt from the numeric check. A value that
                        ' fails it is skipped after the warning, so the field keeps its default.
                        If Param <> "DateEntry" AndAlso
                                Param <> "DateModified" AndAlso
                                Param.Contains("Units") = False AndAlso
                                Param.Contains("Name") = False AndAlso
                                Param.Contains("Type") = False AndAlso
                                Param.Contains("Number") = False AndAlso
                                Param <> "HasEmbeddedPipes" AndAlso
                                Param <> "Coating" AndAlso
                                Param <> "WorkingFluid" AndAlso
                                Param <> "DualBore" AndAlso
                                Param <> "Mnemonic" AndAlso
                                Param <> "OuterLayer" AndAlso
                                Param <> "Component" AndAlso
                                Param <> "Material" AndAlso
                                Value.Contains("Heater") = False AndAlso
                                Value.Contains("Control") = False Then
                            ' IsNumericPlus decides what counts as numeric here; clearing Param
                            ' makes the Select Case below match nothing, and the loop goes on with
                            ' the next line instead of stopping.
                            If IsNumericPlus(Value) = False Then
                                MsgBox("Warning: Non-Numeric (" & Value & ") found for Coating parameter " & Param)
                                Param = ""
                            End If
                        End If
                    End If

                    ' With Option Strict Off, the string Value is converted implicitly to each
                    ' list's element type when it is assigned.
                    Select Case Param
                        ' Units settings apply to the whole coating, so they overwrite a single
                        ' string rather than an element of an entry.
                        Case "MassUnits"
                            CurCoating.MassUnits = Value
                        Case "CostUnits"
                            CurCoating.CostUnits = Value
                        ' Starts a new history entry: every per-entry list gets exactly one
                        ' element, so all lists keep the same length and the new element becomes
                        ' the target of the lines that follow. Defaults are zero, except TRL,
                        ' which starts at 9, and DateModified, which starts at the current time
                        ' until a DateModified line overwrites it. PartNumber and SerialNumber are
                        ' single values, so they are cleared at each entry.
                        Case "DateEntry"
                            CurCoating.DateModified.Add(Now)
                            CurCoating.BOL_Sol_Absorptivity.Add(0)
                            CurCoating.BOL_Sol_Transmissivity.Add(0)
                            CurCoating.BOL_Sol_PercentSpecularReflection.Add(0)
                            CurCoating.BOL_Sol_PercentSpecularTransmission.Add(0)
                            CurCoating.BOL_IR_Emissivity.Add(0)
                            CurCoating.BOL_IR_Transmissivity.Add(0)
                            CurCoating.BOL_IR_PercentSpecularReflection.Add(0)
                            CurCoating.BOL_IR_PercentSpecularTransmission.Add(0)
                            CurCoating.EOL_Sol_Absorptivity.Add(0)
                            CurCoating.EOL_Sol_Transmissivity.Add(0)
                            CurCoating.EOL_Sol_PercentSpecularReflection.Add(0)
                            CurCoating.EOL_Sol_PercentSpecularTransmission.Add(0)
                            CurCoating.EOL_IR_Emissivity.Add(0)
                            CurCoating.EOL_IR_Transmissivity.Add(0)
                            CurCoating.EOL_IR_PercentSpecularReflection.Add(0)
                            CurCoating.EOL_IR_PercentSpecularTransmission.Add(0)
                            CurCoating.Mass.Add(0)
                            CurCoating.Cost.Add(0)
                            CurCoating.TRL.Add(9)
                            CurCoating.PartNumber = ""
                            CurCoating.SerialNumber = ""
                        Case "DateModified"
                            ' BOL_Sol_Absorptivity.Count - 1 serves as the current entry index for
                            ' every list because all of them grew together at the last
                            ' [DateEntry]. After the second [DateEntry], for example, Count is 2
                            ' and each following value lands at index 1. Field lines must
                            ' therefore come after a [DateEntry] tag, since before it there is no
                            ' element at that index.
                            CurCoating.DateModified(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_Solar_Absorptivity"
                            CurCoating.BOL_Sol_Absorptivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_Solar_Absorptivity"
                            CurCoating.EOL_Sol_Absorptivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_Solar_Transmissivity"
                            CurCoating.BOL_Sol_Transmissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_Solar_Transmissivity"
                            CurCoating.EOL_Sol_Transmissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_Solar_PercentSpecularReflection"
                            CurCoating.BOL_Sol_PercentSpecularReflection(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_Solar_PercentSpecularReflection"
                            CurCoating.EOL_Sol_PercentSpecularReflection(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_Solar_PercentSpecularTransmission"
                            CurCoating.BOL_Sol_PercentSpecularTransmission(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_Solar_PercentSpecularTransmission"
                            CurCoating.EOL_Sol_PercentSpecularTransmission(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_IR_Emissivity"
                            CurCoating.BOL_IR_Emissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_IR_Emissivity"
                            CurCoating.EOL_IR_Emissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_IR_Transmissivity"
                            CurCoating.BOL_IR_Transmissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_IR_Transmissivity"
                            CurCoating.EOL_IR_Transmissivity(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_IR_PercentSpecularReflection"
                            CurCoating.BOL_IR_PercentSpecularReflection(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_IR_PercentSpecularReflection"
                            CurCoating.EOL_IR_PercentSpecularReflection(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "BOL_IR_PercentSpecularTransmission"
                            CurCoating.BOL_IR_PercentSpecularTransmission(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "EOL_IR_PercentSpecularTransmission"
                            CurCoating.EOL_IR_PercentSpecularTransmission(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "Mass"
                            CurCoating.Mass(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        Case "Cost"
                            CurCoating.Cost(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                        ' Overwrites the default of 9 that [DateEntry] put in place for this
                        ' entry.
                        Case "TRL"
                            CurCoating.TRL(CurCoating.BOL_Sol_Absorptivity.Count - 1) = Value
                    End Select
                Loop
            End Sub

        End Class


        Partial Public Class SpreadRadiator
            Inherits SpreadDesigns
            ''' <summary>
            ''' Each List field holds one element per history entry, parallel to the lists
            ''' WriteToSession also reads, such as DateModified, Mass, Cost and TRL; the same index
            ''' in every list belongs to the same entry.
            ''' </summary>
            Public Coating As New List(Of String)
            Public Area As New List(Of Single)
            ''' <summary>
            ''' Unit strings are kept once per radiator, not per entry, and default to metric and
            ''' Celsius text.
            ''' </summary>
            Public AreaUnits As String = "m2"
            Public HasEmbeddedHeatPipes As Boolean = False
            Public SurvLow As New List(Of Single)
            Public OpLow As New List(Of Single)
            Public OpHigh As New List(Of Single)
            Public SurvHigh As New List(Of Single)
            Public Stability As New List(Of Single)
            Public Gradient As New List(Of Single)
            Public PF_Qual_Low As New List(Of Single)
            Public PF_Qual_High As New List(Of Single)
            Public SurvLowUnits As String = "C"
            Public OpLowUnits As String = "C"
            Public OpHighUnits As String = "C"
            Public SurvHighUnits As String = "C"
            Public StabilityUnits As String = "C/min"
            Public GradientUnits As String = "C"
            Public PF_QualLowUnits As String = "C"
            Public PF_QualHighUnits As String = "C"

            ''' <summary>
            ''' Stores the given name and fixes the type text to "Radiator", which WriteToSession
            ''' writes out as DesignElementType.
            ''' </summary>
            Public Sub New(ComponentName As String)
                DesignElementName = ComponentName
                DesignElementType = "Radiator"
            End Sub

            ''' <summary>
            ''' Writes one [SpreadRadiator] block in the tag-and-colon layout that ReadFromSession
            ''' splits at the first colon. DateModified.Count sets how many [DateEntry] blocks are
            ''' written, so every other per-entry list must hold at least that many elements, in the
            ''' same order.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                Dim CurLine As Integer
                With SessionTextStream
                    .WriteLine("[SpreadRadiator]")
                    .WriteLine("DesignElementName: " & DesignElementName)
                    .WriteLine("DesignElementType: " & DesignElementType)
                    ' The key is HasEmbeddedPipes rather than the field name, and the value is the
                    ' Boolean's text, True or False, a key the coating reader exempts from its
                    ' numeric check.
                    .WriteLine("HasEmbeddedPipes: " & HasEmbeddedHeatPipes.ToString)

                    .WriteLine("SurvLowUnits: " & SurvLowUnits)
                    .WriteLine("OpLowUnits: " & OpLowUnits)
                    .WriteLine("OpHighUnits: " & OpHighUnits)
                    .WriteLine("SurvHighUnits: " & SurvHighUnits)
                    .WriteLine("StabilityUnits: " & StabilityUnits)
                    .WriteLine("GradientUnits: " & GradientUnits)

                    .WriteLine("AreaUnits: " & AreaUnits)

                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)

                    ' One block per history entry; with two dates, CurLine runs 0 and 1 and two
                    ' blocks are written.
                    For CurLine = 0 To DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & DateModified(CurLine).ToString)

                        .WriteLine("SurvLow: " & SurvLow(CurLine).ToString)
                        .WriteLine("OpLow: " & OpLow(CurLine).ToString)
                        .WriteLine("OpHigh: " & OpHigh(CurLine).ToString)
                        .WriteLine("SurvHigh: " & SurvHigh(CurLine).ToString)
                        .WriteLine("PF_Qual_Low: " & PF_Qual_Low(CurLine).ToString)
                        .WriteLine("PF_Qual_High: " & PF_Qual_High(CurLine).ToString)

                        .WriteLine("Stability: " & Stability(CurLine).ToString)
                        .WriteLine("Gradient: " & Gradient(CurLine).ToString)
                        .WriteLine("Area: " & Area(CurLine).ToString)
                        ' Coating holds text for each entry, and its key is also exempt from the
                        ' reader's numeric check.
                        .WriteLine("Coating: " & Coating(CurLine).ToString)
                        .WriteLine("Mass: " & Mass(CurLine).ToString)
                        .WriteLine("Cost: " & Cost(CurLine).ToString)
                        .WriteLine("TRL: " & TRL(CurLine).ToString)
                        ' PartNumber and SerialNumber are single values, so every block repeats
                        ' the same text.
                        .WriteLine("PartNumber: " & PartNumber.ToString)
                        .WriteLine("SerialNumber: " & SerialNumber.ToString)

                        .WriteLine("[/DateEntry]")
                    Next CurLine

                    ' The closing tag ends the object; ReadFromSession stops at its own matching
                    ' closing tag in the same way, which leaves the stream at the next object.
                    .WriteLine("[/SpreadRadiator]")
                End With
            End Sub
        End Class
    End Class
End Class
End Namespace
