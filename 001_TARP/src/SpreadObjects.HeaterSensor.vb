' Heater and sensor design records are kept as parallel lists, with one item per dated entry, and
' move to and from a plain-text session stream. The text has a bracketed section tag, then "Name:
' value" lines, with each dated entry wrapped in [DateEntry] and [/DateEntry]. The heater reader
' opens a new default record at each [DateEntry] and writes later fields into the last record. The
' sensor writer emits the same layout: unit labels once, then one block per index of DateModified.
Namespace TARP
Partial Public Class SpreadObjects
    Partial Public Class SpreadDesigns
        Partial Public Class SpreadHeater
            Inherits SpreadObjects.SpreadDesigns

            ''' <summary>
            ''' Lines are read one at a time from the caller's reader into CurHtr, not into Me.
            ''' Reading stops at end of stream or just after [/SpreadHeater], so the caller can go
            ''' on reading from where the heater section ends.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As IO.StreamReader, ByVal CurHtr As SpreadObjects.SpreadDesigns.SpreadHeater)
                Dim Line As String
                Dim Entry As String, Value As String
                Do
                    Line = SessionTextStream.ReadLine
                    ' End of stream ends the read without an error, even if no closing tag was
                    ' seen.
                    If Line Is Nothing Then Return
                    Line = Line.Trim
                    ' The opening tag sets nothing, so Entry keeps whatever it held before.
                    If Line = "[SpreadHeater]" Then
                        'do nothing
                    ElseIf Line = "[/SpreadHeater]" Then
                        Return
                    ElseIf Line = "[DateEntry]" Then
                        Entry = "DateEntry"
                    ElseIf Line = "[/DateEntry]" Then
                        ' "/DateEntry" matches no case below, so the closing tag assigns nothing.
                        Entry = "/DateEntry"
                    Else
                        ' Every other line must contain a colon. Without one, IndexOf gives -1 and
                        ' Substring(0, -1) throws. The split is at the first colon, so "Mnemonic:
                        ' A:B" gives Entry "Mnemonic" and Value "A:B".
                        Entry = Line.Substring(0, Line.IndexOf(":")).Trim
                        Value = Line.Substring(Line.IndexOf(":") + 1).Trim
                        ' The check only warns. Reading continues, and the Select below still
                        ' assigns the value. Entries for units, names, types, numbers and listed
                        ' text fields are exempt, as are values containing "Heater" or "Control".
                        If Entry <> "DateEntry" AndAlso Entry <> "DateModified" AndAlso Not Entry.Contains("Units") AndAlso Not Entry.Contains("Name") AndAlso Not Entry.Contains("Type") AndAlso Not Entry.Contains("Number") AndAlso Entry <> "HasEmbeddedPipes" AndAlso Entry <> "Coating" AndAlso Entry <> "WorkingFluid" AndAlso Entry <> "DualBore" AndAlso Entry <> "Mnemonic" AndAlso Entry <> "OuterLayer" AndAlso Entry <> "Component" AndAlso Entry <> "Material" AndAlso Not Value.Contains("Heater") AndAlso Not Value.Contains("Control") AndAlso Not Common.IsNumericPlus(Value) Then
                            MsgBox("Warning: Non-Numeric (" & Value & ") found for Heater parameter " & Entry)
                        End If
                    End If
                    ' Each field goes into the last record, at index HeaterBus.Count - 1. With
                    ' three records read, a "Width" line sets Width(2). A field line before the
                    ' first [DateEntry] gives index -1.
                    Select Case Entry
                        Case "DesignElementName"
                            'do nothing
                        Case "MassUnits"
                            CurHtr.MassUnits = Value
                        Case "CostUnits"
                            CurHtr.CostUnits = Value
                        Case "DateEntry"
                            ' One default is appended to every per-record list, so all lists stay
                            ' the same length and share the index HeaterBus.Count - 1.
                            ' DateModified starts as the current time and is replaced if a
                            ' DateModified line follows.
                            CurHtr.DateModified.Add(Now())
                            CurHtr.HeaterBus.Add("")
                            CurHtr.HeaterDesignation.Add("")
                            CurHtr.HeaterType.Add(SpreadObjects.HeaterType.SingleTrace_ThinFilm)
                            CurHtr.Width.Add(0)
                            CurHtr.Length.Add(0)
                            CurHtr.ResistanceInOhms.Add(0)

                            CurHtr.ControlMethod.Add(HeaterControlMethod.MechanicalThermostat)
                            CurHtr.ControlRedundancy.Add(HeaterRedundancy.SingleString)
                            CurHtr.SetPointHighP.Add(0)
                            CurHtr.SetPointLowP.Add(0)
                            CurHtr.SetPointHighR.Add(0)
                            CurHtr.SetPointLowR.Add(0)
                            CurHtr.P_Gain.Add(0)
                            CurHtr.I_Gain.Add(0)
                            CurHtr.D_Gain.Add(0)

                            CurHtr.Mass.Add(0)
                            CurHtr.Cost.Add(0)
                            ' A new record starts at TRL 9 unless a TRL line overrides it.
                            CurHtr.TRL.Add(9)
                            ' PartNumber and SerialNumber are single values, not lists. They are
                            ' cleared at every [DateEntry], so only the values given in the last
                            ' entry remain.
                            CurHtr.PartNumber = ""
                            CurHtr.SerialNumber = ""
                        Case "DateModified"
                            ' DateModified is indexed by the HeaterBus count, which depends on
                            ' both lists having grown together at [DateEntry].
                            CurHtr.DateModified(CurHtr.HeaterBus.Count - 1) = Value
                        Case "HeaterBus"
                            CurHtr.HeaterBus(CurHtr.HeaterBus.Count - 1) = Value
                        Case "HeaterDesignation"
                            CurHtr.HeaterDesignation(CurHtr.HeaterBus.Count - 1) = Value
                        Case "HeaterType"
                            ' CInt needs integer text. "HeaterType: 2" stores the enum member
                            ' whose value is 2.
                            CurHtr.HeaterType(CurHtr.HeaterBus.Count - 1) = CInt(Value)
                        Case "Width"
                            CurHtr.Width(CurHtr.HeaterBus.Count - 1) = Value
                        Case "Length"
                            CurHtr.Length(CurHtr.HeaterBus.Count - 1) = Value
                        Case "ResistanceInOhms"
                            CurHtr.ResistanceInOhms(CurHtr.HeaterBus.Count - 1) = Value
                        Case "ControlMethod"
                            ' The string is compared numerically with 0 to 5. "ControlMethod: 4"
                            ' selects SoftwarePI. Any other number matches no case and leaves
                            ' MechanicalThermostat, set at [DateEntry].
                            Select Case Value
                                Case 0
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.MechanicalThermostat
                                Case 1
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.ElectricalThermostat
                                Case 2
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.SoftwareThermostatic
                                Case 3
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.SoftwareProportional
                                Case 4
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.SoftwarePI
                                Case 5
                                    CurHtr.ControlMethod(CurHtr.HeaterBus.Count - 1) = HeaterControlMethod.SoftwarePID
                            End Select
                        Case "ControlRedundancy"
                            ' Only 0, 1 and 2 are mapped. Other numbers keep SingleString from
                            ' [DateEntry].
                            Select Case Value
                                Case 0
                                    CurHtr.ControlRedundancy(CurHtr.HeaterBus.Count - 1) = HeaterRedundancy.SingleString
                                Case 1
                                    CurHtr.ControlRedundancy(CurHtr.HeaterBus.Count - 1) = HeaterRedundancy.SeriesRedundant
                                Case 2
                                    CurHtr.ControlRedundancy(CurHtr.HeaterBus.Count - 1) = HeaterRedundancy.QuadRedundant
                            End Select
                        Case "SetPointHighP"
                            CurHtr.SetPointHighP(CurHtr.HeaterBus.Count - 1) = Value
                        Case "SetPointLowP"
                            CurHtr.SetPointLowP(CurHtr.HeaterBus.Count - 1) = Value
                        Case "SetPointHighR"
                            CurHtr.SetPointHighR(CurHtr.HeaterBus.Count - 1) = Value
                        Case "SetPointLowR"
                            CurHtr.SetPointLowR(CurHtr.HeaterBus.Count - 1) = Value
                        Case "P_Gain"
                            CurHtr.P_Gain(CurHtr.HeaterBus.Count - 1) = Value
                        Case "I_Gain"
                            CurHtr.I_Gain(CurHtr.HeaterBus.Count - 1) = Value
                        Case "D_Gain"
                            CurHtr.D_Gain(CurHtr.HeaterBus.Count - 1) = Value
                        Case "Mass"
                            CurHtr.Mass(CurHtr.HeaterBus.Count - 1) = Value
                        Case "Cost"
                            CurHtr.Cost(CurHtr.HeaterBus.Count - 1) = Value
                        Case "TRL"
                            ' CByte accepts 0 to 255. A larger value throws OverflowException.
                            CurHtr.TRL(CurHtr.HeaterBus.Count - 1) = CByte(Value)
                        Case "PartNumber"
                            CurHtr.PartNumber = Value
                        Case "SerialNumber"
                            CurHtr.SerialNumber = Value
                    End Select
                Loop
            End Sub
        End Class
        Partial Public Class SpreadSensor
            Inherits SpreadObjects.SpreadDesigns
            ''' <summary>
            ''' These lists run parallel to the DateModified, Mass, Cost and TRL lists used by
            ''' WriteToSession. Item i of each belongs to the i-th dated entry.
            ''' </summary>
            Public SensorType As New List(Of SpreadObjects.SensorType)
            Public Mnemonic As New List(Of String)
            Public SurvLow As New List(Of Single)
            Public OpLow As New List(Of Single)
            Public OpHigh As New List(Of Single)
            Public SurvHigh As New List(Of Single)
            Public Stability As New List(Of Single)

            ''' <summary>
            ''' Each unit label is a single string for all entries and is written once per sensor,
            ''' ahead of the entry blocks.
            ''' </summary>
            Public SurvLowUnits As String = "C"
            Public OpLowUnits As String = "C"
            Public OpHighUnits As String = "C"
            Public SurvHighUnits As String = "C"
            Public StabilityUnits As String = "C/min"

            ''' <summary>
            ''' The given name becomes DesignElementName. The type is fixed as "Sensor" and is
            ''' written back out by WriteToSession.
            ''' </summary>
            Public Sub New(ByVal ComponentName As String)
                Me.DesignElementName = ComponentName
                Me.DesignElementType = "Sensor"
            End Sub
            ''' <summary>
            ''' The output uses the same "Name: value" and tag layout that ReadFromSession parses
            ''' for heaters. Units lines contain "Units", so a reader using the same non-numeric
            ''' check skips its warning for them.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As IO.StreamWriter)
                With SessionTextStream
                    .WriteLine("[SpreadSensor]")
                    .WriteLine("DesignElementName: " & DesignElementName)
                    .WriteLine("DesignElementType: " & DesignElementType)
                    .WriteLine("SurvLowUnits: " & SurvLowUnits)
                    .WriteLine("OpLowUnits: " & OpLowUnits)
                    .WriteLine("OpHighUnits: " & OpHighUnits)
                    .WriteLine("SurvHighUnits: " & SurvHighUnits)
                    .WriteLine("StabilityUnits: " & StabilityUnits)
                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)
                    ' The loop count comes from DateModified. Every other per-entry list must hold
                    ' at least that many items, or indexing throws part way through the section.
                    For i As Integer = 0 To DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & DateModified(i).ToString)
                        .WriteLine("Mnemonic: " & Mnemonic(i).ToString)
                        .WriteLine("SensorType: " & SensorType(i).ToString)
                        .WriteLine("SurvLow: " & SurvLow(i).ToString)
                        .WriteLine("OpLow: " & OpLow(i).ToString)
                        .WriteLine("OpHigh: " & OpHigh(i).ToString)
                        .WriteLine("SurvHigh: " & SurvHigh(i).ToString)
                        .WriteLine("Stability: " & Stability(i).ToString)
                        .WriteLine("Mass: " & Mass(i).ToString)
                        .WriteLine("Cost: " & Cost(i).ToString)
                        .WriteLine("TRL: " & TRL(i).ToString)
                        ' The single PartNumber and SerialNumber are repeated in every entry
                        ' block.
                        .WriteLine("PartNumber: " & PartNumber.ToString)
                        .WriteLine("SerialNumber: " & SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next
                    ' The closing tag lets a reader stop at the end of this section and leave the
                    ' stream positioned for what follows.
                    .WriteLine("[/SpreadSensor]")
                End With
            End Sub
        End Class
    End Class
End Class
End Namespace
