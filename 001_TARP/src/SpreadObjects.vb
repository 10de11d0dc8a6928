' Holds a thermal design session as three lists (requirements, design elements and analysis
' models) and mirrors their names into a caller-supplied TreeView. The constructor builds a fixed
' skeleton of root and category nodes. AddDummyData or ReadFromSession fills the lists from a
' session text file, and WriteToSession writes them back in grouped order. PopulateTree then
' copies element names into the skeleton by position, so it relies on the exact node order the
' constructor created. Design elements share one base-typed list, and the code tells them apart by
' their DesignElementType string before casting.
Namespace TARP
Partial Public Class SpreadObjects
    ''' <summary>
    ''' Requirement entries in the order they were added or read; written first and listed under
    ''' root node 0.
    ''' </summary>
    Public Requirements As New List(Of SpreadRequirements)
    ''' <summary>
    ''' Mixed design subclasses stored as the base type; each is cast to its subclass after its
    ''' DesignElementType string (or its header while reading) identifies it.
    ''' </summary>
    Public Designs As New List(Of SpreadDesigns)
    ''' <summary>
    ''' Analysis models; written last and listed under root node 2.
    ''' </summary>
    Public Analysis As New List(Of SpreadModel)

    ''' <summary>
    ''' The same TreeView the caller passed in, so node changes made here show in the caller's
    ''' control.
    ''' </summary>
    Public SpreadTree As TreeView

    ''' <summary>
    ''' Builds the node skeleton that PopulateTree addresses by index: roots 0 Requirements, 1
    ''' Design, 2 Analysis; under Design, categories 0 to 9 in the order added below.
    ''' </summary>
    Public Sub New(ByVal MyTreeView As TreeView)
        SpreadTree = MyTreeView

        ' Clearing first guarantees the three roots land at indexes 0, 1 and 2 even if the control
        ' already held nodes.
        SpreadTree.Nodes.Clear()
        SpreadTree.Nodes.Add("Requirements")
        SpreadTree.Nodes.Add("Design")
        SpreadTree.Nodes.Add("Analysis")

        ' The order of these ten children fixes the indexes PopulateTree uses (Coatings 0 through
        ' Other 9). Inserting or reordering one shifts every later category. There is no Heaters
        ' category because heaters are nested under their heater bus node.
        SpreadTree.Nodes(1).Nodes.Add("Coatings")
        SpreadTree.Nodes(1).Nodes.Add("Radiators")
        SpreadTree.Nodes(1).Nodes.Add("Heatpipes")
        SpreadTree.Nodes(1).Nodes.Add("Heater Bus")
        SpreadTree.Nodes(1).Nodes.Add("Sensors")
        SpreadTree.Nodes(1).Nodes.Add("Insulation")
        SpreadTree.Nodes(1).Nodes.Add("I/F Materials")
        SpreadTree.Nodes(1).Nodes.Add("Doubler/Spreader")
        SpreadTree.Nodes(1).Nodes.Add("Coolers")
        SpreadTree.Nodes(1).Nodes.Add("Other")

        SpreadTree.Refresh()

    End Sub

    ''' <summary>
    ''' Either builds a fixed sample session in memory and saves it to a file, or loads that file
    ''' into the lists, depending on the flag below.
    ''' </summary>
    Public Sub AddDummyData()

        ' True takes the Else branch and only reads the file. False builds the sample entries and
        ' writes them.
        Dim blnUseDummyData As Boolean = True
        If blnUseDummyData = False Then
            Dim writer As System.IO.StreamWriter

            ' Every property is a list, and each sample value is appended as one entry, so each
            ' list here ends up with exactly one element.
            Requirements.Add(New SpreadRequirements("CDH"))
            With Requirements.Last
                .DateModified.Add(Now)
                .CBE_Dissipation.Add(30)
                .Cost.Add(0)
                .Gradient.Add(0)
                .Mass.Add(0)
                .MEV_Dissipation.Add(40)
                .OpHigh.Add(40)
                .OpLow.Add(-10)
                .PF_Qual_High.Add(0)
                .PF_Qual_Low.Add(0)
                .Stability.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-20)
                .TRL.Add(9)
            End With

            Requirements.Add(New SpreadRequirements("MCE"))
            With Requirements.Last
                .DateModified.Add(Now)
                .CBE_Dissipation.Add(18)
                .Cost.Add(0)
                .Gradient.Add(0)
                .Mass.Add(0)
                .MEV_Dissipation.Add(25)
                .OpHigh.Add(40)
                .OpLow.Add(-10)
                .PF_Qual_High.Add(0)
                .PF_Qual_Low.Add(0)
                .Stability.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-20)
                .TRL.Add(9)
            End With

            ' Designs is typed as the base class, so the entry just added is cast back to read its
            ' subclass lists. The cast type must match the constructor on the line before, or
            ' DirectCast throws InvalidCastException.
            Designs.Add(New SpreadDesigns.SpreadCoating("WhitePaint"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadCoating)
                .DateModified.Add(Now)
                .BOL_IR_Emissivity.Add(0.78)
                .BOL_IR_PercentSpecularReflection.Add(0)
                .BOL_IR_PercentSpecularTransmission.Add(0)
                .BOL_IR_Transmissivity.Add(0)
                .BOL_Sol_Absorptivity.Add(0.78)
                .BOL_Sol_PercentSpecularReflection.Add(0)
                .BOL_Sol_PercentSpecularTransmission.Add(0)
                .BOL_Sol_Transmissivity.Add(0)
                .Cost.Add(0)
                .EOL_IR_Emissivity.Add(0.78)
                .EOL_IR_PercentSpecularReflection.Add(0)
                .EOL_IR_PercentSpecularTransmission.Add(0)
                .EOL_IR_Transmissivity.Add(0)
                .EOL_Sol_Absorptivity.Add(0.78)
                .EOL_Sol_PercentSpecularReflection.Add(0)
                .EOL_Sol_PercentSpecularTransmission.Add(0)
                .EOL_Sol_Transmissivity.Add(0)
                .Mass.Add(0)
                .TRL.Add(9)
            End With

            Designs.Add(New SpreadDesigns.SpreadRadiator("Av_Rad"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadRadiator)
                .DateModified.Add(Now)
                .Area.Add(0.15)
                ' The radiator names its coating by a string equal to the coating element's name
                ' above. The link is by name only, with no object reference.
                .Coating.Add("WhitePaint")
                .Cost.Add(0)
                .Gradient.Add(0)
                .Mass.Add(0)
                .OpHigh.Add(40)
                .OpLow.Add(-20)
                .PF_Qual_High.Add(0)
                .PF_Qual_Low.Add(0)
                .Stability.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-40)
                .TRL.Add(9)
            End With

            Designs.Add(New SpreadDesigns.SpreadSensor("Rad_Temp"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadSensor)
                .DateModified.Add(Now)
                .Cost.Add(0)
                .Mass.Add(0)
                .Mnemonic.Add("RAD_TEMP")
                .OpHigh.Add(40)
                .OpLow.Add(-20)
                .SensorType.Add(SensorType.Thermistor)
                .Stability.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-40)
                .TRL.Add(9)
            End With

            Designs.Add(New SpreadDesigns.SpreadInterfaceMaterial("Nusil_Av_to_Rad"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadInterfaceMaterial)
                .DateModified.Add(Now)
                .Cost.Add(0)
                .HeatTransferCoefficient.Add(0.1)
                .Mass.Add(0)
                .Material.Add("Nusil")
                .Thickness.Add(0.001)
                .TRL.Add(9)
            End With

            Designs.Add(New SpreadDesigns.SpreadInsulation("Avionics_MLI"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadInsulation)
                .DateModified.Add(Now)
                .Area.Add(1.0)
                .Cost.Add(0)
                .Mass.Add(0)
                .EffectiveEmissivityHigh.Add(0.05)
                .EffectiveEmissivityLow.Add(0.02)
                .OpHigh.Add(40)
                .OpLow.Add(-20)
                .OuterLayer.Add("GBK")
                .SurvHigh.Add(50)
                .SurvLow.Add(-40)
                .TRL.Add(9)
            End With

            Designs.Add(New SpreadDesigns.SpreadHeaterBus("28V_Bus"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadHeaterBus)
                .DateModified.Add(Now)
                .Cost.Add(0)
                .Mass.Add(0)
                .TRL.Add(9)
                .MinimumVoltage.Add(27)
                .MaximumVoltage.Add(35)
                .AlwaysEnabled.Add(True)
            End With

            Designs.Add(New SpreadDesigns.SpreadHeatPipe("AV_HP"))
            With DirectCast(Designs.Last, SpreadDesigns.SpreadHeatPipe)
                .DateModified.Add(Now)
                .Cost.Add(0)
                .DualBore.Add(True)
                .FlangeThickness.Add(0.001)
                .FlangeWidth.Add(0.1)
                .HeatpipeDiameter.Add(0.01)
                .Length.Add(0.2)
                .Mass.Add(0)
                .OpHigh.Add(40)
                .OpLow.Add(-20)
                .PF_Qual_High.Add(0)
                .PF_Qual_Low.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-40)
                .TRL.Add(9)
                .WorkingFluid.Add("Ammonia")
            End With

            Designs.Add(New SpreadDesigns.spreadDoublerOrSpreader("AV_Dblr"))
            With DirectCast(Designs.Last, SpreadDesigns.spreadDoublerOrSpreader)
                .DateModified.Add(Now)
                .Cost.Add(0)
                .Gradient.Add(0)
                .Length.Add(0.2)
                .Mass.Add(0)
                .Material.Add("APG")
                .OpHigh.Add(40)
                .OpLow.Add(-20)
                .PF_Qual_High.Add(0)
                .PF_Qual_Low.Add(0)
                .Stability.Add(0)
                .SurvHigh.Add(50)
                .SurvLow.Add(-40)
                .Thickness.Add(0.05)
                .TRL.Add(9)
                .Width.Add(0.1)
            End With

            ' The StreamWriter(path) constructor creates the file or overwrites an existing one.
            writer = New System.IO.StreamWriter("C:\Temp\temp_Spread.spd")
            Call WriteToSession(writer)

            ' Closing flushes buffered text. Without it the tail of the session could be missing
            ' from the file.
            writer.Close()
        Else

            ' The reader is opened before the Try, so a missing file raises FileNotFoundException
            ' from here and there is nothing to close.
            Dim reader As New System.IO.StreamReader("C:\Temp\temp_Spread.spd")
            Try
                Call ReadFromSession(reader)
            Finally
                reader.Close()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes requirements first, then designs grouped by type in a fixed order, then analysis
    ''' models. Within each group, list order is kept. Only the nine DesignElementType strings
    ''' tested below are written. An element whose type string matches none of them produces no
    ''' output.
    ''' </summary>
    Public Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)
        ' Shared loop counter reused by each pass below.
        Dim index As Integer

        With SessionTextStream
            For index = 0 To Requirements.Count - 1
                Requirements(index).WriteToSession(SessionTextStream)
            Next index

            ' Each design pass scans the whole list, so Designs is traversed nine times. An
            ' element is written once, in the pass whose string it equals exactly. For example, an
            ' element typed "Cooler" or "Other" matches no pass.
            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Coating" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadCoating).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Radiator" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadRadiator).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Heatpipe" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadHeatPipe).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "HeaterBus" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadHeaterBus).WriteToSession(SessionTextStream)
                End If
            Next index

            ' Heaters follow the circuits, so a reader meets each circuit before its heaters.
            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Heater" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadHeater).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Sensor" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadSensor).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Insulation" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadInsulation).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "InterfaceMaterial" Then
                    DirectCast(Designs(index), SpreadDesigns.SpreadInterfaceMaterial).WriteToSession(SessionTextStream)
                End If
            Next index

            For index = 0 To Designs.Count - 1
                If Designs(index).DesignElementType = "Doubler/Spreader" Then
                    DirectCast(Designs(index), SpreadDesigns.spreadDoublerOrSpreader).WriteToSession(SessionTextStream)
                End If
            Next index

            ' Models come last, after every design group, matching the grouping ReadFromSession
            ' accepts in any order.
            For index = 0 To Analysis.Count - 1
                Analysis(index).WriteToSession(SessionTextStream)
            Next index

        End With

    End Sub

    Public Sub ReadFromSession(ByRef SessionTextStream As System.IO.StreamReader)
        ' itemType and itemName are split from the line that follows each header.
        Dim line As String, itemName As String, itemType As String

        ' Lines that match no header are read and dropped, so the loop moves past any text that no
        ' element reader consumed until it reaches the next recognised header.
        Do Until SessionTextStream.EndOfStream
            ' Headers are compared after trimming and are case-sensitive. They are not the
            ' DesignElementType strings: "[SpreadHeatpipe]" maps to "Heatpipe", and
            ' "[SpreadDoubler]" maps to "Doubler/Spreader".
            line = SessionTextStream.ReadLine().Trim()

            If (line = "[SpreadRequirement]") Then
                '[SpreadRequirement]
                line = SessionTextStream.ReadLine().Trim()
                ' The text up to and including the first colon becomes itemType, and the trimmed
                ' rest becomes itemName. For example, "Coating: WhitePaint" gives "Coating:" and
                ' "WhitePaint". With no colon, IndexOf returns -1, so itemType is empty and
                ' itemName is the whole line.
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                ' Each item is appended to what the list already holds; nothing is cleared before
                ' reading. The new entry is created with only its name, then passed to its own
                ' ReadFromSession as the target that receives the remaining lines.
                Requirements.Add(New SpreadRequirements(itemName))
                Requirements.Last.ReadFromSession(SessionTextStream, Requirements.Last)

            ElseIf (line = "[SpreadCoating]") Then
                '[SpreadCoating]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadCoating(itemName))
                ' Both ToCoating calls act on the entry just appended, so the element reads its
                ' own fields into itself.
                Designs.Last.ToCoating.ReadFromSession(SessionTextStream, Designs.Last.ToCoating)

            ElseIf (line = "[SpreadHeatpipe]") Then
                '[SpreadHeatpipe]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadHeatPipe(itemName))
                Designs.Last.ToHeatpipe.ReadFromSession(SessionTextStream, Designs.Last.ToHeatpipe)

            ElseIf (line = "[SpreadRadiator]") Then
                '[SpreadRadiator]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadRadiator(itemName))
                Designs.Last.ToRadiator.ReadFromSession(SessionTextStream, Designs.Last.ToRadiator)

            ElseIf (line = "[SpreadHeaterBus]") Then
                '[SpreadHeaterBus]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadHeaterBus(itemName))
                Designs.Last.ToHeaterBus.ReadFromSession(SessionTextStream, Designs.Last.ToHeaterBus)

            ElseIf (line = "[SpreadSensor]") Then
                '[SpreadSensor]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadSensor(itemName))
                Designs.Last.ToSensor.ReadFromSession(SessionTextStream, Designs.Last.ToSensor)

            ElseIf (line = "[SpreadInsulation]") Then
                '[SpreadInsulation]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadInsulation(itemName))
                Designs.Last.ToInsulation.ReadFromSession(SessionTextStream, Designs.Last.ToInsulation)

            ElseIf (line = "[SpreadInterfaceMaterial]") Then
                '[SpreadInterfaceMaterial]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.SpreadInterfaceMaterial(itemName))
                Designs.Last.ToInterfaceMaterial.ReadFromSession(SessionTextStream, Designs.Last.ToInterfaceMaterial)

            ElseIf (line = "[SpreadHeater]") Then
                '[SpreadHeater]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                ' A heater is stored even if no bus with its bus name has been read. The heater is
                ' matched to its bus only by name, later in PopulateTree.
                Designs.Add(New SpreadDesigns.SpreadHeater(itemName))
                Designs.Last.ToHeater.ReadFromSession(SessionTextStream, Designs.Last.ToHeater)

            ElseIf (line = "[SpreadDoubler]") Then
                '[SpreadDoubler]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                Designs.Add(New SpreadDesigns.spreadDoublerOrSpreader(itemName))
                Designs.Last.ToDoublerOrSpreader.ReadFromSession(SessionTextStream, Designs.Last.ToDoublerOrSpreader)

            ElseIf (line = "[SpreadModel]") Then
                '[SpreadModel]
                line = SessionTextStream.ReadLine().Trim()
                itemType = line.Substring(0, line.IndexOf(":") + 1).Trim
                itemName = line.Substring(line.IndexOf(":") + 1).Trim

                ' Models take their name from the same "type: name" line, passed as ModelName to
                ' the constructor.
                Analysis.Add(New SpreadModel(itemName))
                Analysis.Last.ReadFromSession(SessionTextStream, Analysis.Last)

            End If
        Loop

    End Sub

    ''' <summary>
    ''' Adds one node per list entry under the skeleton built by the constructor. Nodes are appended
    ''' without clearing, so a second call adds a second copy of every name.
    ''' </summary>
    Public Sub PopulateTree()
        For Each requirement In Requirements
            ' Requirements are listed by ComponentName under root 0 in list order.
            SpreadTree.Nodes(0).Nodes.Add(requirement.ComponentName)
        Next

        For Each design As SpreadDesigns In Designs
            ' The type string picks the category index set up in the constructor. A type matching
            ' no Case gets no node.
            Select Case design.DesignElementType
                Case "Coating"
                    SpreadTree.Nodes(1).Nodes(0).Nodes.Add(design.DesignElementName)
                Case "Radiator"
                    SpreadTree.Nodes(1).Nodes(1).Nodes.Add(design.DesignElementName)
                Case "Heatpipe"
                    SpreadTree.Nodes(1).Nodes(2).Nodes.Add(design.DesignElementName)
                Case "HeaterBus"
                    SpreadTree.Nodes(1).Nodes(3).Nodes.Add(design.DesignElementName)
                ' A heater goes under the node of its circuit.
                Case "Heater"
                    ' A bus node must already exist, so the heater's bus has to come earlier in
                    ' Designs than the heater. If no bus node's text equals the last entry of the
                    ' heater's HeaterBus list, the heater is not shown. If several bus nodes share
                    ' that text, it appears under each.
                    For Each busnode As TreeNode In SpreadTree.Nodes(1).Nodes(3).Nodes
                        If busnode.Text = design.ToHeater.HeaterBus.Last Then busnode.Nodes.Add(design.DesignElementName)
                    Next
                Case "Sensor"
                    SpreadTree.Nodes(1).Nodes(4).Nodes.Add(design.DesignElementName)
                Case "Insulation"
                    SpreadTree.Nodes(1).Nodes(5).Nodes.Add(design.DesignElementName)
                Case "InterfaceMaterial"
                    SpreadTree.Nodes(1).Nodes(6).Nodes.Add(design.DesignElementName)
                Case "Doubler/Spreader"
                    SpreadTree.Nodes(1).Nodes(7).Nodes.Add(design.DesignElementName)
                ' Cooler and Other elements still get tree nodes (indexes 8 and 9) even though
                ' WriteToSession has no pass for them.
                Case "Cooler"
                    SpreadTree.Nodes(1).Nodes(8).Nodes.Add(design.DesignElementName)
                Case "Other"
                    SpreadTree.Nodes(1).Nodes(9).Nodes.Add(design.DesignElementName)
            End Select
        Next

        For Each model In Analysis
            ' Models are listed by ModelName under root 2.
            SpreadTree.Nodes(2).Nodes.Add(model.ModelName)
        Next

    End Sub

    Public Sub PopulateLimitTable(ByVal DGV As DataGridView)

    End Sub
End Class
End Namespace
