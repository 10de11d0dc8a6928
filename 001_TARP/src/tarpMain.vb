Namespace TARP
''' <summary>
''' TARP's main window: the session tree, whose category nodes the collections add their items
''' under, the session and workbook commands, and the doors to COVeR, SPREAD and the weighting
''' function. Creating it sets the program folders and the current session.
''' </summary>
Public Class tarpMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' "Kind:SheetName" of the data set last chosen in the tree, e.g. "DataSet:Run1".
    ''' </summary>
    Public LastDataSetSelected As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The program folder holds Unit_Conversion.csv and the Samples folder.
        tarpGlobals.AppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        tarpGlobals.HomePath = tarpGlobals.AppPath
        tarpGlobals.TARPScratchDirectory = IO.Path.Combine(IO.Path.GetTempPath(), "TARP")
        tarpGlobals.COVeRScratchDirectory = IO.Path.Combine(tarpGlobals.TARPScratchDirectory, "COVeR")
        IO.Directory.CreateDirectory(tarpGlobals.COVeRScratchDirectory)
        ' TARP.ini and TARP.log are written here, and a workbook run copies its templates from here.
        Dim AppData As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BRIRENEX")
        IO.Directory.CreateDirectory(AppData)
        For Each Template As String In {"TARP.xlsm", "HeatMap.xlsm"}
            If Not IO.File.Exists(IO.Path.Combine(AppData, Template)) Then IO.File.Copy(IO.Path.Combine(tarpGlobals.AppPath, Template), IO.Path.Combine(AppData, Template))
        Next
        With GetType(tarpMain).Assembly.GetName().Version
            tarpGlobals.Major = .Major
            tarpGlobals.Minor = .Minor
            tarpGlobals.Revision = .Revision
        End With

        tarpGlobals.MainForm = Me
        tarpGlobals.CurSession = New tarpSession(Session_Tree, AddressOf SetToCancel, AddressOf SetToMakeXL, AddressOf AddDataset, AddressOf RemoveDataset)
        With tarpGlobals.CurSession
            .FormOutput = True
            .Status = Status
            .Progress = Progress
        End With
        Session_Tree.ExpandAll()
        ShowSession()
    End Sub

#Region "Session"
    ''' <summary>
    ''' Shows the session file in the title and the Excel output file in its box.
    ''' </summary>
    Private Sub ShowSession()
        Me.Text = "TARP - " & IIf(tarpSession.SessionFilename = "", "Untitled", tarpSession.SessionFilename)
        ExcelOutputFile.Text = tarpSession.AdditionalFiles.ExcelOutputFile
        UserSheetName.Text = ""
        LastDataSetSelected = ""
        Working_Node_List.Items.Clear()
    End Sub

    ''' <summary>
    ''' Empties every collection and starts again from fresh file and workbook settings.
    ''' </summary>
    Public Sub NewSession()
        tarpGlobals.CurSession.ClearSession()
        tarpSession.SessionFilename = ""
        tarpSession.AdditionalFiles = New tarpSession.tarpAdditionalFiles
        tarpSession.tarpWorkBookProperties = New tarpSession.tarpWorkBookProperty
        tarpGlobals.SessionChanged = False
        ShowSession()
    End Sub

    Public Sub OpenSession(ByVal SessionFile As String)
        tarpGlobals.CurSession.ReadSession(SessionFile)
        tarpGlobals.SessionChanged = False
        Session_Tree.ExpandAll()
        ShowSession()
    End Sub

    Public Sub SaveSession(ByVal SessionFile As String)
        tarpGlobals.CurSession.SaveSession(SessionFile)
        tarpGlobals.SessionChanged = False
        ShowSession()
    End Sub

    Private Sub FileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNew.Click
        NewSession()
    End Sub

    Private Sub FileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOpen.Click
        SessionOpen.InitialDirectory = tarpSession.tarpPreference.StartupFolderSession
        If SessionOpen.ShowDialog(Me) = DialogResult.OK Then OpenSession(SessionOpen.FileName)
    End Sub

    Private Sub FileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSave.Click
        If tarpSession.SessionFilename = "" Then
            FileSaveAs_Click(sender, e)
        Else
            SaveSession(tarpSession.SessionFilename)
        End If
    End Sub

    Private Sub FileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveAs.Click
        SessionSave.InitialDirectory = tarpSession.tarpPreference.StartupFolderSession
        If SessionSave.ShowDialog(Me) = DialogResult.OK Then SaveSession(SessionSave.FileName)
    End Sub

    Private Sub FileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExit.Click
        Me.Close()
    End Sub
#End Region

#Region "Items"
    ''' <summary>
    ''' Adds an item of the menu's kind under the first free name of the form "Plot1", gives it the
    ''' nodes selected in Working_Node_List, then opens its dialog on it.
    ''' </summary>
    Private Sub AddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDataSetItem.Click, AddDerivedDataSetItem.Click, AddMinMaxDataSetItem.Click, AddUserDataSetItem.Click, AddGroupItem.Click, AddGroupAlbumItem.Click, AddPlotItem.Click, AddDynamicPlotItem.Click, AddStripChartItem.Click, AddTableItem.Click, AddGraphicalTableItem.Click, AddRadkManipulationItem.Click, AddRadkCompareItem.Click, AddBinaryHeatMapItem.Click, AddStaticHeatMapItem.Click
        ' The menu item's Tag names its tree category.
        Dim Category As String = CType(sender, MenuItem).Tag
        ' The table dialog lists the data sets' sheets and needs at least one (its Load).
        If Category = "Tables" And tarpSession.tarpDataSets.Count + tarpSession.tarpDerivedDataSets.Count + tarpSession.tarpMinMaxDataSets.Count = 0 Then
            MsgBox("A table needs a data set: add one first", MsgBoxStyle.OkOnly, "Add Table")
            Exit Sub
        End If
        Dim ItemName As String = AddItem(Category)
        AddSelectedNodes(Category, ItemName)
        EditItem(Category, ItemName)
    End Sub

    ''' <summary>
    ''' As tarpPreference.AddSelectedNodesToNewObject says (1 adds, 2 asks, 0 does not), the names
    ''' selected in Working_Node_List become the series of a new plot, dynamic plot or strip chart,
    ''' read from the sheet of the data set last chosen and drawn as DefaultSeriesCharacteristics
    ''' holds where it has them, or the node rows of a new table or graphical table.
    ''' </summary>
    Private Sub AddSelectedNodes(ByVal Category As String, ByVal ItemName As String)
        Dim Item As Object, Series() As tarpSession.tarpPlotCollection.tarpPlotSeries, NodeNos() As String, Source As String, n As Integer = Working_Node_List.SelectedItems.Count, i As Integer
        If n = 0 Or tarpSession.tarpPreference.AddSelectedNodesToNewObject = 0 Then Exit Sub
        If tarpSession.tarpPreference.AddSelectedNodesToNewObject = 2 AndAlso MsgBox("Add the selected nodes to " & ItemName & "?", MsgBoxStyle.YesNo, "Add Nodes") = MsgBoxResult.No Then Exit Sub
        ' Plots name a derived data set's sheet with its kind, e.g. "DerivedDataSet:Diff".
        Source = IIf(Category = "Plots" And LastDataSetSelected.StartsWith("DerivedDataSet:"), LastDataSetSelected, LastDataSetSelected.Substring(LastDataSetSelected.IndexOf(":") + 1))
        ReDim Series(n), NodeNos(n)
        Select Case Category
            Case "Plots" : Item = tarpSession.tarpPlots(ItemName)
            Case "DynamicPlots" : Item = tarpSession.tarpDynamicPlots(ItemName)
            Case "StripCharts" : Item = tarpSession.tarpStripCharts(ItemName)
            Case "Tables" : Item = tarpSession.tarpTables(ItemName) : Item.NodeNos = NodeNos
            Case "GraphicalTables" : Item = tarpSession.tarpGraphicalTables(ItemName) : Item.NodeNos = NodeNos
            Case Else : Exit Sub
        End Select
        If Not Category.EndsWith("Tables") Then Item.SeriesData = Series
        ' Slot 0 stays empty: series and rows are read from 1.
        For i = 1 To n
            NodeNos(i) = Working_Node_List.SelectedItems(i - 1)
            Series(i) = If(i <= tarpSession.tarpPreference.DefaultSeriesCharacteristics.GetUpperBound(0), tarpSession.tarpPreference.DefaultSeriesCharacteristics(i), New tarpSession.tarpPlotCollection.tarpPlotSeries).Clone
            Series(i).SourceSheetName = Source
            Series(i).NodeNo = NodeNos(i)
            Series(i).PrimaryAxis = True
            If Category = "StripCharts" Then Series(i).ChartLocation = Item.GetNextAvailablePlot()
        Next
    End Sub

    ''' <summary>
    ''' Adds a new item to the collection of the tree category named (e.g. "Plots"), which also
    ''' adds its tree node, and returns its name.
    ''' </summary>
    Public Function AddItem(ByVal Category As String) As String
        Dim CategoryNode As TreeNode = Nothing, ItemName As String, n As Integer = 1, i As Integer
        For i = 0 To Session_Tree.Nodes.Count - 1
            If Session_Tree.Nodes(i).Text = Category Then CategoryNode = Session_Tree.Nodes(i)
        Next
        ItemName = Category.Substring(0, Category.Length - 1) & n.ToString
        i = 0
        Do While i < CategoryNode.Nodes.Count
            If CategoryNode.Nodes(i).Text = ItemName Then
                n += 1
                ItemName = Category.Substring(0, Category.Length - 1) & n.ToString
                i = 0
            Else
                i += 1
            End If
        Loop
        Select Case Category
            Case "DataSets" : tarpSession.tarpDataSets.Add(ItemName)
            Case "DerivedDataSets" : tarpSession.tarpDerivedDataSets.Add(ItemName)
            Case "MinMaxDataSets" : tarpSession.tarpMinMaxDataSets.Add(ItemName)
            Case "UserDataSets" : tarpSession.tarpUserDataSets.Add(ItemName)
            Case "Groups" : tarpSession.tarpGroups.Add(ItemName)
            Case "GroupAlbums" : tarpSession.tarpGroupAlbums.Add(ItemName)
            Case "Plots" : tarpSession.tarpPlots.Add(ItemName)
            Case "DynamicPlots" : tarpSession.tarpDynamicPlots.Add(ItemName)
            Case "StripCharts" : tarpSession.tarpStripCharts.Add(ItemName)
            Case "Tables" : tarpSession.tarpTables.Add(ItemName)
            Case "GraphicalTables" : tarpSession.tarpGraphicalTables.Add(ItemName)
            Case "RadkManipulations" : tarpSession.tarpRadkManipulations.Add(ItemName)
            Case "RadkCompares" : tarpSession.tarpRadkCompares.Add(ItemName)
            Case "BinaryHeatMaps" : tarpSession.tarpBinaryHeatmaps.Add(ItemName)
            Case "StaticHeatMaps" : tarpSession.tarpStaticHeatmaps.Add(ItemName)
        End Select
        CategoryNode.Expand()
        tarpGlobals.SessionChanged = True
        Return ItemName
    End Function

    ''' <summary>
    ''' Opens the dialog of the item named under the tree category, and renames its tree node when
    ''' the dialog changed the item's name. Groups open the dialog of the whole group collection.
    ''' </summary>
    Private Sub EditItem(ByVal Category As String, ByVal ItemName As String)
        Dim Dialog As Form, Item As Object, NewName As String, CategoryNode As TreeNode, Node As TreeNode
        Select Case Category
            Case "DataSets"
                Item = tarpSession.tarpDataSets(ItemName)
                Dialog = New tarpDataSet_Properties(Item, tarpSession.tarpPreferences)
            Case "DerivedDataSets"
                Item = tarpSession.tarpDerivedDataSets(ItemName)
                Dialog = New tarpDerivedDataSet_Properties(Item, tarpSession.tarpPreferences)
            Case "MinMaxDataSets"
                Item = tarpSession.tarpMinMaxDataSets(ItemName)
                Dialog = New tarpMinMaxDataSet_Properties_New(Item, tarpSession.tarpPreferences)
            Case "UserDataSets"
                Item = tarpSession.tarpUserDataSets(ItemName)
                Dialog = New tarpUserDataSet_Properties(Item, tarpSession.tarpPreferences)
            Case "Groups"
                Item = Nothing
                Dialog = New tarpGroup_Properties(tarpSession.tarpGroups)
            Case "GroupAlbums"
                Item = tarpSession.tarpGroupAlbums(ItemName)
                Dialog = New tarpGroupAlbum_Properties(Item, tarpSession.tarpGroups)
            Case "Plots"
                Item = tarpSession.tarpPlots(ItemName)
                Dialog = New tarpPlot_Properties(Item)
            Case "DynamicPlots"
                Item = tarpSession.tarpDynamicPlots(ItemName)
                Dialog = New tarpDynamicPlot_Properties(Item)
            Case "StripCharts"
                Item = tarpSession.tarpStripCharts(ItemName)
                Dialog = New tarpStripChart_Properties(Item)
            Case "Tables"
                Item = tarpSession.tarpTables(ItemName)
                Dialog = New tarpTable_Properties(Item)
            Case "GraphicalTables"
                Item = tarpSession.tarpGraphicalTables(ItemName)
                Dialog = New tarpGraphicalTable_Properties(Item)
            Case "RadkManipulations"
                Item = tarpSession.tarpRadkManipulations(ItemName)
                Dialog = New tarpRadkManipulation_Properties(Item)
            Case "RadkCompares"
                Item = tarpSession.tarpRadkCompares(ItemName)
                Dialog = New tarpRadkCompare_Properties(Item)
            Case "BinaryHeatMaps"
                Item = tarpSession.tarpBinaryHeatmaps(ItemName)
                Dialog = New tarpBinaryHeatmapFile_Properties(Item)
            Case "StaticHeatMaps"
                Item = tarpSession.tarpStaticHeatmaps.Item(ItemName)
                Dialog = New tarpBinaryHeatmapFile_Properties(Item.HeatMapData)
            Case Else
                ' Parameters and backloads have no dialog.
                Exit Sub
        End Select
        Dialog.ShowDialog(Me)
        tarpGlobals.SessionChanged = True
        If IsNothing(Item) Then Exit Sub

        Select Case Category
            Case "GroupAlbums" : NewName = Item.AlbumName
            Case "BinaryHeatMaps" : NewName = Item.ObjectName
            Case Else : NewName = Item.SheetName
        End Select
        If NewName <> ItemName Then
            For Each CategoryNode In Session_Tree.Nodes
                If CategoryNode.Text = Category Then
                    For Each Node In CategoryNode.Nodes
                        If Node.Text = ItemName Then Node.Text = NewName : Exit For
                    Next
                    Exit For
                End If
            Next
        End If
        UserSheetName.Text = NewName
    End Sub

    ''' <summary>
    ''' Double-clicking an item opens its dialog; any node under Groups opens the group dialog.
    ''' </summary>
    Private Sub Session_Tree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Session_Tree.NodeMouseDoubleClick
        Dim Root As TreeNode = e.Node
        If IsNothing(e.Node.Parent) Then Exit Sub
        Do Until IsNothing(Root.Parent)
            Root = Root.Parent
        Loop
        If Root.Text = "Groups" Then
            EditItem("Groups", e.Node.Text)
        ElseIf e.Node.Parent Is Root Then
            EditItem(Root.Text, e.Node.Text)
        End If
    End Sub

    ''' <summary>
    ''' Choosing an item shows its name; choosing a data set of any kind also makes it the one
    ''' Get Nodes lists.
    ''' </summary>
    Private Sub Session_Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Session_Tree.AfterSelect
        If IsNothing(e.Node.Parent) Then Exit Sub
        UserSheetName.Text = e.Node.Text
        Select Case e.Node.Parent.Text
            Case "DataSets", "DerivedDataSets", "MinMaxDataSets", "UserDataSets"
                LastDataSetSelected = e.Node.Parent.Text.TrimEnd("s"c) & ":" & e.Node.Text
        End Select
    End Sub

    ''' <summary>
    ''' Fills Working_Node_List with the nodes of the data set last chosen, up to
    ''' tarpPreference.MaxNodesinWNL of them, then the groups and parameters whose rows its sheet
    ''' carries when ShowGroupsinWNL and ShowParametersinWNL say so.
    ''' </summary>
    Public Sub PopulateWorkingNodeList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Get_Nodes.Click
        Dim DataSet As tarpDataSet = Nothing, Kind As String, ItemName As String, i As Integer
        Working_Node_List.Items.Clear()
        If LastDataSetSelected.IndexOf(":") < 0 Then Exit Sub
        Kind = LastDataSetSelected.Substring(0, LastDataSetSelected.IndexOf(":"))
        ItemName = LastDataSetSelected.Substring(LastDataSetSelected.IndexOf(":") + 1)
        Select Case Kind
            Case "DataSet" : DataSet = tarpSession.tarpDataSets(ItemName)
            Case "DerivedDataSet" : DataSet = tarpSession.tarpDerivedDataSets(ItemName)
            Case "MinMaxDataSet" : DataSet = tarpSession.tarpMinMaxDataSets(ItemName)
            Case "UserDataSet" : DataSet = tarpSession.tarpUserDataSets(ItemName)
        End Select
        If IsNothing(DataSet) OrElse IsNothing(DataSet.NodeList) Then Exit Sub
        For i = 0 To Math.Min(DataSet.NodeList.GetUpperBound(0), tarpSession.tarpPreference.MaxNodesinWNL - 1)
            If DataSet.NodeList(i) <> "" Then Working_Node_List.Items.Add(DataSet.NodeList(i))
        Next
        For i = 0 To tarpSession.tarpGroups.Count - 1
            If tarpSession.tarpPreference.ShowGroupsinWNL <> 0 Then Working_Node_List.Items.Add(tarpSession.tarpGroups(i).GroupName)
        Next
        For i = 0 To tarpSession.tarpParameters.Count - 1
            If tarpSession.tarpPreference.ShowParametersinWNL <> 0 Then Working_Node_List.Items.Add(tarpSession.tarpParameters(i).ParameterName)
        Next
    End Sub
#End Region

#Region "Workbook"
    Private Sub ExcelOutputFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelOutputFile.TextChanged
        tarpSession.AdditionalFiles.ExcelOutputFile = ExcelOutputFile.Text
    End Sub

    Private Sub ExcelOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelOutput.Click, ExcelOutputBrowse.Click
        ExcelSave.InitialDirectory = tarpSession.tarpPreference.StartupFolderExcel
        ExcelSave.FileName = ExcelOutputFile.Text
        If ExcelSave.ShowDialog(Me) = DialogResult.OK Then
            ExcelOutputFile.Text = ExcelSave.FileName
            tarpGlobals.SessionChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Starts the workbook; pressed again while it runs, CreateWorkbook cancels it.
    ''' </summary>
    Private Sub Make_Workbook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Make_Workbook.Click, MakeWorkbookItem.Click
        tarpGlobals.CurSession.CreateWorkbook()
    End Sub

    Private Sub CheckDefinitionsItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckDefinitionsItem.Click
        Dim Result As String = tarpGlobals.CurSession.CheckDefinitions()
        MsgBox(IIf(Result = "", "No errors found in the session definitions", Result), MsgBoxStyle.OkOnly, "Check Definitions")
    End Sub

    Private Sub SetToCancel()
        Make_Workbook.Text = "Cancel"
        MakeWorkbookItem.Text = "Cancel"
    End Sub

    Private Sub SetToMakeXL()
        Make_Workbook.Text = "Make Workbook"
        MakeWorkbookItem.Text = "&Make Workbook"
    End Sub

    Private Sub AddDataset(ByVal DataSetName As String)
        tarpSession.tarpDataSets.Add(DataSetName)
    End Sub

    Private Sub RemoveDataset(ByVal DataSetName As String)
        tarpSession.tarpDataSets.Remove(DataSetName)
    End Sub
#End Region

#Region "Tools"
    Private Sub OpenCOVeR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenCOVeR.Click
        ' A new COVeR starts without the canvases and undo rows of an earlier one; its font boxes reach for them while it is built.
        coverGlobals.CurrentGHM = Nothing : coverGlobals.MajorGHM = Nothing : coverGlobals.MinorGHM = Nothing : coverGlobals.SubGHM = Nothing
        coverGlobals.Sub2GHM = Nothing : coverGlobals.Sub3GHM = Nothing : coverGlobals.MajorSuperGHM = Nothing : coverGlobals.MinorSuperGHM = Nothing
        coverGlobals.SubSuperGHM = Nothing : coverGlobals.Sub2SuperGHM = Nothing : coverGlobals.Sub3SuperGHM = Nothing
        ReDim coverGlobals.UndoGHMs(10, 5)
        Dim Cover As New COVeR
        coverGlobals.CoverForm = Cover
        coverGlobals.CoverPlot = New Plotting
        Cover.Show()
    End Sub

    Private Sub OpenSPREAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSPREAD.Click
        Dim SpreadWindow As New SPREAD
        SpreadWindow.Show()
    End Sub

    Private Sub OpenWeightingFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenWeightingFunction.Click
        Dim Weighting As New tarpWeightingFunction(tarpSession.AdditionalFiles.WeightingFile)
        Weighting.ShowDialog(Me)
    End Sub
#End Region
End Class
End Namespace
