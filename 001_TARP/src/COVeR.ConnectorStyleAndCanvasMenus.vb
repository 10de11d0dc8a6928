' Menu handlers on the main form that restyle connectors, reset or switch the group canvases, set
' the number format and copy the current picture to the clipboard. Each handler first writes its
' name into the circular GUI log (CoverGUILog indexed by CoverGUIIndex) and then falls into its
' Err_Handler label, where the real work runs only when no error was raised. The shared CurrentGHM
' reference decides which canvas the connector edits touch, and ShowMajorCanvas_Click and
' ClearMajorCanvas_Click are what change it. Menu item captions (sender.text) serve both as the
' stored values (colour, line type, weight, format) and as the keys that pick a canvas. Edits end
' with UpdateUndoList and a PictureBox1.Refresh.
Imports System.IO
Imports System.IO.Compression

Namespace TARP
Public Partial Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the clicked item's caption as the selected connector's Color, so the caption text
    ''' itself is the colour value kept in the model.
    ''' </summary>
    Private Sub Color_Click(sender As Object, e As EventArgs) Handles Black.Click, Red.Click, BrightGreen.Click, Blue.Click, _
            Yellow.Click, Turquoise.Click, Orange.Click, Brown.Click
        On Error GoTo Err_Handler

        ' Starts the log counter at 0 when it has no value, so the first entry goes to slot 1.
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex += 1

        ' Wraps the counter to 1 past the array's upper bound, so slot 0 is never written and the
        ' oldest entries are overwritten; with an upper bound of 100, index 101 becomes 1.
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "Color_Click: " & sender.name
' Normal flow also reaches this label; Err.Number is 0 then, so the edit runs, while after an
' error only the message appears and nothing changes.
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in Color_Click Method:" & Err.Description)
        Else
            ' Acts only when the current selection is a connector; SelectedObject is then used as
            ' its index into HMConnectors.
            If CurrentGHM.SelectedType = "Connector" Then
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).Color = sender.text
                ' The undo list is updated after the model change and before the redraw.
                UpdateUndoList()
                PictureBox1.Refresh()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same pattern as Color_Click, but the caption (for example "Dashed") becomes the selected
    ''' connector's LineType.
    ''' </summary>
    Private Sub Linetype_Click(sender As Object, e As EventArgs) Handles Solid.Click, Dashed.Click, Dotted.Click, DashDot.Click
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "Linetype_Click: " & sender.name
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in Linetype_Click Method:" & Err.Description)
        Else
            If CurrentGHM.SelectedType = "Connector" Then
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).LineType = sender.text

                UpdateUndoList()
                PictureBox1.Refresh()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same pattern again; the caption of the chosen weight item is assigned to the selected
    ''' connector's Weight.
    ''' </summary>
    Private Sub Weight_Click(sender As Object, e As EventArgs) Handles Weight1.Click, Weight2.Click, Weight3.Click, Weight4.Click
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "Weight_Click: " & sender.name
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in Weight_Click Method:" & Err.Description)
        Else
            If CurrentGHM.SelectedType = "Connector" Then
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).Weight = sender.text

                UpdateUndoList()
                PictureBox1.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the chosen line type to every connector on the current canvas whose only nonzero
    ''' conductance is RadConductance, with no selection needed.
    ''' </summary>
    Private Sub RadOnly_Solid_Click(sender As Object, e As EventArgs) Handles RadOnly_Solid.Click, RadOnly_Dashed.Click, _
            RadOnly_Dotted.Click, RadOnly_DashDot.Click
        Dim i As Integer
        Dim LT As String

        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "RadOnlySolid_Click: " & sender.name
Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in RadOnly_Solid_Click Method:" & Err.Description)
        Else
            LT = sender.text

            With CurrentGHM
                For i = 0 To .HMConnectors.Count - 1
                    ' Example: Lin 0, Rad 2.5, Rdk 0 is restyled; Lin 1, Rad 2.5, Rdk 0 is left
                    ' alone, as is a connector with all three at 0.
                    If .HMConnectors(i).LinConductance = 0 And .HMConnectors(i).RadConductance > 0 And .HMConnectors(i).RdkConductance = 0 Then
                        .HMConnectors(i).LineType = LT
                    End If
                Next i

            End With

            ' Undo update and redraw happen even when no connector matched.
            UpdateUndoList()
            PictureBox1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of RadOnly_Solid_Click for connectors whose only nonzero conductance is
    ''' RdkConductance.
    ''' </summary>
    Private Sub RdkOnly_Solid_Click(sender As Object, e As EventArgs) Handles RdkOnly_Solid.Click, RdkOnly_Dashed.Click, _
            RdkOnly_Dotted.Click, RdkOnly_DashDot.Click
        Dim i As Integer
        Dim LT As String
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "RdkOnly_Solid_Click: " & sender.name
Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in RdkOnly_Solid_Click Method:" & Err.Description)
        Else
            LT = sender.text

            With CurrentGHM
                For i = 0 To .HMConnectors.Count - 1
                    ' Example: Lin 0, Rad 0, Rdk 3 is restyled; Lin 0, Rad 1, Rdk 3 is not.
                    If .HMConnectors(i).LinConductance = 0 And .HMConnectors(i).RadConductance = 0 And .HMConnectors(i).RdkConductance > 0 Then
                        .HMConnectors(i).LineType = LT
                    End If
                Next i

            End With
            UpdateUndoList()
            PictureBox1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Renders the current view off screen at PictureBox1's size, saves it as a numbered bitmap in
    ''' the scratch directory, reloads that file and places it on the clipboard.
    ''' </summary>
    Private Sub CopyToClipboard_Click(sender As Object, e As EventArgs) Handles CopyToClipboard.Click, CopyPlotToClipboard.Click
        Dim BitMapNum As Integer

        Dim fso As New Common.FSO2
        Dim PlotBmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "CopyToClipboard_Click"
Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in CopyToClipBoard_Click Method:" & Err.Description)
        Else
            Dim PictureBoxGraphics As Graphics = Graphics.FromImage(PlotBmp)
            ' ShowingPlot picks which drawing goes into the bitmap: the plot from CoverData or the
            ' current canvas layout.
            If ShowingPlot Then
                CoverData.DrawPlot(PictureBoxGraphics)
            Else
                CurrentGHM.DrawLayout(PictureBoxGraphics)
            End If

            ' Finds the first unused file number; if CoverImage1.bmp and CoverImage2.bmp exist,
            ' the loop stops at 3, and if all 10000 exist the For loop leaves BitMapNum at 10001,
            ' which is then used.
            For BitMapNum = 1 To 10000
                If Not fso.FileExists(Path.Combine(COVeRScratchDirectory, "CoverImage" & BitMapNum.ToString & ".bmp")) Then Exit For
            Next BitMapNum

            PlotBmp.Save(Path.Combine(COVeRScratchDirectory, "CoverImage" & BitMapNum.ToString & ".bmp"))
            ' The drawing surface and bitmap are released once saved; the clipboard image is read
            ' back from the file instead.
            PictureBoxGraphics.Dispose()
            PlotBmp.Dispose()
            Dim MyImage As Image
            ' The saved file stays on disk, so the next copy finds it taken and moves on to the
            ' next number.
            MyImage = Image.FromFile(Path.Combine(COVeRScratchDirectory, "CoverImage" & BitMapNum.ToString & ".bmp"))
            Clipboard.SetImage(MyImage)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the canvas named by the caption with a new empty GraphicalHMObjects and makes it
    ''' current; GroupLevel runs 0 for Major through 4 for Sub3.
    ''' </summary>
    Private Sub ClearMajorCanvas_Click(sender As Object, e As EventArgs) Handles ClearMajorCanvas.Click, ClearMinorCanvas.Click, _
        ClearSubCanvas.Click, ClearSub2Canvas.Click, ClearSub3Canvas.Click
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "ClearMajorCanvas_Click: " & sender.name
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in ClearMajorCanvas_Click Method:" & Err.Description)
        Else
            ' A caption matching no case leaves every canvas as it was, but the undo update and
            ' refresh still run.
            Select Case sender.text
                Case "Major Groups"
                    MajorGHM = New GraphicalHMObjects
                    CurrentGHM = MajorGHM
                    MajorGHM.Title = "Major Groups"
                    MajorGHM.GroupLevel = 0
                    ' Each new canvas shares the form's CoverData and gets its own Graphics from
                    ' PictureBox1.
                    MajorGHM.CoverData = CoverData
                    MajorGHM.GraphicsObject = PictureBox1.CreateGraphics
                    MajorGHM.ID = "Major"
                Case "Minor Groups"
                    MinorGHM = New GraphicalHMObjects
                    CurrentGHM = MinorGHM
                    MinorGHM.Title = "Minor Groups"
                    MinorGHM.GroupLevel = 1
                    MinorGHM.CoverData = CoverData
                    MinorGHM.GraphicsObject = PictureBox1.CreateGraphics
                    MinorGHM.ID = "Minor"
                Case "Sub Groups"
                    SubGHM = New GraphicalHMObjects
                    CurrentGHM = SubGHM
                    SubGHM.Title = "Sub Groups"
                    SubGHM.GroupLevel = 2
                    SubGHM.CoverData = CoverData
                    SubGHM.GraphicsObject = PictureBox1.CreateGraphics
                    SubGHM.ID = "Sub"
                Case "Sub2 Groups"
                    Sub2GHM = New GraphicalHMObjects
                    CurrentGHM = Sub2GHM
                    Sub2GHM.Title = "Sub2 Groups"
                    Sub2GHM.GroupLevel = 3
                    Sub2GHM.CoverData = CoverData
                    Sub2GHM.GraphicsObject = PictureBox1.CreateGraphics
                    Sub2GHM.ID = "Sub2"
                Case "Sub3 Groups"
                    Sub3GHM = New GraphicalHMObjects
                    CurrentGHM = Sub3GHM
                    Sub3GHM.Title = "Sub3 Groups"
                    Sub3GHM.GroupLevel = 4
                    Sub3GHM.CoverData = CoverData
                    Sub3GHM.GraphicsObject = PictureBox1.CreateGraphics
                    Sub3GHM.ID = "Sub3"
            End Select

            UpdateUndoList()
            PictureBox1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Switches CurrentGHM to an existing canvas chosen by caption and sets CurSelectionType: 2 to
    ''' 6 for the ordinary levels, 12 to 16 for the Super ones.
    ''' </summary>
    Private Sub ShowMajorCanvas_Click(sender As Object, e As EventArgs) Handles ShowMajorCanvas.Click, ShowMinorCanvas.Click, ShowSubCanvas.Click, ShowSub3Canvas.Click, _
            ShowSub2Canvas.Click, ShowSuperMinorCanvas.Click, ShowSuperSubCanvas.Click, ShowSuperSub2Canvas.Click, ShowSuperSub3Canvas.Click

        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        ' Runs for every caption, so MajorGHM gets a fresh Graphics whichever canvas is chosen.
        MajorGHM.GraphicsObject = PictureBox1.CreateGraphics

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "ShowMajorCanvas_Click: " & sender.name
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in ShowMajorCanvas_Click Method:" & Err.Description)
        Else
            ' An unmatched caption leaves CurrentGHM and CurSelectionType unchanged; only the
            ' refresh happens.
            If sender.text = "Major Groups" Then
                CurrentGHM = MajorGHM
                CurSelectionType = 2
            ElseIf sender.text = "Minor Groups" Then
                CurrentGHM = MinorGHM
                CurSelectionType = 3
            ElseIf sender.text = "Sub Groups" Then
                CurrentGHM = SubGHM
                CurSelectionType = 4
            ElseIf sender.text = "Sub2 Groups" Then
                CurrentGHM = Sub2GHM
                CurSelectionType = 5
            ElseIf sender.text = "Sub3 Groups" Then
                CurrentGHM = Sub3GHM
                CurSelectionType = 6
            ElseIf sender.text = "Super Major Groups" Then
                CurrentGHM = MajorSuperGHM
                CurSelectionType = 12
            ElseIf sender.text = "Super Minor Groups" Then
                CurrentGHM = MinorSuperGHM
                CurSelectionType = 13
            ElseIf sender.text = "Super Sub Groups" Then
                CurrentGHM = SubSuperGHM
                CurSelectionType = 14
            ElseIf sender.text = "Super Sub2 Groups" Then
                CurrentGHM = Sub2SuperGHM
                CurSelectionType = 15
            ElseIf sender.text = "Super Sub3 Groups" Then
                CurrentGHM = Sub3SuperGHM
                CurSelectionType = 16
            End If

            PictureBox1.Refresh()
        End If

    End Sub


    ''' <summary>
    ''' Works as a radio group: all four items are unchecked, then the clicked one is checked.
    ''' </summary>
    Private Sub Decimal_Click(sender As Object, e As EventArgs) Handles NoDecimal.Click, OneDecimal.Click, TwoDecimals.Click, _
            ThreeDecimals.Click

        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1

        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

        CoverGUILog(CoverGUIIndex) = "Decimal_Click: " & sender.name
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Error in Decimal_Click Method:" & Err.Description)
        Else
            NoDecimal.Checked = False
            OneDecimal.Checked = False
            TwoDecimals.Checked = False
            ThreeDecimals.Checked = False
            sender.checked = True

            ' The caption becomes NumericFormat on every canvas that exists, skipping those still
            ' Nothing, so all canvases share one format.
            If Not IsNothing(MajorGHM) Then MajorGHM.NumericFormat = sender.text
            If Not IsNothing(MinorGHM) Then MinorGHM.NumericFormat = sender.text
            If Not IsNothing(SubGHM) Then SubGHM.NumericFormat = sender.text
            If Not IsNothing(Sub2GHM) Then Sub2GHM.NumericFormat = sender.text
            If Not IsNothing(Sub3GHM) Then Sub3GHM.NumericFormat = sender.text
            If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.NumericFormat = sender.text
            If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.NumericFormat = sender.text
            If Not IsNothing(SubSuperGHM) Then SubSuperGHM.NumericFormat = sender.text
            If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.NumericFormat = sender.text
            If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.NumericFormat = sender.text

            PictureBox1.Refresh()
        End If

    End Sub

End Class
End Namespace
