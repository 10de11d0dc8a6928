Imports System.Windows.Forms
Imports TARP

''' <summary>
''' TARP's start: the main window creates the session and its items and saves and opens its file;
''' the preferences and the unit table it ships are read back as they are written.
''' </summary>
Public Class StartTests

    Private Shared ReadOnly Categories() As String = {"DataSets", "DerivedDataSets", "MinMaxDataSets", "UserDataSets", "Groups", "GroupAlbums", "Plots", "DynamicPlots", "StripCharts", "Tables", "GraphicalTables", "RadkManipulations", "RadkCompares", "BinaryHeatMaps", "StaticHeatMaps"}

    ''' <summary>
    ''' Creates the main window as the program's start does, with the debug message boxes off.
    ''' </summary>
    Private Shared Function StartMain() As tarpMain
        Dim Main As New tarpMain
        tarpSession.tarpPreference.DebugGUI = 0
        tarpSession.tarpPreference.DebugDataset = 0
        Return Main
    End Function

    Private Shared Function Ctl(Of T As Control)(w As Form, name As String) As T
        Return DirectCast(w.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function ItemsUnder(Main As tarpMain, Category As String) As String()
        Dim Root As TreeNode = Ctl(Of TreeView)(Main, "Session_Tree").Nodes.Cast(Of TreeNode).First(Function(n) n.Text = Category)
        Return Root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
    End Function

    <Fact>
    Public Sub Session_SavesAndOpensOneItemOfEachKind()
        Dim Main As tarpMain = StartMain()
        Dim File As String = Path.Combine(Path.GetTempPath(), "StartTests_" & Guid.NewGuid.ToString("N") & ".trp")
        Dim Output As String = Path.Combine(Path.GetTempPath(), "StartTests.xlsx")
        For Each Category In Categories
            Main.AddItem(Category)
        Next
        Ctl(Of TextBox)(Main, "ExcelOutputFile").Text = Output
        Main.SaveSession(File)

        Main.NewSession()
        For Each Category In Categories
            Assert.Empty(ItemsUnder(Main, Category))
        Next

        ' Opened twice: the second read replaces the first, it does not add to it.
        Main.OpenSession(File)
        Main.OpenSession(File)
        For Each Category In Categories
            Assert.Equal({Category.Substring(0, Category.Length - 1) & "1"}, ItemsUnder(Main, Category))
        Next
        Assert.Equal(1, tarpSession.tarpDataSets.Count)
        Assert.Equal("Plot1", tarpSession.tarpPlots(0).SheetName)
        Assert.Equal("GroupAlbum1", tarpSession.tarpGroupAlbums(0).AlbumName)
        Assert.Equal(Output, Ctl(Of TextBox)(Main, "ExcelOutputFile").Text)
        Assert.Equal(Output, tarpSession.AdditionalFiles.ExcelOutputFile)
        Main.Dispose()
        IO.File.Delete(File)
    End Sub

    ''' <summary>
    ''' Get Nodes lists the chosen data set's nodes, blanks left out, up to MaxNodesinWNL; a second
    ''' press of Make Workbook while a run is going ends it and turns the button back.
    ''' </summary>
    <Fact>
    Public Sub MainWindow_ListsNodesAndCancelsARun()
        Dim Main As tarpMain = StartMain()
        Dim MaxNodes As Long = tarpSession.tarpPreference.MaxNodesinWNL
        Main.Show()
        Application.DoEvents()
        Try
            Dim ItemName As String = Main.AddItem("DataSets")
            tarpSession.tarpDataSets(ItemName).NodeList = {"MAIN.1", "", "MAIN.2", "MAIN.3"}
            Dim Tree As TreeView = Ctl(Of TreeView)(Main, "Session_Tree")
            Tree.SelectedNode = Tree.Nodes(0).Nodes(0)
            Assert.Equal("DataSet:" & ItemName, Main.LastDataSetSelected)
            tarpSession.tarpPreference.MaxNodesinWNL = 3
            Ctl(Of Button)(Main, "Get_Nodes").PerformClick()
            Assert.Equal({"MAIN.1", "MAIN.2"}, Ctl(Of ListBox)(Main, "Working_Node_List").Items.Cast(Of String).ToArray)

            Dim Make As Button = Ctl(Of Button)(Main, "Make_Workbook")
            tarpGlobals.IsRunning = True
            Make.Text = "Cancel"
            Make.PerformClick()
            Assert.False(tarpGlobals.IsRunning)
            Assert.Equal("Make Workbook", Make.Text)
        Finally
            tarpSession.tarpPreference.MaxNodesinWNL = MaxNodes
            Main.Close()
        End Try
    End Sub

    ''' <summary>
    ''' As a user goes from the main window: the data set chosen in the tree, Get Nodes, two of its
    ''' nodes selected and the Add menu's item of the category pressed; in the dialog that opens,
    ''' each "List=Item" of Choices is chosen and each other name pressed, then OK. Returns the
    ''' run's folder once Check Definitions finds nothing wrong.
    ''' </summary>
    Private Shared Function AddWithTwoNodes(Category As String, ParamArray Choices() As String) As String
        Dim Folder As String = NewRun(), Main As tarpMain = tarpGlobals.MainForm
        AddTemps(Folder)
        Main.Show()
        Dim Tree As TreeView = Ctl(Of TreeView)(Main, "Session_Tree"), List As ListBox = Ctl(Of ListBox)(Main, "Working_Node_List"), t As New Timer With {.Interval = 50}
        Tree.SelectedNode = Tree.Nodes(0).Nodes(0)
        Ctl(Of Button)(Main, "Get_Nodes").PerformClick()
        List.SetSelected(List.Items.IndexOf("BOX.10"), True)
        List.SetSelected(List.Items.IndexOf("PANEL.3"), True)
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not f.Modal Then Continue For
                                   t.Stop()
                                   For Each c In Choices
                                       If c.Contains("=") Then Ctl(Of ListBox)(f, c.Split("="c)(0)).SelectedItem = c.Split("="c)(1) Else Ctl(Of Button)(f, c).PerformClick()
                                   Next
                                   Ctl(Of Button)(f, "OK").PerformClick()
                                   Exit Sub
                               Next
                           End Sub
        t.Start()
        Main.Menu.MenuItems(1).MenuItems.Cast(Of MenuItem).First(Function(m) m.Tag = Category).PerformClick()
        ' An item without series or rows would stop the run on a question (True: none is asked).
        Assert.Equal("", tarpGlobals.CurSession.CheckDefinitions(True))
        Return Folder
    End Function

    ''' <summary>
    ''' Each series reads its node's row of the data set sheet over the last cycle.
    ''' </summary>
    <Fact>
    Public Sub AddPlot_TakesTheSelectedNodesAsItsSeries()
        Dim Book = MakeWorkbook(AddWithTwoNodes("Plots")), Temps = Book("Temps")
        Dim T0 As Integer = ColOf(Temps, "0"), T1 As Integer = ColOf(Temps, "10")
        Assert.Equal({Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "BOX.10"), T0, T1)}, ChartSeries(Book("Chart: Plot1"))(0).Skip(1))
        Assert.Equal({Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "PANEL.3"), T0, T1)}, ChartSeries(Book("Chart: Plot1"))(1).Skip(1))
    End Sub

    ''' <summary>
    ''' The table's column is added in its dialog; its rows are the two nodes.
    ''' </summary>
    <Fact>
    Public Sub AddTable_TakesTheSelectedNodesAsItsRows()
        Dim Table = MakeWorkbook(AddWithTwoNodes("Tables", "Sheets_NonMulti1=Temps", "Parameters1=Max", "Add_To_Table"))("Table1")
        Assert.Equal({"BOX.10", "PANEL.3"}, {Cell(Table, 4, 1), Cell(Table, 5, 1)})
    End Sub

    ''' <summary>
    ''' What SavePreferences writes, LoadPreferences reads back: flags, the Prompt state, numbers,
    ''' paths holding a colon, text and the default plot series. With no file yet the defaults
    ''' stay and a save still works.
    ''' </summary>
    <Fact>
    Public Sub Preferences_SaveThenLoad_RestoresTheValues()
        Dim OldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "StartTests_" & Guid.NewGuid.ToString("N"))
        Dim OldEULA As Byte = tarpSession.tarpPreference.EULA, OldPromote As Byte = tarpSession.tarpPreference.PromoteSubGroupUponDelete
        Dim OldInp As String = tarpSession.tarpPreference.StartupFolderInp, OldRow As String = tarpSession.tarpPreference.RowChar
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Try
            Dim Prefs As New tarpSession.tarpPreference
            Assert.Equal(Path.Combine(Folder, "BRIRENEX", "TARP.ini"), Prefs.PreferenceFile)
            Directory.CreateDirectory(Path.GetDirectoryName(Prefs.PreferenceFile))
            tarpSession.tarpPreference.EULA = 1
            tarpSession.tarpPreference.PromoteSubGroupUponDelete = 2
            tarpSession.tarpPreference.StartupFolderInp = "C:\Runs\Orbit"
            tarpSession.tarpPreference.RowChar = "Z"
            ReDim Preserve tarpSession.tarpPreference.DefaultSeriesCharacteristics(1)
            tarpSession.tarpPreference.DefaultSeriesCharacteristics(1) = New tarpSession.tarpPlotCollection.tarpPlotSeries With {.Color = "Red", .MarkerShadow = True, .MarkerSize = 7}
            Prefs.SavePreferences()

            tarpSession.tarpPreference.EULA = 0
            tarpSession.tarpPreference.PromoteSubGroupUponDelete = 0
            tarpSession.tarpPreference.StartupFolderInp = ""
            tarpSession.tarpPreference.RowChar = "R"
            Dim Loaded As New tarpSession.tarpPreference
            Assert.Equal(CByte(1), tarpSession.tarpPreference.EULA)
            Assert.Equal(CByte(2), tarpSession.tarpPreference.PromoteSubGroupUponDelete)
            Assert.Equal("C:\Runs\Orbit", tarpSession.tarpPreference.StartupFolderInp)
            Assert.Equal("Z", tarpSession.tarpPreference.RowChar)
            Assert.Equal(1, tarpSession.tarpPreference.DefaultSeriesCharacteristics.GetUpperBound(0))
            With tarpSession.tarpPreference.DefaultSeriesCharacteristics(1)
                Assert.Equal("Red", .Color)
                Assert.True(.MarkerShadow)
                Assert.Equal(CByte(7), .MarkerSize)
            End With
        Finally
            tarpSession.tarpPreference.EULA = OldEULA
            tarpSession.tarpPreference.PromoteSubGroupUponDelete = OldPromote
            tarpSession.tarpPreference.StartupFolderInp = OldInp
            tarpSession.tarpPreference.RowChar = OldRow
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfig)
        End Try
    End Sub

    ''' <summary>
    ''' The shipped Unit_Conversion.csv, as a data set reads it: each type's first unit is the one
    ''' the preferences default to (unit 0), every pair of units converts, and the offsets apply.
    ''' </summary>
    <Fact>
    Public Sub UnitConversionFile_ConvertsEveryPairOfUnits()
        StartMain().Dispose()
        Dim DataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
        Dim First() As String = {tarpSession.tarpPreference.TimeUnits, tarpSession.tarpPreference.TempUnits, tarpSession.tarpPreference.HeatUnits, tarpSession.tarpPreference.RadCondUnits, tarpSession.tarpPreference.LinCondUnits, tarpSession.tarpPreference.CapUnits}
        For Type As Integer = 0 To 5
            Assert.Equal(First(Type), DataSet.ConversionUnits(Type, 0))
            For g As Integer = 0 To 9
                For v As Integer = 0 To 9
                    If DataSet.ConversionUnits(Type, g) <> "" And DataSet.ConversionUnits(Type, v) <> "" Then
                        Assert.NotEqual(0.0F, DataSet.ConversionArray(Type, g, v, 0))
                    End If
                Next
            Next
        Next
        ' 100 °C is 212 °F, and back.
        Assert.Equal("°F", DataSet.ConversionUnits(1, 1))
        Assert.Equal(212.0F, 100 * DataSet.ConversionArray(1, 0, 1, 0) + DataSet.ConversionArray(1, 0, 1, 1), 3)
        Assert.Equal(100.0F, 212 * DataSet.ConversionArray(1, 1, 0, 0) + DataSet.ConversionArray(1, 1, 0, 1), 3)
    End Sub

    ''' <summary>
    ''' A temperature row that ends in a comma, as a spreadsheet saves it, still gives its units and
    ''' its conversion.
    ''' </summary>
    <Fact>
    Public Sub UnitConversionFile_ARowEndingInACommaStillConverts()
        StartMain().Dispose()
        Dim Saved As String = tarpSession.AdditionalFiles.UnitConversionFile
        Dim Table As String = Path.Combine(Path.GetTempPath(), "StartTests_" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(Table, "Temperature,C,F,1.8,32," & vbLf)
        Try
            tarpSession.AdditionalFiles.UnitConversionFile = Table
            Dim DataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
            Assert.Equal("°F", DataSet.ConversionUnits(1, 1))
            Assert.Equal(212.0F, 100 * DataSet.ConversionArray(1, 0, 1, 0) + DataSet.ConversionArray(1, 0, 1, 1), 3)
        Finally
            tarpSession.AdditionalFiles.UnitConversionFile = Saved
        End Try
    End Sub

    ''' <summary>
    ''' The start puts the shipped workbook templates in a user folder that lacks them, in the form
    ''' the workbook run opens them: TARP.xlsm, and HeatMap.xlsm with the Map1 and Map2 sheets the
    ''' heat map run writes to. A template already there is kept.
    ''' </summary>
    <Fact>
    Public Sub Start_InstallsTheWorkbookTemplates()
        Dim OldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "StartTests_" & Guid.NewGuid.ToString("N"))
        Dim Templates As String = Path.Combine(Folder, "BRIRENEX"), Excel As New Microsoft.Office.Interop.Excel.Application
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Try
            StartMain().Dispose()
            Assert.Equal(1, Excel.Workbooks.Open(Path.Combine(Templates, "TARP.xlsm")).Worksheets.Count)
            With Excel.Workbooks.Open(Path.Combine(Templates, "HeatMap.xlsm"))
                .Worksheets("Map1").cells(1, 1).value = ""
                .Worksheets("Map2").cells(1, 1).value = ""
            End With

            File.WriteAllLines(Path.Combine(Templates, "TARP.xlsm"), {"[Macros]"})
            StartMain().Dispose()
            Assert.Equal({"[Macros]"}, File.ReadAllLines(Path.Combine(Templates, "TARP.xlsm")))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfig)
            Directory.Delete(Folder, True)
        End Try
    End Sub
End Class
