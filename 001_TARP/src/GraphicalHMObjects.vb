' Holds the boxes, connectors, legend and display settings of a graphical heat map, and writes or
' reads their layout as a binary file. The constructor copies three drawing preferences from
' tarpPreference and creates empty box, connector and legend collections. SaveLayout prunes boxes
' without a name or top text, and connectors whose ends name no remaining box. It then writes a
' header followed by each box, each connector and the legend, each of which writes itself.
' LoadLayout reads that format or an older headerless one, and either replaces the collections or
' merges the file's positions and styles onto existing items matched by name. Afterwards it
' switches hand-drawn connectors whose end points no longer sit on their boxes' edges to automatic
' drawing, and resets each box's moving position.
Option Strict Off
Option Explicit On
Imports TARP.tarpSession
Namespace TARP

Partial Public Class GraphicalHMObjects

    Public CoverData As coverDataObject
    Public GraphicsObject As System.Drawing.Graphics
    Public HMBoxes As HMBoxCollection
    Public HMConnectors As HMConnectorCollection
    Public Legend As HMLegend

    Public Title As String = ""
    Public SelectedObject As String
    Public SelectedType As String
    Public ShowSummary As Boolean = True
    Public LockSummary As Boolean = True
    Public FloatSummaryX As Single
    Public FloatSummaryY As Single
    Public ShowBoxValue As Byte
    Public ShowConnectorValue As Byte
    Public ShowResiduals As Byte
    Public ShowLegend As Boolean = True
    Public LegendMax As Single = 0
    Public LegendMin As Single = 0
    Public LegendMin2 As Single = 0
    Public NumericFormat As String = "0.0"
    Public CurTimeStep As String = ""
    ''' <summary>
    ''' Set to 1 by the constructor; LoadLayout replaces it with the format number read from the
    ''' file, or -1 when the file lacks the -1 header marker, and passes it to every box and
    ''' connector loader and tests it before reading the legend.
    ''' </summary>
    Public Version As Integer


    ' Code to manipulate Layouts

    Public GroupLevel As Byte 'Used for drawing groups

    Public LayoutFilename As String = ""
    Public DrawCompoundConnectors As Boolean = False
    Public DrawSpecialToSpace As Boolean = False
    Public CombineStructureAndInsulationBoxes As Boolean = False
    Public ID As String

    ''' <summary>
    ''' Copies the three drawing preferences, then creates the empty collections; a failure is shown
    ''' in a message box naming the stage held in Progress, and construction then ends normally
    ''' instead of raising, so later fields can be left Nothing.
    ''' </summary>
    Sub New()
        Dim Progress As String
        Dim i As Integer

        On Error GoTo ErrorExit

        DrawCompoundConnectors = tarpPreference.DrawCompoundConnectors
        DrawSpecialToSpace = tarpPreference.DrawSpecialHeatToSpace
        CombineStructureAndInsulationBoxes = tarpPreference.CombineStructureAndInsulationBoxes
        ' Longterm storage of columns and object data
        Version = 1

        Progress = "Defining HMBoxes"
        HMBoxes = New HMBoxCollection

        Progress = "Defining HMConnectors"
        HMConnectors = New HMConnectorCollection

        Progress = "Defining HMLegend"
        Legend = New HMLegend

        Exit Sub

ErrorExit:
        MsgBox("Error in GraphicalHMObjects.Constructor:" & ControlChars.CrLf _
                & Err.Description & ControlChars.CrLf _
                & "Progress:" & Progress)

    End Sub

    ''' <summary>
    ''' A Nothing filename returns without touching the disk. The file is created or overwritten
    ''' before the Try, so a failure opening it raises to the caller; once inside, Finally closes
    ''' both the writer and the stream whether writing finishes or fails.
    ''' </summary>
    Public Sub SaveLayout(ByVal Filename As String)
        Dim i, j As Integer
        Dim aFileStream As System.IO.FileStream
        Dim aStreamWriter As System.IO.BinaryWriter
        Dim OK As Boolean = False


        If IsNothing(Filename) Then Exit Sub 'Some paths call this function with null

        aFileStream = New System.IO.FileStream(Filename, System.IO.FileMode.Create)
        aStreamWriter = New System.IO.BinaryWriter(aFileStream)
        Try

        ' Ensure that boxes exist and are realistic
        For i = HMBoxes.Count - 1 To 0 Step -1
            ' Walking backwards lets RemoveAt shift later items without skipping any; the pruning
            ' changes the live collections, so removed boxes also vanish from the drawing, not
            ' only from the file.
            If IsNothing(HMBoxes(i).Name) Then
                Me.HMBoxes.RemoveAt(i)
            ElseIf IsNothing(HMBoxes(i).TextTop) Then
                Me.HMBoxes.RemoveAt(i)
            End If
        Next


        ' Ensure that connections exist and are realistic
        For i = HMConnectors.Count - 1 To 0 Step -1
            ' A connector survives only if both BoxStart and BoxEnd equal the Name of some
            ' remaining box. Each inner loop leaves j equal to Count when no box matched; a
            ' Nothing end name never reaches Exit For, so it also ends with j at Count and fails.
            OK = True
            For j = 0 To HMBoxes.Count - 1
                If IsNothing(HMConnectors(i).BoxStart) Then
                    OK = False
                ElseIf IsNothing(HMBoxes(j).Name) Then
                Else
                    If HMConnectors(i).BoxStart = HMBoxes(j).Name Then Exit For
                End If
            Next
            If j = HMBoxes.Count Then
                OK = False
            Else
                ' BoxEnd
                For j = 0 To HMBoxes.Count - 1
                    If IsNothing(HMConnectors(i).BoxEnd) Then
                        OK = False
                    ElseIf IsNothing(HMBoxes(j).Name) Then
                    Else
                        If HMConnectors(i).BoxEnd = HMBoxes(j).Name Then Exit For
                    End If
                Next
                If j = HMBoxes.Count Then OK = False
            End If
            If Not OK Then
                HMConnectors.RemoveAt(i)
            End If
        Next


        ' Probably caused by clicking on the wrong group and the objects were not drawn
        If Me.HMBoxes.Count = 0 Or Me.HMConnectors.Count = 0 Then
            ' This warning does not stop the save: the file is still written, possibly with zero
            ' boxes or connectors.
            MsgBox("Please ensure that intended Graphical HeatMap is selected..." & vbCrLf & _
                    "No objects were found in current Graphical HeatMap" & vbCrLf & _
                    "This often occurs when the selected group exists at a higher level")
        End If

        ' The -1 marker lets LoadLayout tell this headed format from files that begin directly
        ' with the box count; the marker, format 4 and counts are 32-bit integers and the title a
        ' length-prefixed string, matching the ReadInt32 and ReadString calls there.
        aStreamWriter.Write(-1)
        ' version
        aStreamWriter.Write(4)
        aStreamWriter.Write(Title)
        aStreamWriter.Write(Me.HMBoxes.Count)
        aStreamWriter.Write(Me.HMConnectors.Count)

        ' Boxes, then connectors, then the legend write their own records, so this order must
        ' match the reading order in LoadLayout.
        For i = 0 To Me.HMBoxes.Count - 1
            Me.HMBoxes(i).SaveBox(aStreamWriter)
        Next

        For i = 0 To Me.HMConnectors.Count - 1
            Me.HMConnectors(i).SaveConnector(aStreamWriter)
        Next

        Me.Legend.SaveLegend(aStreamWriter)

        Finally
        aStreamWriter.Close()
        aFileStream.Close()
        End Try

    End Sub

    ''' <summary>
    ''' With SynchronizeWithExisting False the file's boxes and connectors replace the current ones;
    ''' with True, the default, the current items stay and the file only supplies positions, fonts,
    ''' visibility and styling for the ones it names. A Nothing filename returns at once.
    ''' </summary>
    Public Sub LoadLayout(ByVal Filename As String, Optional ByVal SynchronizeWithExisting As Boolean = True)
        Dim aFileStream As System.IO.FileStream
        Dim aStreamReader As System.IO.BinaryReader
        Dim i, j, k, SizeBoxes, SizeConnectors As Integer
        Dim AllAreInvis As Boolean = True
        Dim AllConsAreInvis As Boolean = True


        If IsNothing(Filename) Then
            ' No longer loading old layouts
            Exit Sub
        End If

        aFileStream = New System.IO.FileStream(Filename, System.IO.FileMode.Open)
        aStreamReader = New System.IO.BinaryReader(aFileStream)

        ' The file is opened before this line, so a missing file raises to the caller. After this,
        ' any read error jumps to ErrorExit, which closes the streams and raises the error on to
        ' the caller. Boxes and connectors read before the error keep their new values.
        On Error GoTo ErrorExit

        ' A headerless file starts straight with the box count, so Version stays -1, no title is
        ' read and no legend is read below; a headed file with format 1 or lower has no title
        ' field.
        Version = -1
        SizeBoxes = aStreamReader.ReadInt32
        If SizeBoxes = -1 Then
            Version = aStreamReader.ReadInt32
            If Version > 1 Then
                Title = aStreamReader.ReadString
            End If

            SizeBoxes = aStreamReader.ReadInt32
        End If
        SizeConnectors = aStreamReader.ReadInt32


        ' Each entry is added with an empty name and then reads its own record, so the counts in
        ' the header must match the records that follow.
        If SynchronizeWithExisting = False Then
            Me.HMBoxes.Clear()

            Me.HMConnectors.Clear()

            For i = 0 To SizeBoxes - 1
                'Now add as many Boxes as the previous configuration
                Me.HMBoxes.Add("")
                Me.HMBoxes(i).LoadBox(aStreamReader, Version)
            Next

            For i = 0 To SizeConnectors - 1
                Me.HMConnectors.Add("")
                Me.HMConnectors(i).LoadConnector(aStreamReader, Version)
            Next

        Else
            ' In this case the existing boxes are the ones dictated
            ' This way the results will apply to the current model
            For i = 0 To Me.HMBoxes.Count - 1
                ' Every existing box starts hidden; only boxes named in the file regain visibility
                ' below, unless none of the file's boxes is visible.
                Me.HMBoxes(i).Visible = False
                Me.HMBoxes(i).TempVisible = False
            Next

            ' With no boxes on the canvas there is nothing to match against, so the user is told
            ' and both streams are closed before returning.
            If Me.HMBoxes.Count = 0 Then
                MsgBox("Boxes must first be added to Canvas before a Layout can be loaded")
                aStreamReader.Close()
                aFileStream.Close()
                Exit Sub
            End If

            ' One scratch box is reused for every record; its values are copied field by field
            ' into the matched or new box.
            Dim inBox As New HMBoxCollection.HMBox
            For i = 0 To SizeBoxes - 1
                inBox.LoadBox(aStreamReader, Version)
                For j = 0 To Me.HMBoxes.Count - 1
                    ' Compare incoming with existing, if match found, then use location
                    If inBox.Name = Me.HMBoxes(j).Name Then
                        With inBox
                            ' A record whose name equals an existing box's name copies geometry,
                            ' font, visibility and both unconnected-display flags onto that box,
                            ' and Exit For leaves j below Count.
                            Me.HMBoxes(j).Top = .Top
                            Me.HMBoxes(j).Bottom = .Bottom
                            Me.HMBoxes(j).Left = .Left
                            Me.HMBoxes(j).Right = .Right
                            Me.HMBoxes(j).TextFont = .TextFont
                            Me.HMBoxes(j).Visible = .Visible
                            Me.HMBoxes(j).TempVisible = .Visible
                            ' Width and Height are derived from the edges rather than read, e.g.
                            ' Left 100 and Right 250 give Width 150.
                            Me.HMBoxes(j).Width = Me.HMBoxes(j).Right - Me.HMBoxes(j).Left
                            Me.HMBoxes(j).Height = Me.HMBoxes(j).Bottom - Me.HMBoxes(j).Top
                            Me.HMBoxes(j).ShowLinUnconnected = inBox.ShowLinUnconnected
                            Me.HMBoxes(j).ShowRadUnconnected = inBox.ShowRadUnconnected
                            If .Visible Then AllAreInvis = False
                        End With
                        Exit For
                    End If
                Next
                ' No existing box had this name, so it is appended, and the code then addresses
                ' the new box at index j, the old Count.
                If j = Me.HMBoxes.Count Then
                    Me.HMBoxes.Add(inBox.Name)
                    With inBox
                        Me.HMBoxes(j).Top = .Top
                        Me.HMBoxes(j).Bottom = .Bottom
                        Me.HMBoxes(j).Left = .Left
                        Me.HMBoxes(j).Right = .Right
                        Me.HMBoxes(j).TextFont = .TextFont
                        Me.HMBoxes(j).Visible = .Visible
                        Me.HMBoxes(j).TempVisible = .Visible
                        Me.HMBoxes(j).Width = Me.HMBoxes(j).Right - Me.HMBoxes(j).Left
                        Me.HMBoxes(j).Height = Me.HMBoxes(j).Bottom - Me.HMBoxes(j).Top
                        ' TextTop/Bot are changed to reflect cloned box names
                        If inBox.Name.Length > 7 AndAlso inBox.Name.Substring(0, 5) = "CLONE" Then
                            ' A name such as CLONE01Wall, longer than 7 characters and starting
                            ' with CLONE, shows as Wall: everything from the eighth character on
                            ' becomes both top and bottom text.
                            Me.HMBoxes(j).TextTop = inBox.Name.Substring(7)
                            Me.HMBoxes(j).TextBot = inBox.Name.Substring(7)
                        End If
                        Me.HMBoxes(j).ShowLinUnconnected = .ShowLinUnconnected
                        Me.HMBoxes(j).ShowRadUnconnected = .ShowRadUnconnected
                        If .Visible Then AllAreInvis = False
                    End With
                End If
            Next


            ' If no box in the file was visible, including when no record named any existing box,
            ' every box is shown so the canvas is not left blank.
            If AllAreInvis Then
                For j = 0 To Me.HMBoxes.Count - 1
                    Me.HMBoxes(j).Visible = True
                    Me.HMBoxes(j).TempVisible = True
                Next
            End If


            For i = 0 To Me.HMConnectors.Count - 1
                ' Connectors are hidden first too; a file connector matching none of the existing
                ' ones is read and then dropped, so this mode never adds connectors.
                Me.HMConnectors(i).Visible = False
                Me.HMConnectors(i).TempVisible = False
            Next

            Dim InCon As New HMConnectorCollection.Connector
            For i = 0 To SizeConnectors - 1
                InCon.LoadConnector(aStreamReader, Version)
                For j = 0 To Me.HMConnectors.Count - 1
                    ' Can compare incoming with existing, if match found, then use location
                    If InCon.Name = Me.HMConnectors(j).Name Or _
                        (InCon.BoxStart.ToUpper = Me.HMConnectors(j).BoxStart.ToUpper And _
                            InCon.BoxEnd.ToUpper = Me.HMConnectors(j).BoxEnd.ToUpper) Or _
                        (InCon.BoxStart.ToUpper = Me.HMConnectors(j).BoxEnd.ToUpper And _
                            InCon.BoxEnd.ToUpper = Me.HMConnectors(j).BoxStart.ToUpper) Then
                        ' Connector match found
                        With InCon
                            ' A match is the same Name, or the same two box names in either
                            ' direction compared without case, so a record saved as A to B also
                            ' updates one stored as B to A; the first match wins and takes the
                            ' file's start and end order.
                            Me.HMConnectors(j).BoxStart = .BoxStart
                            Me.HMConnectors(j).BoxEnd = .BoxEnd
                            If .AutoDraw = True Then
                                Me.HMConnectors(j).AutoDraw = True
                            Else
                                Me.HMConnectors(j).AutoDraw = False
                                ' A hand-drawn connector's point array is resized to the file's
                                ' point count and copied point by point; row 0 holds X and row 1
                                ' holds Y, as the edge checks below read them.
                                ReDim Me.HMConnectors(j).PointLocations( _
                                            1, .PointLocations.GetUpperBound(1))
                                For k = 0 To Me.HMConnectors(j).PointLocations.GetUpperBound(1)
                                    Me.HMConnectors(j).PointLocations(0, k) = _
                                                    .PointLocations(0, k)
                                    Me.HMConnectors(j).PointLocations(1, k) = _
                                                    .PointLocations(1, k)
                                Next
                            End If
                            Me.HMConnectors(j).TextLocation = .TextLocation
                            Me.HMConnectors(j).Visible = .Visible
                            Me.HMConnectors(j).TempVisible = .Visible
                            Me.HMConnectors(j).TextFont = .TextFont
                            Me.HMConnectors(j).Color = .Color
                            Me.HMConnectors(j).LineType = .LineType
                            Me.HMConnectors(j).Weight = .Weight
                            If .Visible Then AllConsAreInvis = False
                        End With
                        Exit For
                    End If
                Next

            Next

            ' As with boxes, if none of the file's connectors is visible, all connectors are
            ' shown.
            If AllConsAreInvis Then
                For j = 0 To Me.HMConnectors.Count - 1
                    Me.HMConnectors(j).Visible = True
                    Me.HMConnectors(j).TempVisible = True
                Next
            End If
        End If

        ' The legend follows the connectors in the stream and is read for any headed file with
        ' format 1 or above; headerless files, with Version -1, have none.
        If Version >= 1 Then
            Me.Legend.LoadLegend(aStreamReader)
        End If

        ' Connector may not match up with the box locations, particularly if an insulation edge
        For i = 0 To Me.HMConnectors.Count - 1
            ' This check runs in both modes. A hand-drawn connector keeps its points only if its
            ' first point lies within 0.5 of an edge of its start box and inside that box's span
            ' along the edge, and likewise its last point for the end box. With Left 100, Right
            ' 200, Top 50, Bottom 80, a first point at (100.3, 60) passes on the left edge, while
            ' (150, 90) is 10 from the bottom edge, fails, and turns the connector to AutoDraw.
            If Not Me.HMConnectors(i).AutoDraw Then
                With Me.HMConnectors(i)
                    Dim M1 As Boolean = False
                    Dim M2 As Boolean = False
                    ' First point
                    ' On the left or right edge of connected box and below top and above bottom
                    If (Math.Abs(.PointLocations(0, 0) - Me.HMBoxes(.BoxStart, False).Left) < 0.5 _
                     OrElse Math.Abs(.PointLocations(0, 0) - Me.HMBoxes(.BoxStart, False).Right) < 0.5) _
                      AndAlso (.PointLocations(1, 0) >= Me.HMBoxes(.BoxStart, False).Top _
                      AndAlso .PointLocations(1, 0) <= Me.HMBoxes(.BoxStart, False).Bottom) Then
                        M1 = True
                        ' On the top or bottom edge of the connected box and right of left and left of right
                    ElseIf (Math.Abs(.PointLocations(1, 0) - Me.HMBoxes(.BoxStart, False).Top) < 0.5 _
                      OrElse Math.Abs(.PointLocations(1, 0) - Me.HMBoxes(.BoxStart, False).Bottom) < 0.5) _
                      AndAlso (.PointLocations(0, 0) <= Me.HMBoxes(.BoxStart, False).Right _
                      AndAlso .PointLocations(0, 0) >= Me.HMBoxes(.BoxStart, False).Left) Then
                        M1 = True
                    End If

                    ' The same two edge tests applied to the last point, found through the upper
                    ' bound of the point array, against the end box.
                    If (Math.Abs(.PointLocations(0, .PointLocations.GetUpperBound(1)) - Me.HMBoxes(.BoxEnd, False).Left) < 0.5 _
                     OrElse Math.Abs(.PointLocations(0, .PointLocations.GetUpperBound(1)) - Me.HMBoxes(.BoxEnd, False).Right) < 0.5) _
                      AndAlso (.PointLocations(1, .PointLocations.GetUpperBound(1)) >= Me.HMBoxes(.BoxEnd, False).Top _
                      AndAlso .PointLocations(1, .PointLocations.GetUpperBound(1)) <= Me.HMBoxes(.BoxEnd, False).Bottom) Then
                        M2 = True
                        ' On the top or bottom edge of the connected box and right of left and left of right
                    ElseIf (Math.Abs(.PointLocations(1, .PointLocations.GetUpperBound(1)) - Me.HMBoxes(.BoxEnd, False).Top) < 0.5 _
                      OrElse Math.Abs(.PointLocations(1, .PointLocations.GetUpperBound(1)) - Me.HMBoxes(.BoxEnd, False).Bottom) < 0.5) _
                      AndAlso (.PointLocations(0, .PointLocations.GetUpperBound(1)) <= Me.HMBoxes(.BoxEnd, False).Right _
                      AndAlso .PointLocations(0, .PointLocations.GetUpperBound(1)) >= Me.HMBoxes(.BoxEnd, False).Left) Then
                        M2 = True
                    End If

                    ' Make the connector automatic if its location is not obviously connected to the boxes
                    If M1 And M2 Then
                    Else
                        .AutoDraw = True
                    End If
                End With
            End If
        Next


        ' Set the temporary moving top and left just in case user moves a box
        For i = 0 To Me.HMBoxes.Count - 1
            ' Each box's moving position is set to its final Top and Left, whether it was loaded,
            ' matched, added or left hidden.
            Me.HMBoxes(i).MovingTop = Me.HMBoxes(i).Top
            Me.HMBoxes(i).MovingLeft = Me.HMBoxes(i).Left
        Next

' The normal path also falls through to here, so the streams are closed on both success and error.
' Only an error has set Err.Number.
ErrorExit:
        aStreamReader.Close()
        aFileStream.Close()
        If Err.Number <> 0 Then Throw Err.GetException()

    End Sub


End Class
End Namespace
