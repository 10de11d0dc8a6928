' Loads and saves spread design records kept as parallel per-entry lists in a line-based session
' text format. Each record is a block between bracketed tags: "Key: value" lines for units and
' other single values come first, then one [DateEntry]...[/DateEntry] block per list index.
' SpreadRadiator.ReadFromSession walks such a block line by line. On [DateEntry] it appends a
' default item to every list, and each key that follows overwrites the newest item.
' SpreadHeatPipe.WriteToSession emits the same layout from its own lists, indexing them all by
' DateModified's count. Non-numeric values for numeric keys are reported in a message box and
' skipped rather than stopping the read.
Imports System.IO

Namespace TARP
Partial Public Class SpreadObjects

    Partial Public Class SpreadDesigns
        '######## Spread Radiator ########
        Partial Public Class SpreadRadiator
            Inherits TARP.SpreadObjects.SpreadDesigns
            ' SpreadRadiator inherits from SpreadDesigns

            ' Public subroutines and functions.
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReader, CurRad As SpreadRadiator)
                ' Read contents of Session file created in WriteToSession method.
                Dim LineString As String
                ' prefix holds the key that the Select Case below acts on; it is declared outside
                ' the loop, so a line that does not assign it (the [SpreadRadiator] tag) leaves
                ' the previous line's key and value in place.
                Dim prefix As String
                Dim suffix As String

                ' Each pass reads one line, splits it into a key and value, then applies that pair
                ' to CurRad rather than to the instance the method is called on.
                Do
                    ' The loop ends at [/SpreadRadiator] or at the end of the stream.
                    LineString = SessionTextStream.ReadLine()
                    ' ReadLine returns Nothing at end of stream, so a stream without the closing
                    ' tag simply ends the read with whatever entries were built.
                    If LineString Is Nothing Then Exit Do
                    LineString = LineString.Trim()
                    If LineString = "[SpreadRadiator]" Then
                    ElseIf LineString = "[/SpreadRadiator]" Then
                        Exit Do
                    ElseIf LineString = "[DateEntry]" Then
                        prefix = "DateEntry"
                    ElseIf LineString = "[/DateEntry]" Then
                        ' "/DateEntry" matches no case, so the closing tag replaces the previous
                        ' line's key and nothing is written for it.
                        prefix = "/DateEntry"
                    Else
                        ' The split is at the first colon only, so "PartNumber: A:B" gives key
                        ' "PartNumber" and value "A:B". Every line other than the four tags must
                        ' contain a colon, because IndexOf returns -1 otherwise and Substring(0,
                        ' -1) throws.
                        prefix = LineString.Substring(0, LineString.IndexOf(":")).Trim()
                        suffix = LineString.Substring(LineString.IndexOf(":") + 1).Trim()
                        ' The keys listed here hold text and skip the numeric check, as does any
                        ' key containing Units, Name, Type or Number (so PartNumber, SerialNumber
                        ' and ComponentName). All other keys, such as SurvLow or TRL, must pass
                        ' IsNumericPlus.
                        If (prefix <> "DateEntry") AndAlso (prefix <> "DateModified") AndAlso (Not prefix.Contains("Units")) AndAlso (Not prefix.Contains("Name")) AndAlso (Not prefix.Contains("Type")) AndAlso (Not prefix.Contains("Number")) AndAlso (prefix <> "HasEmbeddedPipes") AndAlso (prefix <> "Coating") AndAlso (prefix <> "WorkingFluid") AndAlso (prefix <> "DualBore") AndAlso (prefix <> "Mnemonic") AndAlso (prefix <> "OuterLayer") AndAlso (prefix <> "Component") AndAlso (prefix <> "Material") Then
                            ' A value mentioning Heater or Control is also let through without the
                            ' numeric check.
                            If (Not suffix.Contains("Heater")) AndAlso (Not suffix.Contains("Control")) Then
                                ' Warns and skips the value; reading continues and the field keeps
                                ' its default.
                                If IsNumericPlus(suffix) = False Then
                                    MsgBox("Warning: Non-Numeric (" & suffix & ") found for Radiator Design parameter " & prefix)
                                    ' Blanking the key makes the Select Case below match nothing,
                                    ' so the field keeps the default added at [DateEntry].
                                    prefix = ""
                                End If
                            End If
                        End If
                    End If

                    ' Units and text keys set single fields, while numeric keys overwrite the
                    ' newest item of their list.
                    Select Case prefix
                        ' The key is recognised but ignored, so the name is not read back here.
                        Case "ComponentName"
                        Case "HasEmbeddedPipes"
                            CurRad.HasEmbeddedHeatPipes = suffix
                        Case "SurvLowUnits"
                            CurRad.SurvLowUnits = suffix
                        Case "OpLowUnits"
                            CurRad.OpLowUnits = suffix
                        Case "OpHighUnits"
                            CurRad.OpHighUnits = suffix
                        Case "SurvHighUnits"
                            CurRad.SurvHighUnits = suffix
                        Case "StabilityUnits"
                            CurRad.StabilityUnits = suffix
                        Case "GradientUnits"
                            CurRad.GradientUnits = suffix
                        Case "AreaUnits"
                            CurRad.AreaUnits = suffix
                        Case "MassUnits"
                            CurRad.MassUnits = suffix
                        Case "CostUnits"
                            CurRad.CostUnits = suffix
                        ' Opens a new entry by appending one default value to every per-entry
                        ' list, so all lists grow together and stay index-aligned. For example,
                        ' after two [DateEntry] tags each list holds two items and later keys
                        ' write index 1.
                        Case "DateEntry"
                            CurRad.DateModified.Add(Now())
                            CurRad.SurvLow.Add(0.0F)
                            CurRad.OpLow.Add(0.0F)
                            CurRad.OpHigh.Add(0.0F)
                            CurRad.SurvHigh.Add(0.0F)
                            CurRad.PF_Qual_Low.Add(0.0F)
                            CurRad.PF_Qual_High.Add(0.0F)
                            CurRad.Stability.Add(0.0F)
                            CurRad.Gradient.Add(0.0F)
                            CurRad.Area.Add(0.0F)
                            CurRad.Coating.Add(0.0)
                            CurRad.Mass.Add(0.0F)
                            CurRad.Cost.Add(0.0F)
                            ' TRL starts at 9 and DateModified at the current time until the file
                            ' supplies values.
                            CurRad.TRL.Add(9)
                            ' Part and serial numbers are single fields cleared for each entry, so
                            ' after the read they hold the last entry's values.
                            CurRad.PartNumber = ""
                            CurRad.SerialNumber = ""
                        Case "DateModified"
                            ' SurvLow.Count - 1 is the index for every list, which relies on all
                            ' lists having grown together at [DateEntry]. A data key before the
                            ' first [DateEntry] gives index -1 and throws. The string is converted
                            ' to the list's element type on assignment.
                            CurRad.DateModified.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "SurvLow"
                            CurRad.SurvLow.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "OpLow"
                            CurRad.OpLow.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "OpHigh"
                            CurRad.OpHigh.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "SurvHigh"
                            CurRad.SurvHigh.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "PF_Qual_Low"
                            CurRad.PF_Qual_Low.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "PF_Qual_High"
                            CurRad.PF_Qual_High.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Stability"
                            CurRad.Stability.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Gradient"
                            CurRad.Gradient.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Area"
                            CurRad.Area.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Coating"
                            CurRad.Coating.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Mass"
                            CurRad.Mass.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "Cost"
                            CurRad.Cost.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "TRL"
                            CurRad.TRL.Item(CurRad.SurvLow.Count - 1) = suffix
                        Case "PartNumber"
                            CurRad.PartNumber = suffix
                        Case "SerialNumber"
                            CurRad.SerialNumber = suffix
                    End Select
                Loop
            End Sub
        End Class

        '###### End Spread Radiator ######

        '######## Spread HeatPipe ########
        Partial Public Class SpreadHeatPipe
            Inherits TARP.SpreadObjects.SpreadDesigns
            ' SpreadHeatPipe inherits from SpreadDesigns

            ' Properties
            Public WorkingFluid As New List(Of String)
            ''' <summary>
            ''' Item i of each list belongs to the same dated entry as DateModified item i.
            ''' </summary>
            Public DualBore As New List(Of Boolean)
            Public Length As New List(Of Single)
            Public HeatpipeDiameter As New List(Of Single)
            Public FlangeWidth As New List(Of Single)
            Public FlangeThickness As New List(Of Single)

            ' Units can be defined for each list item here as the same property for all spread instances.
            Public LengthUnits As String = "m"
            Public HeatpipeDiameterUnits As String = "m"
            Public FlangeWidthUnits As String = "m"
            Public FlangethicknessUnits As String = "m"
            ''' <summary>
            ''' These are temperature limits, one per entry, labelled by the matching Units fields
            ''' below.
            ''' </summary>
            Public SurvLow As New List(Of Single)
            Public OpLow As New List(Of Single)
            Public OpHigh As New List(Of Single)
            Public SurvHigh As New List(Of Single)
            Public PF_Qual_Low As New List(Of Single)
            Public PF_Qual_High As New List(Of Single)

            Public SurvLowUnits As String = "C"
            Public OpLowUnits As String = "C"
            Public OpHighUnits As String = "C"
            Public SurvHighUnits As String = "C"
            Public PF_QualLowUnits As String = "C"
            Public PF_QualHighUnits As String = "C"

            ' Public subroutines and functions.
            Sub New(ComponentName As String)
                ' Initiate the SpreadHeatPipe
                DesignElementName = ComponentName
                ' The type tag is fixed, while the name comes from the caller.
                DesignElementType = "Heatpipe"
            End Sub
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                ' Write contents of List objects to Session file.

                With SessionTextStream
                    ' The header and unit lines go first, so a reader sets units before any
                    ' [DateEntry] block.
                    .WriteLine("[SpreadHeatpipe]")
                    .WriteLine("DesignElementName: " & Me.DesignElementName)
                    .WriteLine("DesignElementType: " & Me.DesignElementType)
                    .WriteLine("SurvLowUnits: " & Me.SurvLowUnits)
                    .WriteLine("OpLowUnits: " & Me.OpLowUnits)
                    .WriteLine("OpHighUnits: " & Me.OpHighUnits)
                    .WriteLine("SurvHighUnits: " & Me.SurvHighUnits)
                    .WriteLine("LengthUnits: " & Me.LengthUnits)
                    .WriteLine("HeatpipeDiameterUnits: " & Me.HeatpipeDiameterUnits)
                    .WriteLine("FlangeWidthUnits: " & Me.FlangeWidthUnits)
                    .WriteLine("FlangeThicknessUnits: " & Me.FlangethicknessUnits)
                    .WriteLine("MassUnits: " & Me.MassUnits)
                    .WriteLine("CostUnits: " & Me.CostUnits)
                    ' DateModified's count drives the loop, so every list indexed below must hold
                    ' at least that many items or Item throws.
                    For LoopC As Integer = 0 To Me.DateModified.Count - 1
                        .WriteLine("[DateEntry]")
                        .WriteLine("DateModified: " & Me.DateModified.Item(LoopC).ToString)
                        .WriteLine("SurvLow: " & Me.SurvLow.Item(LoopC).ToString)
                        .WriteLine("OpLow: " & Me.OpLow.Item(LoopC).ToString)
                        .WriteLine("OpHigh: " & Me.OpHigh.Item(LoopC).ToString)
                        .WriteLine("SurvHigh: " & Me.SurvHigh.Item(LoopC).ToString)
                        .WriteLine("PF_Qual_Low: " & Me.PF_Qual_Low.Item(LoopC).ToString)
                        .WriteLine("PF_Qual_High: " & Me.PF_Qual_High.Item(LoopC).ToString)
                        .WriteLine("WorkingFluid: " & Me.WorkingFluid.Item(LoopC).ToString)
                        .WriteLine("DualBore: " & Me.DualBore.Item(LoopC).ToString)
                        .WriteLine("Length: " & Me.Length.Item(LoopC).ToString)
                        .WriteLine("HeatpipeDiameter: " & Me.HeatpipeDiameter.Item(LoopC).ToString)
                        .WriteLine("FlangeWidth: " & Me.FlangeWidth.Item(LoopC).ToString)
                        .WriteLine("FlangeThickness: " & Me.FlangeThickness.Item(LoopC).ToString)
                        .WriteLine("Mass: " & Me.Mass.Item(LoopC).ToString)
                        .WriteLine("Cost: " & Me.Cost.Item(LoopC).ToString)
                        .WriteLine("TRL: " & Me.TRL.Item(LoopC).ToString)
                        ' PartNumber and SerialNumber are single values, so the same text is
                        ' repeated in every entry block.
                        .WriteLine("PartNumber: " & Me.PartNumber.ToString)
                        .WriteLine("SerialNumber: " & Me.SerialNumber.ToString)
                        .WriteLine("[/DateEntry]")
                    Next
                    ' The closing tag must match the opening tag's spelling exactly, since tags
                    ' are compared as literal strings.
                    .WriteLine("[/SpreadHeatpipe]")
                End With
            End Sub

        End Class
        '###### End Spread HeatPipe ######

    End Class

End Class
End Namespace
