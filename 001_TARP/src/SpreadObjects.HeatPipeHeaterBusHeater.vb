' Stores the per-revision data for three design elements (heat pipes, heater buses and heaters)
' and moves it to and from a text session file. A record has an opening tag, header lines of the
' form "Key: value", one [DateEntry]...[/DateEntry] block per revision, and a closing tag.
' Per-revision values are kept in parallel lists indexed by revision, while PartNumber and
' SerialNumber are single strings. The writers emit one block per DateModified element. The
' readers append a default slot to every list at each [DateEntry] and then overwrite that last
' slot as keys arrive, so key spellings must match on both sides.
Imports System.IO
Namespace TARP
Partial Public Class SpreadObjects
    Partial Public Class SpreadDesigns

        Partial Class SpreadHeatPipe
            Inherits SpreadDesigns

            ''' <summary>
            ''' Fills CurHP rather than Me, reading until the closing tag, and leaves the stream
            ''' just past that line. CurHP is a class instance, so its lists are changed in place
            ''' for the caller. Any line other than the four tags is parsed as a key and value.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurHP As SpreadHeatPipe)
                Dim ReadString, ValueString As String

                Do
                    ' The loop ends at the closing tag for this record or at the end of the
                    ' stream.
                    Dim LineString As String = SessionTextStream.ReadLine
                    If LineString Is Nothing Then Exit Do
                    LineString = LineString.Trim
                    ' The jump skips the key split. ReadString keeps its value from the previous
                    ' line; on the first line that value is Nothing, which matches no case.
                    If LineString = "[SpreadHeatpipe]" Then GoTo JustDateEntry
                    If LineString = "[/SpreadHeatpipe]" Then Exit Do 'we are done and can exit!
                    If LineString = "[DateEntry]" Then ReadString = "DateEntry" : GoTo JustDateEntry
                    ' "/DateEntry" matches no case, so the closing entry tag does nothing; the
                    ' entry's values are already stored in the last slot.
                    If LineString = "[/DateEntry]" Then ReadString = "/DateEntry" : GoTo JustDateEntry


                    ' The split happens at the first colon only. "Mass: 12.5" gives key "Mass" and
                    ' value "12.5", and any later colons stay in the value. A non-tag line with no
                    ' colon, including a blank line, makes IndexOf return -1, so Substring throws
                    ' ArgumentOutOfRangeException out of this method.
                    ReadString = LineString.Substring(0, LineString.IndexOf(":")).Trim
                    ValueString = LineString.Substring(LineString.IndexOf(":") + 1).Trim

                    'try out validations of a few items:
                    If ReadString <> "DateEntry" AndAlso ReadString <> "DateModified" AndAlso Not (ReadString.Contains("Units")) AndAlso Not (ReadString.Contains("Name")) AndAlso Not (ReadString.Contains("Type")) AndAlso Not (ReadString.Contains("Number")) AndAlso
                       ReadString <> "HasEmbeddedPipes" AndAlso ReadString <> "Coating" AndAlso ReadString <> "WorkingFluid" AndAlso ReadString <> "DualBore" AndAlso
                       ReadString <> "Mnemonic" AndAlso ReadString <> "OuterLayer" AndAlso ReadString <> "Component" AndAlso ReadString <> "Material" AndAlso Not (ValueString.Contains("Heater")) AndAlso Not (ValueString.Contains("Control")) Then
                        ' Keys holding text, dates or units are skipped, as is any value
                        ' containing "Heater" or "Control", so only fields meant to be numbers
                        ' raise the box. The warning does not stop the read; the value is skipped
                        ' and the field keeps its default.
                        If Not Common.IsNumericPlus(ValueString) Then
                            ' MsgBox is modal, so the read pauses once for each rejected value
                            ' until the user closes the box.
                            MsgBox("Warning: Non-Numeric (" & ValueString & ") found for Heatpipe parameter " & ReadString)
                            ReadString = ""
                        End If
                    End If
' Tag lines arrive here with ValueString left from the previous line. Among tag keys only
' DateEntry has a case, and it does not read ValueString.
JustDateEntry:                'last little bit is if the string "[/DateEntry]" came trhough, for some reason...

                    Select Case ReadString
                        ' The name is matched only to be ignored, so CurHP keeps its existing
                        ' name. DesignElementType has no case at all and is dropped the same way.
                        Case "DesignElementName"
                        ' Unit strings are single values for the whole record rather than per
                        ' entry, so the last line read for a key wins.
                        Case "SurvLowUnits"
                            CurHP.SurvLowUnits = ValueString
                        Case "OpLowUnits"
                            CurHP.OpLowUnits = ValueString
                        Case "OpHighUnits"
                            CurHP.OpHighUnits = ValueString
                        Case "SurvHighUnits"
                            CurHP.SurvHighUnits = ValueString
                        Case "LengthUnits"
                            CurHP.LengthUnits = ValueString
                        Case "HeatpipeDiameterUnits"
                            CurHP.HeatpipeDiameterUnits = ValueString
                        Case "FlangeWidthUnits"
                            CurHP.FlangeWidthUnits = ValueString
                        Case "FlangeThicknessUnits"
                            CurHP.FlangethicknessUnits = ValueString
                        Case "MassUnits"
                            CurHP.MassUnits = ValueString
                        Case "CostUnits"
                            CurHP.CostUnits = ValueString
                        Case "DateEntry"
                            ' Starts a revision by giving every per-entry list one default slot,
                            ' keeping the lists the same length. DateModified starts as Now and
                            ' stays that way unless the block has a DateModified line. TRL
                            ' defaults to 9 and DualBore to True. PartNumber and SerialNumber are
                            ' single strings, so they are reset for each entry and the last
                            ' entry's values remain.
                            CurHP.DateModified.Add(Now)
                            CurHP.SurvLow.Add(0.0)
                            CurHP.OpLow.Add(0.0)
                            CurHP.OpHigh.Add(0.0)
                            CurHP.DualBore.Add(True)
                            CurHP.SurvHigh.Add(0.0)
                            CurHP.PF_Qual_Low.Add(0.0)
                            CurHP.PF_Qual_High.Add(0.0)
                            CurHP.Length.Add(0.0)
                            CurHP.HeatpipeDiameter.Add(0.0)
                            CurHP.FlangeWidth.Add(0.0)
                            CurHP.FlangeThickness.Add(0.0)
                            CurHP.Mass.Add(0.0)
                            CurHP.Cost.Add(0.0)
                            CurHP.TRL.Add(9)
                            CurHP.PartNumber = ""
                            CurHP.SerialNumber = ""
                            CurHP.WorkingFluid.Add("")
                        Case "DateModified"
                            ' Every per-entry key indexes slot SurvLow.Count - 1, even for other
                            ' lists. This assumes CurHP's lists had equal lengths on entry and
                            ' that a [DateEntry] came first; with SurvLow empty the index is -1
                            ' and the indexer throws. Example: after two DateEntry tags,
                            ' SurvLow.Count is 2 and values go to slot 1.
                            CurHP.DateModified(CurHP.SurvLow.Count - 1) = CDate(ValueString)
                        Case "SurvLow"
                            ' CSng and CDate parse with the current culture, which matches the
                            ' culture-dependent ToString output of the writers.
                            CurHP.SurvLow(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "OpLow"
                            CurHP.OpLow(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "OpHigh"
                            CurHP.OpHigh(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "SurvHigh"
                            CurHP.SurvHigh(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "PF_Qual_Low"
                            CurHP.PF_Qual_Low(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "PF_Qual_High"
                            CurHP.PF_Qual_High(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "Length"
                            CurHP.Length(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "HeatpipeDiameter"
                            CurHP.HeatpipeDiameter(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "FlangeWidth"
                            CurHP.FlangeWidth(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "FlangeThickness"
                            CurHP.FlangeThickness(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "Mass"
                            CurHP.Mass(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "Cost"
                            CurHP.Cost(CurHP.SurvLow.Count - 1) = CSng(ValueString)
                        Case "DualBore"
                            ' DualBore is excluded from the numeric check, so "True" or "False"
                            ' reaches CBool. Text that CBool cannot convert throws
                            ' InvalidCastException.
                            CurHP.DualBore(CurHP.SurvLow.Count - 1) = CBool(ValueString)
                        Case "WorkingFluid"
                            CurHP.WorkingFluid(CurHP.SurvLow.Count - 1) = ValueString
                        Case "TRL"
                            ' TRL passes the numeric check, but CByte accepts only 0 to 255. A
                            ' value outside that range throws OverflowException here.
                            CurHP.TRL(CurHP.SurvLow.Count - 1) = CByte(ValueString)
                        Case "PartNumber"
                            CurHP.PartNumber = ValueString
                        Case "SerialNumber"
                            CurHP.SerialNumber = ValueString
                    End Select
                Loop

            End Sub

        End Class

        Partial Class SpreadHeaterBus
            Inherits SpreadDesigns
            ''' <summary>
            ''' These lists are per entry and run parallel to DateModified, Mass, Cost and TRL; slot
            ''' i of each belongs to revision i.
            ''' </summary>
            Public MinimumVoltage As New List(Of Single) 'minmum allowed voltage
            Public MaximumVoltage As New List(Of Single) 'maximum allowed voltage
            ''' <summary>
            ''' The reader defaults each new slot to True.
            ''' </summary>
            Public AlwaysEnabled As New List(Of Boolean)
            ''' <summary>
            ''' Sets the name and the fixed type string "HeaterBus" that WriteToSession emits.
            ''' </summary>
            Public Sub New(ComponentName As String)
                DesignElementName = ComponentName
                DesignElementType = "HeaterBus"
            End Sub

            ''' <summary>
            ''' Writes one record that ReadFromSession parses back. The loop runs to
            ''' DateModified.Count, so each parallel list needs at least that many slots or indexing
            ''' throws. Numbers and dates go through ToString in the current culture, which CSng and
            ''' CDate in the reader undo under the same culture.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                Dim i As Integer
                With SessionTextStream
                    .WriteLine("[SpreadHeaterBus]")
                    .WriteLine("DesignElementName: " & DesignElementName)
                    .WriteLine("DesignElementType: " & DesignElementType)
                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)
                    For i = 0 To DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & DateModified(i).ToString)
                        ' The key is written as "MinimiumVoltage", one of the two spellings the
                        ' reader's case accepts. Changing it here means adding the new spelling to
                        ' that case.
                        .WriteLine("MinimiumVoltage: " & MinimumVoltage(i).ToString)
                        .WriteLine("MaximumVoltage: " & MaximumVoltage(i).ToString)
                        .WriteLine("AlwaysEnabled: " & AlwaysEnabled(i).ToString)
                        .WriteLine("Mass: " & Mass(i).ToString)
                        .WriteLine("Cost: " & Cost(i).ToString)
                        .WriteLine("TRL: " & TRL(i).ToString)
                        ' PartNumber and SerialNumber are single values, so every block repeats
                        ' them. On read, each [DateEntry] resets them and the last block's values
                        ' remain.
                        .WriteLine("PartNumber: " & PartNumber.ToString)
                        .WriteLine("SerialNumber: " & SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next

                    .WriteLine("[/SpreadHeaterBus]")


                End With

            End Sub


            ''' <summary>
            ''' Uses the same scheme as the heat pipe reader but fills CurBus. The current slot is
            ''' MinimumVoltage.Count - 1, so any per-entry key before the first [DateEntry] gives
            ''' index -1 and throws.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurBus As SpreadHeaterBus)
                Dim ReadString, ValueString As String

                Do
                    Dim LineString As String = SessionTextStream.ReadLine
                    If LineString Is Nothing Then Exit Do
                    LineString = LineString.Trim
                    If LineString = "[SpreadHeaterBus]" Then GoTo JustDateEntry
                    If LineString = "[/SpreadHeaterBus]" Then Exit Do 'we are done and can exit!
                    If LineString = "[DateEntry]" Then ReadString = "DateEntry" : GoTo JustDateEntry
                    If LineString = "[/DateEntry]" Then ReadString = "/DateEntry" : GoTo JustDateEntry


                    ReadString = LineString.Substring(0, LineString.IndexOf(":")).Trim
                    ValueString = LineString.Substring(LineString.IndexOf(":") + 1).Trim

                    'try out validations of a few items:
                    If ReadString <> "DateEntry" AndAlso ReadString <> "DateModified" AndAlso Not (ReadString.Contains("Units")) AndAlso Not (ReadString.Contains("Name")) AndAlso Not (ReadString.Contains("Type")) AndAlso Not (ReadString.Contains("Number")) AndAlso
                       ReadString <> "HasEmbeddedPipes" AndAlso ReadString <> "Coating" AndAlso ReadString <> "WorkingFluid" AndAlso ReadString <> "DualBore" AndAlso ReadString <> "AlwaysEnabled" AndAlso
                       ReadString <> "Mnemonic" AndAlso ReadString <> "OuterLayer" AndAlso ReadString <> "Component" AndAlso ReadString <> "Material" AndAlso Not (ValueString.Contains("Heater")) AndAlso Not (ValueString.Contains("Control")) Then
                        ' AlwaysEnabled is skipped here because it holds True or False. Both
                        ' voltage keys are still checked as numbers.
                        If Not Common.IsNumericPlus(ValueString) Then
                            MsgBox("Warning: Non-Numeric (" & ValueString & ") found for HeaterBus parameter " & ReadString)
                            ReadString = ""
                        End If
                    End If
JustDateEntry:                'last little bit is if the string "[/DateEntry]" came trhough, for some reason...
                    Select Case ReadString
                        Case "DesignElementName"
                        Case "MassUnits"
                            CurBus.MassUnits = ValueString
                        Case "CostUnits"
                            CurBus.CostUnits = ValueString
                        Case "DateEntry"
                            ' Opens a revision with defaults: voltages 0, AlwaysEnabled True, TRL
                            ' 9, and DateModified set to Now unless a DateModified line follows.
                            CurBus.DateModified.Add(Now)
                            CurBus.MinimumVoltage.Add(0.0)
                            CurBus.MaximumVoltage.Add(0.0)
                            CurBus.AlwaysEnabled.Add(True)
                            CurBus.Mass.Add(0.0)
                            CurBus.Cost.Add(0.0)
                            CurBus.TRL.Add(9)
                            CurBus.PartNumber = ""
                            CurBus.SerialNumber = ""
                        Case "DateModified"
                            CurBus.DateModified(CurBus.MinimumVoltage.Count - 1) = CDate(ValueString)
                        ' Two spellings fill the same field. The writer emits "MinimiumVoltage",
                        ' so that spelling must stay in this list.
                        Case "MinimimumVoltage", "MinimiumVoltage"
                            CurBus.MinimumVoltage(CurBus.MinimumVoltage.Count - 1) = CSng(ValueString)
                        Case "MaximimumVoltage", "MaximumVoltage"
                            CurBus.MaximumVoltage(CurBus.MinimumVoltage.Count - 1) = CSng(ValueString)
                        Case "AlwaysEnabled"
                            CurBus.AlwaysEnabled(CurBus.MinimumVoltage.Count - 1) = CBool(ValueString)
                        Case "Mass"
                            CurBus.Mass(CurBus.MinimumVoltage.Count - 1) = CSng(ValueString)
                        Case "Cost"
                            CurBus.Cost(CurBus.MinimumVoltage.Count - 1) = CSng(ValueString)
                        Case "TRL"
                            CurBus.TRL(CurBus.MinimumVoltage.Count - 1) = CByte(ValueString)
                        Case "PartNumber"
                            CurBus.PartNumber = ValueString
                        Case "SerialNumber"
                            CurBus.SerialNumber = ValueString
                    End Select
                Loop

            End Sub

        End Class

        Partial Public Class SpreadHeater
            Inherits SpreadDesigns
            ''' <summary>
            ''' Every list here is per entry, indexed like DateModified. WriteToSession reads slot i
            ''' of each for i from 0 to DateModified.Count - 1.
            ''' </summary>
            Public HeaterBus As New List(Of String) 'heater bus
            Public HeaterDesignation As New List(Of String)
            Public ResistanceInOhms As New List(Of Single)
            Public Width As New List(Of Single), Length As New List(Of Single)
            Public HeaterType As New List(Of SpreadObjects.HeaterType)
            Public ControlMethod As New List(Of HeaterControlMethod)
            Public ControlRedundancy As New List(Of HeaterRedundancy)
            ''' <summary>
            ''' When As New covers several names, VB creates a separate list for each, so the four
            ''' set points do not share storage.
            ''' </summary>
            Public SetPointHighP, SetPointLowP, SetPointHighR, SetPointLowR As New List(Of Single)
            Public P_Gain, I_Gain, D_Gain As New List(Of Single)
            ''' <summary>
            ''' Default unit strings. WriteToSession writes only MassUnits and CostUnits, so these
            ''' four are not part of the written record.
            ''' </summary>
            Public WidthUnits As String = "m"
            Public LengthUnits As String = "m"
            Public SetPointHighUnits As String = "C"
            Public SetPointLowUnits As String = "C"

            Public Sub New(ComponentName As String)
                DesignElementName = ComponentName
                DesignElementType = "Heater"
            End Sub
            ''' <summary>
            ''' Uses the same layout as the heater bus writer, one block per DateModified element.
            ''' Each per-entry list must have at least DateModified.Count slots.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                Dim i As Integer
                With SessionTextStream
                    .WriteLine("[SpreadHeater]")
                    .WriteLine("DesignElementName: " & DesignElementName)
                    .WriteLine("DesignElementType: " & DesignElementType)
                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)
                    For i = 0 To DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & DateModified(i).ToString)
                        .WriteLine("HeaterBus: " & HeaterBus(i))
                        .WriteLine("HeaterDesignation: " & HeaterDesignation(i))
                        ' The three enums are written as their codes, which the reader matches.
                        .WriteLine("HeaterType: " & CInt(HeaterType(i)).ToString)
                        .WriteLine("Width: " & Width(i).ToString)
                        .WriteLine("Length: " & Length(i).ToString)
                        .WriteLine("ResistanceInOhms: " & ResistanceInOhms(i).ToString)
                        .WriteLine("ControlMethod: " & CInt(ControlMethod(i)).ToString)
                        .WriteLine("ControlRedundancy: " & CInt(ControlRedundancy(i)).ToString)
                        .WriteLine("SetPointHighP: " & SetPointHighP(i).ToString)
                        .WriteLine("SetPointLowP: " & SetPointLowP(i).ToString)
                        .WriteLine("SetPointHighR: " & SetPointHighR(i).ToString)
                        .WriteLine("SetPointLowR: " & SetPointLowR(i).ToString)
                        .WriteLine("P_Gain: " & P_Gain(i).ToString)
                        .WriteLine("I_Gain: " & I_Gain(i).ToString)
                        .WriteLine("D_Gain: " & D_Gain(i).ToString)
                        .WriteLine("Mass: " & Mass(i).ToString)
                        .WriteLine("Cost: " & Cost(i).ToString)
                        .WriteLine("TRL: " & TRL(i).ToString)
                        .WriteLine("PartNumber: " & PartNumber.ToString)
                        .WriteLine("SerialNumber: " & SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next

                    ' A reader stops at this closing tag, so it must match the tag the reader
                    ' compares against.
                    .WriteLine("[/SpreadHeater]")


                End With

            End Sub

        End Class

    End Class

End Class
End Namespace
