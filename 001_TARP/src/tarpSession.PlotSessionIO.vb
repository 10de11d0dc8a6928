' Builds the chart style lookup tables and saves and restores one plot's settings as lines of a
' text session file. The constructor fills the style tables through MakeXLMnemonics, cuts the
' series and event arrays down to a single unused slot at index 0, and sets default axis ranges.
' WriteToSession writes a "[Plot]" header and then Key=Value lines: title, sheet, the three axes,
' each series with its Line and Marker lines, and each event with its EventLine line. It ends the
' section with a blank line. ReadFromSession reads those Key=Value lines until end of file or a
' line without "=", so the caller must already have read past the header. Line, Marker and
' EventLine apply to whichever Series or Event was read last.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


    Partial Public Class tarpPlotCollection
        Inherits CollectionBase

        Partial Public Class tarpPlot

            ''' <summary>
            ''' Each axis is written and read as a comma list of minimum, maximum, major division,
            ''' minor division and units; the constructor sets ranges and divisions but gives no
            ''' Units value.
            ''' </summary>
            Public XAxis As New tarpAxis 'X Axis
            Public YAxisPrimary As New tarpAxis 'Y Axis for the primary series
            Public YAxisSecondary As New tarpAxis 'Y Axis for secondary series
            ''' <summary>
            ''' Turns on the progress message boxes in WriteToSession and ReadFromSession. This
            ''' field is still False while the constructor runs, so the constructor's own messages
            ''' test tarpPreference.DebugPlot instead.
            ''' </summary>
            Public DebugPlot As Boolean = False

            ''' <summary>
            ''' Fills four two-column lookup tables, with a display name in column 0 and its numeric
            ''' code as a string in column 1: 41 colors, 8 line types, 11 marker symbols and 4
            ''' weights. Each ReDim discards earlier contents, so calling this again rebuilds the
            ''' tables from scratch. After filling, each table is passed to QuickSort with bounds
            ''' that cover every row.
            ''' </summary>
            Sub MakeXLMnemonics()
                ReDim xlLineTypes(7, 1)
                ReDim xlColors(40, 1)
                ReDim xlWeights(3, 1)
                ReDim xlSymbols(10, 1)

                'Colors
                xlColors(0, 0) = "Black" : xlColors(0, 1) = "1"
                ' Codes run 1 to 16 and then 33 to 56 with 48 absent, so a row's index is not its
                ' code.
                xlColors(1, 0) = "White" : xlColors(1, 1) = "2"
                xlColors(2, 0) = "Red" : xlColors(2, 1) = "3"
                xlColors(3, 0) = "Bright Green" : xlColors(3, 1) = "4"
                xlColors(4, 0) = "Blue" : xlColors(4, 1) = "5"
                xlColors(5, 0) = "Yellow" : xlColors(5, 1) = "6"
                xlColors(6, 0) = "Pink" : xlColors(6, 1) = "7"
                xlColors(7, 0) = "Turquoise" : xlColors(7, 1) = "8"
                xlColors(8, 0) = "Dark Red" : xlColors(8, 1) = "9"
                xlColors(9, 0) = "Green" : xlColors(9, 1) = "10"
                xlColors(10, 0) = "Dark Blue" : xlColors(10, 1) = "11"
                xlColors(11, 0) = "Dark Yellow" : xlColors(11, 1) = "12"
                xlColors(12, 0) = "Violet" : xlColors(12, 1) = "13"
                xlColors(13, 0) = "Teal" : xlColors(13, 1) = "14"
                xlColors(14, 0) = "Gray 25" : xlColors(14, 1) = "15"
                xlColors(15, 0) = "Gray 50" : xlColors(15, 1) = "16"
                xlColors(16, 0) = "Sky Blue" : xlColors(16, 1) = "33"
                xlColors(17, 0) = "Light Turquoise" : xlColors(17, 1) = "34"
                xlColors(18, 0) = "Light Green" : xlColors(18, 1) = "35"
                xlColors(19, 0) = "Light Yellow" : xlColors(19, 1) = "36"
                xlColors(20, 0) = "Pale Blue" : xlColors(20, 1) = "37"
                xlColors(21, 0) = "Rose" : xlColors(21, 1) = "38"
                xlColors(22, 0) = "Lavender" : xlColors(22, 1) = "39"
                xlColors(23, 0) = "Tan" : xlColors(23, 1) = "40"
                xlColors(24, 0) = "Light Blue" : xlColors(24, 1) = "41"
                xlColors(25, 0) = "Aqua" : xlColors(25, 1) = "42"
                xlColors(26, 0) = "Lime" : xlColors(26, 1) = "43"
                xlColors(27, 0) = "Gold" : xlColors(27, 1) = "44"
                xlColors(28, 0) = "Light Orange" : xlColors(28, 1) = "45"
                xlColors(29, 0) = "Orange" : xlColors(29, 1) = "46"
                xlColors(30, 0) = "Blue Gray" : xlColors(30, 1) = "47"
                xlColors(31, 0) = "Dark Teal" : xlColors(31, 1) = "49"
                xlColors(32, 0) = "Sea Green" : xlColors(32, 1) = "50"
                xlColors(33, 0) = "Dark Green" : xlColors(33, 1) = "51"
                xlColors(34, 0) = "Olive Green" : xlColors(34, 1) = "52"
                xlColors(35, 0) = "Brown" : xlColors(35, 1) = "53"
                xlColors(36, 0) = "Plum" : xlColors(36, 1) = "54"
                xlColors(37, 0) = "Indigo" : xlColors(37, 1) = "55"
                xlColors(38, 0) = "Gray 80" : xlColors(38, 1) = "56"
                xlColors(39, 0) = "None" : xlColors(39, 1) = "-4142"
                xlColors(40, 0) = "Default" : xlColors(40, 1) = "-4105"

                'Big puzzle~~because each name has to go with it's corresponding code.  Name has to be alphabetically sorted for 
                'consistency with the rest of the program, but can't do that until code has been flipped.  This sort goes name by name
                'Oy vey.
                QuickSort(xlColors, 0, 40, True, CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

                ' The codes written here for the first five rows are overwritten just below; only
                ' Med, High and Low Density keep the codes 6, 7 and 8.
                xlLineTypes(0, 0) = "Solid" : xlLineTypes(0, 1) = "1"
                xlLineTypes(1, 0) = "Dashed" : xlLineTypes(1, 1) = "2"
                xlLineTypes(2, 0) = "Dotted" : xlLineTypes(2, 1) = "3"
                xlLineTypes(3, 0) = "Dash-Dot" : xlLineTypes(3, 1) = "4"
                xlLineTypes(4, 0) = "Dash-Dot-Dot" : xlLineTypes(4, 1) = "5"
                xlLineTypes(5, 0) = "Med Density" : xlLineTypes(5, 1) = "6"
                xlLineTypes(6, 0) = "High Density" : xlLineTypes(6, 1) = "7"
                xlLineTypes(7, 0) = "Low Density" : xlLineTypes(7, 1) = "8"

                ' Rows 0 to 4 take their codes from the Excel XlLineStyle enumeration, stored as
                ' the enumeration's integer value in text form.
                xlLineTypes(0, 1) = CInt(Excel.XlLineStyle.xlContinuous).ToString
                xlLineTypes(1, 1) = CInt(Excel.XlLineStyle.xlDash).ToString
                xlLineTypes(2, 1) = CInt(Excel.XlLineStyle.xlDot).ToString
                xlLineTypes(3, 1) = CInt(Excel.XlLineStyle.xlDashDot).ToString
                xlLineTypes(4, 1) = CInt(Excel.XlLineStyle.xlDashDotDot).ToString
                xlLineTypes(5, 1) = "6"
                xlLineTypes(6, 1) = "7"
                xlLineTypes(7, 1) = "8"

                ' Sorting has to come after the overwrites above, because those assign by row
                ' index and would pair codes with the wrong names once rows had moved.
                QuickSort(xlLineTypes, 0, 7, True, CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

                xlSymbols(0, 0) = "Square" : xlSymbols(0, 1) = "1"
                xlSymbols(1, 0) = "Diamond" : xlSymbols(1, 1) = "2"
                xlSymbols(2, 0) = "Triangle" : xlSymbols(2, 1) = "3"
                xlSymbols(3, 0) = "X" : xlSymbols(3, 1) = "4"
                xlSymbols(4, 0) = "Star" : xlSymbols(4, 1) = "5"
                xlSymbols(5, 0) = "Dot" : xlSymbols(5, 1) = "6"
                xlSymbols(6, 0) = "Dash" : xlSymbols(6, 1) = "7"
                xlSymbols(7, 0) = "Circle" : xlSymbols(7, 1) = "8"
                xlSymbols(8, 0) = "Plus" : xlSymbols(8, 1) = "9"
                xlSymbols(9, 0) = "None" : xlSymbols(9, 1) = "10"
                xlSymbols(10, 0) = "Default" : xlSymbols(10, 1) = "11"

                ' As with the line types, the symbol codes are replaced by enumeration values
                ' before sorting; the Dash and None rows take theirs from XlLineStyle rather than
                ' XlMarkerStyle.
                xlSymbols(0, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleSquare).ToString
                xlSymbols(1, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleDiamond).ToString
                xlSymbols(2, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleTriangle).ToString
                xlSymbols(3, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleX).ToString
                xlSymbols(4, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleStar).ToString
                xlSymbols(5, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleDot).ToString
                xlSymbols(6, 1) = CInt(Excel.XlLineStyle.xlDash).ToString
                xlSymbols(7, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleCircle).ToString
                xlSymbols(8, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStylePlus).ToString
                xlSymbols(9, 1) = CInt(Excel.XlLineStyle.xlLineStyleNone).ToString
                xlSymbols(10, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleAutomatic).ToString

                QuickSort(xlSymbols, 0, 10, True, CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

                ' Weights keep the plain codes 1 to 4; no enumeration values replace them.
                xlWeights(0, 0) = "Hairline" : xlWeights(0, 1) = "1"
                xlWeights(1, 0) = "Thin" : xlWeights(1, 1) = "2"
                xlWeights(2, 0) = "Medium" : xlWeights(2, 1) = "3"
                xlWeights(3, 0) = "Thick" : xlWeights(3, 1) = "4"

                QuickSort(xlWeights, 0, 3, True, CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

            End Sub

            ''' <summary>
            ''' Appends one plot section to an open writer and leaves the writer open for the
            ''' caller. Keys match the Case labels in ReadFromSession, so the same text reads back.
            ''' The label flag is written under the spelling UseDescriptionsAsLables, and the reader
            ''' accepts that spelling as well as the corrected one.
            ''' </summary>
            Sub WriteToSession(ByRef SessionFile As StreamWriter)
                Dim msg As String
                Dim i As Integer

                ' The timestamped message is shown only when DebugPlot is set and has no other
                ' effect.
                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Writing Plot to Session"
                If Me.DebugPlot = True Then
                    MsgBox(msg)
                End If

                With SessionFile
                    .WriteLine("[Plot]")
                    .WriteLine("  Title=" & Me.Title)
                    .WriteLine("  SheetName=" & Me.SheetName)
                    ' CBool(...).ToString() yields "True" or "False", and the reader sets the flag
                    ' only on the exact text "True".
                    .WriteLine("  UseDescriptionsAsLables=" & CBool(Me.UseDescriptionsAsLabels).ToString())
                    ' Fields are comma-separated in the order the reader assigns them: minimum,
                    ' maximum, major division, minor division, units.
                    .WriteLine("  X Axis=" _
                        & Me.XAxis.Minimum.ToString & "," _
                        & Me.XAxis.Maximum.ToString & "," _
                        & Me.XAxis.MajorDivision.ToString & "," _
                        & Me.XAxis.MinorDivision.ToString & "," _
                        & Me.XAxis.Units)
                    .WriteLine("  Y Axis Pri=" _
                        & Me.YAxisPrimary.Minimum.ToString & "," _
                        & Me.YAxisPrimary.Maximum.ToString & "," _
                        & Me.YAxisPrimary.MajorDivision.ToString & "," _
                        & Me.YAxisPrimary.MinorDivision.ToString & "," _
                        & Me.YAxisPrimary.Units)
                    .WriteLine("  Y Axis Sec=" _
                        & Me.YAxisSecondary.Minimum.ToString & "," _
                        & Me.YAxisSecondary.Maximum.ToString & "," _
                        & Me.YAxisSecondary.MajorDivision.ToString & "," _
                        & Me.YAxisSecondary.MinorDivision.ToString & "," _
                        & Me.YAxisSecondary.Units)

                    ' Index 0 of SeriesData is never written, because the constructor and reader
                    ' keep it as an unused slot and put real series from 1 onward; with only that
                    ' slot, UBound is 0 and the loop does nothing.
                    For i = 1 To UBound(Me.SeriesData)
                        With Me.SeriesData(i)
                            ' The series format is sheet/node/Pri or Sec/label/Show or Hide, and
                            ' the reader recognises this form by its trailing /Show or /Hide. Any
                            ' nonzero DontShowInLegend writes Hide.
                            SessionFile.WriteLine("  Series=" _
                                & .SourceSheetName & "/" _
                                & .NodeNo & "/" _
                                & IIf(.PrimaryAxis, "Pri", "Sec") & "/" _
                                & .LabelText & "/" _
                                & IIf(.DontShowInLegend = 0, "Show", "Hide"))
                            SessionFile.WriteLine("    Line=" _
                                & .Color & "," _
                                & .Linetype & "," _
                                & .Weight)
                            ' Marker fields in order are type, fore color, back color, size,
                            ' frequency, and Shadow or NoShadow. Size and frequency are read back
                            ' with CByte, so they must fit 0 to 255.
                            SessionFile.WriteLine("    Marker=" _
                                & .MarkerType & "," _
                                & .MarkerForeColor & "," _
                                & .MarkerBackColor & "," _
                                & .MarkerSize.ToString() & "," _
                                & .MarkerFrequency.ToString() & "," _
                                & IIf(.MarkerShadow = True, "Shadow", "NoShadow"))
                        End With
                    Next i

                    ' Events use the same 1-based layout as series and write only label, node and
                    ' a line style.
                    For i = 1 To UBound(Me.EventData)
                        With Me.EventData(i)
                            SessionFile.WriteLine("  Event=" _
                                & .LabelText & "/" _
                                & .NodeNo)
                            SessionFile.WriteLine("    EventLine=" _
                                & .Color & "," _
                                & .Linetype & "," _
                                & .Weight)
                        End With
                    Next i
                    ' This blank line has no "=", which is how ReadFromSession knows the plot
                    ' section has ended.
                    .WriteLine("")
                End With

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Plot written to Session"
                If Me.DebugPlot = True Then
                    MsgBox(msg)
                End If

            End Sub

            ''' <summary>
            ''' Reads Key=Value lines for one plot from the reader's current position. The "[Plot]"
            ''' header has no "=" and would end the loop at once, so it must be consumed before this
            ''' call. Reading stops at end of file or at the first line without "=", and that line
            ''' is consumed too.
            ''' </summary>
            Sub ReadFromSession(ByRef SessionFile As StreamReaderPlus)

                ' Any conversion or index error jumps to ErrHandler, which reports it and leaves
                ' the method; settings read before the failing line stay applied.
                On Error GoTo ErrHandler

                Dim Line As String
                Dim msg As String
                Dim Parameter As String
                Dim pData As String
                Dim nItems As Integer
                Dim Items() As String
                Dim i, ctr, P As Integer


                msg = Now & ": Reading Plot from Session"
                If Me.DebugPlot = True Then
                    MsgBox(msg)
                End If

                ctr = 0
                ' Resets SeriesData to just the unused slot 0, so series from an earlier read are
                ' discarded. ctr then counts the series read and points at the one that Line and
                ' Marker apply to.
                ReDim Me.SeriesData(ctr)
                Do
                    Line = SessionFile.ReadLine()
                    If IsNothing(Line) = True Then Exit Do
                    If Line.IndexOf("=") = -1 Then Exit Do 'We are outside the Plot section
                    ' Only the first "=" splits the line, so a value may itself contain "="; for
                    ' example "  Title=A=B" gives parameter Title and value A=B.
                    Parameter = Line.Substring(0, Line.IndexOf("=")).Trim
                    If Line.Substring(Line.IndexOf("=") + 1).Trim = "" Then
                        pData = ""
                    Else
                        pData = Line.Substring(Line.IndexOf("=") + 1).Trim
                    End If
                    pData = pData.Replace("SINDA85", "C&R_OUT") 'Get rid of the old SINDA 85 code.

                    ' Keys are compared after trimming, so the indentation written by
                    ' WriteToSession does not matter.
                    Select Case Parameter
                        Case "Title"
                            Me.Title = pData
                        Case "SheetName"
                            Me.SheetName = pData
                        Case "UseDescriptionsAsLables" 'Here for legacy sessions
                            ' Only the exact text True sets 1; anything else, including an empty
                            ' value, sets 0.
                            Me.UseDescriptionsAsLabels = IIf(pData = "True", 1, 0)
                        Case "UseDescriptionsAsLabels"
                            Me.UseDescriptionsAsLabels = IIf(pData = "True", 1, 0)

                        Case "X Axis"
                            ' Fields are applied in order only as far as they are present, so a
                            ' short list keeps the remaining axis values as they were; for example
                            ' "0,50" changes only Minimum and Maximum. A non-numeric field makes
                            ' CSng fail and ends the read through ErrHandler.
                            Items = ParseString(pData, ",", nItems, True)
                            With Me.XAxis
                                If nItems > 0 Then .Minimum = CSng(Items(0))
                                If nItems > 1 Then .Maximum = CSng(Items(1))
                                If nItems > 2 Then .MajorDivision = CSng(Items(2))
                                If nItems > 3 Then .MinorDivision = CSng(Items(3))
                                If nItems > 4 Then .Units = Items(4)
                            End With

                        ' Same layout and partial-update rule as X Axis; the secondary axis below
                        ' follows it too.
                        Case "Y Axis Pri"
                            Items = ParseString(pData, ",", nItems, True)
                            With Me.YAxisPrimary
                                If nItems > 0 Then .Minimum = CSng(Items(0))
                                If nItems > 1 Then .Maximum = CSng(Items(1))
                                If nItems > 2 Then .MajorDivision = CSng(Items(2))
                                If nItems > 3 Then .MinorDivision = CSng(Items(3))
                                If nItems > 4 Then .Units = Items(4)
                            End With

                        Case "Y Axis Sec"
                            Items = ParseString(pData, ",", nItems, True)
                            With Me.YAxisSecondary
                                If nItems > 0 Then .Minimum = CSng(Items(0))
                                If nItems > 1 Then .Maximum = CSng(Items(1))
                                If nItems > 2 Then .MajorDivision = CSng(Items(2))
                                If nItems > 3 Then .MinorDivision = CSng(Items(3))
                                If nItems > 4 Then .Units = Items(4)
                            End With

                        Case "Series"
                            ' Each Series line grows the array by one and starts a fresh series
                            ' object, which the following Line and Marker lines then fill.
                            ctr = ctr + 1

                            ReDim Preserve Me.SeriesData(ctr)
                            Me.SeriesData(ctr) = New tarpPlotSeries()

                            If pData.IndexOf("/") = -1 Then
                                'If no slash is found, assume that we are working with a 
                                'legacy session and that the numbers are comma-delimited
                                Items = ParseString(pData, ",", nItems, True)
                            Else
                                Items = ParseString(pData, "/", nItems, True)
                            End If

                            With Me.SeriesData(ctr)
                                ' These assignments cover short lists. With five or more fields,
                                ' the block below reassigns everything from both ends of the list,
                                ' so a node number that itself contains "/" is kept whole.
                                If nItems > 0 Then
                                    .SourceSheetName = Items(0)
                                End If
                                If nItems > 1 Then
                                    .NodeNo = Items(1)
                                End If
                                If nItems > 2 Then
                                    ' Any value other than Sec, including Pri or an unexpected
                                    ' word, selects the primary axis.
                                    .PrimaryAxis = IIf(Items(2) = "Sec", False, True)
                                End If
                                If nItems > 3 Then
                                    .LabelText = Items(3)
                                End If
                                If nItems > 4 Then
                                    ' A trailing Show or Hide marks the newer form. For example,
                                    ' "S1/A/B/Sec/Temp/Hide" splits into 6 items, giving
                                    ' DontShowInLegend 1, LabelText Temp, PrimaryAxis False, and
                                    ' NodeNo rebuilt as A/B from items 1 and 2.
                                    If pData Like "*/Show" Or pData Like "*/Hide" Then
                                        'Effective with Release 5, the format is SheetName/NodeNo/Pri / Sec/LabelText/DontShowInLegend
                                        'This block is for Release 5 files and higher.
                                        .SourceSheetName = Items(0)
                                        .DontShowInLegend = IIf(Items(nItems - 1) = "Show", 0, 1)
                                        .LabelText = Items(nItems - 2)
                                        .PrimaryAxis = IIf(Items(nItems - 3) = "Sec", False, True)
                                        .NodeNo = Items(1)
                                        ' When the node has no slash the range is empty; five
                                        ' items give 2 To 1 and NodeNo stays as item 1.
                                        For i = 2 To nItems - 4
                                            .NodeNo = .NodeNo & "/" & Items(i)
                                        Next i
                                    Else
                                        'Effective with Release 5, the format is SheetName/NodeNo/Pri / Sec/LabelText/DontShowInLegend
                                        'This block is for Release 4 files and earlier.
                                        .SourceSheetName = Items(0)
                                        ' Older form without the show flag, reached only with five
                                        ' or more items. For example, "S1/A/B/Pri/Temp" gives
                                        ' LabelText Temp, PrimaryAxis True and NodeNo A/B. With
                                        ' exactly four items this block is skipped and the
                                        ' assignments above stand.
                                        .LabelText = Items(nItems - 1)
                                        .PrimaryAxis = IIf(Items(nItems - 2) = "Sec", False, True)
                                        .NodeNo = Items(1)
                                        For i = 2 To nItems - 3
                                            .NodeNo = .NodeNo & "/" & Items(i)
                                        Next i
                                    End If
                                End If
                            End With

                        Case "Line"
                            Items = ParseString(pData, ",", nItems, True)
                            ' Applies to the most recent Series; if none has been read yet, ctr is
                            ' 0 and the values go to slot 0.
                            With Me.SeriesData(ctr)
                                If nItems > 0 Then .Color = Items(0)
                                If nItems > 1 Then .Linetype = Items(1)
                                If nItems > 2 Then .Weight = Items(2)
                            End With
                            'Compensate for legacy files that could say "squiggle" instead of a solid line.
                            If Me.SeriesData(ctr).Linetype Like "*Density" Then
                                Me.SeriesData(ctr).Linetype = "Solid"
                            End If

                        Case "Marker"
                            Items = ParseString(pData, ",", nItems, True)
                            With Me.SeriesData(ctr)
                                If nItems > 0 Then .MarkerType = Items(0)
                                If nItems > 1 Then .MarkerForeColor = Items(1)
                                If nItems > 2 Then .MarkerBackColor = Items(2)
                                ' CByte rounds and rejects values outside 0 to 255, and a rejected
                                ' value sends the read to ErrHandler.
                                If nItems > 3 Then .MarkerSize = CByte(Items(3))
                                If nItems > 4 Then .MarkerFrequency = CByte(Items(4))
                                ' Only the exact text Shadow turns the shadow on.
                                If nItems > 5 Then .MarkerShadow = IIf(Items(5) = "Shadow", True, False)
                            End With

                        Case "Event"
                            ' P is a fresh local starting at 0 on each call, so the first Event
                            ' line goes to slot 1 and ReDim Preserve trims EventData to P,
                            ' dropping any events beyond it. If the section has no Event lines,
                            ' EventData is left as it was.
                            P = P + 1

                            ReDim Preserve Me.EventData(P)
                            Me.EventData(P) = New tarpPlotSeries()

                            If pData.IndexOf("/") = -1 Then
                                'If no slash is found, assume that we are working with a 
                                'legacy session and that the numbers are comma-delimited
                                Items = ParseString(pData, ",", nItems, True)
                            Else
                                Items = ParseString(pData, "/", nItems, True)
                            End If
                            ' Event fields are label then node, the reverse of the series order.
                            With Me.EventData(P)
                                If nItems > 0 Then .LabelText = Items(0)
                                If nItems > 1 Then .NodeNo = Items(1)
                            End With

                        Case "EventLine"
                            Items = ParseString(pData, ",", nItems, True)
                            ' Applies to the most recent Event, or to slot 0 if none has been
                            ' read.
                            With Me.EventData(P)
                                If nItems > 0 Then .Color = Items(0)
                                If nItems > 1 Then .Linetype = Items(1)
                                If nItems > 2 Then .Weight = Items(2)
                            End With
                            'Compensate for legacy files that could say "squiggle" instead of a solid line.
                            If Me.EventData(P).Linetype Like "*Density" Then
                                Me.EventData(P).Linetype = "Solid"
                            End If

                        Case Else
                            ' An unrecognised key is reported and skipped, and reading carries on
                            ' with the next line.
                            MsgBox("Unknown parameter " & Parameter & " found.")

                    End Select
                Loop

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Plot Read from Session"
                If Me.DebugPlot = True Then
                    MsgBox(msg)
                End If
                ' Exit Sub keeps normal completion from falling into the error handler.
                Exit Sub

ErrHandler:
                ' msg still holds the opening checkpoint, because it is only updated after the
                ' loop, so the last line read is the main clue to where reading failed.
                MsgBox("Error occurred in tarpPlot.ReadFromSession" & vbCrLf _
                        & "Last known checkpoint was " & msg & vbCrLf _
                        & "Last line read was " & Line & vbCrLf _
                        & Err.Description & vbCrLf _
                        & "Please contact Northwind Analytics at help@northwind.example")


            End Sub

            ''' <summary>
            ''' Starts each plot with the style tables built, SeriesData and EventData holding only
            ''' their unused slot 0, and wide default axis ranges.
            ''' </summary>
            Public Sub New()

                ' MakeXLMnemonics re-dimensions these arrays to full size, so these ReDim calls
                ' only give them a starting shape.
                ReDim xlLineTypes(0, 0)
                ReDim xlColors(0, 0)
                ReDim xlWeights(0, 0)
                ReDim xlSymbols(0, 0)
                Me.MakeXLMnemonics()

                ReDim SeriesData(0)
                ReDim EventData(0)

                If tarpPreference.DebugPlot <> 0 Then
                    MsgBox("Creating TARP Plot")
                End If

                ' Defaults span -100000 to 100000 on every axis; X gets divisions of 1000 and 200,
                ' while both Y axes get 5 and 1. Axis lines in a session file overwrite only the
                ' fields they list.
                Me.XAxis.Minimum = -100000 : Me.XAxis.Maximum = 100000
                Me.XAxis.MajorDivision = 1000 : Me.XAxis.MinorDivision = 200

                Me.YAxisPrimary.Minimum = -100000 : Me.YAxisPrimary.Maximum = 100000
                Me.YAxisPrimary.MajorDivision = 5 : Me.YAxisPrimary.MinorDivision = 1

                Me.YAxisSecondary.Minimum = -100000 : Me.YAxisSecondary.Maximum = 100000
                Me.YAxisSecondary.MajorDivision = 5 : Me.YAxisSecondary.MinorDivision = 1

                Me.UseDescriptionsAsLabels = False

                If tarpPreference.DebugPlot <> 0 Then
                    MsgBox("TARP Plot Created")
                End If

            End Sub


        End Class

    End Class

End Class
End Namespace
