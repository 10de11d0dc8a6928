' Lets the user build a table of per-node weighting factors, either read from a comma-separated
' node,weighting file or derived from a model output file as steady-state values or as an average
' over the last transient cycle. The path in the UserFilename text box is the hand-off point: the
' constructor or the browse button writes it, and its TextChanged handler parses the file, sorts
' the pairs by node name and fills the WeightingFactors grid. When the form closes, either the
' grid or the chosen user file becomes the session's weighting file, and that file's folder is
' saved as a preference. The shared tarpGlobals.IsRunning flag makes the file handlers return at
' once while a data load is in progress.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace TARP
Public Class tarpWeightingFunction
    ''' <summary>
    ''' Passing a path preloads the form. The Text assignment raises UserFilename_TextChanged, so
    ''' the grid is filled before the form is shown, using whichever option button is checked after
    ''' InitializeComponent. InitializeComponent must run first because that handler uses the
    ''' controls it creates. An empty path leaves the grid empty.
    ''' </summary>
    Public Sub New(Optional ByVal [UserFile] As String = "")
        MyBase.New()

        InitializeComponent()
        If UserFile = "" Then
            Exit Sub
        End If
        UserFilename.Tag = UserFile
        UserFilename.Text = UserFile
    End Sub

    ''' <summary>
    ''' Only changes the path text box, and the new text triggers UserFilename_TextChanged to load
    ''' the grid. Nothing happens while IsRunning is set. Cancelling the dialog leaves both the
    ''' current path and the grid untouched.
    ''' </summary>
    Private Sub UserFileBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserFileBrowse.Click
        '********************************************************************************
        '   Name:               UserFileBrowse_Click()
        '   Description:        Browses for a user file to be used as the source of
        '                           weighting functions
        '   Parameters:         None
        '   Returns:            Nothing
        '   Modification history:
        '
        '   Date        Reason
        '   12/11/09    Modularized
        '********************************************************************************
        '
        '   Variable Declarations
        '
        Dim FSO As New Common.FSO2
        Dim Filename As String
        Dim tarpDataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
        '
        If tarpGlobals.IsRunning = True Then
            Exit Sub
        Else
            '
            '*******************************************************************************
            ' begin error handling code
            Try
                ' Get the file that the user wants to use
                With FileOpen
                    .InitialDirectory = "C:\"
                    .FileName = ""
                    .Filter = "Comma Separated Value Files (*.csv)|*.csv|" & _
                        "Output Files (*.out,*.sot)|*.out;*.sot"
                    .Title = "Please Select File to be used for Weighting Functions"
                    ' FilterIndex is one-based, so 1 selects the CSV filter for a user weighting
                    ' file and 2 selects the output-file filter used when weights are derived.
                    If UserWeightingFile.Checked Then
                        .FilterIndex = 1
                    Else
                        .FilterIndex = 2
                    End If
                    ' Added 25jan06 *******************************************************
                    '   Preference settings
                    If tarpSession.tarpPreference.StartupFolderExcel = "" Then
                        .InitialDirectory = "c:\"
                    Else
                        If FSO.FolderExists(tarpSession.tarpPreference.StartupFolderExcel) Then
                            .InitialDirectory = tarpSession.tarpPreference.StartupFolderExcel
                        Else
                            .InitialDirectory = "c:\"
                        End If
                    End If
                    '***************************************************************************
                    .ShowDialog()

                    ' Put the file that the user wants to use on the screen
                    If .FileName = "" Then
                        GoTo WrapUp
                    Else
                        Filename = .FileName
                    End If
                End With

                '
                '   Put the filename where needed and do any cleanup
                '
                If Filename <> "" Then
                    ' Setting Text fires UserFilename_TextChanged, which rereads the file and
                    ' rebuilds the grid; Tag keeps the same path alongside.
                    UserFilename.Tag = Filename
                    UserFilename.Text = Filename
                End If
                '
            Catch Except As Exception
                MsgBox("Error in UserFileBrowse.Click" & vbCrLf & _
                            Except.Message & vbCrLf & _
                            "Please contact Sample Support Co at support@vendor.example")
            End Try
WrapUp:     ' 
            ' end error handling code
            '*******************************************************************************

        End If
    End Sub

    ''' <summary>
    ''' Decides which file the session uses for weighting. If the grid was derived from an output
    ''' file, the user is asked where to save it, the grid is written as a CSV with a
    ''' "Node,Weighting" header, and that path becomes the session weighting file. Otherwise the
    ''' user file path itself is used. Either way, that file's folder becomes StartupFolderWeighting
    ''' and the preferences are saved. msg collects a trail of completed steps so the error box
    ''' shows how far the sequence got.
    ''' </summary>
    Private Sub tarpWeightingFunction_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        '*******************************************************************************
        '   Name:               tarpWeightingFunction_Closed()
        '   Description:        Sets the weighting file in the current session.  If the 
        '                           default values were being used.  They will be saved 
        '                           in case the user wants to use them again
        '   Parameters:         None
        '   Returns:            Nothing
        '*******************************************************************************
        '
        '   Variable declarations
        '
        Dim msg As String
        Dim UnitNumber As Common.StreamWriterPlus
        Dim idx As Integer
        Dim FSO As New Common.FSO2
        '
        '*******************************************************************************
        On Error GoTo ErrorHandler
        '
        If UserWeightingFile.Checked = False Then
            msg = "Not a user specified file"
            '   This is the default value file which has been browsed.  Ask for a save filename
            With FileSave
                .InitialDirectory = tarpSession.tarpPreference.StartupFolderWeighting
                .FileName = ""
                .Filter = "Comma Separated Value Files (*.csv)|*.csv"
                .Title = "Please Select File to save Weighting Functions for future reference"
                .FilterIndex = 1
                .ShowDialog()
                msg = msg & vbCrLf & "Filename Selected"
                '
                '   Check to see if they want to save the file
                '
                If .FileName = "" Then
                    MsgBox("No filename specified, weighting factors will not be saved")
                    GoTo WrapUp
                End If
                msg = msg & vbCrLf & "Opening StreamWriter"
                UnitNumber = New Common.StreamWriterPlus(.FileName, False)
                msg = msg & vbCrLf & "StreamWriter Opened"
                UnitNumber.WriteLine("Node,Weighting")
                msg = msg & vbCrLf & "Writing Data"
                ' Each grid row becomes one line of its two cells joined by a comma; for example,
                ' node N12 with weighting 0.35 is written as "N12,0.35". Names are written as
                ' shown in the grid, with any leading "-" already removed by the loader.
                For idx = 0 To WeightingFactors.Rows.Count() - 1
                    UnitNumber.WriteLine(WeightingFactors.Rows(idx).Cells(0).Value & "," & _
                                            WeightingFactors.Rows(idx).Cells(1).Value)
                Next idx 'WeightingFactors
                msg = msg & vbCrLf & "Closing StreamWriter"
                UnitNumber.Close()
                msg = msg & vbCrLf & "StreamWriter Closed"
                ' Set only after the writer is closed, so a failure while writing reaches
                ' ErrorHandler before the session points at the new file.
                tarpSession.AdditionalFiles.WeightingFile = .FileName
                msg = msg & vbCrLf & "Setting Weighting File in TARP session"
            End With
        Else
            ' The user file is referenced as it stands, and the grid is not written out.
            tarpSession.AdditionalFiles.WeightingFile = UserFilename.Text
            msg = msg & vbCrLf & "Setting Weighting File in TARP session"
        End If
        ' For example, a weighting file C:\runs\w.csv stores C:\runs, which is where the save
        ' dialog above opens next time.
        tarpSession.tarpPreference.StartupFolderWeighting = FSO.GetParentFolderName(tarpSession.AdditionalFiles.WeightingFile)
        msg = msg & vbCrLf & "Setting Weighting File startup folder in TARP session"
        tarpSession.tarpPreferences.SavePreferences()
        msg = msg & vbCrLf & "Saving Preferences"
' Reached both after a normal finish and after a cancelled save; the Exit Sub below keeps
' execution from falling into ErrorHandler.
WrapUp:
        msg = msg & vbCrLf & "Preferences Saved"
        Exit Sub  ' Exit to avoid handler.
        '
ErrorHandler:
        ' The step trail in msg shows the last stage reached before the error.
        MsgBox("Error in tarpWeightingFunction.Closed" & vbCrLf & _
         Err.Description & vbCrLf & _
         msg)
    End Sub

    ''' <summary>
    ''' Fills the WeightingFactors grid from the file named in the text box. With UserWeightingFile
    ''' checked, each line is split at its first comma into a node name and a weighting string.
    ''' Otherwise the output file's format is detected, a local tarpDataSet is loaded through
    ''' GetCSVData, and the weights are taken from the steady-state row or averaged over the last
    ''' transient cycle. Both paths leave NodeName and Weighting holding indexes 0 to NoNodes, which
    ''' are then sorted together and copied to the grid.
    ''' </summary>
    Private Sub UserFilename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserFilename.TextChanged
        '*******************************************************************************
        '   Name:               UserFilename_TextChanged()
        '   Description:        Populates the weighting factor grid for the selected 
        '                           option
        '   Parameters:         None
        '   Returns:            Nothing
        '   Modification history:
        '
        '   Date        Reason
        '   12/11/09    Modularized
        '********************************************************************************
        '
        '   Variable Declarations
        '
        Dim Node As Integer
        Dim Cycle As Integer
        Dim SourceFormatName As String
        Dim FSO As New Common.FSO2
        Dim FileOK As Boolean
        Dim Filename As String
        Dim UnitNumber As Common.StreamReaderPlus
        Dim Line As String
        Dim FileLength As Long
        Dim Runsize As Long
        Dim PercentComplete As Byte
        Dim PercentChange As Byte
        Dim NodeName() As String
        Dim Weighting() As String
        Dim Index As Integer
        Dim tarpDataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
        Dim Column As Integer
        Dim NoNodes As Integer
        '
        '********************************************************************************
        If tarpGlobals.IsRunning = True Then
            Exit Sub
        Else
            '
            '*******************************************************************************
            ' begin error handling code
            Try

                ' Get the file that the user wants to open
                Filename = UserFilename.Text
                If Filename <> "" Then
                    FileOK = False
                    Try
                        If SourceFormatName <> "Excel" Then FileOK = FSO.FileExists(Filename)
                    Catch Except As Exception
                    End Try
                    Progress.Visible = True
                    If UserWeightingFile.Checked Then
                        ' Process here
                        If Not FSO.FileExists(Filename) Then GoTo WrapUp
                        ' FileLength and Runsize drive the progress estimate; each line adds its
                        ' length plus 2 for the CR LF that ReadLine strips.
                        FileLength = FSO.GetFile(Filename).Size
                        UnitNumber = Common.OpenStreamReader(Filename, True, True, True)
                        ' Initialize counters
                        Runsize = 0
                        PercentComplete = 5
                        ' Process here
                        ReDim NodeName(10000)
                        ReDim Weighting(10000)
                        Index = 0
                        Do
                            Line = UnitNumber.ReadLine()

                            If IsNothing(Line) Then
                                Exit Do
                            End If
                            Runsize += Line.Length + 2  ' Offset for CrLf
                            ' Text before the first comma is the node name and everything after it
                            ' is the weighting, so "N12,0.35,x" gives N12 and "0.35,x". A line
                            ' with no comma makes Substring throw, and the outer Catch reports it.
                            NodeName(Index) = Line.Substring(0, Line.IndexOf(","))
                            Weighting(Index) = Line.Substring(Line.IndexOf(",") + 1)
                            Index += 1
                            If Index > NodeName.GetUpperBound(0) Then
                                ReDim Preserve NodeName(Index + 1000)
                                ReDim Preserve Weighting(Index + 1000)
                            End If

                            If CByte(Runsize / FileLength * 100) > PercentComplete Then
                                PercentComplete += PercentChange
                            End If
                        Loop
                        ' Index counted the lines read; decrementing turns it into the last used
                        ' index, so NoNodes is an inclusive upper bound. For three lines Index
                        ' ends at 3, NoNodes is 2, and the arrays are trimmed to indexes 0 to 2.
                        Index -= 1
                        NoNodes = Index

                        ReDim Preserve NodeName(Index)
                        ReDim Preserve Weighting(Index)
                        UnitNumber.Close()
                        UnitNumber = Nothing
                        FSO = Nothing
                    Else
                        With tarpDataSet
                            ' Show that the data exists
                            .SourceFile = Filename
                            ' SourceParameter starts as "C" and is switched to "Q" only by the
                            ' last format test below.
                            .SourceParameter = "C"
                            ' Figure out what model we have.  There is a special case added here now so that we can
                            '   read files just for weighting functions, we know nothing other than the node names
                            ' Check the format of the source file
                            UnitNumber = Common.OpenStreamReader(.SourceFile, True, True, True)
                            Index = 1
                            Do
                                Line = UnitNumber.ReadLine()

                                If IsNothing(Line) Then Exit Do

                                If Line Like "*EUROPEAN  SPACE  AGENCY*" And Not .SourceFormat Like "ESA*" Then
                                    .SourceFormat = "ESABLK"
                                    Exit Do
                                ElseIf Trim(Line) Like "*'85 (SINDA '85)*" And Not .SourceFormat Like "C&R_OUT*" Then
                                    .SourceFormat = "C&R_OUT"
                                    Exit Do
                                ElseIf Trim(Line) Like "S I N D A / F L U I N T" And Not .SourceFormat Like "C&R_OUT*" Then
                                    .SourceFormat = "C&R_OUT"
                                    Exit Do
                                ElseIf Trim(Line) Like "*Cullimore and Ring Technologies, Inc.*" And Not .SourceFormat Like "C&R_OUT*" Then
                                    .SourceFormat = "C&R_OUT"
                                    Exit Do
                                ElseIf (Line Like "*J.D.GASKI SINDA/G*" Or Line Like "*GASKI SINDA/G*") And Not .SourceFormat Like "SINDA/G*" Then
                                    .SourceFormat = "SINDA/G"
                                    Exit Do
                                ElseIf Trim(Line) Like "-99999*" And Not .SourceFormat Like "TMG*" Then
                                    .SourceFormat = "TMG"
                                    Exit Do
                                ElseIf Trim(Line) Like "Options for run:*" And Not (.SourceFormat Like "TMG-G*" Or .SourceFormat Like "TMG-Q REPF*") Then
                                    .SourceFormat = "TMG"
                                    Exit Do
                                ElseIf Trim(Line) Like "Thermal Analysis Kit*" And Not .SourceFormat Like "TAK-*" Then
                                    .SourceFormat = "TAK"
                                    Exit Do
                                ElseIf Trim(Line) = "C ***************** HEATRATE ARRAY DATA *****************" And Not .SourceFormat Like "TSS-*" Then
                                    .SourceFormat = "TSS"
                                    Exit Do
                                ElseIf Trim(Line) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not .SourceFormat Like "DESKTOP-*" Then
                                    .SourceFormat = "DESKTOP"
                                    .SourceParameter = "Q"
                                    Exit Do
                                End If
                                Index += 1
                            Loop Until Index > 500
                            ' Index reaches 501 only when 500 lines were read without a match; the
                            ' load is then abandoned with a message.
                            If Index = 501 Then
                                MsgBox("Format could not be identified")
                                Exit Sub
                            End If
                            UnitNumber.Close()
                            ' Automatically populate tarpDataSet.  Need to do it since the weighting factors
                            '   are now a property of each tarpDataSet
                            tarpGlobals.IsRunning = True
                            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, True, Status, Progress, True, "", Nothing)
                            tarpGlobals.IsRunning = False

                            ' Turn off the progress bar
                            Progress.Visible = False
                        End With

                        ' NoNodes becomes the last index, matching the convention of the user-file
                        ' branch. ReDim Preserve creates both arrays here, since this branch has
                        ' not sized them yet.
                        NoNodes = tarpDataSet.NoNodes - 1
                        ReDim Preserve NodeName(NoNodes), Weighting(NoNodes)
                        ' Steady-state weights take each node's value at row SSIndex, found
                        ' through the node's column; an SSIndex of -1 means the file had no
                        ' steady-state data. Nodes whose names start with "-" get the weighting
                        ' "Inf" instead.
                        If SteadyState.Checked Then
                            If tarpDataSet.SSIndex = -1 Then
                                MsgBox("Steady State Data not found in " & tarpDataSet.SourceFile & vbCrLf & _
                                    "Please select another option")
                            Else
                                For Node = 0 To tarpDataSet.NoNodes - 1
                                    NodeName(Node) = tarpDataSet.NodeList(Node)
                                    Column = tarpDataSet.GetNodeIndex(NodeName(Node))
                                    Weighting(Node) = tarpDataSet.GetDataPoint(Column, tarpDataSet.SSIndex)
                                    If NodeName(Node).Substring(0, 1) = "-" Then Weighting(Node) = "Inf"
                                Next Node
                            End If
                        ElseIf TransientAverage.Checked Then
                            If tarpDataSet.LastCycleStart = -1 Or tarpDataSet.LastCycleEnd = -1 Then
                                MsgBox("Transient cycle could not be determined or transient data" & vbCrLf & _
                                                " not found for " & tarpDataSet.SourceFile & vbCrLf & _
                                                "Please select another option")
                            Else
                                For Node = 0 To tarpDataSet.NoNodes - 1
                                    NodeName(Node) = tarpDataSet.NodeList(Node)
                                    Column = tarpDataSet.GetNodeIndex(NodeName(Node))
                                    ' Under Option Strict Off, the String element is converted to
                                    ' a number on each addition and stored back as text.
                                    For Cycle = tarpDataSet.LastCycleStart To tarpDataSet.LastCycleEnd
                                        Weighting(Node) += tarpDataSet.GetDataPoint(Column, Cycle)
                                    Next 'Cycle
                                    ' Divides by the inclusive count of cycle points; for example,
                                    ' LastCycleStart 10 and LastCycleEnd 19 sum ten points and
                                    ' divide by 10.
                                    Weighting(Node) = Weighting(Node) / (tarpDataSet.LastCycleEnd - tarpDataSet.LastCycleStart + 1)
                                    If NodeName(Node).Substring(0, 1) = "-" Then Weighting(Node) = "Inf"
                                Next Node
                            End If
                        End If
                    End If
                End If

                ' NodeName is sorted over indexes 0 to NoNodes by ordinal comparison, so "N10"
                ' comes before "N2", and names starting with "-" come before names starting with a
                ' digit or letter. The grid loop pairs the arrays by index, so it relies on
                ' Weighting being passed in and reordered along with NodeName.
                Dim i As Integer
                ' Sort the array
                Common.QuickSort(NodeName, 0, NoNodes, True, Common.CompareOptions.Ordinal, Weighting, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

                ' Load the data grid, in place of the rows of a file read before
                WeightingFactors.Rows.Clear()
                For i = 0 To NoNodes
                    WeightingFactors.Rows.Add()
                    ' The leading "-" is dropped only for display; for example, "-N5" with "Inf"
                    ' shows as N5 with Inf. The Closed handler later saves that stripped name.
                    If NodeName(i).Substring(0, 1) = "-" Then
                        WeightingFactors.Rows(WeightingFactors.Rows.Count - 1).Cells(0).Value = NodeName(i).Substring(1)
                    Else
                        WeightingFactors.Rows(WeightingFactors.Rows.Count - 1).Cells(0).Value = NodeName(i)
                    End If
                    WeightingFactors.Rows(WeightingFactors.Rows.Count - 1).Cells(1).Value = Weighting(i)
                Next i
                ' Exit Sub on success keeps the normal path from reaching the WrapUp label.
                Exit Sub

' Landing point for the missing-file jump; nothing is cleaned up, and the grid keeps its earlier
' rows.
WrapUp:
                '
                '   Put the filename where needed and do any cleanup
                '
            Catch Except As Exception
                MsgBox("Error in UserFileBrowse.TextChanged" & vbCrLf & _
                            Except.Message & vbCrLf & _
                            "Please contact Sample Support Co at support@vendor.example")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sizes the form to fit its content. Controls whose type name is ProgressBar, ToolBar,
    ''' StatusBar or MainMenu are left out of the measurement, as is the control named Menu_line.
    ''' The remaining controls give the furthest bottom edge and the furthest right edge. Fixed
    ''' pixel margins are then added, plus room for a menu and a status bar when the form has them.
    ''' </summary>
    Private Sub tarpWeightingFunction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*******************************************************************************
        '   Name:               tarpWeightingFunction_Load()
        '   Description:        Handles all of the setup for the form.
        '   Parameters:         
        '       <any that the form might need>
        '   Returns:            Nothing
        '   Calls:              
        '
        '   Modification history:
        '
        '   Date        Reason
        '   01feb06     Added code to make forms look the same throughout TARP
        '********************************************************************************
        '
        '   Variable declarations
        Dim fx As Integer
        Dim MaxWidth As Long
        Dim MaxHeight As Long
        Dim ProgFound As Boolean
        Dim ProgBar As ProgressBar
        Dim StatusBarCreated As Boolean
        Dim CurrentStatus As StatusBar
        Dim ToolbarCreated As Boolean
        Dim CurrentToolbar As ToolBar
        Dim MenuCreated As Boolean
        Dim CurrentMenu As MainMenu

        '   Initialize variables
        MaxWidth = 0
        MaxHeight = 0
        For fx = 0 To Me.Controls.Count - 1
            ' GetType.Name compares short type names, so only controls of exactly those classes
            ' are excluded; a subclass with a different name is measured like any other control.
            If Me.Controls.Item(fx).GetType.Name = "ProgressBar" Or _
                        Me.Controls.Item(fx).GetType.Name = "ToolBar" Or _
                        Me.Controls.Item(fx).GetType.Name = "StatusBar" Or _
                        Me.Controls.Item(fx).GetType.Name = "MainMenu" Then
                If Me.Controls.Item(fx).GetType.Name = "ProgressBar" Then
                    ProgBar = CType(Me.Controls.Item(fx), System.Windows.Forms.ProgressBar)
                    ProgFound = True
                End If
                If Me.Controls.Item(fx).GetType.Name = "StatusBar" Then
                    CurrentStatus = CType(Me.Controls.Item(fx), System.Windows.Forms.StatusBar)
                    StatusBarCreated = True
                End If
                If Me.Controls.Item(fx).GetType.Name = "ToolBar" Then
                    If Me.Controls.Item(fx).Name = "Main_ToolBar" Then
                        '   This form has the main tarp toolbar and cannot edit the toolbar of owning form
                        CurrentToolbar = CType(Me.Controls.Item(fx), System.Windows.Forms.ToolBar)
                        ToolbarCreated = True
                    End If
                End If
                If Not IsNothing(Me.Menu) Then
                    MenuCreated = True
                End If
            Else
                ' Verify that the object is not the menu line (which will have zero width)
                If Me.Controls.Item(fx).Name <> "Menu_line" Then
                    If MaxHeight < (Me.Controls.Item(fx).Top + Me.Controls.Item(fx).Height) Then
                        MaxHeight = Me.Controls.Item(fx).Top + Me.Controls.Item(fx).Height
                    End If
                    If MaxWidth < (Me.Controls.Item(fx).Left + Me.Controls.Item(fx).Width) Then
                        MaxWidth = Me.Controls.Item(fx).Left + Me.Controls.Item(fx).Width
                    End If
                End If
            End If
        Next fx
        ' For example, a lowest control edge at 300 gives a height of 355, or 367 with a menu,
        ' plus the status bar height if there is one.
        Me.Height = MaxHeight + 45 + 10
        If MenuCreated Then
            Me.Height = Me.Height + (10 + 2)    'Title bar, edge frame, and menu (in pixels)
        End If
        If Not IsNothing(CurrentStatus) Then
            Me.Height = Me.Height + CurrentStatus.Height
        End If
        ' For example, a rightmost control edge at 400 gives a width of 430, or 420 when the
        ' border is FixedSingle.
        Me.Width = MaxWidth + 20 + 10
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.Width = Me.Width - 10
        End If
    End Sub

End Class
End Namespace
