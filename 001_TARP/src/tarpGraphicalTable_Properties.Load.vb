' Sets up the graphical table properties dialog when it loads, in three stages that must run in
' this order. First it resizes the form to fit the lowest and rightmost of its ordinary controls,
' then adds room for a menu, a status bar and borders. Next it fills the limit, sheet, line style,
' color, weight and symbol lists from the limit file, the session's data sets and fixed name
' tables. Last it selects, in those lists, the values stored on CurrentTable; this only works
' because the items were added first. CurrentTable and tarpSession are read here and never
' written.
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.Form
Imports System.Drawing

Namespace TARP
Partial Public Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once on the form's Load event, before the dialog is shown. The four limit lists are
    ''' cleared before they are filled, but the sheet, style, color, weight and symbol lists are
    ''' only appended to, so they keep any items they already hold.
    ''' </summary>
    Private Sub tarpGraphicalTable_Properties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shared loop counter. The preset searches below rely on its value after a For loop ends:
        ' it equals the item count when no Exit For was taken.
        Dim i As Integer
        ' Used only to test that the limit file exists before it is opened.
        Dim FSO As New FSO2

        ' These hold the largest bottom edge and the largest right edge, in pixels, of the
        ' controls that count toward the form's size.
        Dim NumRows As Long = 0
        Dim NumColumns As Long = 0
        Const iOverhead As Integer = 45 ' Overhead in Pixels
        Dim bMaxRowChanged As Boolean
        ' These pairs note which special bar and menu controls the form holds. They are locals and
        ' are gone when Load returns; the status bar and the menu flag are the ones used to adjust
        ' the height.
        Dim m_ProgressBar As ProgressBar = Nothing
        Dim m_ProgressBar_Available As Boolean = False
        Dim m_StatusBar As StatusBar = Nothing
        Dim m_StatusBar_Available As Boolean = False
        Dim m_Toolbar As ToolBar = Nothing
        Dim m_Toolbar_Available As Boolean = False
        Dim m_MainMenu As MainMenu = Nothing
        Dim m_MainMenu_Available As Boolean = False
        '------------------------------------------------------------------
        ' Initialize Form
        '------------------------------------------------------------------
        For i = 0 To Controls.Count - 1
            ' Controls are classified by their runtime type name. A control whose type has any
            ' other name is treated as ordinary and counted in the size.
            If Controls(i).GetType().Name = "ProgressBar" Or
               Controls(i).GetType().Name = "ToolBar" Or
               Controls(i).GetType().Name = "StatusBar" Or
               Controls(i).GetType().Name = "MainMenu" Then
                If Controls(i).GetType().Name = "ProgressBar" Then m_ProgressBar = Controls(i) : m_ProgressBar_Available = True
                If Controls(i).GetType().Name = "StatusBar" Then m_StatusBar = Controls(i) : m_StatusBar_Available = True
                ' A toolbar is recorded only when it is also named Main_ToolBar. No toolbar counts
                ' toward the size, whatever its name.
                If Controls(i).GetType().Name = "ToolBar" And Controls(i).Name = "Main_ToolBar" Then m_Toolbar = Controls(i) : m_Toolbar_Available = True
                ' The menu flag comes from the form's own Menu property, not from the control
                ' being looked at. It is only checked when one of the four special types turns up
                ' in the loop.
                If Not IsNothing(Menu) Then m_MainMenu_Available = True
            Else
                ' The control named Menu_line is left out of the size calculation entirely.
                If Controls(i).Name = "Menu_line" Then GoTo NextI
                ' Tracks the largest bottom edge (Top + Height); for example, controls ending at
                ' 120 and 260 leave NumRows at 260.
                If NumRows < Controls(i).Top + Controls(i).Height Then
                    NumRows = Controls(i).Top + Controls(i).Height
                    bMaxRowChanged = True
                End If
                ' Tracks the right edge (Left + Width) in the same way, giving the widest extent
                ' of the ordinary controls.
                If NumColumns < Controls(i).Left + Controls(i).Width Then
                    NumColumns = Controls(i).Left + Controls(i).Width
                End If
            End If
NextI:
        Next
        ' With NumRows at 260, the height starts at 260 + 45 + 10 = 315. The menu adds 12, the
        ' status bar adds its own height, and the final step adds 30, so a form with a menu and a
        ' 22 pixel status bar ends at 379.
        Height = NumRows + iOverhead + 10
        If m_MainMenu_Available Then Height = Height + 12         ' Account for MainMenu
        If Not IsNothing(m_StatusBar) Then Height = Height + m_StatusBar.Height
        ' Width is the right edge plus 30, so 400 becomes 430, and then 420 when the border style
        ' is FixedSingle.
        Width = NumColumns + 20 + 10
        Height = Height + 30

        If FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then   ' 3-D Rendering of window
            Width = Width - 10
        End If

        '-----------------------------------------------------------------------------
        ' Initialize Options from adCurrentTable
        '-----------------------------------------------------------------------------
        Dim LimitFile As String = tarpSession.AdditionalFiles.LimitFile
        ' Stays empty when no limit file is configured or the file does not exist. In that case
        ' the limit lists keep their existing items, and the preset lookups below search those
        ' items.
        Dim LimitFileFull As String = ""
        If LimitFile <> "" Then
            If FSO.FileExists(LimitFile) Then
                LimitFileFull = LimitFile
            End If
        End If

        If LimitFileFull <> "" Then
            ' Only the first line of the file is read; it holds the limit names separated by
            ' commas. The Using block closes the reader even if parsing or filling the lists
            ' throws.
            Using LimitReader As System.IO.TextReader = OpenStreamReader(LimitFileFull, True, True, True)
            With LimitReader
                Dim line As String = .ReadLine()
                Dim n As Integer
                ' ParseString sets n as well as returning the pieces; entries are read from index
                ' 1.
                Dim Limit() As String = ParseString(line, ",", n, True) ' One based array

                OuterLimitLow.Items.Clear()
                OuterLimitHigh.Items.Clear()
                InnerLimitLow.Items.Clear()
                InnerLimitHigh.Items.Clear()
                ' The inner limits may be left unset, so their lists begin with a -None- choice
                ' that the outer lists do not have.
                InnerLimitLow.Items.Add("-None-")
                InnerLimitHigh.Items.Add("-None-")

                ' Adds Limit(1) through Limit(n - 1), so with n = 4 three names go into each list.
                ' Because of the leading -None-, a name sits one index higher in the inner lists
                ' than in the outer ones.
                For i = 1 To n - 1
                    OuterLimitLow.Items.Add(Limit(i))
                    OuterLimitHigh.Items.Add(Limit(i))
                    InnerLimitLow.Items.Add(Limit(i))
                    InnerLimitHigh.Items.Add(Limit(i))
                Next
            End With
            End Using
        End If

        ' The min and max sheet lists offer only data sets flagged IncludeMin or IncludeMax, in
        ' data set order. A data set flagged for both appears in both lists.
        For i = 0 To tarpSession.tarpDataSets.Count - 1
            If tarpSession.tarpDataSets(i).IncludeMin Then MinSheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            If tarpSession.tarpDataSets(i).IncludeMax Then MaxSheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
        Next

        ' An empty stored limit means nothing is selected. Otherwise the first item whose text
        ' matches is selected. If none matches, the loop runs out with i equal to the item count,
        ' a message names the missing limit, and the selection is left as it was.
        If CurrentTable.LowerOuterLimit <> "" Then
            For i = 0 To OuterLimitLow.Items.Count - 1
                If OuterLimitLow.Items(i).ToString = CurrentTable.LowerOuterLimit Then
                    OuterLimitLow.SelectedIndex = i
                    Exit For
                End If
            Next
            ' The test is only reached after the loop; an Exit For leaves i below the count, so no
            ' message appears on a match.
            If i = OuterLimitLow.Items.Count Then MsgBox("Outer Lower Limit " & CurrentTable.LowerOuterLimit & " not found")
        End If

        ' Same lookup for the lower inner limit. Here the stored text -None- can match item 0,
        ' since it is an ordinary entry in this list.
        If CurrentTable.LowerInnerLimit <> "" Then
            For i = 0 To InnerLimitLow.Items.Count - 1
                If InnerLimitLow.Items(i).ToString = CurrentTable.LowerInnerLimit Then
                    InnerLimitLow.SelectedIndex = i
                    Exit For
                End If
            Next
            If i = InnerLimitLow.Items.Count Then MsgBox("Inner Lower Limit " & CurrentTable.LowerInnerLimit & " not found")
        End If

        ' Stored sheet names start at index 1 and index 0 is skipped, so the block runs only when
        ' at least one name is stored. Each name is searched for separately and each match sets
        ' SelectedIndex again. A name not in the list raises its own message.
        If CurrentTable.MinSheets.GetUpperBound(0) > 0 Then
            For i = 1 To CurrentTable.MinSheets.GetUpperBound(0)
                Dim j As Integer
                For j = 0 To MinSheet.Items.Count - 1
                    If MinSheet.Items(j).ToString = CurrentTable.MinSheets(i) Then
                        MinSheet.SelectedIndex = j
                        Exit For
                    End If
                Next
                ' j equals the item count only when the inner loop ran to the end without a match.
                If j = MinSheet.Items.Count Then MsgBox("Min Sheet " & CurrentTable.MinSheets(i) & " not found")
            Next
        End If

        ' The max sheets are handled the same way, searched against the MaxSheet list.
        If CurrentTable.MaxSheets.GetUpperBound(0) > 0 Then
            For i = 1 To CurrentTable.MaxSheets.GetUpperBound(0)
                Dim j As Integer
                For j = 0 To MaxSheet.Items.Count - 1
                    If MaxSheet.Items(j).ToString = CurrentTable.MaxSheets(i) Then
                        MaxSheet.SelectedIndex = j
                        Exit For
                    End If
                Next
                If j = MaxSheet.Items.Count Then MsgBox("Max Sheet " & CurrentTable.MaxSheets(i) & " not found")
            Next
        End If

        ' The upper inner limit uses the same lookup, and -None- can match at index 0 as in the
        ' lower inner list.
        If CurrentTable.UpperInnerLimit <> "" Then
            For i = 0 To InnerLimitHigh.Items.Count - 1
                If InnerLimitHigh.Items(i).ToString = CurrentTable.UpperInnerLimit Then
                    InnerLimitHigh.SelectedIndex = i
                    Exit For
                End If
            Next
            If i = InnerLimitHigh.Items.Count Then MsgBox("Inner Upper Limit " & CurrentTable.UpperInnerLimit & " not found")
        End If

        ' The upper outer limit has no -None- entry, so a stored -None- here ends in the not-found
        ' message.
        If CurrentTable.UpperOuterLimit <> "" Then
            For i = 0 To OuterLimitHigh.Items.Count - 1
                If OuterLimitHigh.Items(i).ToString = CurrentTable.UpperOuterLimit Then
                    OuterLimitHigh.SelectedIndex = i
                    Exit For
                End If
            Next
            If i = OuterLimitHigh.Items.Count Then MsgBox("Outer Upper Limit " & CurrentTable.UpperOuterLimit & " not found")
        End If

        '-----------------------------------------------------------------------------
        ' Defaults
        '-----------------------------------------------------------------------------
        Plot_Title.Text = CurrentTable.Title
        ' The title and sheet name are copied as they are, empty strings included.
        Plot_Sheet.Text = CurrentTable.SheetName
        ' Set Columns
        Dim Lines(8) As String
        Dim Colors(56) As String
        Dim Weights(4) As String
        Dim Symbols(9) As String

        ' General
        Lines(0) = ""
        ' Slot 0 of Lines and of Weights is blank and their fill loops start at 1, so neither list
        ' gets an empty item.
        Lines(1) = "Solid"
        Lines(2) = "Dashed"
        Lines(3) = "Dotted"
        Lines(4) = "Dash-Dot"
        Lines(5) = "Dash-Dot-Dot"
        Lines(6) = "Med Density"
        Lines(7) = "High Density"
        Lines(8) = "Low Density"

        ' Positions matter. Line_Color gets every entry, so its item k is Colors(k). The user
        ' point color lists start with Default and None and then add Colors(1) onward, so there
        ' Colors(k) sits at item k + 1. Some names appear more than once, such as DarkBlue at 11,
        ' 25 and 56.
        Colors(0) = "Default"
        Colors(1) = "Black"
        Colors(2) = "White"
        Colors(3) = "Red"
        Colors(4) = "BrightGreen"
        Colors(5) = "Blue"
        Colors(6) = "Yellow"
        Colors(7) = "Pink"
        Colors(8) = "Turquoise"
        Colors(9) = "DarkRed"
        Colors(10) = "Green"
        Colors(11) = "DarkBlue"
        Colors(12) = "DarkYellow"
        Colors(13) = "Violet"
        Colors(14) = "Teal"
        Colors(15) = "Gray25"
        Colors(16) = "Gray50"
        Colors(17) = "Periwinkle"
        Colors(18) = "Plum"
        Colors(19) = "Ivory"
        Colors(20) = "LightTurquoise"
        Colors(21) = "DarkPurple"
        Colors(22) = "Coral"
        Colors(23) = "OceanBlue"
        Colors(24) = "IceBlue"
        Colors(25) = "DarkBlue"
        Colors(26) = "Pink"
        Colors(27) = "Yellow"
        Colors(28) = "Turquoise"
        Colors(29) = "Violet"
        Colors(30) = "DarkRed"
        Colors(31) = "Teal"
        Colors(32) = "Blue"
        Colors(33) = "SkyBlue"
        Colors(34) = "LightTurquoise"
        Colors(35) = "LightGreen"
        Colors(36) = "LightYellow"
        Colors(37) = "PaleBlue"
        Colors(38) = "Rose"
        Colors(39) = "Lavender"
        Colors(40) = "Tan"
        Colors(41) = "LightBlue"
        Colors(42) = "Aqua"
        Colors(43) = "Lime"
        Colors(44) = "Gold"
        Colors(45) = "LightOrange"
        Colors(46) = "Orange"
        Colors(47) = "BlueGray"
        Colors(48) = "Gray40"
        Colors(49) = "DarkTeal"
        Colors(50) = "SeaGreen"
        Colors(51) = "DarkGreen"
        Colors(52) = "OliveGreen"
        Colors(53) = "Brown"
        Colors(54) = "Plum"
        Colors(55) = "Indigo"
        Colors(56) = "DarkBlue"

        ' All ten symbols are added, None included, so a user point can be set to show no marker.
        Symbols(0) = "None"
        Symbols(1) = "Square"
        Symbols(2) = "Diamond"
        Symbols(3) = "Triangle"
        Symbols(4) = "X"
        Symbols(5) = "Star"
        Symbols(6) = "Dot"
        Symbols(7) = "Dash"
        Symbols(8) = "Circle"
        Symbols(9) = "Plus"

        Weights(0) = ""
        Weights(1) = "Hairline"
        Weights(2) = "Thin"
        Weights(3) = "Medium"
        Weights(4) = "Thick"

        ' Error Bar Menus
        For i = 1 To Lines.GetUpperBound(0)
            Line_Style.Items.Add(Lines(i))
        Next
        ' With OwnerDrawFixed, the control raises DrawItem to paint each item instead of drawing
        ' the text itself, and every item has the same height.
        Line_Style.DrawMode = DrawMode.OwnerDrawFixed
        For i = 0 To Colors.GetUpperBound(0)
            Line_Color.Items.Add(Colors(i))
        Next
        Line_Color.DrawMode = DrawMode.OwnerDrawFixed
        For i = 1 To Weights.GetUpperBound(0)
            Line_Weight.Items.Add(Weights(i))
        Next
        Line_Weight.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 1 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            UP1_Symbol.Items.Add(Symbols(i))
        Next
        UP1_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        ' Default and None come first in both color lists of every user point, ahead of Colors(1)
        ' onward; points 2 to 6 repeat this pattern.
        UP1_ForeColor.Items.Add("Default")
        UP1_BackColor.Items.Add("Default")
        UP1_ForeColor.Items.Add("None")
        UP1_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP1_ForeColor.Items.Add(Colors(i))
            UP1_BackColor.Items.Add(Colors(i))
        Next
        UP1_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        UP1_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 2 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            ' Same symbol and color lists for point 2, built in the same order so item positions
            ' match point 1.
            UP2_Symbol.Items.Add(Symbols(i))
        Next
        UP2_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        UP2_ForeColor.Items.Add("Default")
        UP2_BackColor.Items.Add("Default")
        UP2_ForeColor.Items.Add("None")
        UP2_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP2_ForeColor.Items.Add(Colors(i))
            UP2_BackColor.Items.Add(Colors(i))
        Next
        UP2_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        UP2_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 3 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            ' Point 3's back color list is the control named Up3_BackColor; it is filled like the
            ' others.
            UP3_Symbol.Items.Add(Symbols(i))
        Next
        UP3_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        UP3_ForeColor.Items.Add("Default")
        Up3_BackColor.Items.Add("Default")
        UP3_ForeColor.Items.Add("None")
        Up3_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP3_ForeColor.Items.Add(Colors(i))
            Up3_BackColor.Items.Add(Colors(i))
        Next
        UP3_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        Up3_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 4 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            UP4_Symbol.Items.Add(Symbols(i))
        Next
        UP4_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        UP4_ForeColor.Items.Add("Default")
        UP4_BackColor.Items.Add("Default")
        UP4_ForeColor.Items.Add("None")
        UP4_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP4_ForeColor.Items.Add(Colors(i))
            UP4_BackColor.Items.Add(Colors(i))
        Next
        UP4_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        UP4_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 5 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            UP5_Symbol.Items.Add(Symbols(i))
        Next
        UP5_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        UP5_ForeColor.Items.Add("Default")
        UP5_BackColor.Items.Add("Default")
        UP5_ForeColor.Items.Add("None")
        UP5_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP5_ForeColor.Items.Add(Colors(i))
            UP5_BackColor.Items.Add(Colors(i))
        Next
        UP5_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        UP5_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' User Point 6 Menus
        For i = 0 To Symbols.GetUpperBound(0)
            UP6_Symbol.Items.Add(Symbols(i))
        Next
        UP6_Symbol.DrawMode = DrawMode.OwnerDrawFixed
        UP6_ForeColor.Items.Add("Default")
        UP6_BackColor.Items.Add("Default")
        UP6_ForeColor.Items.Add("None")
        UP6_BackColor.Items.Add("None")
        For i = 1 To Colors.GetUpperBound(0)
            UP6_ForeColor.Items.Add(Colors(i))
            UP6_BackColor.Items.Add(Colors(i))
        Next
        UP6_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
        UP6_BackColor.DrawMode = DrawMode.OwnerDrawFixed

        ' Sheets
        For i = 0 To tarpSession.tarpDataSets.Count - 1
            ' Every user point can pick any data set sheet, unlike the min and max lists, which
            ' are filtered by the include flags.
            UP1_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            UP2_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            UP3_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            UP4_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            UP5_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
            UP6_Sheet.Items.Add(tarpSession.tarpDataSets(i).SheetName)
        Next

        '-----------------------------------------------------------------------------
        ' Assign Initial Presets
        '-----------------------------------------------------------------------------
        Dim sTimeStep As String

        ' Error Bar Presets
        Line_Style.Text = CurrentTable.ErrorBar.LineStyle
        ' The error bar values are assigned as stored, empty or not. The user point fields below
        ' are only set when non-empty.
        Line_Color.Text = CurrentTable.ErrorBar.LineColor
        Line_Weight.Text = CurrentTable.ErrorBar.LineWeight

        ' User Point 1 Presets
        If CurrentTable.UserPoint1.SheetName <> "" Then UP1_Sheet.Text = CurrentTable.UserPoint1.SheetName
        ' An empty stored value leaves the control unchanged.
        If CurrentTable.UserPoint1.Symbol <> "" Then UP1_Symbol.Text = CurrentTable.UserPoint1.Symbol
        If CurrentTable.UserPoint1.ForeColor <> "" Then UP1_ForeColor.Text = CurrentTable.UserPoint1.ForeColor
        If CurrentTable.UserPoint1.BackColor <> "" Then UP1_BackColor.Text = CurrentTable.UserPoint1.BackColor
        ' Shadow is a Boolean mapped straight onto the check box, so the indeterminate state is
        ' never set.
        If CurrentTable.UserPoint1.Shadow Then
            UP1_Shadow.CheckState = CheckState.Checked
        Else
            UP1_Shadow.CheckState = CheckState.Unchecked
        End If
        ' A size that fails IsNumericPlus falls back to 5; the integer is converted to text when
        ' assigned.
        If IsNumericPlus(CurrentTable.UserPoint1.Size) Then
            UP1_Size.Text = CurrentTable.UserPoint1.Size
        Else
            UP1_Size.Text = 5
        End If
        ' An empty description is replaced by a default label that differs only in its number for
        ' the six points.
        If CurrentTable.UserPoint1.Description <> "" Then
            UP1_Description.Text = CurrentTable.UserPoint1.Description
        Else
            UP1_Description.Text = "User Point 1"
        End If
        If CurrentTable.UserPoint1.TimeStep <> "" Then
            ' Min, Avg and Max are set by text. Any other value is taken as a wrapped index: the
            ' first three characters and the last one are dropped, and the rest becomes the
            ' selected position. A six-character value with 12 in its fourth and fifth characters
            ' selects item 12.
            Select Case CurrentTable.UserPoint1.TimeStep
                Case "Min", "Avg", "Max"
                    UP1_Timestep.Text = CurrentTable.UserPoint1.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint1.TimeStep
                    ' A value shorter than four characters makes Substring throw
                    ' ArgumentOutOfRangeException.
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    ' The string is converted to an integer implicitly. It must be a valid
                    ' position in UP1_Timestep, which this method does not fill, or the assignment
                    ' throws.
                    UP1_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

        ' User Point 2 Presets
        If CurrentTable.UserPoint2.SheetName <> "" Then UP2_Sheet.Text = CurrentTable.UserPoint2.SheetName
        ' Point 2 presets follow the rules of point 1, with the fallbacks of size 5 and the label
        ' User Point 2.
        If CurrentTable.UserPoint2.Symbol <> "" Then UP2_Symbol.Text = CurrentTable.UserPoint2.Symbol
        If CurrentTable.UserPoint2.ForeColor <> "" Then UP2_ForeColor.Text = CurrentTable.UserPoint2.ForeColor
        If CurrentTable.UserPoint2.BackColor <> "" Then UP2_BackColor.Text = CurrentTable.UserPoint2.BackColor
        If CurrentTable.UserPoint2.Shadow Then
            UP2_Shadow.CheckState = CheckState.Checked
        Else
            UP2_Shadow.CheckState = CheckState.Unchecked
        End If
        If IsNumericPlus(CurrentTable.UserPoint2.Size) Then
            UP2_Size.Text = CurrentTable.UserPoint2.Size
        Else
            UP2_Size.Text = 5
        End If
        If CurrentTable.UserPoint2.Description <> "" Then
            UP2_Description.Text = CurrentTable.UserPoint2.Description
        Else
            UP2_Description.Text = "User Point 2"
        End If
        If CurrentTable.UserPoint2.TimeStep <> "" Then
            ' The same time step parsing applies, and the index must fit UP2_Timestep's items.
            Select Case CurrentTable.UserPoint2.TimeStep
                Case "Min", "Avg", "Max"
                    UP2_Timestep.Text = CurrentTable.UserPoint2.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint2.TimeStep
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    UP2_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

        ' User Point 3 Presets
        If CurrentTable.UserPoint3.SheetName <> "" Then UP3_Sheet.Text = CurrentTable.UserPoint3.SheetName
        If CurrentTable.UserPoint3.Symbol <> "" Then UP3_Symbol.Text = CurrentTable.UserPoint3.Symbol
        If CurrentTable.UserPoint3.ForeColor <> "" Then UP3_ForeColor.Text = CurrentTable.UserPoint3.ForeColor
        ' Point 3 writes its back color into Up3_BackColor, the list filled above; the rest
        ' mirrors point 1.
        If CurrentTable.UserPoint3.BackColor <> "" Then Up3_BackColor.Text = CurrentTable.UserPoint3.BackColor
        If CurrentTable.UserPoint3.Shadow Then
            UP3_Shadow.CheckState = CheckState.Checked
        Else
            UP3_Shadow.CheckState = CheckState.Unchecked
        End If
        If IsNumericPlus(CurrentTable.UserPoint3.Size) Then
            UP3_Size.Text = CurrentTable.UserPoint3.Size
        Else
            UP3_Size.Text = 5
        End If
        If CurrentTable.UserPoint3.Description <> "" Then
            UP3_Description.Text = CurrentTable.UserPoint3.Description
        Else
            UP3_Description.Text = "User Point 3"
        End If
        If CurrentTable.UserPoint3.TimeStep <> "" Then
            ' The time step rules are those of point 1, indexing UP3_Timestep.
            Select Case CurrentTable.UserPoint3.TimeStep
                Case "Min", "Avg", "Max"
                    UP3_Timestep.Text = CurrentTable.UserPoint3.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint3.TimeStep
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    UP3_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

        ' User Point 4 Presets
        If CurrentTable.UserPoint4.SheetName <> "" Then UP4_Sheet.Text = CurrentTable.UserPoint4.SheetName
        ' Point 4 mirrors point 1, including the empty-value checks that leave controls unchanged.
        If CurrentTable.UserPoint4.Symbol <> "" Then UP4_Symbol.Text = CurrentTable.UserPoint4.Symbol
        If CurrentTable.UserPoint4.ForeColor <> "" Then UP4_ForeColor.Text = CurrentTable.UserPoint4.ForeColor
        If CurrentTable.UserPoint4.BackColor <> "" Then UP4_BackColor.Text = CurrentTable.UserPoint4.BackColor
        If CurrentTable.UserPoint4.Shadow Then
            UP4_Shadow.CheckState = CheckState.Checked
        Else
            UP4_Shadow.CheckState = CheckState.Unchecked
        End If
        If IsNumericPlus(CurrentTable.UserPoint4.Size) Then
            UP4_Size.Text = CurrentTable.UserPoint4.Size
        Else
            UP4_Size.Text = 5
        End If
        If CurrentTable.UserPoint4.Description <> "" Then
            UP4_Description.Text = CurrentTable.UserPoint4.Description
        Else
            UP4_Description.Text = "User Point 4"
        End If
        If CurrentTable.UserPoint4.TimeStep <> "" Then
            ' The time step is parsed as for point 1 and must fit UP4_Timestep.
            Select Case CurrentTable.UserPoint4.TimeStep
                Case "Min", "Avg", "Max"
                    UP4_Timestep.Text = CurrentTable.UserPoint4.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint4.TimeStep
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    UP4_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

        ' User Point 5 Presets
        If CurrentTable.UserPoint5.SheetName <> "" Then UP5_Sheet.Text = CurrentTable.UserPoint5.SheetName
        ' Point 5 mirrors point 1, with the fallback label User Point 5.
        If CurrentTable.UserPoint5.Symbol <> "" Then UP5_Symbol.Text = CurrentTable.UserPoint5.Symbol
        If CurrentTable.UserPoint5.ForeColor <> "" Then UP5_ForeColor.Text = CurrentTable.UserPoint5.ForeColor
        If CurrentTable.UserPoint5.BackColor <> "" Then UP5_BackColor.Text = CurrentTable.UserPoint5.BackColor
        If CurrentTable.UserPoint5.Shadow Then
            UP5_Shadow.CheckState = CheckState.Checked
        Else
            UP5_Shadow.CheckState = CheckState.Unchecked
        End If
        If IsNumericPlus(CurrentTable.UserPoint5.Size) Then
            UP5_Size.Text = CurrentTable.UserPoint5.Size
        Else
            UP5_Size.Text = 5
        End If
        If CurrentTable.UserPoint5.Description <> "" Then
            UP5_Description.Text = CurrentTable.UserPoint5.Description
        Else
            UP5_Description.Text = "User Point 5"
        End If
        If CurrentTable.UserPoint5.TimeStep <> "" Then
            ' The time step is parsed as for point 1 and must fit UP5_Timestep.
            Select Case CurrentTable.UserPoint5.TimeStep
                Case "Min", "Avg", "Max"
                    UP5_Timestep.Text = CurrentTable.UserPoint5.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint5.TimeStep
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    UP5_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

        ' User Point 6 Presets
        If CurrentTable.UserPoint6.SheetName <> "" Then UP6_Sheet.Text = CurrentTable.UserPoint6.SheetName
        ' Point 6 mirrors point 1, with the fallback label User Point 6.
        If CurrentTable.UserPoint6.Symbol <> "" Then UP6_Symbol.Text = CurrentTable.UserPoint6.Symbol
        If CurrentTable.UserPoint6.ForeColor <> "" Then UP6_ForeColor.Text = CurrentTable.UserPoint6.ForeColor
        If CurrentTable.UserPoint6.BackColor <> "" Then UP6_BackColor.Text = CurrentTable.UserPoint6.BackColor
        If CurrentTable.UserPoint6.Shadow Then
            UP6_Shadow.CheckState = CheckState.Checked
        Else
            UP6_Shadow.CheckState = CheckState.Unchecked
        End If
        If IsNumericPlus(CurrentTable.UserPoint6.Size) Then
            UP6_Size.Text = CurrentTable.UserPoint6.Size
        Else
            UP6_Size.Text = 5
        End If
        If CurrentTable.UserPoint6.Description <> "" Then
            UP6_Description.Text = CurrentTable.UserPoint6.Description
        Else
            UP6_Description.Text = "User Point 6"
        End If
        If CurrentTable.UserPoint6.TimeStep <> "" Then
            ' This is the last preset. The time step is parsed as for point 1 and must fit
            ' UP6_Timestep.
            Select Case CurrentTable.UserPoint6.TimeStep
                Case "Min", "Avg", "Max"
                    UP6_Timestep.Text = CurrentTable.UserPoint6.TimeStep
                Case Else
                    sTimeStep = CurrentTable.UserPoint6.TimeStep
                    sTimeStep = sTimeStep.Substring(3)
                    sTimeStep = sTimeStep.Substring(0, sTimeStep.Length - 1)
                    If Not IsInteger(sTimeStep) Then Stop
                    UP6_Timestep.SelectedIndex = sTimeStep
            End Select
        End If

    End Sub
End Class
End Namespace
