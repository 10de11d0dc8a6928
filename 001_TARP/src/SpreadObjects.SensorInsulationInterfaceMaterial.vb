' Reads and writes a tagged text session format for sensor and insulation design elements, and
' declares the fields of an interface-material element. Each element is a block opened and closed
' by a bracketed tag. Inside it, shared "name: value" lines come first, followed by one
' [DateEntry] ... [/DateEntry] block per dated entry. Per-entry values live in parallel lists
' whose index is the entry number. The readers keep these lists aligned by appending a default to
' every list at each [DateEntry] line and then overwriting the last slot as keys arrive. The
' insulation writer and reader use the same key names, so each key written by one is matched by
' the other.
Imports System.IO

Namespace TARP
Partial Public Class SpreadObjects

    Partial Public Class SpreadDesigns

        Partial Public Class SpreadSensor
            Inherits SpreadDesigns

#Region "Fields/Declarations"
            'Sensor-specific variables

            'List of temperatures to which sensor is qualified and operational temps, at low and high ends

            'Stability of this sensor

#End Region

#Region "WriteSession/ReadSession"

            ''' <summary>
            ''' Consumes lines until the closing [/SpreadSensor] tag or end of stream, and fills
            ''' CurSensor rather than Me. Each line is trimmed and split at its first colon into a
            ''' name and a value. Units, part and serial numbers are stored as given, while
            ''' per-entry keys overwrite the last slot of their list. Per-entry keys must come after
            ''' a [DateEntry] line, since the slot index is SurvLow.Count - 1, which is -1 before
            ''' the first entry.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurSensor As SpreadSensor)
                Dim SessionInputLine As String
                Dim VariableName As String
                Dim VariableValue As String
                Dim Done_flag As Boolean = False

                ' Done_flag is never set, so the loop ends only through one of the Exit Sub lines.
                Do While Not Done_flag
                    SessionInputLine = SessionTextStream.ReadLine()
                    ' ReadLine returns Nothing at end of stream, so a block with no closing tag
                    ' ends the read with whatever was parsed so far.
                    If SessionInputLine Is Nothing Then Exit Sub
                    SessionInputLine = SessionInputLine.Trim

                    If SessionInputLine = "[SpreadSensor]" Then
                        'This is good, nothing to do
                    ElseIf SessionInputLine = "[/SpreadSensor]" Then
                        Exit Sub 'We're done
                    ElseIf SessionInputLine = "[DateEntry]" Then
                        ' The two entry tags become pseudo names so the Select Case below can act
                        ' on them; "/DateEntry" matches no case and has no effect.
                        VariableName = "DateEntry"
                    ElseIf SessionInputLine = "[/DateEntry]" Then
                        VariableName = "/DateEntry"
                    Else 'We're inside a component, so read the pertinent parameter
                        ' Splits at the first colon only, so a value that holds colons of its own
                        ' stays whole: "Mass: 1:2" gives name Mass and value "1:2".
                        VariableName = SessionInputLine.Substring(0, SessionInputLine.IndexOf(":")).Trim
                        VariableValue = SessionInputLine.Substring(SessionInputLine.IndexOf(":") + 1).Trim

                        'Check for non-numeric data on entries below
                        If VariableName <> "DateEntry" AndAlso VariableName <> "DateModified" AndAlso _
                            VariableName.Contains("Units") = False AndAlso VariableName.Contains("Name") = False AndAlso _
                            VariableName.Contains("Type") = False AndAlso VariableName.Contains("Number") = False AndAlso _
                            VariableName <> "HasEmbeddedPipes" AndAlso VariableName <> "Coating" AndAlso _
                            VariableName <> "WorkingFluid" AndAlso VariableName <> "DualBore" AndAlso _
                            VariableName <> "Mnemonic" AndAlso VariableName <> "OuterLayer" AndAlso _
                            VariableName <> "Component" AndAlso VariableName <> "Material" AndAlso _
                            VariableValue.Contains("Heater") = False AndAlso VariableValue.Contains("Control") = False Then
                            ' Names that contain Units, Name, Type or Number skip this check as
                            ' substrings, which covers SensorType, PartNumber and SerialNumber.
                            ' Values that contain Heater or Control skip it too. The check only
                            ' warns and skips the value, and reading goes on.
                            If Common.IsNumericPlus(VariableValue) = False Then
                                ' For a line "Mass: abc" the warning shows and the name is
                                ' cleared, so no case below matches and the entry keeps its Mass
                                ' placeholder of 0.
                                MsgBox("Warning: Non-Numeric (" & VariableValue & ") found for Sensor parameter " & VariableName)
                                VariableName = ""
                            End If
                        End If
                    End If


                    ' Names are matched as whole strings; a name with no case, such as
                    ' DesignElementType, is read and then has no effect.
                    Select Case VariableName
                        Case "DesignElementName"
                            'Component name already defined, nothing to do here
                        Case "SurvLowUnits"
                            CurSensor.SurvLowUnits = VariableValue
                        Case "OpLowUnits"
                            CurSensor.OpLowUnits = VariableValue
                        Case "OpHighUnits"
                            CurSensor.OpHighUnits = VariableValue
                        Case "SurvHighUnits"
                            CurSensor.SurvHighUnits = VariableValue
                        Case "StabilityUnits"
                            CurSensor.StabilityUnits = VariableValue
                        Case "MassUnits"
                            CurSensor.MassUnits = VariableValue
                        Case "CostUnits"
                            CurSensor.CostUnits = VariableValue
                        Case "DateEntry"
                            ' Starts a new entry by growing every per-entry list by one, so after
                            ' the second [DateEntry] SurvLow.Count is 2 and later keys write index
                            ' 1. DateModified starts as the current time and is replaced if a
                            ' DateModified line follows.
                            CurSensor.DateModified.Add(Date.Now)

                            'Create a placeholder in case some variables don't show up for this component in the save file
                            CurSensor.Mnemonic.Add("")
                            ' An entry whose block has no SensorType line stays Thermistor, and
                            ' one with no TRL line keeps 9.
                            CurSensor.SensorType.Add(SpreadObjects.SensorType.Thermistor)
                            CurSensor.SurvLow.Add(0)
                            CurSensor.OpLow.Add(0)
                            CurSensor.OpHigh.Add(0)
                            CurSensor.SurvHigh.Add(0)
                            CurSensor.Stability.Add(0)
                            CurSensor.Mass.Add(0)
                            CurSensor.Cost.Add(0)
                            CurSensor.TRL.Add(9)
                            ' PartNumber and SerialNumber are single values, not lists, so they
                            ' are cleared at each entry and the last entry's lines decide them.
                            CurSensor.PartNumber = ""
                            CurSensor.SerialNumber = ""

                        Case "DateModified"
                            ' SurvLow.Count - 1 serves as the current entry index for every list,
                            ' which holds only because the DateEntry case grows all lists
                            ' together.
                            CurSensor.DateModified(CurSensor.SurvLow.Count - 1) = CDate(VariableValue)
                        Case "Mnemonic"
                            CurSensor.Mnemonic(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "SensorType"
                            ' SensorType contains "Type", so it bypasses the numeric check and can
                            ' arrive as a name; either the enum value or its name is accepted, and
                            ' anything else leaves the Thermistor placeholder.
                            Select Case VariableValue
                                Case SpreadObjects.SensorType.Thermistor, "Thermistor"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.Thermistor
                                Case SpreadObjects.SensorType.PRT, "PRT"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.PRT
                                Case SpreadObjects.SensorType.Thermocouple, "Thermocouple"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.Thermocouple
                                Case SpreadObjects.SensorType.SiliconDiode, "SiliconDiode"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.SiliconDiode
                                Case SpreadObjects.SensorType.Cernox, "Cernox"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.Cernox
                                Case SpreadObjects.SensorType.Other, "Other"
                                    CurSensor.SensorType(CurSensor.SurvLow.Count - 1) = SpreadObjects.SensorType.Other
                            End Select
                        Case "SurvLow"
                            ' The text is converted implicitly to the list's element type after
                            ' passing the numeric check above.
                            CurSensor.SurvLow(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "OpLow"
                            CurSensor.OpLow(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "OpHigh"
                            CurSensor.OpHigh(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "SurvHigh"
                            CurSensor.SurvHigh(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "Stability"
                            CurSensor.Stability(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "Mass"
                            CurSensor.Mass(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "Cost"
                            CurSensor.Cost(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "TRL"
                            CurSensor.TRL(CurSensor.SurvLow.Count - 1) = VariableValue
                        Case "PartNumber"
                            CurSensor.PartNumber = VariableValue
                        Case "SerialNumber"
                            CurSensor.SerialNumber = VariableValue
                    End Select
                Loop
            End Sub

#End Region

        End Class

        ''' <summary>
        ''' Insulation design element whose per-entry data sits in parallel lists, one item per
        ''' dated entry, next to the inherited date, mass, cost and TRL lists that these methods
        ''' index the same way.
        ''' </summary>
        Public Class SpreadInsulation
            Inherits SpreadDesigns

#Region "Fields/Declarations"
            'Insulation-specific variables
            'OuterLayer:  A string containing the name of an insulator (e.g. NHV-1001)
            Public OuterLayer As New List(Of String)

            'Effective Emissivity of each piece of insulation
            Public EffectiveEmissivityLow As New List(Of Single)
            ''' <summary>
            ''' The reader gives new entries 0.01 for the low value and 0.05 for the high value when
            ''' their block has no such lines.
            ''' </summary>
            Public EffectiveEmissivityHigh As New List(Of Single)

            'Area of each piece of insulation, in m^2
            Public Area As New List(Of Single)

            ''' <summary>
            ''' One unit string covers every Area entry; it is written and read back as the
            ''' AreaUnits key.
            ''' </summary>
            Public AreaUnits As String = "m2"

            'List of temperatures to which sensor is qualified and operational temps, at low and high ends
            Public SurvLow As New List(Of Single)
            Public OpLow As New List(Of Single)
            Public OpHigh As New List(Of Single)
            Public SurvHigh As New List(Of Single)

            ''' <summary>
            ''' Each bound has one unit string shared by all entries, defaulting to "C".
            ''' </summary>
            Public SurvLowUnits As String = "C"
            Public OpLowUnits As String = "C"
            Public OpHighUnits As String = "C"
            Public SurvHighUnits As String = "C"

#End Region

#Region "Constructors"

            ''' <summary>
            ''' DesignElementType is fixed to "Insulation" and written to the session, but the
            ''' reader does nothing with it on load.
            ''' </summary>
            Public Sub New(ByVal ComponentName As String)
                Me.DesignElementName = ComponentName
                Me.DesignElementType = "Insulation"
            End Sub

#End Region

#Region "WriteSession/ReadSession"

            ''' <summary>
            ''' Writes the block that ReadFromSession parses: header keys once, then one [DateEntry]
            ''' block per item in DateModified. Three dates give three entry blocks. The loop length
            ''' comes from DateModified alone, so every other per-entry list must hold at least as
            ''' many items.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                Dim i As Integer

                With SessionTextStream
                    .WriteLine("[SpreadInsulation]")
                    .WriteLine("DesignElementName: " & Me.DesignElementName)
                    .WriteLine("DesignElementType: " & Me.DesignElementType)
                    .WriteLine("SurvLowUnits: " & SurvLowUnits)
                    .WriteLine("OpLowUnits: " & OpLowUnits)
                    .WriteLine("OpHighUnits: " & OpHighUnits)
                    .WriteLine("SurvHighUnits: " & SurvHighUnits)
                    .WriteLine("AreaUnits: " & AreaUnits)
                    .WriteLine("MassUnits: " & MassUnits)
                    .WriteLine("CostUnits: " & CostUnits)
                    For i = 0 To Me.DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        ' The date text is written with ToString, and the reader parses it back
                        ' with CDate.
                        .WriteLine("DateModified: " & Me.DateModified(i).ToString)
                        .WriteLine("OuterLayer: " & Me.OuterLayer(i).ToString)
                        .WriteLine("EffectiveEmissivityLow: " & Me.EffectiveEmissivityLow(i).ToString)
                        .WriteLine("EffectiveEmissivityHigh: " & Me.EffectiveEmissivityHigh(i).ToString)
                        .WriteLine("SurvLow: " & Me.SurvLow(i).ToString)
                        .WriteLine("OpLow: " & Me.OpLow(i).ToString)
                        .WriteLine("OpHigh: " & Me.OpHigh(i).ToString)
                        .WriteLine("SurvHigh: " & Me.SurvHigh(i).ToString)
                        .WriteLine("Area: " & Me.Area(i).ToString)
                        .WriteLine("Mass: " & Me.Mass(i).ToString)
                        .WriteLine("Cost: " & Me.Cost(i).ToString)
                        .WriteLine("TRL: " & Me.TRL(i).ToString)
                        ' PartNumber and SerialNumber repeat in every entry because they are
                        ' single values; on read, the last entry's copy wins.
                        .WriteLine("PartNumber: " & Me.PartNumber.ToString)
                        .WriteLine("SerialNumber: " & Me.SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next
                    .WriteLine("[/SpreadInsulation]")
                End With
            End Sub

            ''' <summary>
            ''' Fills CurIns from the stream until [/SpreadInsulation] or end of stream, following
            ''' the same steps as the sensor reader. OuterLayer is exempt from the numeric check, so
            ''' insulator names pass without a warning. Emissivity, area and temperature values must
            ''' pass the numeric test.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, ByVal CurIns As SpreadInsulation)
                Dim SessionInputLine As String
                Dim VariableName As String
                Dim VariableValue As String
                Dim Done_flag As Boolean = False

                Do While Not Done_flag
                    SessionInputLine = SessionTextStream.ReadLine()
                    If SessionInputLine Is Nothing Then Exit Sub
                    SessionInputLine = SessionInputLine.Trim

                    If SessionInputLine = "[SpreadInsulation]" Then
                        'This is good, nothing to do
                    ElseIf SessionInputLine = "[/SpreadInsulation]" Then
                        Exit Sub 'We're done
                    ElseIf SessionInputLine = "[DateEntry]" Then
                        VariableName = "DateEntry"
                    ElseIf SessionInputLine = "[/DateEntry]" Then
                        VariableName = "/DateEntry"
                    Else 'We're inside a component, so read the pertinent parameter
                        VariableName = SessionInputLine.Substring(0, SessionInputLine.IndexOf(":")).Trim
                        ' Everything after the first colon, trimmed; "Area: 0.25" gives name Area
                        ' and value "0.25".
                        VariableValue = SessionInputLine.Substring(SessionInputLine.IndexOf(":") + 1).Trim

                        'Check for non-numeric data on entries below
                        If VariableName <> "DateEntry" AndAlso VariableName <> "DateModified" AndAlso _
                            VariableName.Contains("Units") = False AndAlso VariableName.Contains("Name") = False AndAlso _
                            VariableName.Contains("Type") = False AndAlso VariableName.Contains("Number") = False AndAlso _
                            VariableName <> "HasEmbeddedPipes" AndAlso VariableName <> "Coating" AndAlso _
                            VariableName <> "WorkingFluid" AndAlso VariableName <> "DualBore" AndAlso _
                            VariableName <> "Mnemonic" AndAlso VariableName <> "OuterLayer" AndAlso _
                            VariableName <> "Component" AndAlso VariableName <> "Material" AndAlso _
                            VariableValue.Contains("Heater") = False AndAlso VariableValue.Contains("Control") = False Then
                            If Common.IsNumericPlus(VariableValue) = False Then
                                ' Clearing the name makes the Select Case skip this line, so the
                                ' entry keeps its default, for example emissivity 0.01.
                                MsgBox("Warning: Non-Numeric (" & VariableValue & ") found for Insulation parameter " & VariableName)
                                VariableName = ""
                            End If
                        End If
                    End If


                    Select Case VariableName
                        Case "DesignElementName"
                            'Component name already defined, nothing to do here
                        Case "SurvLowUnits"
                            CurIns.SurvLowUnits = VariableValue
                        Case "OpLowUnits"
                            CurIns.OpLowUnits = VariableValue
                        Case "OpHighUnits"
                            CurIns.OpHighUnits = VariableValue
                        Case "SurvHighUnits"
                            CurIns.SurvHighUnits = VariableValue
                        Case "AreaUnits"
                            CurIns.AreaUnits = VariableValue
                        Case "MassUnits"
                            CurIns.MassUnits = VariableValue
                        Case "CostUnits"
                            CurIns.CostUnits = VariableValue
                        Case "DateEntry"
                            ' Appends one default to every per-entry list, including OuterLayer,
                            ' Area and both emissivities, so SurvLow.Count - 1 addresses the same
                            ' entry in all of them.
                            CurIns.DateModified.Add(Date.Now)
                            CurIns.SurvLow.Add(0)
                            CurIns.OpLow.Add(0)
                            CurIns.OpHigh.Add(0)
                            CurIns.OuterLayer.Add("")
                            CurIns.SurvHigh.Add(0)
                            CurIns.EffectiveEmissivityLow.Add(0.01)
                            CurIns.EffectiveEmissivityHigh.Add(0.05)
                            CurIns.Area.Add(0)
                            CurIns.Mass.Add(0)
                            CurIns.Cost.Add(0)
                            CurIns.TRL.Add(9)
                            CurIns.PartNumber = ""
                            CurIns.SerialNumber = ""
                        Case "DateModified"
                            ' CDate replaces the Date.Now value set at the entry's start.
                            CurIns.DateModified(CurIns.SurvLow.Count - 1) = CDate(VariableValue)
                        Case "OuterLayer"
                            CurIns.OuterLayer(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "EffectiveEmissivityLow"
                            CurIns.EffectiveEmissivityLow(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "EffectiveEmissivityHigh"
                            CurIns.EffectiveEmissivityHigh(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "SurvLow"
                            CurIns.SurvLow(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "OpLow"
                            CurIns.OpLow(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "OpHigh"
                            CurIns.OpHigh(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "SurvHigh"
                            CurIns.SurvHigh(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "Area"
                            CurIns.Area(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "Mass"
                            CurIns.Mass(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "Cost"
                            CurIns.Cost(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "TRL"
                            CurIns.TRL(CurIns.SurvLow.Count - 1) = VariableValue
                        Case "PartNumber"
                            CurIns.PartNumber = VariableValue
                        Case "SerialNumber"
                            CurIns.SerialNumber = VariableValue
                    End Select
                Loop
            End Sub

#End Region

        End Class

        Partial Public Class SpreadInterfaceMaterial
            Inherits SpreadDesigns

#Region "Fields/Declarations"

            '------------------------------------------
            ' Spread Interface Material related
            '------------------------------------------
            'Interface-specific variables
            'List of things between which the interface material exists
            Public Component As New List(Of String)
            ''' <summary>
            ''' Both readers above exempt the names Component and Material from the numeric check,
            ''' so text values under those names are not flagged.
            ''' </summary>
            Public Material As New List(Of String)

            ''' <summary>
            ''' Per-entry lists; the unit strings below hold one unit for all entries.
            ''' </summary>
            Public Thickness As New List(Of Single)
            Public HeatTransferCoefficient As New List(Of Single)

            Public ThicknessUnits As String = "m"
            Public HeatTransferCoefficientUnits As String = "W/m2 C"

#End Region

#Region "Constructors"

            ''' <summary>
            ''' DesignElementType is fixed to "InterfaceMaterial" for every instance.
            ''' </summary>
            Public Sub New(ByVal ComponentName As String)
                Me.DesignElementName = ComponentName
                Me.DesignElementType = "InterfaceMaterial"
            End Sub

#End Region

        End Class

    End Class

End Class
End Namespace
