' Two event handlers on the COVeR form react to edits in the sigma box and in the unit, auto-save
' and font boxes. Each copies the new text into the shared tarpPreference object and saves the
' preferences. Both first record the event in the shared CoverGUILog ring through CoverGUIIndex.
' Both use On Error GoTo with a label that normal flow also reaches, so the real work sits in the
' Else branch of the error check. The sigma handler derives SigmaMultiplier from the typed value
' and SigmaVal. When a "To" box changes, the units handler rebuilds unit lists and a two-way
' conversion table from the unit conversion file, then stores the factor (and, for temperature,
' the offset) for the chosen From and To units in fields such as TimeMultiplier.
Imports TARP.tarpSession
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on every text change of SigmaComboBox, so each keystroke recomputes the multiplier and
    ''' saves the preferences again.
    ''' </summary>
    Private Sub SigmaComboBox_TextChanged(sender As Object, e As System.EventArgs) Handles SigmaComboBox.TextChanged

        On Error GoTo ErrHndlr

        ' CoverGUILog is used as a ring. The index moves forward by one and wraps to 1, not 0,
        ' once it passes the array's upper bound. With an upper bound of 100, the entry after slot
        ' 100 goes to slot 1.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "SigmaCombobox_Changed"

' Normal flow falls through to this label with Err.Number 0, so the Else branch does the work. An
' error raised inside that branch jumps back here while the handler is enabled and is shown in the
' message box.
ErrHndlr:

        If Err.Number <> 0 Then
            MsgBox("Error in SigmaComboBox_TextChanged Method:" & Err.Description)
        Else

            ' The three remembered tree selections are blanked and the group level is set to
            ' Byte.MaxValue whenever sigma changes.
            LastTempTreeNodeSelection = ""
            LastTempTreeSubmodelSelection = ""
            LastTempTreeGroupSelection = ""
            LastTempTreeGroupLevel = Byte.MaxValue

            ' The multiplier is the typed value divided by SigmaVal, and the zero check avoids
            ' dividing by zero. And evaluates both sides. With SigmaVal 5.67E-8 and text
            ' "1.134E-7" the multiplier is 2. Text that CSng cannot convert raises an error that
            ' the handler reports.
            If Not IsNothing(sender.text) And SigmaVal <> 0 Then SigmaMultiplier = CSng(sender.text) / SigmaVal

            ' LocalSigma is updated only when CoverData is loaded. The preference below is updated
            ' either way.
            If Not IsNothing(CoverData) Then
                CoverData.BHF.LocalSigma = sender.text
            End If

            ' The raw text, not the converted number, is stored and saved.
            tarpPreference.StefanBoltzman = sender.text
            tarpPreferences.SavePreferences()

        End If

    End Sub


    ''' <summary>
    ''' One handler serves fifteen controls and branches on sender.name. Only the twelve unit boxes
    ''' touch the conversion tables. AutoSaveInterval, TextFontSize and TextFont only update
    ''' preferences.
    ''' </summary>
    Private Sub TimeUnits_TextChanged(sender As System.Object, e As System.EventArgs) Handles TimeUnitsFrom.TextChanged, TimeUnitsTo.TextChanged, TempUnitsFrom.TextChanged, TempUnitsTo.TextChanged, HeatUnitsFrom.TextChanged, HeatUnitsTo.TextChanged, CapUnitsFrom.TextChanged, CapUnitsTo.TextChanged, LinCondUnitsFrom.TextChanged, LinCondUnitsTo.TextChanged, RadCondUnitsFrom.TextChanged, RadCondUnitsTo.TextChanged, AutoSaveInterval.TextChanged, TextFontSize.TextChanged, TextFont.TextChanged

        Dim FSO As New FSO2
        Dim TempLine As String
        Dim TempArray() As String
        Dim ValidUnitSplit As Integer
        ' Units holds unit names by type and slot, and Conversions holds a factor and an offset
        ' per type, from slot and to slot. Both are local and rebuilt on each call, and they stay
        ' Nothing unless a "To" box fired and the file exists.
        Dim Units(,) As String
        Dim z As Integer
        Dim Counter As Integer
        Dim FromIndex As Integer        'integer index for units to convert from
        Dim ToIndex As Integer          'integer index for units to convert to
        Dim UnitType As Integer
        Dim Conversions(,,,) As Single
        ' Declared at method level so the error branch can close a reader left open mid-file.
        Dim UnitReader As StreamReaderPlus


        On Error GoTo ErrHndlr

        ' Same ring logging as the sigma handler, tagged with the sender's name.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "TimeUnits_TextChanged: " & sender.name

' The same fall-through label pattern applies. On an error, the reader is closed before the
' message is shown.
ErrHndlr:
        If Err.Number <> 0 Then
            If Not IsNothing(UnitReader) Then UnitReader.Close()
            MsgBox("Error in TimeUnits_TextChanged Method:" & Err.Description)
        Else


            ' Only boxes whose name ends in "To" reload the conversion file. A "From" box change
            ' skips the tables entirely.
            If sender.name Like "*To" Then

                If FSO.FileExists(AdditionalFiles.UnitConversionFile) Then

                    'clear out units variables
                    ReDim Conversions(5, 10, 10, 1)
                    ' Six unit types by eleven slots. The searches below only use slots 0 to 9.
                    ReDim Units(5, 10)
                    ' Each unit starts with an identity conversion to itself (factor 1, offset 0),
                    ' so choosing the same From and To unit yields 1 even when the file has no
                    ' such line.
                    For Counter = 0 To 5
                        For z = 0 To 9
                            Conversions(Counter, z, z, 0) = 1
                            Conversions(Counter, z, z, 1) = 0
                        Next
                    Next

                    'now fill up the variables with data from file

                    UnitReader = Common.OpenStreamReader(AdditionalFiles.UnitConversionFile, True, True, True)

' Each file line is read as type, from unit, to unit, factor, offset. The loop runs on GoTo labels
' until ReadLine returns Nothing.
StartOFLoop:

                    TempLine = UnitReader.ReadLine
                    If IsNothing(TempLine) Then GoTo EndOfLoop

                    ' ValidUnitSplit receives the field count from ParseString and bounds the
                    ' temperature clean-up loop.
                    TempArray = Common.ParseString(TempLine, ",", ValidUnitSplit, True)

                    ' Type names map to rows 0 to 5. Any other first field leaves -1, and the line
                    ' is skipped below.
                    UnitType = -1
                    Select Case TempArray(0)
                        Case "Time"
                            UnitType = 0
                        Case "Temperature"
                            UnitType = 1
                        Case "Heat"
                            UnitType = 2
                        Case "Area"
                            UnitType = 3
                        Case "Conductance"
                            UnitType = 4
                        Case "Capacitance"
                            UnitType = 5
                    End Select

                    'change the declaration of temperature when DegF or DegC present
                    '**************************************************************
                    If UnitType = 1 Then        'then this is a temperature line of code
                        ' Temperature fields are normalised to the degree sign: "F" becomes "°F",
                        ' "C" becomes "°C", and a leading character with code 63 ('?') is
                        ' replaced, so "?F" also becomes "°F".
                        For Counter = 0 To ValidUnitSplit - 1
                            If TempArray(Counter) = "F" Then TempArray(Counter) = "°F"
                            If TempArray(Counter) = "C" Then TempArray(Counter) = "°C"
                            If TempArray(Counter) <> "" AndAlso Asc(TempArray(Counter).Substring(0, 1)) = 63 Then TempArray(Counter) = "°" & TempArray(Counter).Substring(1)
                        Next Counter
                    End If

                    ' Lines with an unknown type are skipped only after the temperature step,
                    ' which does not run for them anyway.
                    If UnitType = -1 Then GoTo StartOFLoop

                    'determine if "From User Unit" is in the unit list
                    '**************************************************************
                    FromIndex = -1
                    ' Finds the slot already holding this unit name. While searching, it also
                    ' remembers the first empty slot. Exit For leaves Counter below 10 on a match,
                    ' so Counter = 10 afterwards means not found. With row {"s","min","",...} and
                    ' unit "hr", FromIndex ends at 2.
                    For Counter = 0 To 9
                        If TempArray(1) = Units(UnitType, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(UnitType, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    'if not found, then add it the FromIndex value will contain the last position with "" in it
                    If Counter = 10 Then
                        ' With no match and no empty slot, the reader is closed and the handler
                        ' exits. The preferences are not saved and the multipliers keep their old
                        ' values.
                        If FromIndex = -1 Then
                            UnitReader.Close()
                            MsgBox("Maximum number of units reached!  Please contact software vendor")
                            Exit Sub
                        Else
                            ' An unknown unit takes the first empty slot, so units are numbered in
                            ' the order they first appear in the file.
                            Units(UnitType, FromIndex) = TempArray(1)
                        End If
                    End If

                    'determine if "To User Unit" is in the unit list
                    '**************************************************************
                    ToIndex = -1
                    ' The same search and slot assignment for the target unit.
                    For Counter = 0 To 9
                        If TempArray(2) = Units(UnitType, Counter) Then
                            ToIndex = Counter
                            Exit For
                        End If
                        If Units(UnitType, Counter) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    'if not found, then add it the ToIndex value will contain the last position with "" in it
                    If Counter = 10 Then
                        If ToIndex = -1 Then
                            UnitReader.Close()
                            MsgBox("Maximum number of units reached!  Please contact software vendor")
                            Exit Sub
                        Else
                            Units(UnitType, ToIndex) = TempArray(2)
                        End If
                    End If

                    '####################################################################################
                    'now that we have determined the index for both the "From User Unit" and the
                    'index for the "To User Unit", begin populating the conversion factors.
                    '####################################################################################

                    If IsNumericPlus(TempArray(3)) And IsNumericPlus(TempArray(4)) Then
                        'then enter the multiplier and offset
                        Conversions(UnitType, FromIndex, ToIndex, 0) = CSng(TempArray(3))
                        ' Stores the forward conversion. A later line for the same pair overwrites
                        ' it.
                        Conversions(UnitType, FromIndex, ToIndex, 1) = CSng(TempArray(4))

                        'with the ToIndex, the same conversion also applies.
                        Conversions(UnitType, ToIndex, FromIndex, 0) = 1.0 / CSng(TempArray(3))
                        ' The reverse entry inverts value × factor + offset. For Celsius to
                        ' Fahrenheit with 1.8 and 32, Fahrenheit to Celsius gets 1/1.8 ≈ 0.5556
                        ' and −32/1.8 ≈ −17.78. A later file line for the reverse pair replaces
                        ' these derived values.
                        Conversions(UnitType, ToIndex, FromIndex, 1) = -CSng(TempArray(4)) / CSng(TempArray(3))

                    Else
                        MsgBox("Non-numeric data found in Unit Conversion File.." & vbCrLf & _
                                "Defaulting to Multiplier of 1 and Offset of 0" & vbCrLf & _
                                "for UnitType=" & TempArray(0) & ", FromUnits=" & TempArray(1) & _
                                ", ToUnits=" & TempArray(2) & vbCrLf & TempArray(3) & ", " & _
                                IsNumericPlus(TempArray(3)).ToString & "; " & _
                                TempArray(4) & ", " & IsNumericPlus(TempArray(4)).ToString)
                        ' Non-numeric factor or offset fields fall back to identity in both
                        ' directions, after the message names the offending line.
                        Conversions(UnitType, FromIndex, ToIndex, 0) = 1
                        Conversions(UnitType, FromIndex, ToIndex, 1) = 0

                        Conversions(UnitType, ToIndex, FromIndex, 0) = 1
                        Conversions(UnitType, ToIndex, FromIndex, 1) = 0
                    End If

                    ' Continues with the next line. Only a Nothing line ends the loop.
                    GoTo StartOFLoop

EndOfLoop:
                    ' Closing here and clearing the reference keeps the error branch from closing
                    ' the reader a second time.
                    UnitReader.Close()  'close the file
                    UnitReader = Nothing 'release file reader to program

                End If                         'close if statement looking for a file
            End If                              'close if statement looking for sender.name to be like NAME-"To"

            ' Both indices are reset so each "To" case starts a fresh lookup.
            FromIndex = -1
            ToIndex = -1
            ' "From" cases only store the preference text. The multipliers change only when a "To"
            ' box changes, using the From box's current text.
            Select Case sender.name
                Case "TimeUnitsFrom"
                    tarpPreference.TimeUnits = TimeUnitsFrom.Text
                Case "HeatUnitsFrom"
                    tarpPreference.HeatUnits = HeatUnitsFrom.Text
                Case "TempUnitsFrom"
                    tarpPreference.TempUnits = TempUnitsFrom.Text
                Case "CapUnitsFrom"
                    tarpPreference.CapUnits = CapUnitsFrom.Text
                Case "LinCondUnitsFrom"
                    tarpPreference.LinCondUnits = LinCondUnitsFrom.Text
                Case "RadCondUnitsFrom"
                    tarpPreference.RadCondUnits = RadCondUnitsFrom.Text

                Case "TimeUnitsTo"
                    tarpPreference.DisplayTimeUnits = TimeUnitsTo.Text

                    ' Looks up the From text in the Time row, falling back to the first empty
                    ' slot. If the file was missing, Units is Nothing here, and the access raises
                    ' an error that the handler reports.
                    For Counter = 0 To 9
                        If TimeUnitsFrom.Text = Units(0, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(0, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    ' Looks up the To text in the same row, stopping at the first matching slot.
                    For z = 0 To 9
                        If TimeUnitsTo.Text = Units(0, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(0, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    ' Only the factor is used for time. With a file line "Time,s,min,0.016667,0",
                    ' From "s" and To "min" give 0.016667.
                    TimeMultiplier = Conversions(0, FromIndex, ToIndex, 0)
                Case "HeatUnitsTo"
                    tarpPreference.DisplayHeatUnits = HeatUnitsTo.Text

                    ' Heat units are looked up in row 2.
                    For Counter = 0 To 9
                        If HeatUnitsFrom.Text = Units(2, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(2, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    For z = 0 To 9
                        If HeatUnitsTo.Text = Units(2, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(2, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    HeatMultiplier = Conversions(2, FromIndex, ToIndex, 0)
                Case "TempUnitsTo"
                    tarpPreference.DisplayTempUnits = TempUnitsTo.Text

                    ' Temperature units are looked up in row 1, the row whose names were
                    ' normalised to the degree sign while loading.
                    For Counter = 0 To 9
                        If TempUnitsFrom.Text = Units(1, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(1, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    For z = 0 To 9
                        If TempUnitsTo.Text = Units(1, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(1, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    ' Temperature is the only case that also takes the offset. Celsius to
                    ' Fahrenheit from a line "Temperature,C,F,1.8,32" yields 1.8 and 32.
                    TemperatureMultiplier = Conversions(1, FromIndex, ToIndex, 0)
                    TemperatureOffset = Conversions(1, FromIndex, ToIndex, 1)

                Case "CapUnitsTo"
                    tarpPreference.DisplayCapUnits = CapUnitsTo.Text

                    ' Capacitance units are looked up in row 5.
                    For Counter = 0 To 9
                        If CapUnitsFrom.Text = Units(5, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(5, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    For z = 0 To 9
                        If CapUnitsTo.Text = Units(5, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(5, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    CapacitanceMultiplier = Conversions(5, FromIndex, ToIndex, 0)
                Case "LinCondUnitsTo"
                    tarpPreference.DisplayLinCondUnits = LinCondUnitsTo.Text

                    ' Linear conductance units are looked up in row 4, filled from lines typed
                    ' Conductance.
                    For Counter = 0 To 9
                        If LinCondUnitsFrom.Text = Units(4, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(4, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    For z = 0 To 9
                        If LinCondUnitsTo.Text = Units(4, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(4, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    LinCondMultiplier = Conversions(4, FromIndex, ToIndex, 0)
                Case "RadCondUnitsTo"
                    tarpPreference.DisplayRadCondUnits = RadCondUnitsTo.Text

                    ' Radiation conductance units are looked up in row 3, the row filled from
                    ' lines whose first field is Area.
                    For Counter = 0 To 9
                        If RadCondUnitsFrom.Text = Units(3, Counter) Then
                            FromIndex = Counter
                            Exit For
                        End If
                        If Units(3, Counter) = "" And FromIndex = -1 Then
                            FromIndex = Counter
                        End If
                    Next

                    For z = 0 To 9
                        If RadCondUnitsTo.Text = Units(3, z) Then
                            ToIndex = z
                            Exit For
                        End If
                        If Units(3, z) = "" And ToIndex = -1 Then
                            ToIndex = Counter
                        End If
                    Next

                    RadCondMultiplier = Conversions(3, FromIndex, ToIndex, 0)

                Case "BackgroudColor"
                    tarpPreference.GraphicsBackColor = "Gray"

                Case "ForegroundColor"
                    tarpPreference.GraphicsForeColor = "Gray"

                Case "AutoSaveInterval"
                    ' The interval is stored as typed, and LastSaveTime is reset to the current
                    ' time together with it.
                    tarpPreference.AutoSaveInterval = AutoSaveInterval.Text
                    LastSaveTime = Now

                Case "TextFont", "TextFontSize"
                    ' A blank font name falls back to "Arial".
                    If IsNothing(TextFontSize.Text) OrElse TextFont.Text = "" Then
                        tarpPreference.GraphicsFont = "Arial"
                    Else
                        tarpPreference.GraphicsFont = TextFont.Text
                    End If

                    ' A missing or blank size falls back to 10.
                    If IsNothing(TextFontSize.Text) OrElse TextFontSize.Text = "" Then
                        tarpPreference.GraphicsFontSize = 10
                    Else
                        tarpPreference.GraphicsFontSize = TextFontSize.Text
                    End If

                    ' A new Font is built for every box and connector, and each of the five
                    ' diagrams that exists gets the same face and size.
                    If Not IsNothing(MajorGHM) Then
                        With MajorGHM
                            For Counter = 0 To .HMBoxes.Count - 1
                                .HMBoxes.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                                ' Box height and width are halved so that a smaller font can shrink
                                ' the box, as drawing only grows a box to fit its labels (110 % of
                                ' their width). For labels now 50 wide, a box 80 wide becomes 55 at
                                ' the next draw, and a box 300 wide stays at 150.
                                .HMBoxes.Item(Counter).Height = .HMBoxes.Item(Counter).Height / 2
                                .HMBoxes.Item(Counter).Width = .HMBoxes.Item(Counter).Width / 2
                            Next
                            For Counter = 0 To .HMConnectors.Count - 1
                                .HMConnectors.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                            Next
                        End With
                    End If
                    If Not IsNothing(MinorGHM) Then
                        With MinorGHM
                            For Counter = 0 To .HMBoxes.Count - 1
                                .HMBoxes.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                                .HMBoxes.Item(Counter).Height = .HMBoxes.Item(Counter).Height / 2
                                .HMBoxes.Item(Counter).Width = .HMBoxes.Item(Counter).Width / 2
                            Next
                            For Counter = 0 To .HMConnectors.Count - 1
                                .HMConnectors.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                            Next
                        End With
                    End If
                    If Not IsNothing(SubGHM) Then
                        With SubGHM
                            For Counter = 0 To .HMBoxes.Count - 1
                                .HMBoxes.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                                .HMBoxes.Item(Counter).Height = .HMBoxes.Item(Counter).Height / 2
                                .HMBoxes.Item(Counter).Width = .HMBoxes.Item(Counter).Width / 2
                            Next
                            For Counter = 0 To .HMConnectors.Count - 1
                                .HMConnectors.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                            Next
                        End With
                    End If
                    If Not IsNothing(Sub2GHM) Then
                        With Sub2GHM
                            For Counter = 0 To .HMBoxes.Count - 1
                                .HMBoxes.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                                .HMBoxes.Item(Counter).Height = .HMBoxes.Item(Counter).Height / 2
                                .HMBoxes.Item(Counter).Width = .HMBoxes.Item(Counter).Width / 2
                            Next
                            For Counter = 0 To .HMConnectors.Count - 1
                                .HMConnectors.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                            Next
                        End With
                    End If
                    If Not IsNothing(Sub3GHM) Then
                        With Sub3GHM
                            For Counter = 0 To .HMBoxes.Count - 1
                                .HMBoxes.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                                .HMBoxes.Item(Counter).Height = .HMBoxes.Item(Counter).Height / 2
                                .HMBoxes.Item(Counter).Width = .HMBoxes.Item(Counter).Width / 2
                            Next
                            For Counter = 0 To .HMConnectors.Count - 1
                                .HMConnectors.Item(Counter).TextFont = New Font(tarpPreference.GraphicsFont, tarpPreference.GraphicsFontSize)
                            Next
                        End With
                    End If
                    ' Forces the redraw now, so the new fonts and the halved box sizes take effect
                    ' immediately.
                    PictureBox1.Refresh()
            End Select
            ' Every branch ends by saving the preferences, including the "From" and font cases.
            ' This call is not reached after an error or the full-table exit.
            tarpPreferences.SavePreferences()
        End If

    End Sub

End Class
End Namespace
