' Builds a table's column definitions from a predefined layout when the user double-clicks an
' entry in Predefined_Table_List. Each column is held as the same index across five parallel
' arrays on CurrentTable: SourceSheets, Parameters and Conditional1 to Conditional3. The handler
' first decides whether to append after the existing columns or to start again from index 1. It
' then resizes all five arrays and fills in one of sixteen column patterns, built from the
' session's data sets and, for some patterns, the entries in Limits1. Finally it blanks every
' conditional, rebuilds the three condition-limit lists from the "NodeInfo" columns and redraws
' the preview.
Namespace TARP
Partial Friend Class tarpTable_Properties
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The arrays are treated as 1-based: index 0 is never written or read here, so a table with N
    ''' columns has an upper bound of N. Every branch keeps the five arrays at the same upper bound,
    ''' because the loops at the end index all of them by the bound of Parameters.
    ''' </summary>
    Private Sub Predefined_Table_List_DoubleClick(sender As Object, e As EventArgs) Handles Predefined_Table_List.DoubleClick

        Dim FSO As New Common.FSO2

        Dim strConditional1 As String
        Dim strConditional2 As String
        Dim strConditional3 As String

        Dim blnAppend As Boolean


        Dim X As Integer
        Dim startLocation As Integer
        ' An upper bound of 0 means only the unused slot 0 exists, so there are no columns to
        ' append to and the user is not asked.
        If CurrentTable.Parameters.GetUpperBound(0) = 0 Then
            blnAppend = False
        Else
            If MsgBox("Do you wish to append to the existing columns?  No will overwrite", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                blnAppend = True
            Else
                blnAppend = False
            End If
        End If

        If blnAppend Then
            ' In append mode the new columns start right after the last existing one. For example,
            ' with an existing upper bound of 5, Case 2 and two data sets resize to 5 + 3*2 = 11
            ' and write indices 6 to 11.
            startLocation = CurrentTable.Parameters.GetUpperBound(0)
        Else
            ' Starting at 0 means writing begins at index 1. The ReDim Preserve below then sets
            ' the size to exactly the new layout, so a longer old table is cut short, and each new
            ' index from 1 to the new bound is written over.
            startLocation = 0
        End If

        ' SelectedIndex is 0-based, so adding 1 maps the list rows to cases 1 to 16. With no
        ' selection (-1) or a row past 16, no case matches and the arrays keep their size and
        ' values. The conditional clearing and preview refresh below still run.
        Select Case Predefined_Table_List.SelectedIndex + 1
                'Add standard statistics display
            Case 1
                ' Four columns per data set (SS, Min, Avg, Max). With three data sets and no
                ' append, the new upper bound is 0 + 4*3 = 12.
                ReDim Preserve CurrentTable.Parameters(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 4 * tarpSession.tarpDataSets.Count)


                ' Columns are grouped sheet by sheet: data set X owns indices X*4+1 to X*4+4 past
                ' startLocation. For example, with two data sets, set 0 fills 1 to 4 and set 1
                ' fills 5 to 8.
                For X = 0 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(X * 4 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 4 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 4 + 3 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 4 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(X * 4 + 1 + startLocation) = "SS"
                    CurrentTable.Parameters(X * 4 + 2 + startLocation) = "Min"
                    CurrentTable.Parameters(X * 4 + 3 + startLocation) = "Avg"
                    CurrentTable.Parameters(X * 4 + 4 + startLocation) = "Max"

                Next
                ' In the shown cases, SheetsOnTop is True where columns are grouped per sheet
                ' (cases 1-3 and 13-16) and False where they are grouped by statistic or by
                ' difference (cases 4-12).
                CurrentTable.SheetsOnTop = True
            Case 2
                ' Same per-sheet grouping as Case 1 without the SS column, so each set takes three
                ' slots: X*3+1 to X*3+3.
                ReDim Preserve CurrentTable.Parameters(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 3 * tarpSession.tarpDataSets.Count)

                For X = 0 To tarpSession.tarpDataSets.Count - 1

                    CurrentTable.SourceSheets(X * 3 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 3 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 3 + 3 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(X * 3 + 1 + startLocation) = "Min"
                    CurrentTable.Parameters(X * 3 + 2 + startLocation) = "Avg"
                    CurrentTable.Parameters(X * 3 + 3 + startLocation) = "Max"

                Next
                CurrentTable.SheetsOnTop = True
            Case 3

                ' Per-sheet Min/Max pairs; data set X takes X*2+1 and X*2+2.
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count)

                For X = 0 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(X * 2 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 2 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(X * 2 + 1 + startLocation) = "Min"
                    CurrentTable.Parameters(X * 2 + 2 + startLocation) = "Max"

                Next
                CurrentTable.SheetsOnTop = True
            Case 4

                ' Same four statistics as Case 1, but grouped by statistic. Block k (0 = SS … 3 =
                ' Max) holds one column per data set at k*Count + X + 1. With three sets: SS at
                ' 1-3, Min at 4-6, Avg at 7-9, Max at 10-12.
                ReDim Preserve CurrentTable.Parameters(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 4 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 4 * tarpSession.tarpDataSets.Count)

                For X = 0 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(2 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(3 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "SS"
                    CurrentTable.Parameters(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Min"
                    CurrentTable.Parameters(2 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Avg"
                    CurrentTable.Parameters(3 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Max"

                Next
                CurrentTable.SheetsOnTop = False
            Case 5
                ' Statistic-grouped like Case 4 without SS. With three sets: Min at 1-3, Avg at
                ' 4-6, Max at 7-9.
                ReDim Preserve CurrentTable.Parameters(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 3 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 3 * tarpSession.tarpDataSets.Count)

                For X = 0 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(2 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Min"
                    CurrentTable.Parameters(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Avg"
                    CurrentTable.Parameters(2 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Max"

                Next
                CurrentTable.SheetsOnTop = False

            Case 6
                ' Statistic-grouped Min then Max. With three sets: Min at 1-3, Max at 4-6.
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count)

                For X = 0 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                    CurrentTable.Parameters(0 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Min"
                    CurrentTable.Parameters(1 * tarpSession.tarpDataSets.Count + X + 1 + startLocation) = "Max"

                Next
                CurrentTable.SheetsOnTop = False
            Case 7
                'Add a column for each data set's min values along with the difference compared to the first column
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' The upper bound is 2*Count - 1 past startLocation: one column for the first data
                ' set, plus a value column and a difference column for each other set. With three
                ' sets it is 5.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                ' No loop has run yet in this call, so X still holds its default 0 and this column
                ' belongs to the first data set. That set gets no difference column, since the
                ' other sets are compared against it.
                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Min"

                ' Value columns fill 1+X (indices 2 to Count). Difference columns follow them as
                ' one block at X+Count. With three sets: values at 1, 2, 3 and differences at 4
                ' (set 1) and 5 (set 2).
                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(1 + X + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    ' A difference column's sheet entry is the text "sheet - firstSheet" rather
                    ' than a real sheet name, and its parameter is the paired text "Min - Min".
                    CurrentTable.SourceSheets(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(1 + X + startLocation) = "Min"
                    CurrentTable.Parameters(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = "Min - Min"


                Next
                CurrentTable.SheetsOnTop = False
            Case 8
                'Add a column for each data set's avg values along with the difference compared to the first column
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' Same layout as Case 7, using Avg values and "Avg - Avg" differences.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Avg"

                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(1 + X + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    ' Value columns take indices 2 to Count, and the difference block starts at
                    ' Count+1, keyed to X in the same way as Case 7.
                    CurrentTable.SourceSheets(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(1 + X + startLocation) = "Avg"
                    CurrentTable.Parameters(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = "Avg - Avg"


                Next
                CurrentTable.SheetsOnTop = False
            Case 9
                'Add a column for each data set's max values along with the difference compared to the first column
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' Same layout as Case 7, using Max values and "Max - Max" differences.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Max"

                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(1 + X + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(1 + X + startLocation) = "Max"
                    CurrentTable.Parameters(1 + X + (tarpSession.tarpDataSets.Count - 1) + startLocation) = "Max - Max"


                Next
                CurrentTable.SheetsOnTop = False
            Case 10
                'Add a column for each data set's mmin values along with the difference compared to the first column without interspersed 
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' Same size as Case 7, but each later data set's value column is placed right
                ' before its own difference column instead of all differences coming last.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                ' X is still 0 here, so index 1 is the first data set's value column with nothing
                ' to compare against.
                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Min"

                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    ' Set X takes X*2 (value) and X*2+1 (difference). With three sets: 1 = first
                    ' set, 2-3 = set 1, 4-5 = set 2, which ends exactly at the upper bound 2*3-1 =
                    ' 5.
                    CurrentTable.SourceSheets(X * 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 2 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(X * 2 + startLocation) = "Min"
                    CurrentTable.Parameters(X * 2 + 1 + startLocation) = "Min - Min"


                Next
                CurrentTable.SheetsOnTop = False

            Case 11
                'Add a column for each data set's avg values along with the difference compared to the first column without interspersed 
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' Same interleaved layout as Case 10, using Avg values and "Avg - Avg"
                ' differences.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Avg"

                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(X * 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 2 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(X * 2 + startLocation) = "Avg"
                    CurrentTable.Parameters(X * 2 + 1 + startLocation) = "Avg - Avg"


                Next
                CurrentTable.SheetsOnTop = False
            Case 12
                'Add a column for each data set's max values along with the difference compared to the first column without interspersed 
                ReDim Preserve CurrentTable.Parameters(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ' Same interleaved layout as Case 10, using Max values and "Max - Max"
                ' differences.
                ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional1(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional2(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)
                ReDim Preserve CurrentTable.Conditional3(startLocation + 2 * tarpSession.tarpDataSets.Count - 1)

                CurrentTable.SourceSheets(1 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                CurrentTable.Parameters(1 + startLocation) = "Max"

                For X = 1 To tarpSession.tarpDataSets.Count - 1
                    CurrentTable.SourceSheets(X * 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                    CurrentTable.SourceSheets(X * 2 + 1 + startLocation) = tarpSession.tarpDataSets(X).SheetName & " - " & tarpSession.tarpDataSets(0).SheetName

                    CurrentTable.Parameters(X * 2 + startLocation) = "Max"
                    CurrentTable.Parameters(X * 2 + 1 + startLocation) = "Max - Max"


                Next
                CurrentTable.SheetsOnTop = False
            Case 13
                'Add the first two defined limits to the table
                If Limits1.Items.Count < 2 Then
                    ' This check comes before any resize, so the table stays unchanged. The Exit
                    ' Sub also skips the conditional reset and preview refresh below.
                    MsgBox("Not enough limits have been defined to add this table style")
                    Exit Sub
                Else
                    ' Two limit columns first, then a Min/Max pair per data set. With two sets the
                    ' upper bound is 2 + 2*2 = 6.
                    ReDim Preserve CurrentTable.Parameters(startLocation + 2 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional1(startLocation + 2 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional2(startLocation + 2 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional3(startLocation + 2 + 2 * tarpSession.tarpDataSets.Count)

                    ' Limit columns use the sheet name "NodeInfo" and store the Limits1 entry's
                    ' text as the parameter. These are the only columns the loop at the end copies
                    ' into the condition-limit lists.
                    CurrentTable.SourceSheets(1 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(1 + startLocation) = Limits1.Items(0).ToString

                    CurrentTable.SourceSheets(2 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(2 + startLocation) = Limits1.Items(1).ToString

                    For X = 0 To tarpSession.tarpDataSets.Count - 1

                        ' The +2 shifts each data set's pair past the two limit columns. With two
                        ' sets: set 0 at 3-4 and set 1 at 5-6.
                        CurrentTable.SourceSheets(X * 2 + 1 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 2 + 2 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                        CurrentTable.Parameters(X * 2 + 1 + 2 + startLocation) = "Min"
                        CurrentTable.Parameters(X * 2 + 2 + 2 + startLocation) = "Max"
                    Next
                    CurrentTable.SheetsOnTop = True
                End If
            Case 14
                'Add the first two defined limits to the table with standard stats
                If Limits1.Items.Count < 2 Then
                    MsgBox("Not enough limits have been defined to add this table style")
                    Exit Sub
                Else
                    ' Two limit columns, then three stats per data set. With two sets the upper
                    ' bound is 2 + 3*2 = 8.
                    ReDim Preserve CurrentTable.Parameters(startLocation + 2 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.SourceSheets(startLocation + 2 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional1(startLocation + 2 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional2(startLocation + 2 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional3(startLocation + 2 + 3 * tarpSession.tarpDataSets.Count)

                    CurrentTable.SourceSheets(1 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(1 + startLocation) = Limits1.Items(0).ToString

                    CurrentTable.SourceSheets(2 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(2 + startLocation) = Limits1.Items(1).ToString

                    For X = 0 To tarpSession.tarpDataSets.Count - 1

                        ' Set X takes X*3+3 to X*3+5, after the two limit columns.
                        CurrentTable.SourceSheets(X * 3 + 1 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 3 + 2 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 3 + 3 + 2 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                        CurrentTable.Parameters(X * 3 + 1 + 2 + startLocation) = "Min"
                        CurrentTable.Parameters(X * 3 + 2 + 2 + startLocation) = "Avg"
                        CurrentTable.Parameters(X * 3 + 3 + 2 + startLocation) = "Max"
                    Next
                    CurrentTable.SheetsOnTop = True
                End If
            Case 15
                'Add the first four defined limits to the table
                If Limits1.Items.Count < 4 Then
                    MsgBox("Not enough limits have been defined to add this table style")
                    Exit Sub
                Else
                    ' Needs four limits: columns 1-4 are the first four Limits1 entries, then a
                    ' Min/Max pair per set from index 5.
                    ReDim Preserve CurrentTable.Parameters(startLocation + 4 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.SourceSheets(startLocation + 4 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional1(startLocation + 4 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional2(startLocation + 4 + 2 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional3(startLocation + 4 + 2 * tarpSession.tarpDataSets.Count)


                    CurrentTable.SourceSheets(1 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(1 + startLocation) = Limits1.Items(0).ToString

                    CurrentTable.SourceSheets(2 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(2 + startLocation) = Limits1.Items(1).ToString

                    CurrentTable.SourceSheets(3 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(3 + startLocation) = Limits1.Items(2).ToString

                    CurrentTable.SourceSheets(4 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(4 + startLocation) = Limits1.Items(3).ToString

                    For X = 0 To tarpSession.tarpDataSets.Count - 1

                        ' The +4 shifts each pair past the four limit columns. With two sets: set
                        ' 0 at 5-6 and set 1 at 7-8.
                        CurrentTable.SourceSheets(X * 2 + 1 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 2 + 2 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                        CurrentTable.Parameters(X * 2 + 1 + 4 + startLocation) = "Min"
                        CurrentTable.Parameters(X * 2 + 2 + 4 + startLocation) = "Max"
                    Next
                    CurrentTable.SheetsOnTop = True
                End If
            Case 16
                'Add the first four defined limits to the table wiith stats
                If Limits1.Items.Count < 4 Then
                    MsgBox("Not enough limits have been defined to add this table style")
                    Exit Sub
                Else
                    ' Four limit columns, then Min/Avg/Max per set. With two sets the upper bound
                    ' is 4 + 3*2 = 10.
                    ReDim Preserve CurrentTable.Parameters(startLocation + 4 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.SourceSheets(startLocation + 4 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional1(startLocation + 4 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional2(startLocation + 4 + 3 * tarpSession.tarpDataSets.Count)
                    ReDim Preserve CurrentTable.Conditional3(startLocation + 4 + 3 * tarpSession.tarpDataSets.Count)

                    CurrentTable.SourceSheets(1 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(1 + startLocation) = Limits1.Items(0).ToString

                    CurrentTable.SourceSheets(2 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(2 + startLocation) = Limits1.Items(1).ToString

                    CurrentTable.SourceSheets(3 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(3 + startLocation) = Limits1.Items(2).ToString

                    CurrentTable.SourceSheets(4 + startLocation) = "NodeInfo"
                    CurrentTable.Parameters(4 + startLocation) = Limits1.Items(3).ToString

                    For X = 0 To tarpSession.tarpDataSets.Count - 1

                        ' Set X takes X*3+5 to X*3+7, after the four limit columns.
                        CurrentTable.SourceSheets(X * 3 + 1 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 3 + 2 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName
                        CurrentTable.SourceSheets(X * 3 + 3 + 4 + startLocation) = tarpSession.tarpDataSets(X).SheetName

                        CurrentTable.Parameters(X * 3 + 1 + 4 + startLocation) = "Min"
                        CurrentTable.Parameters(X * 3 + 2 + 4 + startLocation) = "Avg"
                        CurrentTable.Parameters(X * 3 + 3 + 4 + startLocation) = "Max"
                    Next
                    CurrentTable.SheetsOnTop = True
                End If
        End Select

        'Fix the conditionals
        For X = 1 To CurrentTable.Parameters.GetUpperBound(0)
            ' Every conditional from index 1 up to the new bound is blanked, including those on
            ' columns kept in append mode, because the limit lists they could refer to are rebuilt
            ' below.
            CurrentTable.Conditional1(X) = ""
            CurrentTable.Conditional2(X) = ""
            CurrentTable.Conditional3(X) = ""
        Next

        ' The three combo lists are cleared first so they end up holding only the limits present
        ' in the table now, not ones left from earlier picks.
        Condition1_Limit.Items.Clear()
        Condition2_Limit.Items.Clear()
        Condition3_Limit.Items.Clear()

        For X = 1 To CurrentTable.Parameters.GetUpperBound(0)

            ' Only limit columns ("NodeInfo" with a parameter set) are offered as condition
            ' limits. If the same limit style is appended twice, its limits are added to each list
            ' twice.
            If CurrentTable.SourceSheets(X) = "NodeInfo" And Not IsNothing(CurrentTable.Parameters(X)) Then
                Condition1_Limit.Items.Add(CurrentTable.Parameters(X))
                Condition2_Limit.Items.Add(CurrentTable.Parameters(X))
                Condition3_Limit.Items.Add(CurrentTable.Parameters(X))
            End If
        Next

        ' The preview is redrawn from the updated arrays. This is reached for every outcome except
        ' the not-enough-limits exits.
        DisplayTablePreview()

    End Sub
End Class
End Namespace
