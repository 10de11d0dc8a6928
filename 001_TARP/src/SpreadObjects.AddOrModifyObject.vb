#Region "Imports"


Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Array
Imports System.IO.Compression.CompressionMode
Imports System.Byte

#End Region
Namespace TARP
Partial Public Class SpreadObjects
    ''' <summary>
    ''' Opens the dialog for ObjectType and stores what it returns. ObjectName is only tested for
    ''' emptiness. Empty means create a new entry. Anything else means edit the entry whose name
    ''' matches the tree selection. Each save appends one value to every history list. The
    ''' single-valued fields, such as units, serial number and part number, are overwritten.
    ''' </summary>
    Public Sub AddOrModifyObject(ByVal ObjectType As String, Optional ByVal ObjectName As String = "")
        ' Each Case below follows the same sequence. It builds a fresh dialog, loads the matched
        ' entry when editing, stamps the current time, and shows the dialog modally. After the
        ' dialog closes, it appends one save to the entry's histories and, for a new entry, adds a
        ' tree node. An ObjectType that matches no Case label, such as "Interface Material"
        ' instead of "I/F Material", falls through the Select. The method then returns without
        ' opening a dialog or changing any data.
        Select Case ObjectType
            ' Requirements are kept in their own Requirements list and under the first root node
            ' of the tree. They are separate from the Designs list and the design folders that
            ' every other Case uses.
            Case "Requirement"
                'this blocks creates a requirement
                Dim DesignForm As New spreadRequirementForm
                ' In create mode Requirement stays Nothing until the new entry is read back after
                ' the dialog closes. The save block below relies on exactly one of the two paths
                ' having set it.
                Dim Requirement As SpreadRequirements = Nothing
                ' VB string comparison treats Nothing as equal to an empty string. Passing Nothing
                ' for ObjectName therefore behaves like omitting it and opens the dialog in create
                ' mode.
                If ObjectName <> "" Then
                    ' Names match case-insensitively and the first match wins. If two entries
                    ' share a name, only the earlier one can be edited. Requirements match against
                    ' the selected node's own text.
                    For Each temprequirement As SpreadRequirements In SpreadGlobals.SpreadData.Requirements
                        ' ToUpper on both sides lets "Pump A" match a node reading "PUMP a". The
                        ' conversion follows the current culture, so the same pair of names can
                        ' compare differently on machines with different culture settings.
                        If temprequirement.ComponentName.ToUpper = SpreadTree.SelectedNode.Text.ToUpper Then
                            Requirement = temprequirement
                            Exit For
                        End If
                    Next
                    ' If no entry matched, Requirement is still Nothing and the first member
                    ' access in this block throws NullReferenceException. Each .Last read assumes
                    ' the history list already holds at least one value from an earlier save.
                    With Requirement
                        ' Single-valued fields are shown with ToString directly. History fields
                        ' show only their latest value through .Last. Earlier values stay in the
                        ' lists, but this dialog never displays them.
                        DesignForm.ComponentName.Text = .ComponentName.ToString
                        DesignForm.SerialNumber.Text = .SerialNumber.ToString
                        DesignForm.PartNumber.Text = .PartNumber.ToString
                        DesignForm.Mass.Text = .Mass.Last.ToString
                        DesignForm.MassUnits.Text = .MassUnits.ToString
                        DesignForm.Cost.Text = .Cost.Last.ToString
                        DesignForm.costUnits.Text = .CostUnits.ToString
                        DesignForm.TRL.Text = .TRL.Last.ToString
                        DesignForm.SurvLow.Text = .SurvLow.Last.ToString
                        DesignForm.SurvLowUnits.Text = .SurvLowUnits.ToString
                        DesignForm.OpLow.Text = .OpLow.Last.ToString
                        DesignForm.OpLowUnits.Text = .OpLowUnits.ToString
                        DesignForm.OpHigh.Text = .OpHigh.Last.ToString
                        DesignForm.OpHighUnits.Text = .OpHighUnits.ToString
                        DesignForm.SurvHigh.Text = .SurvHigh.Last.ToString
                        DesignForm.SurvHighUnits.Text = .SurvHighUnits.ToString
                        DesignForm.Stability.Text = .Stability.Last.ToString
                        DesignForm.StabilityUnits.Text = .StabilityUnits.ToString
                        DesignForm.Gradient.Text = .Gradient.Last.ToString
                        DesignForm.GradientUnits.Text = .GradientUnits.ToString
                        DesignForm.CBE_Dissipation.Text = .CBE_Dissipation.Last.ToString
                        DesignForm.CBEDissipationUnits.Text = .CBE_DissipationUnits.ToString
                        DesignForm.MEV_Dissipation.Text = .MEV_Dissipation.Last.ToString
                        DesignForm.MEVDissipationUnits.Text = .MEV_DissipationUnits.ToString
                        DesignForm.PF_Qual_Low.Text = .PF_Qual_Low.Last.ToString
                        DesignForm.PFQualLowUnits.Text = .PF_QualLowUnits.ToString
                        DesignForm.PF_Qual_High.Text = .PF_Qual_High.Last.ToString
                        DesignForm.PFQualHighUnits.Text = .PF_QualHighUnits.ToString
                    End With
                End If
                ' The timestamp is taken when the dialog opens. The saved DateModified is that
                ' opening time unless the user edits the box.
                DesignForm.DateModified.Text = Now.ToString
                ' ShowDialog blocks until the dialog closes. The form object stays alive
                ' afterwards, which is why the code below can still read its boxes until Dispose
                ' is called.
                DesignForm.ShowDialog()
                ' The dialog result is not read. An entry is saved only when the name box is
                ' non-blank and the TRL box holds a number after the dialog closes, however it
                ' was closed. Otherwise both the data and the tree are left untouched.
                If DesignForm.ComponentName.Text.Trim <> "" AndAlso IsNumeric(DesignForm.TRL.Text) Then
                    ' ObjectName decides the mode again after the dialog closes, using the same
                    ' test as before it opened. Create or edit therefore cannot change while the
                    ' dialog is open.
                    If ObjectName = "" Then
                        ' There is no duplicate check. A name that already exists is added again
                        ' as a second entry, and the lookup above will then always find the
                        ' earlier one.
                        SpreadGlobals.SpreadData.Requirements.Add(New TARP.SpreadObjects.SpreadRequirements(DesignForm.ComponentName.Text.Trim))
                        ' The new entry is read back as the last item. This holds because Add
                        ' appends at the end, so nothing may insert into Requirements between
                        ' these two lines.
                        Requirement = SpreadGlobals.SpreadData.Requirements(SpreadGlobals.SpreadData.Requirements.Count - 1)
                    End If
                    ' The name box is read only for the save test and, when creating, as the
                    ' constructor argument. On an edit, typing a different name changes nothing
                    ' stored, because no assignment in this block writes the name.
                    With Requirement
                        ' Serial and part numbers replace their previous values outright. After an
                        ' edit, the earlier serial or part number cannot be recovered from this
                        ' entry.
                        .SerialNumber = DesignForm.SerialNumber.Text
                        .PartNumber = DesignForm.PartNumber.Text
                        ' DateModified gets one value per completed save. The k-th value of each
                        ' history appended in this block therefore belongs to the k-th save. For
                        ' example, after a create and two edits, Mass(2) holds the mass entered in
                        ' the second edit and DateModified(2) holds that edit's timestamp.
                        .DateModified.Add(DesignForm.DateModified.Text)
                        ' Apart from the name and TRL, no box is checked, and each box's text goes
                        ' straight to Add. If an Add throws partway through, the histories
                        ' appended before it end up one value longer than those after it. A newly
                        ' created entry then stays in Requirements without a tree node, because
                        ' the node is added only after this block.
                        .Mass.Add(DesignForm.Mass.Text)
                        ' Units are free text taken as typed, and a single units string covers the
                        ' whole Mass history. An edit that changes the units from kg to g relabels
                        ' every earlier mass value as well.
                        .MassUnits = DesignForm.MassUnits.Text
                        .Cost.Add(DesignForm.Cost.Text)
                        .CostUnits = DesignForm.costUnits.Text
                        ' CInt rounds fractions to the nearest even integer, so "2.5" becomes 2
                        ' and "3.5" becomes 4. The TRL text was checked as numeric before saving.
                        .TRL.Add(CInt(DesignForm.TRL.Text))
                        ' The survival and operating limits are appended independently and never
                        ' compared. A low limit above its high limit, for example SurvLow 50 and
                        ' SurvHigh -20, is stored as entered.
                        .SurvLow.Add(DesignForm.SurvLow.Text)
                        .SurvLowUnits = DesignForm.SurvLowUnits.Text
                        .SurvHigh.Add(DesignForm.SurvHigh.Text)
                        .SurvHighUnits = DesignForm.SurvHighUnits.Text
                        .OpLow.Add(DesignForm.OpLow.Text)
                        .OpLowUnits = DesignForm.OpLowUnits.Text
                        .OpHigh.Add(DesignForm.OpHigh.Text)
                        .OpHighUnits = DesignForm.OpHighUnits.Text
                        .Gradient.Add(DesignForm.Gradient.Text)
                        .GradientUnits = DesignForm.GradientUnits.Text
                        .Stability.Add(DesignForm.Stability.Text)
                        .StabilityUnits = DesignForm.StabilityUnits.Text
                        .CBE_Dissipation.Add(DesignForm.CBE_Dissipation.Text)
                        .CBE_DissipationUnits = DesignForm.CBEDissipationUnits.Text
                        .MEV_Dissipation.Add(DesignForm.MEV_Dissipation.Text)
                        .MEV_DissipationUnits = DesignForm.MEVDissipationUnits.Text
                        ' The protoflight qualification limits have their own units fields and are
                        ' not checked against the operating or survival limits.
                        .PF_Qual_Low.Add(DesignForm.PF_Qual_Low.Text)
                        .PF_QualLowUnits = DesignForm.PFQualLowUnits.Text
                        .PF_Qual_High.Add(DesignForm.PF_Qual_High.Text)
                        .PF_QualHighUnits = DesignForm.PFQualHighUnits.Text
                    End With
                    ' This second test on ObjectName ties tree nodes to creation only. Each
                    ' successful create through this branch adds exactly one node, and each edit
                    ' adds none.
                    If ObjectName = "" Then
                        ' Only new entries get a tree node, and an edit changes no node text.
                        ' Nodes(0) is the requirements branch, so the root order must stay as
                        ' built.
                        SpreadTree.Nodes(0).Nodes.Add(DesignForm.ComponentName.Text.Trim())
                    End If
                End If
                ' Every read of the dialog's boxes happens above this line. The form is released
                ' whether or not anything was saved, as long as nothing above threw.
                DesignForm.Dispose()
            ' A coating is saved on a non-blank name alone. Its TRL is written as a constant, so
            ' this branch never reads or tests a TRL box.
            Case "Coating"
                Dim MySpreadCoating As New spreadCoatingForm
                Dim Coating As SpreadDesigns.SpreadCoating = Nothing
                ' This timestamp is replaced by the assignment after the lookup block. The dialog
                ' shows that later value.
                MySpreadCoating.DateModified.Text = Now.ToString
                If ObjectName <> "" Then
                    ' Coating and radiator lookups match the selected node's own text, as
                    ' requirements do, not its parent.
                    For Each TempCoating As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        ' The search runs over every design type together and does not check an
                        ' entry's type. The first design of any kind whose name matches is the one
                        ' converted, even if a radiator earlier in Designs shares the coating's
                        ' name.
                        If TempCoating.DesignElementName.ToUpper = SpreadTree.SelectedNode.Text.ToUpper Then
                            ' ToCoating supplies the SpreadCoating whose fields the load block and
                            ' save block below read and fill.
                            Coating = TempCoating.ToCoating
                            Exit For
                        End If
                    Next
                    With Coating
                        ' DesignElementName is the stored name that the lookup matched. Because
                        ' matching ignores case, the box opens with the stored spelling, which may
                        ' differ in case from the node text.
                        MySpreadCoating.ComponentName.Text = .DesignElementName
                        MySpreadCoating.BOL_Solar_Absorptivity.Text = .BOL_Sol_Absorptivity.ToString
                        MySpreadCoating.BOL_Solar_SpecReflPercent.Text = .BOL_Sol_PercentSpecularReflection.ToString
                        MySpreadCoating.BOL_Solar_SpecTransPercent.Text = .BOL_Sol_PercentSpecularTransmission.ToString
                        MySpreadCoating.BOL_Solar_Transmissivity.Text = .BOL_Sol_Transmissivity.ToString
                        MySpreadCoating.BOL_IR_Emissivity.Text = .BOL_IR_Emissivity.ToString
                        MySpreadCoating.BOL_IR_SpecReflPercent.Text = .BOL_IR_PercentSpecularReflection.ToString
                        MySpreadCoating.BOL_IR_SpecTransPercent.Text = .BOL_IR_PercentSpecularTransmission.ToString
                        MySpreadCoating.BOL_IR_Transmissivity.Text = .BOL_IR_Transmissivity.ToString
                        MySpreadCoating.BOL_IR_SpecReflPercent.Text = .BOL_IR_PercentSpecularReflection.ToString
                        MySpreadCoating.EOL_Solar_Absorptivity.Text = .EOL_Sol_Absorptivity.ToString
                        MySpreadCoating.EOL_Solar_SpecReflPercent.Text = .EOL_Sol_PercentSpecularReflection.ToString
                        MySpreadCoating.EOL_Solar_SpecTransPercent.Text = .EOL_Sol_PercentSpecularTransmission.ToString
                        MySpreadCoating.EOL_Solar_Transmissivity.Text = .EOL_Sol_Transmissivity.ToString
                        MySpreadCoating.EOL_IR_Emissivity.Text = .EOL_IR_Emissivity.ToString
                        MySpreadCoating.EOL_IR_SpecReflPercent.Text = .EOL_IR_PercentSpecularReflection.ToString
                        MySpreadCoating.EOL_IR_SpecTransPercent.Text = .EOL_IR_PercentSpecularTransmission.ToString
                        MySpreadCoating.EOL_IR_Transmissivity.Text = .EOL_IR_Transmissivity.ToString
                        MySpreadCoating.EOL_IR_SpecReflPercent.Text = .EOL_IR_PercentSpecularReflection.ToString
                    End With
                End If
                ' This assignment runs in both create and edit mode. It fixes the timestamp the
                ' dialog starts with immediately before the dialog opens.
                MySpreadCoating.DateModified.Text = Now.ToString
                MySpreadCoating.ShowDialog()
                If MySpreadCoating.ComponentName.Text.Trim <> "" Then
                    If ObjectName = "" Then
                        ' Designs holds every design type under the base SpreadDesigns. The new
                        ' entry is read back as the last item and converted with ToCoating before
                        ' its fields are filled.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadCoating(MySpreadCoating.ComponentName.Text.Trim))
                        Coating = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToCoating
                    End If
                    ' The coating form has only optical property boxes. Mass, cost and TRL take
                    ' the session reader's defaults, and no serial number, part number or units
                    ' field is set.
                    With Coating
                        ' The stored date is whatever the box holds when the dialog closes. It
                        ' starts as the time set just before the dialog opened and is replaced if
                        ' the user types over it.
                        .DateModified.Add(MySpreadCoating.DateModified.Text)
                        .Mass.Add(0)
                        .Cost.Add(0)
                        .TRL.Add(9)
                        ' Each optical value is appended as the box's text, one per save. BOL and
                        ' EOL values go to separate histories, so a single save can record
                        ' different starting and ending values. Nothing checks the ranges of the
                        ' fractions or percentages, so any text the box accepts is stored.
                        .BOL_Sol_Absorptivity.Add(MySpreadCoating.BOL_Solar_Absorptivity.Text)
                        .BOL_Sol_Transmissivity.Add(MySpreadCoating.BOL_Solar_Transmissivity.Text)
                        .BOL_Sol_PercentSpecularReflection.Add(MySpreadCoating.BOL_Solar_SpecReflPercent.Text)
                        .BOL_Sol_PercentSpecularTransmission.Add(MySpreadCoating.BOL_Solar_SpecTransPercent.Text)
                        .BOL_IR_Emissivity.Add(MySpreadCoating.BOL_IR_Emissivity.Text)
                        .BOL_IR_Transmissivity.Add(MySpreadCoating.BOL_IR_Transmissivity.Text)
                        .BOL_IR_PercentSpecularReflection.Add(MySpreadCoating.BOL_IR_SpecReflPercent.Text)
                        .BOL_IR_PercentSpecularTransmission.Add(MySpreadCoating.BOL_IR_SpecTransPercent.Text)
                        .EOL_Sol_Absorptivity.Add(MySpreadCoating.EOL_Solar_Absorptivity.Text)
                        .EOL_Sol_Transmissivity.Add(MySpreadCoating.EOL_Solar_Transmissivity.Text)
                        .EOL_Sol_PercentSpecularReflection.Add(MySpreadCoating.EOL_Solar_SpecReflPercent.Text)
                        .EOL_Sol_PercentSpecularTransmission.Add(MySpreadCoating.EOL_Solar_SpecTransPercent.Text)
                        .EOL_IR_Emissivity.Add(MySpreadCoating.EOL_IR_Emissivity.Text)
                        .EOL_IR_Transmissivity.Add(MySpreadCoating.EOL_IR_Transmissivity.Text)
                        .EOL_IR_PercentSpecularReflection.Add(MySpreadCoating.EOL_IR_SpecReflPercent.Text)
                        .EOL_IR_PercentSpecularTransmission.Add(MySpreadCoating.EOL_IR_SpecTransPercent.Text)
                    End With
                    If ObjectName = "" Then
                        ' Design folders are found by position under Nodes(1). The positions are:
                        ' coating 0, radiator 1, heat pipe 2, sensor 4, heater circuit, heater and
                        ' insulation 5, interface material 6, doubler or spreader 7. Reordering
                        ' the folders in the tree files new entries under the wrong one.
                        SpreadTree.Nodes(1).Nodes(0).Nodes.Add(MySpreadCoating.ComponentName.Text.Trim())
                    End If
                End If
                MySpreadCoating.Dispose()
            ' The radiator, heat pipe, sensor, heater, insulation, interface material and doubler
            ' branches all require a numeric TRL box as well as a non-blank name before saving.
            Case "Radiator"
                Dim MySpreadRad As New spreadRadiatorForm
                Dim Radiator As SpreadDesigns.SpreadRadiator = Nothing
                ' Unlike the coating branch, this branch sets no timestamp before the lookup. The
                ' assignment after the load block is the only one, and it runs in both modes.
                If ObjectName <> "" Then
                    For Each TempRad As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempRad.DesignElementName.ToUpper = SpreadTree.SelectedNode.Text.ToUpper Then
                            ' ToRadiator supplies the SpreadRadiator whose radiator-specific
                            ' fields, such as Area, Coating and HasEmbeddedHeatPipes, are read
                            ' below.
                            Radiator = TempRad.ToRadiator
                            Exit For
                        End If
                    Next
                    With Radiator
                        MySpreadRad.ComponentName.Text = .DesignElementName
                        MySpreadRad.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadRad.PartNumber.Text = .PartNumber.ToString
                        MySpreadRad.Mass.Text = .Mass.Last.ToString
                        MySpreadRad.MassUnits.Text = .MassUnits.ToString
                        MySpreadRad.Cost.Text = .Cost.Last.ToString
                        MySpreadRad.costUnits.Text = .CostUnits.ToString
                        MySpreadRad.TRL.Text = .TRL.Last.ToString
                        MySpreadRad.RadArea.Text = .Area.Last.ToString
                        MySpreadRad.RadAreaUnits.Text = .AreaUnits.ToString
                        ' Coating is stored as free text. Nothing here checks it against the
                        ' coating entries in Designs.
                        MySpreadRad.Coating.Text = .Coating.Last.ToString
                        MySpreadRad.SurvLow.Text = .SurvLow.Last.ToString
                        MySpreadRad.SurvLowUnits.Text = .SurvLowUnits.ToString
                        MySpreadRad.OpLow.Text = .OpLow.Last.ToString
                        MySpreadRad.OpLowUnits.Text = .OpLowUnits.ToString
                        MySpreadRad.OpHigh.Text = .OpHigh.Last.ToString
                        MySpreadRad.OpHighUnits.Text = .OpHighUnits.ToString
                        MySpreadRad.SurvHigh.Text = .SurvHigh.Last.ToString
                        MySpreadRad.SurvHighUnits.Text = .SurvHighUnits.ToString
                        MySpreadRad.Stability.Text = .Stability.Last.ToString
                        MySpreadRad.StabilityUnits.Text = .StabilityUnits.ToString
                        MySpreadRad.Gradient.Text = .Gradient.Last.ToString
                        MySpreadRad.GradientUnits.Text = .GradientUnits.ToString
                        ' HasEmbeddedHeatPipes is a single flag, not a history, so a save
                        ' overwrites it.
                        MySpreadRad.HasEmbeddedHeatpipes.Checked = .HasEmbeddedHeatPipes
                        MySpreadRad.PF_Qual_Low.Text = .PF_Qual_Low.Last.ToString
                        MySpreadRad.PFQualLowUnits.Text = .PF_QualLowUnits.ToString
                        MySpreadRad.PF_Qual_High.Text = .PF_Qual_High.Last.ToString
                        MySpreadRad.PFQualHighUnits.Text = .PF_QualHighUnits.ToString
                    End With
                End If
                ' The current time goes into the box immediately before the dialog opens, so it
                ' serves both new radiators and edits.
                MySpreadRad.DateModified.Text = Now.ToString
                MySpreadRad.ShowDialog()
                If MySpreadRad.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadRad.TRL.Text) Then
                    If ObjectName = "" Then
                        ' A new radiator is constructed from the trimmed name, so " Panel A " is
                        ' stored as "Panel A". Later edit lookups compare against that trimmed,
                        ' stored name.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadRadiator(MySpreadRad.ComponentName.Text.Trim))
                        ' As with coatings, the new radiator is the last Designs item and is
                        ' converted with ToRadiator before filling.
                        Radiator = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToRadiator
                    End If
                    With Radiator
                        .SerialNumber = MySpreadRad.SerialNumber.Text
                        .PartNumber = MySpreadRad.PartNumber.Text
                        .DateModified.Add(MySpreadRad.DateModified.Text)
                        .Mass.Add(MySpreadRad.Mass.Text)
                        .MassUnits = MySpreadRad.MassUnits.Text
                        .Cost.Add(MySpreadRad.Cost.Text)
                        .CostUnits = MySpreadRad.costUnits.Text
                        ' The same CInt rounding and the same numeric TRL check apply to every
                        ' design type.
                        .TRL.Add(CInt(MySpreadRad.TRL.Text))
                        ' Area and Coating are appended in the same save as the other histories,
                        ' so their lengths stay equal to DateModified only while every save
                        ' reaches the end of this block.
                        .Area.Add(MySpreadRad.RadArea.Text)
                        ' AreaUnits is overwritten while Area keeps every value. After an edit
                        ' that changes the units from m2 to cm2, all earlier area values carry the
                        ' new units label.
                        .AreaUnits = MySpreadRad.RadAreaUnits.Text
                        .Coating.Add(MySpreadRad.Coating.Text)
                        .SurvLow.Add(MySpreadRad.SurvLow.Text)
                        .SurvLowUnits = MySpreadRad.SurvLowUnits.Text
                        .SurvHigh.Add(MySpreadRad.SurvHigh.Text)
                        .SurvHighUnits = MySpreadRad.SurvHighUnits.Text
                        .OpLow.Add(MySpreadRad.OpLow.Text)
                        .OpLowUnits = MySpreadRad.OpLowUnits.Text
                        .OpHigh.Add(MySpreadRad.OpHigh.Text)
                        .OpHighUnits = MySpreadRad.OpHighUnits.Text
                        .Gradient.Add(MySpreadRad.Gradient.Text)
                        .GradientUnits = MySpreadRad.GradientUnits.Text
                        .Stability.Add(MySpreadRad.Stability.Text)
                        .StabilityUnits = MySpreadRad.StabilityUnits.Text
                        .HasEmbeddedHeatPipes = MySpreadRad.HasEmbeddedHeatpipes.Checked
                        .PF_Qual_Low.Add(MySpreadRad.PF_Qual_Low.Text)
                        .PF_QualLowUnits = MySpreadRad.PFQualLowUnits.Text
                        .PF_Qual_High.Add(MySpreadRad.PF_Qual_High.Text)
                        .PF_QualHighUnits = MySpreadRad.PFQualHighUnits.Text
                    End With
                    If ObjectName = "" Then
                        ' The node text is the same trimmed name the radiator was constructed
                        ' with. That keeps the node text and DesignElementName equal, which the
                        ' case-insensitive lookup in a later edit relies on.
                        SpreadTree.Nodes(1).Nodes(1).Nodes.Add(MySpreadRad.ComponentName.Text.Trim())
                    End If
                End If
                MySpreadRad.Dispose()
            Case "Heatpipe"
                Dim heatPipeForm As New spreadHeatpipeForm
                Dim Heatpipe As SpreadDesigns.SpreadHeatPipe = Nothing
                ' Editing here reads the design named by the selected node's parent. If the
                ' selected node is a design node directly under a folder, the parent is the
                ' folder, and the lookup compares against the folder's text.
                If ObjectName <> "" Then
                    For Each TempHeatpipe As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        ' From here on, the lookup matches the parent of the selected node, so the
                        ' selection is expected to sit one level below the design's own node. A
                        ' selected root node has no parent, so Parent.Text throws
                        ' NullReferenceException.
                        If TempHeatpipe.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToHeatpipe supplies the SpreadHeatPipe whose diameter, length,
                            ' flange, dual bore and working fluid histories are used below.
                            Heatpipe = TempHeatpipe.ToHeatpipe
                            Exit For
                        End If
                    Next
                    ' This edit-only timestamp is superseded by the assignment after the load
                    ' block, which runs in both modes.
                    heatPipeForm.DateModified.Text = Now.ToString
                    With Heatpipe
                        ' The dialog opens with the stored name, which may differ in case from the
                        ' parent node text that matched it.
                        heatPipeForm.ComponentName.Text = .DesignElementName
                        heatPipeForm.SerialNumber.Text = .SerialNumber.ToString
                        heatPipeForm.PartNumber.Text = .PartNumber.ToString
                        heatPipeForm.Mass.Text = .Mass.Last.ToString
                        heatPipeForm.MassUnits.Text = .MassUnits.ToString
                        heatPipeForm.Cost.Text = .Cost.Last.ToString
                        heatPipeForm.costUnits.Text = .CostUnits.ToString
                        heatPipeForm.TRL.Text = .TRL.Last.ToString
                        ' The form's Diameter box pairs with the HeatpipeDiameter history and
                        ' DiameterUnits pairs with HeatpipeDiameterUnits. The save block uses the
                        ' same pairing in reverse.
                        heatPipeForm.Diameter.Text = .HeatpipeDiameter.Last.ToString
                        heatPipeForm.DiameterUnits.Text = .HeatpipeDiameterUnits.ToString
                        heatPipeForm.Length.Text = .Length.Last.ToString
                        heatPipeForm.LengthUnits.Text = .LengthUnits.ToString
                        heatPipeForm.FlangeWidth.Text = .FlangeWidth.Last.ToString
                        heatPipeForm.FlangeWidthUnits.Text = .FlangeWidthUnits.ToString
                        heatPipeForm.FlangeThickness.Text = .FlangeThickness.Last.ToString
                        heatPipeForm.FlangeThicknessUnits.Text = .FlangethicknessUnits.ToString
                        ' DualBore is a history of Boolean flags, shown from its latest value and
                        ' appended on every save.
                        heatPipeForm.DualBore.Checked = .DualBore.Last
                        ' WorkingFluid is a history of the box's text. Nothing here restricts it
                        ' to a fixed set of fluids or gives it a units field.
                        heatPipeForm.WorkingFluid.Text = .WorkingFluid.Last.ToString
                        heatPipeForm.SurvLow.Text = .SurvLow.Last.ToString
                        heatPipeForm.SurvLowUnits.Text = .SurvLowUnits.ToString
                        heatPipeForm.OpLow.Text = .OpLow.Last.ToString
                        heatPipeForm.OpLowUnits.Text = .OpLowUnits.ToString
                        heatPipeForm.OpHigh.Text = .OpHigh.Last.ToString
                        heatPipeForm.OpHighUnits.Text = .OpHighUnits.ToString
                        heatPipeForm.SurvHigh.Text = .SurvHigh.Last.ToString
                        heatPipeForm.SurvHighUnits.Text = .SurvHighUnits.ToString
                        heatPipeForm.PF_Qual_Low.Text = .PF_Qual_Low.Last.ToString
                        heatPipeForm.PFQualLowUnits.Text = .PF_QualLowUnits.ToString
                        heatPipeForm.PF_Qual_High.Text = .PF_Qual_High.Last.ToString
                        heatPipeForm.PFQualHighUnits.Text = .PF_QualHighUnits.ToString
                    End With
                End If
                heatPipeForm.DateModified.Text = Now.ToString
                heatPipeForm.ShowDialog()
                If heatPipeForm.ComponentName.Text.Trim <> "" AndAlso IsNumeric(heatPipeForm.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The heat pipe is constructed from the trimmed name. That trimmed name is
                        ' also the node text added at the end of this branch.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadHeatPipe(heatPipeForm.ComponentName.Text.Trim))
                        ' The new heat pipe is the last Designs item and is converted with
                        ' ToHeatpipe before filling.
                        Heatpipe = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToHeatpipe
                    End If
                    With Heatpipe
                        .SerialNumber = heatPipeForm.SerialNumber.Text
                        .PartNumber = heatPipeForm.PartNumber.Text
                        .DateModified.Add(heatPipeForm.DateModified.Text)
                        .Mass.Add(heatPipeForm.Mass.Text)
                        .MassUnits = heatPipeForm.MassUnits.Text
                        .Cost.Add(heatPipeForm.Cost.Text)
                        .CostUnits = heatPipeForm.costUnits.Text
                        .TRL.Add(CInt(heatPipeForm.TRL.Text))
                        .SurvLow.Add(heatPipeForm.SurvLow.Text)
                        .SurvLowUnits = heatPipeForm.SurvLowUnits.Text
                        .SurvHigh.Add(heatPipeForm.SurvHigh.Text)
                        .SurvHighUnits = heatPipeForm.SurvHighUnits.Text
                        .OpLow.Add(heatPipeForm.OpLow.Text)
                        .OpLowUnits = heatPipeForm.OpLowUnits.Text
                        .OpHigh.Add(heatPipeForm.OpHigh.Text)
                        .OpHighUnits = heatPipeForm.OpHighUnits.Text
                        ' Length, diameter and the two flange sizes each carry a separate units
                        ' string. One heat pipe can therefore mix units, for example length in
                        ' inches and diameter in millimetres, and nothing converts between them.
                        .Length.Add(heatPipeForm.Length.Text)
                        .LengthUnits = heatPipeForm.LengthUnits.Text
                        .HeatpipeDiameter.Add(heatPipeForm.Diameter.Text)
                        .HeatpipeDiameterUnits = heatPipeForm.DiameterUnits.Text
                        ' Checked is Boolean, so DualBore gains a value on every save. Its length
                        ' stays equal to DateModified, unlike the text-matched enum histories in
                        ' the sensor and heater branches, which a save can skip.
                        .DualBore.Add(heatPipeForm.DualBore.Checked)
                        .FlangeWidth.Add(heatPipeForm.FlangeWidth.Text)
                        .FlangeWidthUnits = heatPipeForm.FlangeWidthUnits.Text
                        .FlangeThickness.Add(heatPipeForm.FlangeThickness.Text)
                        .FlangethicknessUnits = heatPipeForm.FlangeThicknessUnits.Text
                        .WorkingFluid.Add(heatPipeForm.WorkingFluid.Text)
                        .PF_Qual_Low.Add(heatPipeForm.PF_Qual_Low.Text)
                        .PF_QualLowUnits = heatPipeForm.PFQualLowUnits.Text
                        .PF_Qual_High.Add(heatPipeForm.PF_Qual_High.Text)
                        .PF_QualHighUnits = heatPipeForm.PFQualHighUnits.Text
                    End With
                    If ObjectName = "" Then
                        SpreadTree.Nodes(1).Nodes(2).Nodes.Add(heatPipeForm.ComponentName.Text.Trim())
                    End If
                End If
                ' The dialog is released after its values have been copied, in both modes and
                ' whether or not a save happened.
                heatPipeForm.Dispose()
            Case "Sensor"
                Dim MySpreadSensor As New spreadSensorForm
                Dim Sensor As SpreadDesigns.SpreadSensor = Nothing
                If ObjectName <> "" Then
                    ' Sensors are matched through the selected node's parent, as heat pipes are.
                    For Each TempSensor As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempSensor.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToSensor supplies the SpreadSensor whose Stability, Mnemonic and
                            ' SensorType histories are used below.
                            Sensor = TempSensor.ToSensor
                            Exit For
                        End If
                    Next
                    MySpreadSensor.DateModified.Text = Now.ToString
                    With Sensor
                        MySpreadSensor.ComponentName.Text = .DesignElementName
                        MySpreadSensor.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadSensor.PartNumber.Text = .PartNumber.ToString
                        MySpreadSensor.Mass.Text = .Mass.Last.ToString
                        MySpreadSensor.MassUnits.Text = .MassUnits.ToString
                        MySpreadSensor.Cost.Text = .Cost.Last.ToString
                        MySpreadSensor.costUnits.Text = .CostUnits.ToString
                        MySpreadSensor.TRL.Text = .TRL.Last.ToString
                        MySpreadSensor.SurvLow.Text = .SurvLow.Last.ToString
                        MySpreadSensor.SurvLowUnits.Text = .SurvLowUnits.ToString
                        MySpreadSensor.OpLow.Text = .OpLow.Last.ToString
                        MySpreadSensor.OpLowUnits.Text = .OpLowUnits.ToString
                        MySpreadSensor.OpHigh.Text = .OpHigh.Last.ToString
                        MySpreadSensor.OpHighUnits.Text = .OpHighUnits.ToString
                        MySpreadSensor.SurvHigh.Text = .SurvHigh.Last.ToString
                        MySpreadSensor.SurvHighUnits.Text = .SurvHighUnits.ToString
                        MySpreadSensor.Stability.Text = .Stability.Last.ToString
                        MySpreadSensor.StabilityUnits.Text = .StabilityUnits.ToString
                        ' Mnemonic is read with .Last and no guard, while SensorType on the next
                        ' line checks Count first. The two lists can differ in length because only
                        ' SensorType can be skipped on save.
                        MySpreadSensor.Mnemonic.Text = .Mnemonic.Last.ToString
                        ' A save whose type text matches none of the six strings appends nothing.
                        ' A sensor created with a blank type therefore has an empty SensorType
                        ' list, and without this Count test .Last would fail here. When the list
                        ' is empty, the combo keeps the text the form starts with.
                        If .SensorType.Count > 0 Then MySpreadSensor.SensorType.Text = .SensorType.Last.ToString
                    End With
                End If
                MySpreadSensor.DateModified.Text = Now.ToString
                MySpreadSensor.ShowDialog()
                If MySpreadSensor.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadSensor.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The sensor is constructed from the trimmed name and read back as the
                        ' last Designs item, as in the other design branches.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadSensor(MySpreadSensor.ComponentName.Text.Trim))
                        Sensor = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToSensor
                    End If
                    With Sensor
                        .SerialNumber = MySpreadSensor.SerialNumber.Text
                        .PartNumber = MySpreadSensor.PartNumber.Text
                        .DateModified.Add(MySpreadSensor.DateModified.Text)
                        .Mass.Add(MySpreadSensor.Mass.Text)
                        .MassUnits = MySpreadSensor.MassUnits.Text
                        .Cost.Add(MySpreadSensor.Cost.Text)
                        .CostUnits = MySpreadSensor.costUnits.Text
                        .TRL.Add(CInt(MySpreadSensor.TRL.Text))
                        .SurvLow.Add(MySpreadSensor.SurvLow.Text)
                        .SurvLowUnits = MySpreadSensor.SurvLowUnits.Text
                        .SurvHigh.Add(MySpreadSensor.SurvHigh.Text)
                        .SurvHighUnits = MySpreadSensor.SurvHighUnits.Text
                        .OpLow.Add(MySpreadSensor.OpLow.Text)
                        .OpLowUnits = MySpreadSensor.OpLowUnits.Text
                        .OpHigh.Add(MySpreadSensor.OpHigh.Text)
                        .OpHighUnits = MySpreadSensor.OpHighUnits.Text
                        .Stability.Add(MySpreadSensor.Stability.Text)
                        .StabilityUnits = MySpreadSensor.StabilityUnits.Text
                        ' Mnemonic is appended as free text. Two sensors may carry the same
                        ' mnemonic, and nothing here checks for that.
                        .Mnemonic.Add(MySpreadSensor.Mnemonic.Text)
                        ' SensorType is written from the combo text, which must equal one of these
                        ' six strings exactly. Any other text, including empty, appends nothing.
                        ' That leaves SensorType one value shorter than the other histories of the
                        ' same save.
                        Select Case MySpreadSensor.SensorType.Text
                            Case "Thermistor"
                                .SensorType.Add(SensorType.Thermistor)
                            Case "PRT"
                                .SensorType.Add(SensorType.PRT)
                            Case "Thermocouple"
                                .SensorType.Add(SensorType.Thermocouple)
                            Case "SiliconDiode"
                                .SensorType.Add(SensorType.SiliconDiode)
                            Case "Cernox"
                                .SensorType.Add(SensorType.Cernox)
                            Case "Other"
                                .SensorType.Add(SensorType.Other)
                        End Select
                    End With
                    If ObjectName = "" Then
                        ' Sensors are filed under index 4. No Case in this method uses index 3 of
                        ' the design branch.
                        SpreadTree.Nodes(1).Nodes(4).Nodes.Add(MySpreadSensor.ComponentName.Text.Trim())
                    End If
                End If
                MySpreadSensor.Dispose()
            ' A heater circuit is saved on a non-blank name alone, as a coating is. It has no TRL
            ' box, and its voltage boxes are not checked before their text is passed to Add.
            Case "HeaterBus"
                Dim myHeaterCircuitForm As New spreadHeaterCircuitForm
                Dim Circuit As SpreadDesigns.SpreadHeaterBus = Nothing
                If ObjectName <> "" Then
                    For Each Temp As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If Temp.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToHeaterBus supplies the SpreadHeaterBus whose voltage and
                            ' AlwaysEnabled histories are read below.
                            Circuit = Temp.ToHeaterBus
                            Exit For
                        End If
                    Next
                    myHeaterCircuitForm.DateModified.Text = Now.ToString
                    With Circuit
                        myHeaterCircuitForm.ComponentName.Text = .DesignElementName
                        ' Minimum and maximum voltages are shown from their latest values. Nothing
                        ' here or in the save block checks that the minimum is below the maximum.
                        myHeaterCircuitForm.Min_Voltage.Text = .MinimumVoltage.Last.ToString
                        myHeaterCircuitForm.Max_Voltage.Text = .MaximumVoltage.Last.ToString
                        ' AlwaysEnabled is a history of Boolean flags shown from its latest value.
                        ' A heater circuit keeps only this flag and the two voltages, with no
                        ' mass, cost or TRL.
                        myHeaterCircuitForm.AlwaysEnabled.Checked = .AlwaysEnabled.Last
                    End With
                End If
                myHeaterCircuitForm.DateModified.Text = Now.ToString
                myHeaterCircuitForm.ShowDialog()
                If myHeaterCircuitForm.ComponentName.Text.Trim <> "" Then
                    If ObjectName = "" Then
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadHeaterBus(myHeaterCircuitForm.ComponentName.Text.Trim))
                        ' The new heater circuit is the last Designs item and is converted with
                        ' ToHeaterBus before filling.
                        Circuit = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToHeaterBus
                    End If
                    With Circuit
                        ' For a heater circuit, DateModified and the three appended histories grow
                        ' together, one value each per save. Index k of any of them therefore
                        ' describes the k-th save.
                        .DateModified.Add(myHeaterCircuitForm.DateModified.Text)
                        ' The voltages have no units field.
                        .MinimumVoltage.Add(myHeaterCircuitForm.Min_Voltage.Text)
                        .MaximumVoltage.Add(myHeaterCircuitForm.Max_Voltage.Text)
                        .AlwaysEnabled.Add(myHeaterCircuitForm.AlwaysEnabled.Checked)
                    End With
                    If ObjectName = "" Then
                        ' Heater circuits, heaters and insulation all go into folder index 5. The
                        ' folder alone does not show which kind of design a node under it is.
                        SpreadTree.Nodes(1).Nodes(5).Nodes.Add(myHeaterCircuitForm.ComponentName.Text.Trim())
                    End If
                End If
                myHeaterCircuitForm.Dispose()
            ' The heater dialog holds the most fields of any Case. Its three enum-backed combo
            ' boxes are translated to and from display strings by paired Select blocks, one set
            ' for loading and one for saving.
            Case "Heater"
                Dim MySpreadHeater As New spreadHeaterForm
                Dim Heater As SpreadDesigns.SpreadHeater = Nothing
                If ObjectName <> "" Then
                    For Each TempHeater As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempHeater.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToHeater supplies the SpreadHeater whose set points, gains and three
                            ' enum histories are used below.
                            Heater = TempHeater.ToHeater
                            Exit For
                        End If
                    Next
                    MySpreadHeater.DateModified.Text = Now.ToString
                    With Heater
                        MySpreadHeater.ComponentName.Text = .DesignElementName
                        MySpreadHeater.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadHeater.PartNumber.Text = .PartNumber.ToString
                        MySpreadHeater.Mass.Text = .Mass.Last.ToString
                        MySpreadHeater.MassUnits.Text = .MassUnits.ToString
                        MySpreadHeater.Cost.Text = .Cost.Last.ToString
                        MySpreadHeater.costUnits.Text = .CostUnits.ToString
                        MySpreadHeater.TRL.Text = .TRL.Last.ToString
                        ' The form's CircuitDesignation box pairs with the HeaterDesignation
                        ' history, and the save block writes it back the same way.
                        MySpreadHeater.CircuitDesignation.Text = .HeaterDesignation.Last.ToString
                        ' Resistance is kept in ohms and has no units field.
                        MySpreadHeater.Resistance.Text = .ResistanceInOhms.Last.ToString
                        MySpreadHeater.Width.Text = .Width.Last.ToString
                        MySpreadHeater.WidthUnits.Text = .WidthUnits.ToString
                        MySpreadHeater.Length.Text = .Length.Last.ToString
                        MySpreadHeater.LengthUnits.Text = .LengthUnits.ToString
                        MySpreadHeater.SetPointHigh.Text = .SetPointHighP.Last.ToString
                        MySpreadHeater.SetPointHighUnits.Text = .SetPointHighUnits.ToString
                        ' Low and high set points are shown independently. Nothing here or on save
                        ' checks that the low set point lies below the high one, for either the
                        ' primary or the redundant pair.
                        MySpreadHeater.SetPointLow.Text = .SetPointLowP.Last.ToString
                        MySpreadHeater.SetPointLowUnits.Text = .SetPointLowUnits.ToString
                        ' The redundant set points have no units field of their own. They share
                        ' SetPointHighUnits and SetPointLowUnits with the primary set points.
                        MySpreadHeater.SetPointHighRedundant.Text = .SetPointHighR.Last.ToString
                        MySpreadHeater.SetPointLowRedundant.Text = .SetPointLowR.Last.ToString
                        ' The three gains have no units field and are stored as entered, whatever
                        ' ControlType is selected.
                        MySpreadHeater.PGain.Text = .P_Gain.Last.ToString
                        MySpreadHeater.IGain.Text = .I_Gain.Last.ToString
                        MySpreadHeater.DGain.Text = .D_Gain.Last.ToString
                        ' These display strings must stay identical to the ones matched on save
                        ' further down. Changing one side alone breaks the round trip. A value not
                        ' listed here leaves the combo box text at whatever the form started with.
                        Select Case .ControlMethod.Last
                            Case HeaterControlMethod.MechanicalThermostat
                                MySpreadHeater.ControlType.Text = "Mechanical Thermostat"
                            Case HeaterControlMethod.ElectricalThermostat
                                MySpreadHeater.ControlType.Text = "Electrical Thermostat"
                            Case HeaterControlMethod.SoftwareThermostatic
                                MySpreadHeater.ControlType.Text = "Software Thermostatic"
                            Case HeaterControlMethod.SoftwareProportional
                                MySpreadHeater.ControlType.Text = "Software Proportional"
                            Case HeaterControlMethod.SoftwarePI
                                MySpreadHeater.ControlType.Text = "Software PI"
                            Case HeaterControlMethod.SoftwarePID
                                MySpreadHeater.ControlType.Text = "Software PID"
                        End Select
                        ' HeaterType.Last has no Count guard, unlike the sensor type. If no save
                        ' ever matched a type string, the list is empty and .Last fails here. If
                        ' only the latest save was skipped, the combo shows an older value: after
                        ' a first save with "Wirewound" and a second save with blank type text,
                        ' the box opens as "Wirewound".
                        Select Case .HeaterType.Last
                            Case HeaterType.SingleTrace_ThinFilm
                                MySpreadHeater.HeaterType.Text = "SingleTrace ThinFilm"
                            Case HeaterType.DualTrace_ThinFilm
                                MySpreadHeater.HeaterType.Text = "DualTrace ThinFilm"
                            Case HeaterType.WireWound
                                MySpreadHeater.HeaterType.Text = "Wirewound"
                            Case HeaterType.Bar_Heater
                                MySpreadHeater.HeaterType.Text = "Bar Heater"
                            Case HeaterType.CartridgeHeater
                                MySpreadHeater.HeaterType.Text = "Cartridge Heater"
                            Case HeaterType.Other
                                MySpreadHeater.HeaterType.Text = "Other"
                        End Select
                        ' ControlRedundancy is read with .Last and no guard, so the same rule
                        ' applies as for HeaterType. An empty list fails, and a skipped save
                        ' leaves the box showing the earlier value.
                        Select Case .ControlRedundancy.Last
                            Case HeaterRedundancy.SingleString
                                MySpreadHeater.Redundancy.Text = "Single String"
                            Case HeaterRedundancy.SeriesRedundant
                                MySpreadHeater.Redundancy.Text = "Series Redundant"
                            Case HeaterRedundancy.QuadRedundant
                                MySpreadHeater.Redundancy.Text = "Quad Redundant"
                        End Select
                    End With
                End If
                MySpreadHeater.DateModified.Text = Now.ToString
                MySpreadHeater.ShowDialog()
                If MySpreadHeater.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadHeater.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The heater is constructed from the trimmed name and read back as the
                        ' last Designs item before any of its histories are filled.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadHeater(MySpreadHeater.ComponentName.Text.Trim))
                        ' The new heater is the last Designs item and is converted with ToHeater
                        ' before filling.
                        Heater = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToHeater
                    End If
                    With Heater
                        .SerialNumber = MySpreadHeater.SerialNumber.Text
                        .PartNumber = MySpreadHeater.PartNumber.Text
                        .DateModified.Add(MySpreadHeater.DateModified.Text)
                        .Mass.Add(MySpreadHeater.Mass.Text)
                        .MassUnits = MySpreadHeater.MassUnits.Text
                        .Cost.Add(MySpreadHeater.Cost.Text)
                        .CostUnits = MySpreadHeater.costUnits.Text
                        .TRL.Add(CInt(MySpreadHeater.TRL.Text))
                        ' The designation is free text. Two heaters may carry the same
                        ' designation, and nothing here links it by name to a heater circuit
                        ' entry.
                        .HeaterDesignation.Add(MySpreadHeater.CircuitDesignation.Text)
                        .Length.Add(MySpreadHeater.Length.Text)
                        .LengthUnits = MySpreadHeater.LengthUnits.Text
                        .Width.Add(MySpreadHeater.Width.Text)
                        .WidthUnits = MySpreadHeater.WidthUnits.Text
                        ' Resistance is appended as typed. Nothing relates it to the heater's
                        ' length, its width or any circuit voltage.
                        .ResistanceInOhms.Add(MySpreadHeater.Resistance.Text)
                        .SetPointHighP.Add(MySpreadHeater.SetPointHigh.Text)
                        .SetPointHighUnits = MySpreadHeater.SetPointHighUnits.Text
                        .SetPointLowP.Add(MySpreadHeater.SetPointLow.Text)
                        .SetPointLowUnits = MySpreadHeater.SetPointLowUnits.Text
                        .SetPointHighR.Add(MySpreadHeater.SetPointHighRedundant.Text)
                        .SetPointLowR.Add(MySpreadHeater.SetPointLowRedundant.Text)
                        ' The gains are appended on every save, even when a thermostat control
                        ' type is chosen. Each gain history therefore keeps the same length as
                        ' DateModified.
                        .P_Gain.Add(MySpreadHeater.PGain.Text)
                        .I_Gain.Add(MySpreadHeater.IGain.Text)
                        .D_Gain.Add(MySpreadHeater.DGain.Text)
                        ' ControlMethod follows the same rule as the sensor type: text outside
                        ' these six cases appends nothing. The strings must match the load table
                        ' above.
                        Select Case MySpreadHeater.ControlType.Text
                            Case "Mechanical Thermostat"
                                .ControlMethod.Add(HeaterControlMethod.MechanicalThermostat)
                            Case "Electrical Thermostat"
                                .ControlMethod.Add(HeaterControlMethod.ElectricalThermostat)
                            Case "Software Thermostatic"
                                .ControlMethod.Add(HeaterControlMethod.SoftwareThermostatic)
                            Case "Software Proportional"
                                .ControlMethod.Add(HeaterControlMethod.SoftwareProportional)
                            Case "Software PI"
                                .ControlMethod.Add(HeaterControlMethod.SoftwarePI)
                            Case "Software PID"
                                .ControlMethod.Add(HeaterControlMethod.SoftwarePID)
                        End Select
                        ' Text outside these three cases appends nothing to ControlRedundancy. It
                        ' must match the load strings above.
                        Select Case MySpreadHeater.Redundancy.Text
                            Case "Single String"
                                .ControlRedundancy.Add(HeaterRedundancy.SingleString)
                            Case "Series Redundant"
                                .ControlRedundancy.Add(HeaterRedundancy.SeriesRedundant)
                            Case "Quad Redundant"
                                .ControlRedundancy.Add(HeaterRedundancy.QuadRedundant)
                        End Select
                        ' Text outside these six cases appends nothing to HeaterType. Note that
                        ' "Wirewound" is spelled the same here as in the load table.
                        Select Case (MySpreadHeater.HeaterType.Text)
                            Case "SingleTrace ThinFilm"
                                .HeaterType.Add(HeaterType.SingleTrace_ThinFilm)
                            Case "DualTrace ThinFilm"
                                .HeaterType.Add(HeaterType.DualTrace_ThinFilm)
                            Case "Wirewound"
                                .HeaterType.Add(HeaterType.WireWound)
                            Case "Bar Heater"
                                .HeaterType.Add(HeaterType.Bar_Heater)
                            Case "Cartridge Heater"
                                .HeaterType.Add(HeaterType.CartridgeHeater)
                            Case "Other"
                                .HeaterType.Add(HeaterType.Other)
                        End Select
                    End With
                    If ObjectName = "" Then
                        ' A new heater's node goes into folder index 5, the same folder that
                        ' heater circuits and insulation use.
                        SpreadTree.Nodes(1).Nodes(5).Nodes.Add(MySpreadHeater.ComponentName.Text.Trim())
                    End If
                End If
                ' The heater dialog is released only after all three combo boxes have been
                ' translated back into enum values.
                MySpreadHeater.Dispose()
            Case "Insulation"
                Dim MySpreadInsulation As New spreadInsulationForm
                Dim Insulation As SpreadDesigns.SpreadInsulation = Nothing
                If ObjectName <> "" Then
                    For Each TempInsulation As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempInsulation.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToInsulation supplies the SpreadInsulation whose area, effective
                            ' emissivity and outer layer histories are used below.
                            Insulation = TempInsulation.ToInsulation
                            Exit For
                        End If
                    Next
                    ' In this branch the edit path sets no timestamp. The single assignment after
                    ' the load block serves both create and edit.
                    With Insulation
                        MySpreadInsulation.ComponentName.Text = .DesignElementName
                        MySpreadInsulation.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadInsulation.PartNumber.Text = .PartNumber.ToString
                        MySpreadInsulation.Mass.Text = .Mass.Last.ToString
                        MySpreadInsulation.MassUnits.Text = .MassUnits.ToString
                        MySpreadInsulation.Cost.Text = .Cost.Last.ToString
                        MySpreadInsulation.costUnits.Text = .CostUnits.ToString
                        MySpreadInsulation.TRL.Text = .TRL.Last.ToString
                        MySpreadInsulation.SurvLow.Text = .SurvLow.Last.ToString
                        MySpreadInsulation.SurvLowUnits.Text = .SurvLowUnits.ToString
                        MySpreadInsulation.OpLow.Text = .OpLow.Last.ToString
                        MySpreadInsulation.OpLowUnits.Text = .OpLowUnits.ToString
                        MySpreadInsulation.OpHigh.Text = .OpHigh.Last.ToString
                        MySpreadInsulation.OpHighUnits.Text = .OpHighUnits.ToString
                        MySpreadInsulation.SurvHigh.Text = .SurvHigh.Last.ToString
                        MySpreadInsulation.SurvHighUnits.Text = .SurvHighUnits.ToString
                        MySpreadInsulation.Area.Text = .Area.Last.ToString
                        MySpreadInsulation.AreaUnits.Text = .AreaUnits.ToString
                        ' MinEStar and MaxEStar fill the low and high effective emissivity
                        ' histories, which have no units field. The Coating box maps to
                        ' OuterLayer.
                        MySpreadInsulation.MinEStar.Text = .EffectiveEmissivityLow.Last.ToString
                        MySpreadInsulation.MaxEStar.Text = .EffectiveEmissivityHigh.Last.ToString
                        MySpreadInsulation.Coating.Text = .OuterLayer.Last.ToString
                    End With
                End If
                MySpreadInsulation.DateModified.Text = Now.ToString
                MySpreadInsulation.ShowDialog()
                If MySpreadInsulation.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadInsulation.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The insulation entry is constructed from the trimmed name, matching the
                        ' node text added below.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadInsulation(MySpreadInsulation.ComponentName.Text.Trim))
                        Insulation = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToInsulation
                    End If
                    With Insulation
                        .SerialNumber = MySpreadInsulation.SerialNumber.Text
                        .PartNumber = MySpreadInsulation.PartNumber.Text
                        .DateModified.Add(MySpreadInsulation.DateModified.Text)
                        .Mass.Add(MySpreadInsulation.Mass.Text)
                        .MassUnits = MySpreadInsulation.MassUnits.Text
                        .Cost.Add(MySpreadInsulation.Cost.Text)
                        .CostUnits = MySpreadInsulation.costUnits.Text
                        .TRL.Add(CInt(MySpreadInsulation.TRL.Text))
                        .SurvLow.Add(MySpreadInsulation.SurvLow.Text)
                        .SurvLowUnits = MySpreadInsulation.SurvLowUnits.Text
                        .SurvHigh.Add(MySpreadInsulation.SurvHigh.Text)
                        .SurvHighUnits = MySpreadInsulation.SurvHighUnits.Text
                        .OpLow.Add(MySpreadInsulation.OpLow.Text)
                        .OpLowUnits = MySpreadInsulation.OpLowUnits.Text
                        .OpHigh.Add(MySpreadInsulation.OpHigh.Text)
                        .OpHighUnits = MySpreadInsulation.OpHighUnits.Text
                        ' Area has its own units string, overwritten on each save. Changing
                        ' AreaUnits on an edit relabels every earlier area value.
                        .Area.Add(MySpreadInsulation.Area.Text)
                        .AreaUnits = MySpreadInsulation.AreaUnits.Text
                        ' Low and high effective emissivity are appended as entered, with no
                        ' units. Nothing checks that the low value is below the high one.
                        .EffectiveEmissivityLow.Add(MySpreadInsulation.MinEStar.Text)
                        .EffectiveEmissivityHigh.Add(MySpreadInsulation.MaxEStar.Text)
                        ' OuterLayer stores the Coating box's free text. It is not matched against
                        ' the coating entries in Designs.
                        .OuterLayer.Add(MySpreadInsulation.Coating.Text)
                    End With
                    If ObjectName = "" Then
                        SpreadTree.Nodes(1).Nodes(5).Nodes.Add(MySpreadInsulation.ComponentName.Text.Trim())
                    End If
                End If
                MySpreadInsulation.Dispose()
            ' The Case label contains a space and a slash. The caller must pass "I/F Material"
            ' exactly as written for this branch to run.
            Case "I/F Material"
                Dim MySpreadInterfaceMaterial As New spreadInterfaceMaterialForm
                Dim InterfaceMaterial As SpreadDesigns.SpreadInterfaceMaterial = Nothing
                If ObjectName <> "" Then
                    For Each TempIF As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempIF.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            ' ToInterfaceMaterial supplies the SpreadInterfaceMaterial whose
                            ' material, coefficient and thickness histories are used below.
                            InterfaceMaterial = TempIF.ToInterfaceMaterial
                            Exit For
                        End If
                    Next
                    MySpreadInterfaceMaterial.DateModified.Text = Now.ToString
                    With InterfaceMaterial
                        MySpreadInterfaceMaterial.ComponentName.Text = .DesignElementName
                        MySpreadInterfaceMaterial.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadInterfaceMaterial.PartNumber.Text = .PartNumber.ToString
                        MySpreadInterfaceMaterial.Mass.Text = .Mass.Last.ToString
                        MySpreadInterfaceMaterial.MassUnits.Text = .MassUnits.ToString
                        MySpreadInterfaceMaterial.Cost.Text = .Cost.Last.ToString
                        MySpreadInterfaceMaterial.costUnits.Text = .CostUnits.ToString
                        MySpreadInterfaceMaterial.TRL.Text = .TRL.Last.ToString
                        ' The heat transfer coefficient carries its own units field. Material is a
                        ' history of free text.
                        MySpreadInterfaceMaterial.HeatTransferCoeff.Text = .HeatTransferCoefficient.Last.ToString
                        MySpreadInterfaceMaterial.HeatTransferCoeffUnits.Text = .HeatTransferCoefficientUnits.ToString
                        MySpreadInterfaceMaterial.Material.Text = .Material.Last.ToString
                        MySpreadInterfaceMaterial.Thickness.Text = .Thickness.Last.ToString
                        MySpreadInterfaceMaterial.ThicknessUnits.Text = .ThicknessUnits.ToString
                    End With
                End If
                MySpreadInterfaceMaterial.DateModified.Text = Now.ToString
                MySpreadInterfaceMaterial.ShowDialog()
                If MySpreadInterfaceMaterial.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadInterfaceMaterial.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The interface material is constructed from the trimmed name and read
                        ' back as the last Designs item, as in the other design branches.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.SpreadInterfaceMaterial(MySpreadInterfaceMaterial.ComponentName.Text.Trim))
                        InterfaceMaterial = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToInterfaceMaterial
                    End If
                    With InterfaceMaterial
                        .SerialNumber = MySpreadInterfaceMaterial.SerialNumber.Text
                        .PartNumber = MySpreadInterfaceMaterial.PartNumber.Text
                        .DateModified.Add(MySpreadInterfaceMaterial.DateModified.Text)
                        .Mass.Add(MySpreadInterfaceMaterial.Mass.Text)
                        .MassUnits = MySpreadInterfaceMaterial.MassUnits.Text
                        .Cost.Add(MySpreadInterfaceMaterial.Cost.Text)
                        .CostUnits = MySpreadInterfaceMaterial.costUnits.Text
                        .TRL.Add(CInt(MySpreadInterfaceMaterial.TRL.Text))
                        ' Material, heat transfer coefficient and thickness each gain one value
                        ' per save. The coefficient and the thickness carry separate units
                        ' strings, and nothing converts or checks them against each other.
                        .Material.Add(MySpreadInterfaceMaterial.Material.Text)
                        .HeatTransferCoefficient.Add(MySpreadInterfaceMaterial.HeatTransferCoeff.Text)
                        .HeatTransferCoefficientUnits = MySpreadInterfaceMaterial.HeatTransferCoeffUnits.Text
                        .Thickness.Add(MySpreadInterfaceMaterial.Thickness.Text)
                        .ThicknessUnits = MySpreadInterfaceMaterial.ThicknessUnits.Text
                    End With
                    If ObjectName = "" Then
                        ' Interface materials are filed under index 6 of the design branch.
                        SpreadTree.Nodes(1).Nodes(6).Nodes.Add(MySpreadInterfaceMaterial.ComponentName.Text.Trim())
                    End If
                End If
                MySpreadInterfaceMaterial.Dispose()
            Case "DoublerOrSpreader"
                Dim MySpreadDoubler As New spreadDoublerSpreaderForm
                Dim DoublerSpreader As SpreadDesigns.spreadDoublerOrSpreader = Nothing
                If ObjectName <> "" Then
                    For Each TempDoubler As SpreadDesigns In SpreadGlobals.SpreadData.Designs
                        If TempDoubler.DesignElementName.ToUpper = SpreadTree.SelectedNode.Parent.Text.ToUpper Then
                            DoublerSpreader = TempDoubler.ToDoublerOrSpreader
                            Exit For
                        End If
                    Next
                    MySpreadDoubler.DateModified.Text = Now.ToString
                    With DoublerSpreader
                        MySpreadDoubler.ComponentName.Text = .DesignElementName
                        MySpreadDoubler.SerialNumber.Text = .SerialNumber.ToString
                        MySpreadDoubler.PartNumber.Text = .PartNumber.ToString
                        MySpreadDoubler.Mass.Text = .Mass.Last.ToString
                        MySpreadDoubler.MassUnits.Text = .MassUnits.ToString
                        MySpreadDoubler.Cost.Text = .Cost.Last.ToString
                        MySpreadDoubler.costUnits.Text = .CostUnits.ToString
                        MySpreadDoubler.TRL.Text = .TRL.Last.ToString
                        ' Material is free text. Length, width and thickness each have their own
                        ' units field.
                        MySpreadDoubler.Material.Text = .Material.Last.ToString
                        ' Length, width and thickness each load with their own units string. One
                        ' entry can therefore mix units across its three dimensions.
                        MySpreadDoubler.Length.Text = .Length.Last.ToString
                        MySpreadDoubler.LengthUnits.Text = .LengthUnits.ToString
                        MySpreadDoubler.Width.Text = .Width.Last.ToString
                        MySpreadDoubler.WidthUnits.Text = .WidthUnits.ToString
                        MySpreadDoubler.Thickness.Text = .Thickness.Last.ToString
                        MySpreadDoubler.ThicknessUnits.Text = .ThicknessUnits.ToString
                        MySpreadDoubler.SurvLow.Text = .SurvLow.Last.ToString
                        MySpreadDoubler.SurvLowUnits.Text = .SurvLowUnits.ToString
                        MySpreadDoubler.OpLow.Text = .OpLow.Last.ToString
                        MySpreadDoubler.OpLowUnits.Text = .OpLowUnits.ToString
                        MySpreadDoubler.OpHigh.Text = .OpHigh.Last.ToString
                        MySpreadDoubler.OpHighUnits.Text = .OpHighUnits.ToString
                        MySpreadDoubler.SurvHigh.Text = .SurvHigh.Last.ToString
                        MySpreadDoubler.SurvHighUnits.Text = .SurvHighUnits.ToString
                        MySpreadDoubler.PF_Qual_Low.Text = .PF_Qual_Low.Last.ToString
                        MySpreadDoubler.PFQualLowUnits.Text = .PF_QualLowUnits.ToString
                        MySpreadDoubler.PF_Qual_High.Text = .PF_Qual_High.Last.ToString
                        MySpreadDoubler.PFQualHighUnits.Text = .PF_QualHighUnits.ToString
                    End With
                End If
                MySpreadDoubler.DateModified.Text = Now.ToString
                MySpreadDoubler.ShowDialog()
                If MySpreadDoubler.ComponentName.Text.Trim <> "" AndAlso IsNumeric(MySpreadDoubler.TRL.Text) Then
                    If ObjectName = "" Then
                        ' The entry is constructed from the trimmed name and read back as the last
                        ' Designs item before its histories are filled.
                        SpreadGlobals.SpreadData.Designs.Add(New SpreadDesigns.spreadDoublerOrSpreader(MySpreadDoubler.ComponentName.Text.Trim))
                        DoublerSpreader = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToDoublerOrSpreader
                    End If
                    With DoublerSpreader
                        .SerialNumber = MySpreadDoubler.SerialNumber.Text
                        .PartNumber = MySpreadDoubler.PartNumber.Text
                        .DateModified.Add(MySpreadDoubler.DateModified.Text)
                        .Mass.Add(MySpreadDoubler.Mass.Text)
                        .MassUnits = MySpreadDoubler.MassUnits.Text
                        .Cost.Add(MySpreadDoubler.Cost.Text)
                        .CostUnits = MySpreadDoubler.costUnits.Text
                        .TRL.Add(CInt(MySpreadDoubler.TRL.Text))
                        ' Material is appended as free text. Nothing matches it against the
                        ' Material histories of interface materials or any other design.
                        .Material.Add(MySpreadDoubler.Material.Text)
                        .Length.Add(MySpreadDoubler.Length.Text)
                        .LengthUnits = MySpreadDoubler.LengthUnits.Text
                        .Width.Add(MySpreadDoubler.Width.Text)
                        .WidthUnits = MySpreadDoubler.WidthUnits.Text
                        .Thickness.Add(MySpreadDoubler.Thickness.Text)
                        .ThicknessUnits = MySpreadDoubler.ThicknessUnits.Text
                        .SurvLow.Add(MySpreadDoubler.SurvLow.Text)
                        .SurvLowUnits = MySpreadDoubler.SurvLowUnits.Text
                        .SurvHigh.Add(MySpreadDoubler.SurvHigh.Text)
                        .SurvHighUnits = MySpreadDoubler.SurvHighUnits.Text
                        .OpLow.Add(MySpreadDoubler.OpLow.Text)
                        .OpLowUnits = MySpreadDoubler.OpLowUnits.Text
                        .OpHigh.Add(MySpreadDoubler.OpHigh.Text)
                        .OpHighUnits = MySpreadDoubler.OpHighUnits.Text
                        ' Stability and Gradient are appended for this type without any units
                        ' string, so their stored values carry no unit on record.
                        .Stability.Add(MySpreadDoubler.Stability.Text)
                        .Gradient.Add(MySpreadDoubler.Gradient.Text)

                        .PF_Qual_Low.Add(MySpreadDoubler.PF_Qual_Low.Text)
                        .PF_QualLowUnits = MySpreadDoubler.PFQualLowUnits.Text
                        .PF_Qual_High.Add(MySpreadDoubler.PF_Qual_High.Text)
                        .PF_QualHighUnits = MySpreadDoubler.PFQualHighUnits.Text
                    End With
                    If ObjectName = "" Then
                        ' Doublers and spreaders are filed under index 7, the highest folder index
                        ' this method uses.
                        SpreadTree.Nodes(1).Nodes(7).Nodes.Add(MySpreadDoubler.ComponentName.Text.Trim())
                    End If
                End If
                ' The method returns nothing. Callers learn whether a save happened only through
                ' the changed Requirements or Designs lists and the tree nodes.
                MySpreadDoubler.Dispose()
        End Select
    End Sub
End Class
End Namespace
