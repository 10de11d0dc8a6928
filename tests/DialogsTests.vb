Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports TARP

''' <summary>
''' The properties dialogs: each is opened on a new item of the main window's session as the main
''' window opens it, set as a user would and closed, and the item is checked; then the rules behind
''' the events the dialogs join. Dialogs that are Friend in TARP are created through reflection and
''' their controls found by name; events a user raises by keyboard or focus go through the
''' control's own On... method.
''' </summary>
Public Class DialogsTests

    ''' <summary>
    ''' Creates the main window as the program's start does, with a new session.
    ''' </summary>
    Private Shared Function StartMain() As tarpMain
        ' Debug levels are cleared after the window is built. They sit on the shared tarpSession
        ' preference rather than on Main, so every later test in the run inherits the zeros.
        Dim Main As New tarpMain
        tarpSession.tarpPreference.DebugGUI = 0
        tarpSession.tarpPreference.DebugDataset = 0
        Return Main
    End Function

    Private Shared Function Open(DialogName As String, ParamArray Args() As Object) As Form
        ' The dialog type is looked up by its full name, such as "TARP.tarpPlot_Properties", in
        ' the assembly that holds tarpMain, which also reaches Friend types. Args must match one
        ' of its constructors in count and type. An unknown name makes GetType return Nothing, and
        ' CreateInstance then throws.
        Dim Dialog As Form = CType(Activator.CreateInstance(GetType(tarpMain).Assembly.GetType("TARP." & DialogName), Args), Form)
        ' Show, then DoEvents, lets the form's load handling and any posted messages run before a
        ' test sets its controls.
        Dialog.Show()
        Application.DoEvents()
        Return Dialog
    End Function

    Private Shared Function Ctl(Of T As Control)(w As Control, name As String) As T
        ' Controls.Find with True searches nested containers too, and the first match wins. No
        ' match throws on index 0, and a control of another type makes DirectCast throw.
        Return DirectCast(w.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Raises a control event the way a key press or a focus change does, e.g. "OnKeyUp".
    ''' </summary>
    Private Shared Sub Raise(c As Control, OnEvent As String, e As EventArgs)
        ' The On... methods are protected members of Control, so they are fetched as non-public
        ' instance methods. Invoke still dispatches to a subclass override and raises the matching
        ' event, for example KeyUp for "OnKeyUp". A name with more than one overload would make
        ' GetMethod throw.
        GetType(Control).GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Closes each message box that opens while the returned timer runs, as a user presses OK, or
    ''' presses the button given, e.g. "No".
    ''' </summary>
    Private Shared Function CloseMessages(Optional Press As String = "") As Timer
        ' This is the Windows Forms timer, so Tick runs on the UI thread. It still fires while a
        ' modal message box pumps messages, which lets a test click a button that would otherwise
        ' block it.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               ' OpenForms is copied to an array first, because closing a form
                               ' removes it from the live collection during the loop.
                               For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   ' Message boxes are recognised only by the runtime type name
                                   ' "MessageBoxForm". Other open forms, such as the dialog under
                                   ' test, are left alone.
                                   If F.GetType.Name <> "MessageBoxForm" Then Continue For
                                   ' Mnemonic ampersands are stripped before the compare, so a
                                   ' button labelled "&No" matches Press = "No". If no button
                                   ' matches, First throws inside the Tick handler.
                                   If Press = "" Then F.Close() Else F.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Press).PerformClick()
                               Next
                           End Sub
        ' The timer starts at once, and the caller must Stop it after the action that may raise
        ' the message.
        T.Start()
        Return T
    End Function

    Private Shared Function TempFile(Name As String) As String
        ' The 32-digit "N" GUID keeps each name unique, and the given name is kept as the suffix,
        ' so the extension (".out", ".rdk", ".csv") survives. For example, "model.out" becomes
        ' "DialogsTests_<guid>_model.out" in the temp folder.
        Dim File As String = Path.Combine(Path.GetTempPath(), "DialogsTests_" & Guid.NewGuid.ToString("N") & "_" & Name)
        ' One character of content makes the file exist on disk. Callers that need real content
        ' copy over it.
        IO.File.WriteAllText(File, "x")
        Return File
    End Function

    ''' <summary>
    ''' A data set with timesteps 0, 10, 20 ... as a read would leave it, every one an output step.
    ''' </summary>
    Private Shared Sub GiveTimesteps(DataSet As tarpSession.tarpDataSetCollection.tarpDataSet, Count As Integer)
        ' Both counts are set to Count because every step is made an output step below.
        DataSet.NoTimesteps = Count
        DataSet.NoOutputTimeSteps = Count
        ' The arrays are zero-based here and hold exactly Count entries. Count = 0 gives ReDim
        ' (-1), which is an empty array in VB.
        ReDim DataSet.TimeSteps(Count - 1)
        ReDim DataSet.OutputTimeStepsBool(Count - 1)
        For i As Integer = 0 To Count - 1
            ' For Count = 3 this leaves TimeSteps = {"0", "10", "20"} and OutputTimeStepsBool =
            ' {True, True, True}.
            DataSet.TimeSteps(i) = CStr(10 * i)
            DataSet.OutputTimeStepsBool(i) = True
        Next
    End Sub

    <Fact>
    Public Sub DataSetDialog_WritesItsChoicesIntoTheDataSetAndTheSession()
        Dim Main As tarpMain = StartMain()
        Dim File As String = Path.Combine(Path.GetTempPath(), "DialogsTests_" & Guid.NewGuid.ToString("N") & ".trp")
        ' AddItem returns the new item's key, and that key indexes the matching session
        ' collection. Later tests use the same string as the item's sheet name.
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        Dim Dialog As Form = Open("tarpDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        Ctl(Of ComboBox)(Dialog, "UserSheetName").Text = "Orbit1"
        ' Index 2 of the additional parameters list is the entry this test expects to set
        ' IncludeMax.
        Ctl(Of ListBox)(Dialog, "Additional_Parameters").SetSelected(2, True)
        Ctl(Of CheckBox)(Dialog, "Filter_Output").Checked = True
        Ctl(Of TextBox)(Dialog, "Filter_Criteria").Text = "MAIN.1-10"
        ' The dialog is closed, not OK'd; the asserts below show its fields are written back on
        ' close.
        Dialog.Close()

        Assert.Equal("Orbit1", DataSet.SheetName)
        Assert.True(DataSet.IncludeMax)
        Assert.True(DataSet.FilterOutput)
        Assert.Equal("MAIN.1-10", DataSet.FilterCriteria)
        ' The saved session is read as plain text, and the sheet name only has to appear somewhere
        ' in it.
        Main.SaveSession(File)
        Assert.Contains("Orbit1", IO.File.ReadAllText(File))
        Main.Dispose()
        IO.File.Delete(File)
    End Sub

    <Fact>
    Public Sub DerivedDataSetDialog_WritesItsChoicesIntoTheDataSet()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpDerivedDataSets(Main.AddItem("DerivedDataSets"))
        Dim Dialog As Form = Open("tarpDerivedDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        Ctl(Of ComboBox)(Dialog, "UserSheetName").Text = "Delta1"
        Ctl(Of TextBox)(Dialog, "txtTimeIncrement").Text = "60"
        Dialog.Close()

        Assert.Equal("Delta1", DataSet.SheetName)
        ' CStr lets the compare hold whether TimeIncrement is stored as a number or as text.
        Assert.Equal("60", CStr(DataSet.TimeIncrement))
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub MinMaxDataSetDialog_WritesItsTimeWindowIntoTheDataSet()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpMinMaxDataSets(Main.AddItem("MinMaxDataSets"))
        Dim Dialog As Form = Open("tarpMinMaxDataSet_Properties_New", DataSet, tarpSession.tarpPreferences)
        ' ProcessAllTimesteps is unchecked before the window is typed, so the start and end apply.
        ' They are checked below as the strings typed.
        Ctl(Of CheckBox)(Dialog, "ProcessAllTimesteps").Checked = False
        Ctl(Of TextBox)(Dialog, "StartTime").Text = "100"
        Ctl(Of TextBox)(Dialog, "EndTime").Text = "200"
        Dialog.Close()

        Assert.False(DataSet.ProcessAllTimesteps)
        Assert.Equal("100", DataSet.StartTime)
        Assert.Equal("200", DataSet.EndTime)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub UserDataSetDialog_WritesItsFilesAndRowsIntoTheDataSetAndTheSession()
        Dim Main As tarpMain = StartMain()
        Dim File As String = Path.Combine(Path.GetTempPath(), "DialogsTests_" & Guid.NewGuid.ToString("N") & ".trp")
        ' Both files are created so their paths exist on disk when typed into the dialog.
        Dim Output As String = TempFile("model.out"), Input As String = TempFile("model.inp")
        Dim DataSet = tarpSession.tarpUserDataSets(Main.AddItem("UserDataSets"))
        Dim Dialog As Form = Open("tarpUserDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        Ctl(Of TextBox)(Dialog, "OutputFile").Text = Output
        Ctl(Of TextBox)(Dialog, "InputFile").Text = Input
        Ctl(Of RadioButton)(Dialog, "TotHeatFlow").Checked = True
        Ctl(Of TextBox)(Dialog, "NodeGroupI").Text = "MAIN.1"
        Ctl(Of TextBox)(Dialog, "NodeGroupJ").Text = "MAIN.2"
        Ctl(Of Button)(Dialog, "AddToList").PerformClick()
        ' A typed user row is stored verbatim, after the built row.
        Ctl(Of TextBox)(Dialog, "UserInput").Text = "SUB:TMAX(MAIN)"
        Ctl(Of Button)(Dialog, "AddToListUser").PerformClick()
        Dialog.Close()

        Assert.Equal(Output, DataSet.SourceFile)
        Assert.Equal(Input, DataSet.InputFile)
        ' Slot 0 of UserRows is not a row, so rows start at index 1. The order is the order the
        ' two Add buttons were pressed.
        Assert.Equal({"NOD:HF(MAIN.1|MAIN.2)", "SUB:TMAX(MAIN)"}, DataSet.UserRows.Skip(1).ToArray)
        Main.SaveSession(File)
        ' The session file stores each row as a "UserRow = ..." line.
        Assert.Contains("UserRow = NOD:HF(MAIN.1|MAIN.2)", IO.File.ReadAllText(File))
        Main.Dispose()
        IO.File.Delete(File)
    End Sub

    <Fact>
    Public Sub GroupDialog_AppliesEveryRowsFilter()
        Dim Main As tarpMain = StartMain()
        Dim First As String = Main.AddItem("Groups"), Second As String = Main.AddItem("Groups")
        ' The groups dialog is public and takes the whole groups collection, so it is built
        ' directly rather than through Open. Grid row 0 is the first group added and row 1 the
        ' second.
        Dim Dialog As New tarpGroup_Properties(tarpSession.tarpGroups)
        Dialog.Show()
        Dim Grid As DataGridView = Ctl(Of DataGridView)(Dialog, "GroupFilters")
        Grid.Rows(0).Cells(0).Value = "MAIN.1-10"
        Grid.Rows(1).Cells(0).Value = "MAIN.11-20"
        ' Apply writes each grid row's filter text to its group.
        Ctl(Of Button)(Dialog, "Apply").PerformClick()

        Assert.Equal("MAIN.1-10", tarpSession.tarpGroups(First).Filter)
        Assert.Equal("MAIN.11-20", tarpSession.tarpGroups(Second).Filter)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Resolve answered No to deleting the groups' nodes first still resolves the filters.
    ''' </summary>
    <Fact>
    Public Sub GroupDialog_ResolvesWithoutDeletingNodes()
        Dim Main As tarpMain = StartMain()
        ' The node list holds MAIN.5 and MAIN.50 so that the range MAIN.1-10 is checked by number.
        ' A plain text prefix match on "MAIN.5" would also take MAIN.50.
        tarpSession.tarpDataSets(Main.AddItem("DataSets")).NodeList = {"MAIN.5", "MAIN.50"}
        Dim Group As String = Main.AddItem("Groups")
        Dim Dialog As New tarpGroup_Properties(tarpSession.tarpGroups)
        Dialog.Show()
        Ctl(Of DataGridView)(Dialog, "GroupFilters").Rows(0).Cells(0).Value = "MAIN.1-10"
        ' The timer presses No on the deletion question that Resolve asks. It is stopped once the
        ' click has returned.
        Dim No As Timer = CloseMessages("No")
        Ctl(Of Button)(Dialog, "Resolve").PerformClick()
        No.Stop()

        Assert.Contains("MAIN.5", tarpSession.tarpGroups(Group).NodesInGroup)
        Assert.DoesNotContain("MAIN.50", tarpSession.tarpGroups(Group).NodesInGroup)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub GroupAlbumDialog_RenamesItsAlbum()
        Dim Main As tarpMain = StartMain()
        Dim Album = tarpSession.tarpGroupAlbums(Main.AddItem("GroupAlbums"))
        ' The album dialog takes the album and the groups collection.
        Dim Dialog As New tarpGroupAlbum_Properties(Album, tarpSession.tarpGroups)
        Dialog.Show()
        Ctl(Of TextBox)(Dialog, "txtAlbumName").Text = "Views"
        Dialog.Close()

        Assert.Equal("Views", Album.AlbumName)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A camera value is typed sign first, and the view takes the number.
    ''' </summary>
    <Fact>
    Public Sub GroupAlbumDialog_TakesANegativeCameraValue()
        Dim Main As tarpMain = StartMain()
        Dim Album = tarpSession.tarpGroupAlbums(Main.AddItem("GroupAlbums"))
        Dim Dialog As New tarpGroupAlbum_Properties(Album, tarpSession.tarpGroups)
        Dialog.Show()
        ' GroupViews(1) is the first added view, because slot 0 holds an unnamed entry, as the
        ' names checked in the next test show.
        Ctl(Of Button)(Dialog, "btnAddGroupView").PerformClick()
        ' Setting "-" and then "-5" copies what typing produces one key at a time. The lone "-" is
        ' not a number, and the dialog must not fail on it or keep a value from it.
        For Each Typed As String In {"-", "-5"}
            Ctl(Of TextBox)(Dialog, "txtCameraX").Text = Typed
        Next
        Dialog.Close()

        Assert.Equal(-5.0F, Album.GroupViews(1).CameraX)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Reopened, the album has no view chosen; Delete and a typed view name leave its views alone.
    ''' </summary>
    <Fact>
    Public Sub GroupAlbumDialog_KeepsItsViewsWhileNoneIsChosen()
        Dim Main As tarpMain = StartMain()
        Dim Album = tarpSession.tarpGroupAlbums(Main.AddItem("GroupAlbums"))
        Dim Dialog As New tarpGroupAlbum_Properties(Album, tarpSession.tarpGroups)
        Dialog.Show()
        ' Two views are added, then the dialog is closed and reopened with nothing chosen in the
        ' view list.
        Ctl(Of Button)(Dialog, "btnAddGroupView").PerformClick()
        Ctl(Of Button)(Dialog, "btnAddGroupView").PerformClick()
        Dialog.Close()
        Dialog = New tarpGroupAlbum_Properties(Album, tarpSession.tarpGroups)
        Dialog.Show()
        ' Delete reaches the list through its key-up handler, as it would from the keyboard.
        Raise(Ctl(Of ListBox)(Dialog, "lstViewList"), "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Ctl(Of TextBox)(Dialog, "txtViewName").Text = "Top"
        Dialog.Close()

        ' The expected names show the unnamed slot 0 and the default names given to views in the
        ' order they were added. Neither the Delete nor "Top" touched them.
        Assert.Equal({"", "NewGroupView1", "NewGroupView2"}, Album.GroupViews.Select(Function(View) View.GroupViewName).ToArray)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub PlotDialogs_SaveTheirTitleOnOK()
        Dim Main As tarpMain = StartMain()
        Dim Plot = tarpSession.tarpPlots(Main.AddItem("Plots"))
        Dim DynamicPlot = tarpSession.tarpDynamicPlots(Main.AddItem("DynamicPlots"))
        Dim StripChart = tarpSession.tarpStripCharts(Main.AddItem("StripCharts"))
        ' All three dialogs are open at once, each built with only its item as the argument.
        Dim Dialogs() As Form = {Open("tarpPlot_Properties", Plot), Open("tarpDynamicPlot_Properties", DynamicPlot), Open("tarpStripChart_Properties", StripChart)}
        For Each Dialog As Form In Dialogs
            Ctl(Of TextBox)(Dialog, "Plot_Title").Text = "Orbit temperatures"
            ' OK, not Close, is what these dialogs save on.
            Ctl(Of Button)(Dialog, "OK").PerformClick()
        Next

        Assert.Equal("Orbit temperatures", Plot.Title)
        Assert.Equal("Orbit temperatures", DynamicPlot.Title)
        Assert.Equal("Orbit temperatures", StripChart.Title)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A rejected sheet name, one with ":" or an empty one, is not saved on OK.
    ''' </summary>
    <Fact>
    Public Sub PlotDialogs_KeepTheirSheetNameWhenATypedOneIsRejected()
        Dim Main As tarpMain = StartMain()
        Dim Plot = tarpSession.tarpPlots(Main.AddItem("Plots"))
        Dim DynamicPlot = tarpSession.tarpDynamicPlots(Main.AddItem("DynamicPlots"))
        ' The names are captured before any typing. After each round both must still equal these.
        Dim Names() As String = {Plot.SheetName, DynamicPlot.SheetName}
        ' With no button given, each warning about a rejected name is closed as OK is pressed, so
        ' the loop never waits on a modal box.
        Dim Messages As Timer = CloseMessages()
        For Each Typed As String In {"Orbit:1", ""}
            For Each Dialog As Form In {Open("tarpPlot_Properties", Plot), Open("tarpDynamicPlot_Properties", DynamicPlot)}
                Ctl(Of TextBox)(Dialog, "Plot_Sheet").Text = Typed
                Ctl(Of Button)(Dialog, "OK").PerformClick()
            Next
            Assert.Equal(Names, {Plot.SheetName, DynamicPlot.SheetName})
        Next
        Messages.Stop()
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A plot's or a table's sheet name changed only in letter case is taken on OK.
    ''' </summary>
    <Fact>
    Public Sub PlotAndTableDialogs_TakeASheetNameChangedOnlyInCase()
        Dim Main As tarpMain = StartMain()
        ' A data set exists in the session before the plot and the table are opened.
        Main.AddItem("DataSets")
        Dim Plot = tarpSession.tarpPlots(Main.AddItem("Plots"))
        Dim Table = tarpSession.tarpTables(Main.AddItem("Tables"))
        ' Each typed name differs from the stored one only in letter case; a name such as "Plot1"
        ' would become "PLOT1".
        Dim Typed() As String = {Plot.SheetName.ToUpper, Table.SheetName.ToUpper}
        ' Any message box raised while OK runs is closed, so the check rests only on the stored
        ' names.
        Dim Messages As Timer = CloseMessages()
        Dim Dialog As Form = Open("tarpPlot_Properties", Plot)
        Ctl(Of TextBox)(Dialog, "Plot_Sheet").Text = Typed(0)
        Ctl(Of Button)(Dialog, "OK").PerformClick()
        Dialog = Open("tarpTable_Properties", Table)
        Ctl(Of TextBox)(Dialog, "Sheet_Name").Text = Typed(1)
        Ctl(Of Button)(Dialog, "OK").PerformClick()
        Messages.Stop()
        Assert.Equal(Typed, {Plot.SheetName, Table.SheetName})
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A marker size typed past the box's range and not yet validated does not stop OK.
    ''' </summary>
    <Fact>
    Public Sub PlotDialogs_SaveOnOKWithAMarkerSizeTypedPastItsRange()
        Dim Main As tarpMain = StartMain()
        Dim Plot = tarpSession.tarpPlots(Main.AddItem("Plots"))
        Dim DynamicPlot = tarpSession.tarpDynamicPlots(Main.AddItem("DynamicPlots"))
        For Each Item In New Object() {Plot, DynamicPlot}
            ' Item is typed Object, so SeriesData is set by late binding on either plot class.
            ' Each plot gets one series at index 1 on the primary axis, with slot 0 left Nothing.
            Item.SeriesData = {Nothing, New tarpSession.tarpPlotCollection.tarpPlotSeries With {.NodeNo = "MAIN.1", .PrimaryAxis = True}}
        Next
        For Each Dialog As Form In {Open("tarpPlot_Properties", Plot), Open("tarpDynamicPlot_Properties", DynamicPlot)}
            ' The NumericUpDown's inner TextBox holds the typed text. Setting it leaves Value
            ' unchanged until the box validates, so 300 is text past the range that Value has not
            ' yet taken.
            Ctl(Of NumericUpDown)(Dialog, "Marker_Size").Controls.OfType(Of TextBox).First.Text = "300"
            Ctl(Of TextBox)(Dialog, "Plot_Title").Text = "Orbit temperatures"
            Ctl(Of Button)(Dialog, "OK").PerformClick()
        Next

        Assert.Equal("Orbit temperatures", Plot.Title)
        Assert.Equal("Orbit temperatures", DynamicPlot.Title)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub TableDialog_AddsTheChosenColumnAndSavesItOnOK()
        Dim Main As tarpMain = StartMain()
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        DataSet.IncludeMax = True
        Dim Table = tarpSession.tarpTables(Main.AddItem("Tables"))
        Dim Dialog As Form = Open("tarpTable_Properties", Table)
        ' Each SelectedItem is a string that must equal a list entry exactly; otherwise nothing is
        ' selected.
        Ctl(Of ListBox)(Dialog, "Operation_List").SelectedItem = "Value"
        Ctl(Of ListBox)(Dialog, "Sheets_NonMulti1").SelectedItem = DataSet.SheetName
        Ctl(Of ListBox)(Dialog, "Parameters1").SelectedItem = "Max"
        Ctl(Of Button)(Dialog, "Add_To_Table").PerformClick()
        Ctl(Of Button)(Dialog, "OK").PerformClick()

        ' An upper bound of 1 means exactly one column after the unused slot 0.
        Assert.Equal(1, Table.Parameters.GetUpperBound(0))
        Assert.Equal(DataSet.SheetName, Table.SourceSheets(1))
        Assert.Equal("Max", Table.Parameters(1))
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A double-click on the chosen sheet, pressed as a mouse does, adds its chosen parameter,
    ''' though under Mono each click on the selected sheet raises SelectedIndexChanged again.
    ''' </summary>
    <Fact>
    Public Sub TableDialog_SheetDoubleClickAddsTheChosenColumn()
        Dim Main As tarpMain = StartMain()
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        DataSet.IncludeMax = True
        Dim Table = tarpSession.tarpTables(Main.AddItem("Tables"))
        Dim Dialog As Form = Open("tarpTable_Properties", Table)
        Dim Sheets1 As ListBox = Ctl(Of ListBox)(Dialog, "Sheets_NonMulti1")
        Ctl(Of ListBox)(Dialog, "Parameters1").SelectedItem = "Max"
        ' The sheet list already has a selection when the dialog opens, and the clicks are aimed 2
        ' pixels inside that item's rectangle. GetItemRectangle would throw if SelectedIndex were
        ' -1.
        Dim Item As Drawing.Rectangle = Sheets1.GetItemRectangle(Sheets1.SelectedIndex)
        For Clicks As Integer = 1 To 2
            ' The second press carries Clicks = 2, which is how a double-click reaches the
            ' handlers. The asserts below expect one column, not two, even with two presses.
            Raise(Sheets1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, Clicks, Item.X + 2, Item.Y + 2, 0))
            Raise(Sheets1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, Clicks, Item.X + 2, Item.Y + 2, 0))
        Next

        Assert.Equal({DataSet.SheetName}, Table.SourceSheets.Skip(1).ToArray)
        Assert.Equal({"Max"}, Table.Parameters.Skip(1).ToArray)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' With conditional formatting shown, deleting a column shows the rules of the column that
    ''' moves into its place; deleting the only NodeInfo column of a table with no nodes, confirmed,
    ''' leaves the two header rows and the placeholder row.
    ''' </summary>
    <Fact>
    Public Sub TableDialog_DeletesColumnsWhileConditionalFormattingIsShown()
        Dim Main As tarpMain = StartMain()
        Dim Orbit As String = Main.AddItem("DataSets")
        Dim Table = tarpSession.tarpTables(Main.AddItem("Tables"))
        ' Table columns 1 to 3 are NodeInfo/Hot, Orbit/Max and Orbit/Min. Slot 0 of every array is
        ' unused.
        Table.SourceSheets = {"", "NodeInfo", Orbit, Orbit}
        Table.Parameters = {"", "Hot", "Max", "Min"}
        ' Only column 3, the Min column, has a first condition.
        Table.Conditional1 = {"", "", "", ">=Hot+5=1;2"}
        Table.Conditional2 = {"", "", "", ""}
        Table.Conditional3 = {"", "", "", ""}
        Dim Dialog As Form = Open("tarpTable_Properties", Table)
        Dim Grid As DataGridView = Ctl(Of DataGridView)(Dialog, "Table_Preview")
        Grid.CurrentCell = Grid.Rows(0).Cells(2)
        Raise(Grid, "OnKeyUp", New KeyEventArgs(Keys.Delete))

        ' Max was removed and Min moved into column 2. The dialog now shows Min's rule: comparison
        ' index 2 and margin "5", as stored in ">=Hot+5=1;2".
        Assert.Equal({"", "NodeInfo", Orbit}, Table.SourceSheets)
        Assert.Equal(2, Ctl(Of ComboBox)(Dialog, "Condition1_Compare").SelectedIndex)
        Assert.Equal("5", Ctl(Of TextBox)(Dialog, "Condition1_Margin").Text)
        ' Deleting the only NodeInfo column, confirmed, leaves the two-row layout.
        Dim Yes As Timer = CoverGroupTests.Answer("", New List(Of String))
        Grid.CurrentCell = Grid.Rows(0).Cells(1)
        Raise(Grid, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Yes.Stop()
        Assert.Equal({"", Orbit}, Table.SourceSheets)
        Assert.Equal(3, Grid.Rows.Count)
        ' Cancel closes the dialog without OK after the checks.
        Ctl(Of Button)(Dialog, "Cancel").PerformClick()
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub GraphicalTableDialog_StoresAUserPointByOutputTimestep()
        Dim Main As tarpMain = StartMain()
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        ' Three output steps, "0", "10" and "20", become the entries of the timestep box.
        GiveTimesteps(DataSet, 3)
        Dim Table = tarpSession.tarpGraphicalTables(Main.AddItem("GraphicalTables"))
        Dim Dialog As New tarpGraphicalTable_Properties(Table)
        Dialog.Show()
        ' Index 0 is the only data set in the session.
        Ctl(Of ComboBox)(Dialog, "UP1_Sheet").SelectedIndex = 0
        ' Index 2 is the third output step, "20". It is stored by position as "TS(2)", not by its
        ' value.
        Ctl(Of ComboBox)(Dialog, "UP1_Timestep").SelectedIndex = 2
        Ctl(Of ComboBox)(Dialog, "UP1_Symbol").SelectedIndex = 1
        Ctl(Of ComboBox)(Dialog, "UP1_ForeColor").SelectedIndex = 3
        Ctl(Of ComboBox)(Dialog, "UP1_BackColor").SelectedIndex = 3
        Dialog.Close()

        Assert.Equal(DataSet.SheetName, Table.UserPoint1.SheetName)
        Assert.Equal("TS(2)", Table.UserPoint1.TimeStep)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A user point whose size box was cleared is still saved on close.
    ''' </summary>
    <Fact>
    Public Sub GraphicalTableDialog_StoresAUserPointWhoseSizeWasCleared()
        Dim Main As tarpMain = StartMain()
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        GiveTimesteps(DataSet, 3)
        Dim Table = tarpSession.tarpGraphicalTables(Main.AddItem("GraphicalTables"))
        Dim Dialog As New tarpGraphicalTable_Properties(Table)
        Dialog.Show()
        For Each Box As String In {"UP1_Sheet", "UP1_Timestep", "UP1_Symbol", "UP1_ForeColor", "UP1_BackColor"}
            ' Sheet takes index 0 and each other box index 1, so the timestep is the second output
            ' step, stored as "TS(1)".
            Ctl(Of ComboBox)(Dialog, Box).SelectedIndex = If(Box = "UP1_Sheet", 0, 1)
        Next
        ' Clearing the inner TextBox leaves the size as empty text. Closing must still store the
        ' point.
        Ctl(Of NumericUpDown)(Dialog, "UP1_Size").Controls.OfType(Of TextBox).First.Text = ""
        Dialog.Close()

        Assert.Equal("TS(1)", Table.UserPoint1.TimeStep)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub RadkDialogs_WriteTheirFilesAndSettings()
        Dim Main As tarpMain = StartMain()
        Dim Manipulation = tarpSession.tarpRadkManipulations(Main.AddItem("RadkManipulations"))
        Dim Compare = tarpSession.tarpRadkCompares(Main.AddItem("RadkCompares"))
        Dim ManipulationDialog As New tarpRadkManipulation_Properties(Manipulation)
        ManipulationDialog.Show()
        ' A single input file name is expected to fill both the input and the output Radk file.
        Ctl(Of TextBox)(ManipulationDialog, "InputFile").Text = "model.rdk"
        ManipulationDialog.Close()
        Dim CompareDialog As New tarpRadkCompare_Properties(Compare)
        CompareDialog.Show()
        Ctl(Of TextBox)(CompareDialog, "RadkFileA").Text = "a.rdk"
        ' The text "0.5" is expected back as the Single 0.5.
        Ctl(Of TextBox)(CompareDialog, "MaxDelta").Text = "0.5"
        Ctl(Of RadioButton)(CompareDialog, "SortByMaxPercentDelta").Checked = True
        CompareDialog.Close()

        Assert.Equal("model.rdk", Manipulation.InputRadkFile)
        Assert.Equal("model.rdk", Manipulation.OutputRadkFile)
        Assert.Equal("a.rdk", Compare.RadkFilenameA)
        Assert.Equal(0.5F, Compare.AllowableDelta)
        ' Both sides are cast to Integer, so the compare is by the enum's numeric value.
        Assert.Equal(CInt(tarpSession.RadkCompareSortColumn.PercentDelta), CInt(Compare.SortBy))
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub HeatMapDialog_WritesItsConstantsAndBoundaries()
        Dim Main As tarpMain = StartMain()
        Dim HeatMap = tarpSession.tarpBinaryHeatmaps(Main.AddItem("BinaryHeatMaps"))
        Dim Dialog As New tarpBinaryHeatmapFile_Properties(HeatMap)
        Dialog.Show()
        Ctl(Of TextBox)(Dialog, "TempOffset").Text = "273.15"
        Dim Boundaries As ListBox = Ctl(Of ListBox)(Dialog, "Boundaries")
        ' The boundaries are added straight to the list's items, the way the dialog would list
        ' them.
        Boundaries.Items.AddRange({"SPACE.1", "SPACE.9999"})
        Boundaries.SetSelected(0, True)
        ' Delete in the boundary list removes the chosen boundary, as Delete in the node filter does.
        Raise(Boundaries, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Dialog.Close()

        Assert.Equal(273.15F, HeatMap.LocalToffset)
        ' BoundaryNodes keeps slot 0 unused. Of {"SPACE.1", "SPACE.9999"}, the selected SPACE.1 is
        ' the one removed.
        Assert.Equal({"SPACE.9999"}, HeatMap.BoundaryNodes.Skip(1).ToArray)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Reopened on an output file that exists, the dialog shows and keeps the boundaries and the
    ''' format chosen before, not those the file's scan gives.
    ''' </summary>
    <Fact>
    Public Sub HeatMapDialog_KeepsItsBoundariesAndFormatWhenReopened()
        Dim Main As tarpMain = StartMain()
        Dim HeatMap = tarpSession.tarpBinaryHeatmaps(Main.AddItem("BinaryHeatMaps"))
        ' The output file is read from the test's base directory, so data/cover/model.out must be
        ' copied there with the tests.
        HeatMap.TMMOutputFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover", "model.out")
        HeatMap.TMMFormat = "C&R_SAV"
        HeatMap.NodeSubNetwork = {Nothing, "PANEL.10"}
        ' Slot 0 of both arrays is Nothing, so BOX.20 is the only stored boundary.
        HeatMap.BoundaryNodes = {Nothing, "BOX.20"}
        Dim Dialog As New tarpBinaryHeatmapFile_Properties(HeatMap)
        Dialog.Show()
        ' The check runs while the dialog is open: the list shows the stored BOX.20 as it opens.
        Assert.Equal({"BOX.20"}, Ctl(Of ListBox)(Dialog, "Boundaries").Items.Cast(Of String).ToArray)
        Dialog.Close()

        Assert.Equal({"BOX.20"}, HeatMap.BoundaryNodes.Skip(1).ToArray)
        Assert.Equal("C&R_SAV", HeatMap.TMMFormat)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' With the output file changed after the dialog opened, the boundaries it shows are stored.
    ''' </summary>
    <Fact>
    Public Sub HeatMapDialog_StoresTheBoundariesItShowsWhenTheOutputFileChanges()
        Dim Main As tarpMain = StartMain()
        Dim HeatMap = tarpSession.tarpBinaryHeatmaps(Main.AddItem("BinaryHeatMaps"))
        HeatMap.TMMOutputFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover", "model.out")
        HeatMap.NodeSubNetwork = {Nothing, "PANEL.10"}
        HeatMap.BoundaryNodes = {Nothing, "BOX.20"}
        Dim Dialog As New tarpBinaryHeatmapFile_Properties(HeatMap)
        Dialog.Show()
        Dim Other As String = TempFile("model.out")
        ' The copy has the same content at another path, so only the file name in the box changes.
        IO.File.Copy(HeatMap.TMMOutputFile, Other, True)
        Ctl(Of TextBox)(Dialog, "OutputFile").Text = Other
        ' The list is captured before Close, so it can be compared with what Close stored.
        Dim Shown() As String = Ctl(Of ListBox)(Dialog, "Boundaries").Items.Cast(Of String).ToArray
        Dialog.Close()

        Assert.Contains("BOX.20", Shown)
        Assert.Equal(Shown, HeatMap.BoundaryNodes.Skip(1).ToArray)
        IO.File.Delete(Other)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A second weighting file read replaces the grid's rows.
    ''' </summary>
    <Fact>
    Public Sub WeightingDialog_ShowsOnlyTheLastFileRead()
        Dim Main As tarpMain = StartMain()
        Dim File As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "radk", "weights.csv")
        Dim Other As String = TempFile("weights.csv")
        IO.File.Copy(File, Other, True)
        ' The dialog opens on the original file, and then the copy is typed as the user file. If
        ' rows from both reads were kept, the grid would hold six rows instead of three.
        Dim Dialog As New tarpWeightingFunction(File)
        Dialog.Show()
        Ctl(Of TextBox)(Dialog, "UserFilename").Text = Other
        Dim Grid As DataGridView = Ctl(Of DataGridView)(Dialog, "WeightingFactors")
        ' Each row is shown as node "=" weight, from the first two cells.
        Assert.Equal({"BOX.10=0.5", "PANEL.10=1.5", "PANEL.20=2.0"}, Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
        Dialog.Close()
        IO.File.Delete(Other)
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub EULADialog_RecordsAgreement()
        ' EULA sits in the shared preference, so its value is saved here and restored after the
        ' assert. No main window is needed.
        Dim OldEULA As Byte = tarpSession.tarpPreference.EULA
        Dim Dialog As New tarpEULA(tarpSession.tarpPreferences)
        Dialog.Show()
        Ctl(Of Button)(Dialog, "EULAAgree").PerformClick()
        Assert.Equal(CByte(1), tarpSession.tarpPreference.EULA)
        tarpSession.tarpPreference.EULA = OldEULA
    End Sub

    ''' <summary>
    ''' The user data set offers only the data its files can give, per level; only I to J data
    ''' take a J, rows are built in the form Calculate reads, and Delete removes rows.
    ''' </summary>
    <Fact>
    Public Sub UserDataSetDialog_OffersTheDataItsFilesGiveAndBuildsRows()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpUserDataSets(Main.AddItem("UserDataSets"))
        Dim Dialog As Form = Open("tarpUserDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        ' Choice finds a radio button on the dialog by name.
        Dim Choice = Function(Name As String) Ctl(Of RadioButton)(Dialog, Name)
        ' With no files given, no data choice is enabled.
        Assert.False(Choice("Temperature").Enabled)

        ' An output file alone enables Temperature and LinCond but not MinTemp, TotHeatFlow or
        ' EnvHeat, as the asserts below check.
        Ctl(Of TextBox)(Dialog, "OutputFile").Text = TempFile("model.out")
        Assert.True(Choice("Temperature").Enabled)
        Assert.True(Choice("LinCond").Enabled)
        Assert.False(Choice("MinTemp").Enabled)
        Assert.False(Choice("TotHeatFlow").Enabled)
        Assert.False(Choice("EnvHeat").Enabled)
        ' Choosing the Group level enables MinTemp.
        Choice("Group").Checked = True
        Assert.True(Choice("MinTemp").Enabled)
        ' A Radk file enables Backload at this level but not RadkHeatFlow or SinkTemp. Switching
        ' to Submodel disables Backload again.
        Ctl(Of TextBox)(Dialog, "RadkFile").Text = TempFile("model.rdk")
        Assert.True(Choice("Backload").Enabled)
        Assert.False(Choice("RadkHeatFlow").Enabled)
        Assert.False(Choice("SinkTemp").Enabled)
        Choice("Submodel").Checked = True
        Assert.False(Choice("Backload").Enabled)

        Choice("RadkCond").Checked = True
        Assert.True(Ctl(Of TextBox)(Dialog, "NodeGroupJ").Enabled)
        Ctl(Of TextBox)(Dialog, "NodeGroupI").Text = "MAIN"
        Ctl(Of Button)(Dialog, "AddToList").PerformClick()
        Choice("Temperature").Checked = True
        Assert.False(Ctl(Of TextBox)(Dialog, "NodeGroupJ").Enabled)
        ' Temperature at the Submodel level with I = "MAIN" builds "SUB:TEMP(MAIN)", with no J.
        Ctl(Of Button)(Dialog, "AddToList").PerformClick()
        Dim Rows As ListBox = Ctl(Of ListBox)(Dialog, "DataList")
        Assert.Equal({"SUB:TEMP(MAIN)"}, Rows.Items.Cast(Of String).ToArray)

        Rows.SetSelected(0, True)
        ' The selected row is removed through the list's key-up handler.
        Raise(Rows, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Empty(Rows.Items)
        Dialog.Close()
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Include/skip counts pick the output timesteps, the last cycle stays inside them, and an
    ''' accepted sheet name reaches the data set and the main window.
    ''' </summary>
    <Fact>
    Public Sub UserDataSetDialog_PicksTimestepsAndAcceptsAFreeName()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpUserDataSets(Main.AddItem("UserDataSets"))
        ' Seven steps, "0" to "60", all output steps to start with.
        GiveTimesteps(DataSet, 7)
        Dim Dialog As Form = Open("tarpUserDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        ' Include 2, skip 1 repeats on the seven steps: T, T, F, T, T, F, T, which leaves steps 2
        ' and 5 ("20" and "50") out.
        Ctl(Of NumericUpDown)(Dialog, "IncludeCount").Value = 2
        Ctl(Of NumericUpDown)(Dialog, "SkipCount").Value = 1
        Assert.Equal({True, True, False, True, True, False, True}, DataSet.OutputTimeStepsBool)
        Dim LastCycle As ListBox = Ctl(Of ListBox)(Dialog, "Last_Orbit_Definition")
        ' Index 2 ("20") is not an output step, so only index 4 ("40") stays selected. It becomes
        ' both the stored start and the stored end, 4.
        LastCycle.SetSelected(2, True)
        LastCycle.SetSelected(4, True)
        Assert.Equal({"40"}, LastCycle.SelectedItems.Cast(Of String).ToArray)

        Dim SheetName As ComboBox = Ctl(Of ComboBox)(Dialog, "UserSheetName")
        SheetName.Text = "Heat flows"
        ' OnValidating stands for the name box losing focus, which is when a typed name is checked
        ' and taken. The main window's own UserSheetName box shows the name too.
        Raise(SheetName, "OnValidating", New CancelEventArgs)
        Assert.Equal("Heat flows", DataSet.SheetName)
        Assert.Equal("Heat flows", Ctl(Of TextBox)(Main, "UserSheetName").Text)
        Dialog.Close()
        Assert.Equal(4, DataSet.LastCycleStart)
        Assert.Equal(4, DataSet.LastCycleEnd)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Last cycle rows chosen and left keep their place when an output timestep changes after, in
    ''' the data set and the min/max data set dialogs.
    ''' </summary>
    <Fact>
    Public Sub DataSetDialog_KeepsTheChosenLastCycleRows()
        Dim Main As tarpMain = StartMain()
        ' A min/max data set is assignable to tarpDataSet, so one loop tests both dialogs. The
        ' dialog name is chosen by the item's runtime type.
        For Each DataSet As tarpSession.tarpDataSetCollection.tarpDataSet In {tarpSession.tarpDataSets(Main.AddItem("DataSets")), tarpSession.tarpMinMaxDataSets(Main.AddItem("MinMaxDataSets"))}
            GiveTimesteps(DataSet, 5)
            Dim Dialog As Form = Open(If(TypeOf DataSet Is tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet, "tarpMinMaxDataSet_Properties_New", "tarpDataSet_Properties"), DataSet, tarpSession.tarpPreferences)
            Dim LastCycle As ListBox = Ctl(Of ListBox)(Dialog, "Last_Orbit_Definition")
            ' Rows 1 and 2 are chosen and validated before output step 4 is turned off. The stored
            ' cycle must stay 1 to 2.
            LastCycle.SetSelected(1, True)
            LastCycle.SetSelected(2, True)
            Raise(LastCycle, "OnValidating", New CancelEventArgs)
            Ctl(Of ListBox)(Dialog, "Timestep_List").SetSelected(4, False)
            Dialog.Close()
            Assert.Equal(1, DataSet.LastCycleStart)
            Assert.Equal(2, DataSet.LastCycleEnd)
        Next
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Each data set dialog closed with no last cycle row chosen stores no last cycle.
    ''' </summary>
    <Fact>
    Public Sub DataSetDialogs_StoreNoLastCycleWhenNoRowIsChosen()
        Dim Main As tarpMain = StartMain()
        ' The keys are dialog type names for Open. Each value is a fresh item of the matching
        ' kind, typed as tarpDataSet.
        Dim DataSets As New Dictionary(Of String, tarpSession.tarpDataSetCollection.tarpDataSet) From {
            {"tarpDataSet_Properties", tarpSession.tarpDataSets(Main.AddItem("DataSets"))},
            {"tarpDerivedDataSet_Properties", tarpSession.tarpDerivedDataSets(Main.AddItem("DerivedDataSets"))},
            {"tarpMinMaxDataSet_Properties_New", tarpSession.tarpMinMaxDataSets(Main.AddItem("MinMaxDataSets"))},
            {"tarpUserDataSet_Properties", tarpSession.tarpUserDataSets(Main.AddItem("UserDataSets"))}}
        For Each Pair In DataSets
            GiveTimesteps(Pair.Value, 5)
            ' A stored cycle of 1 to 2 is set first, so the -1 pair below can only come from the
            ' cleared list.
            Pair.Value.LastCycleStart = 1 : Pair.Value.LastCycleEnd = 2
            Dim Dialog As Form = Open(Pair.Key, Pair.Value, tarpSession.tarpPreferences)
            Ctl(Of ListBox)(Dialog, "Last_Orbit_Definition").ClearSelected()
            Dialog.Close()
            ' -1 for both ends is the stored form of no last cycle.
            Assert.Equal({-1, -1}, {Pair.Value.LastCycleStart, Pair.Value.LastCycleEnd})
        Next
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' The derived data set dialog keeps its stored last cycle and small difference; last cycle
    ''' rows chosen and left keep their place when an output timestep changes after.
    ''' </summary>
    <Fact>
    Public Sub DerivedDataSetDialog_KeepsItsLastCycleAndSmallDifference()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpDerivedDataSets(Main.AddItem("DerivedDataSets"))
        GiveTimesteps(DataSet, 5)
        DataSet.LastCycleStart = 1 : DataSet.LastCycleEnd = 2
        DataSet.SmallDifference = 0.123456F
        Dim Dialog As Form = Open("tarpDerivedDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        Dim Output As ListBox = Ctl(Of ListBox)(Dialog, "Timestep_List"), LastCycle As ListBox = Ctl(Of ListBox)(Dialog, "Last_Orbit_Definition")
        ' Turning off output step 4 first must leave the stored rows 1 and 2 shown as selected.
        Output.SetSelected(4, False)
        Assert.Equal({1, 2}, LastCycle.SelectedIndices.Cast(Of Integer).ToArray)
        ' Adding row 3 and validating extends the cycle to 1 through 3. Turning off step 0
        ' afterwards leaves it there.
        LastCycle.SetSelected(3, True)
        Raise(LastCycle, "OnValidating", New CancelEventArgs)
        Output.SetSelected(0, False)
        Dialog.Close()
        Assert.Equal(1, DataSet.LastCycleStart)
        Assert.Equal(3, DataSet.LastCycleEnd)
        ' The float is compared exactly, so the dialog must not round it through its display.
        Assert.Equal(0.123456F, DataSet.SmallDifference)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A from-range holding a space outlasts Modify and the close; Delete with no action chosen
    ''' leaves the list as it is.
    ''' </summary>
    <Fact>
    Public Sub RadkManipulationDialog_KeepsAFromRangeWithASpace()
        Dim Main As tarpMain = StartMain()
        Dim Manipulation = tarpSession.tarpRadkManipulations(Main.AddItem("RadkManipulations"))
        Dim Dialog As New tarpRadkManipulation_Properties(Manipulation)
        Dialog.Show()
        ' A delete action is added with a from-range holding a comma and a space.
        Ctl(Of RadioButton)(Dialog, "ActionDelete").Checked = True
        Ctl(Of TextBox)(Dialog, "RangeI").Text = "MAIN.1, MAIN.5"
        Ctl(Of Button)(Dialog, "AddAction").PerformClick()
        ' DeleteAction is pressed with nothing selected in the action list.
        Ctl(Of Button)(Dialog, "DeleteAction").PerformClick()
        Ctl(Of ListBox)(Dialog, "ActionList").SelectedIndex = 0
        ' Modify re-saves the selected action, and the range must come back unsplit.
        Ctl(Of Button)(Dialog, "ModifyAction").PerformClick()
        Dialog.Close()
        Assert.Equal({"MAIN.1, MAIN.5"}, Manipulation.FromRange.Skip(1).ToArray)
        Dim File As String = Path.Combine(Path.GetTempPath(), "DialogsTests_" & Guid.NewGuid.ToString("N") & ".trp")
        ' The main window's workbook path is set to a .xlsx beside the session file before saving.
        Ctl(Of TextBox)(Main, "ExcelOutputFile").Text = Path.ChangeExtension(File, ".xlsx")
        Main.SaveSession(File)
        ' After OpenSession the item is looked up again by its sheet name instead of reusing the
        ' old reference.
        Main.OpenSession(File)
        Assert.Equal({"MAIN.1, MAIN.5"}, tarpSession.tarpRadkManipulations(Manipulation.SheetName).FromRange.Skip(1).ToArray)
        IO.File.Delete(File)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' The derived data set dialog accepts a free sheet name and shows it in the main window.
    ''' </summary>
    <Fact>
    Public Sub DerivedDataSetDialog_AcceptsAFreeName()
        Dim Main As tarpMain = StartMain()
        Dim DataSet = tarpSession.tarpDerivedDataSets(Main.AddItem("DerivedDataSets"))
        Dim Dialog As Form = Open("tarpDerivedDataSet_Properties", DataSet, tarpSession.tarpPreferences)
        Dim SheetName As ComboBox = Ctl(Of ComboBox)(Dialog, "UserSheetName")
        SheetName.Text = "Delta2"
        Raise(SheetName, "OnValidating", New CancelEventArgs)
        Assert.Equal("Delta2", DataSet.SheetName)
        Assert.Equal("Delta2", Ctl(Of TextBox)(Main, "UserSheetName").Text)
        Dialog.Close()
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Add to Table and a double-click in the lists write each column in the form the workbook
    ''' reads, a derived data set's timesteps too; an incomplete choice adds nothing.
    ''' </summary>
    <Fact>
    Public Sub TableDialog_WritesColumnsInTheWorkbooksForms()
        Dim Main As tarpMain = StartMain()
        Dim Limits As String = TempFile("limits.csv")
        ' The limits file has a Node column and two limits, Hot and Cold, with one node row.
        IO.File.WriteAllText(Limits, "Node,Hot,Cold" & vbCrLf & "MAIN.1,100,-20" & vbCrLf)
        ' LimitFile is shared session state, so it is cleared again at the end.
        tarpSession.AdditionalFiles.LimitFile = Limits
        Dim A As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        Dim B As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        ' A includes Max and B includes Min, the two parameters used in the difference.
        A.IncludeMax = True : B.IncludeMin = True
        GiveTimesteps(A, 3)
        Dim MinMax As String = Main.AddItem("MinMaxDataSets")
        Dim Derived As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet = tarpSession.tarpDerivedDataSets(Main.AddItem("DerivedDataSets"))
        GiveTimesteps(Derived, 3)
        Dim Table = tarpSession.tarpTables(Main.AddItem("Tables"))
        Dim Dialog As Form = Open("tarpTable_Properties", Table)
        Dim Operation As ListBox = Ctl(Of ListBox)(Dialog, "Operation_List")
        Dim Sheets1 As ListBox = Ctl(Of ListBox)(Dialog, "Sheets_NonMulti1"), Sheets2 As ListBox = Ctl(Of ListBox)(Dialog, "Sheets_NonMulti2")
        Dim Params1 As ListBox = Ctl(Of ListBox)(Dialog, "Parameters1"), Params2 As ListBox = Ctl(Of ListBox)(Dialog, "Parameters2")
        Dim Limits1 As ListBox = Ctl(Of ListBox)(Dialog, "Limits1")
        Dim Add As Button = Ctl(Of Button)(Dialog, "Add_To_Table")

        ' Timestep with no sheet chosen adds nothing; the upper bound stays 0.
        Params1.SelectedItem = "Timestep"
        Add.PerformClick()
        Assert.Equal(0, Table.Parameters.GetUpperBound(0))

        ' A Difference of A/Max and B/Min is written as sheet "A - B" and parameter "Max - Min".
        Operation.SelectedItem = "Difference"
        Sheets1.SelectedItem = A.SheetName : Params1.SelectedItem = "Max"
        Sheets2.SelectedItem = B.SheetName : Params2.SelectedItem = "Min"
        Add.PerformClick()
        Operation.SelectedItem = "Value"
        Params1.SelectedItem = "Timestep"
        ' With A still chosen, timestep index 1 gives the parameter "TS(1)".
        Ctl(Of ListBox)(Dialog, "Timesteps1").SelectedIndex = 1
        Add.PerformClick()
        Params1.SelectedItem = "Limit" : Limits1.SelectedItem = "Hot"
        ' A Limit column is taken from a double-click on the parameter list. It goes to the
        ' NodeInfo sheet as the limit name "Hot".
        Raise(Params1, "OnDoubleClick", EventArgs.Empty)
        ' Hot stays selected, so this column becomes "Time>High Hot" on A.
        Params1.SelectedItem = "TimeAboveHigh"
        Add.PerformClick()
        ' Cold (index 1) is selected with Hot, giving "TimeTo Hot|Cold".
        Params1.SelectedItem = "TimeToHiOrLow" : Limits1.SetSelected(1, True)
        Add.PerformClick()
        ' A min/max item's column is written with "Max" before its name as the sheet, such as
        ' "Max" & MinMax.
        Sheets1.SelectedItem = MinMax : Params1.SelectedItem = "MaxCase"
        Add.PerformClick()
        Sheets1.SelectedItem = Derived.SheetName : Params1.SelectedItem = "Timestep"
        ' A derived data set's timestep index 2 is written as "TS(2)", the same way as a normal
        ' data set.
        Ctl(Of ListBox)(Dialog, "Timesteps1").SelectedIndex = 2
        Add.PerformClick()
        Operation.SelectedItem = "Min of Sheets"
        ' Both sheets are added to the multi-sheet list's selection. The Min of Sheets column is
        ' written as "Min(A;B)" with parameter Max.
        Ctl(Of ListBox)(Dialog, "Sheets_Multi1").SelectedItems.Add(A.SheetName)
        Ctl(Of ListBox)(Dialog, "Sheets_Multi1").SelectedItems.Add(B.SheetName)
        Params1.SelectedItem = "Max"
        Add.PerformClick()

        Assert.Equal({A.SheetName & " - " & B.SheetName, A.SheetName, "NodeInfo", A.SheetName, A.SheetName, "Max" & MinMax, Derived.SheetName, "Min(" & A.SheetName & ";" & B.SheetName & ")"}, Table.SourceSheets.Skip(1).ToArray)
        Assert.Equal({"Max - Min", "TS(1)", "Hot", "Time>High Hot", "TimeTo Hot|Cold", "MaxCase", "TS(2)", "Max"}, Table.Parameters.Skip(1).ToArray)
        ' Only Hot is expected among the condition limits after these columns.
        Assert.Equal({"Hot"}, Ctl(Of ComboBox)(Dialog, "Condition1_Limit").Items.Cast(Of String).ToArray)
        Ctl(Of Button)(Dialog, "Cancel").PerformClick()
        tarpSession.AdditionalFiles.LimitFile = ""
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A user point's timestep list holds the sheet's output timesteps, then its Min/Avg/Max;
    ''' those three are stored by name.
    ''' </summary>
    <Fact>
    Public Sub GraphicalTableDialog_ListsOutputTimestepsThenStatistics()
        Dim Main As tarpMain = StartMain()
        Dim DataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Main.AddItem("DataSets"))
        GiveTimesteps(DataSet, 3)
        ' Step "10" is no longer an output step, and Min and Avg are off. The expected list is
        ' "0", "20", then only Max.
        DataSet.OutputTimeStepsBool(1) = False
        DataSet.IncludeMin = False : DataSet.IncludeAvg = False
        Dim Table = tarpSession.tarpGraphicalTables(Main.AddItem("GraphicalTables"))
        Dim Dialog As New tarpGraphicalTable_Properties(Table)
        Dialog.Show()
        Ctl(Of ComboBox)(Dialog, "UP4_Sheet").SelectedIndex = 0
        Assert.Equal({"0", "20", "Max"}, Ctl(Of ComboBox)(Dialog, "UP4_Timestep").Items.Cast(Of String).ToArray)
        ' A statistic is chosen by its text. It is stored as "Max", not as a "TS(n)" position.
        Ctl(Of ComboBox)(Dialog, "UP4_Timestep").SelectedItem = "Max"
        Ctl(Of ComboBox)(Dialog, "UP4_Symbol").SelectedIndex = 1
        Ctl(Of ComboBox)(Dialog, "UP4_ForeColor").SelectedIndex = 3
        Ctl(Of ComboBox)(Dialog, "UP4_BackColor").SelectedIndex = 3
        Dialog.Close()
        Assert.Equal("Max", Table.UserPoint4.TimeStep)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Apply Axes to All copies the strip chart's X axis to the other strip charts.
    ''' </summary>
    <Fact>
    Public Sub StripChartDialog_AppliesItsAxisToTheOthers()
        Dim Main As tarpMain = StartMain()
        Dim First = tarpSession.tarpStripCharts(Main.AddItem("StripCharts"))
        Dim Second = tarpSession.tarpStripCharts(Main.AddItem("StripCharts"))
        Dim Dialog As Form = Open("tarpStripChart_Properties", First)
        ' The typed major division 500 reaches the second chart through Apply Axes to All, before
        ' OK.
        Ctl(Of TextBox)(Dialog, "XMajor").Text = "500"
        Ctl(Of Button)(Dialog, "Apply_Axes_to_All").PerformClick()
        Ctl(Of Button)(Dialog, "OK").PerformClick()
        Assert.Equal(500.0F, Second.XAxis.MajorDivision)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' A properties dialog's default instance is a new form before any is made and again once the
    ''' last one is disposed.
    ''' </summary>
    <Fact>
    Public Sub PropertiesDialogs_GiveANewDefaultInstanceWhenNoneIsOpen()
        Dim Main As tarpMain = StartMain()
        For Each Name As String In {"tarpDataSet_Properties", "tarpDerivedDataSet_Properties", "tarpMinMaxDataSet_Properties_New", "tarpUserDataSet_Properties",
                                     "tarpPlot_Properties", "tarpDynamicPlot_Properties", "tarpStripChart_Properties", "tarpTable_Properties"}
            ' DefInstance is a shared property, read by reflection with a Nothing target.
            Dim DefInstance As PropertyInfo = GetType(tarpMain).Assembly.GetType("TARP." & Name).GetProperty("DefInstance")
            Dim First As Form = DefInstance.GetValue(Nothing)
            Assert.False(First.IsDisposed)
            ' Disposing the first form must make the next read return a new, undisposed one.
            First.Dispose()
            Dim Second As Form = DefInstance.GetValue(Nothing)
            Assert.False(Second.IsDisposed)
            Second.Dispose()
        Next
        Main.Dispose()
    End Sub
End Class
