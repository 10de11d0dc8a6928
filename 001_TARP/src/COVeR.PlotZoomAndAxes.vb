' Handles mouse and button input on the plot picture box to zoom, reset or edit the plot's axes. A
' press stores the pixel point as "x,y" text in WindowP1. The release converts both points to plot
' coordinates through CoverData.GetPlotCoords and passes the ordered rectangle to
' CoverPlot.DefinePlotAxes before refreshing. A release with Shift held resets the limits, while a
' press exactly on an edge of the visible range opens the plot properties dialog, as the Edit Axes
' button does. Each handler first writes its name into the circular CoverGUILog.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form
    'Every time a node or group is selected from the tree, check for changes before 
    'setting LastTempTreeNodeSelection (Me.ValidateTreeSelection(e.Node)).

    'Set PictureBox1.Focus in all buttons for the user when they have to redraw
    'the plot.  This is needed because the focus is really on the tree and
    'without the focus in PictureBox1 there will be no drawing.

#Region "  Code for the vector plot  "

    ''' <summary>
    ''' Records the press point for MouseUp to pair with the release point; WindowP1 is left empty
    ''' when no plot is shown, so the following release cannot zoom.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        On Error GoTo ErrorHandler
        PictureBox1Focus.Focus()
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        ' The log index runs from 1 to the upper bound and then wraps back to 1, so slot 0 is
        ' never written; with an upper bound of 50, entry 51 overwrites slot 1.
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PictureBox1_MouseDown"
' Normal flow also reaches this label, but Err.Number is zero then, so execution carries on into
' the body below.
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in PictureBox1_MouseDown Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If

        ' Pixel coordinates are kept as comma text and parsed again in MouseUp.
        WindowP1 = e.X & "," & e.Y
        If ShowingPlot = False Then
            WindowP1 = ""
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PictureBox1_MouseUp"
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in PictureBox1_MouseUp Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If

        Dim MouseP1(1) As Single, MouseP2(1) As Single
        Dim P1Parts() As String, P2Parts() As String
        Dim SizeArray As Integer 'Need to declare variables for reuse for
        '.NET to work.
        Dim Pa As Plotting.PlotAxis
        Dim Pb As Plotting.PlotAxis
        Dim Pc As Plotting.PlotAxis
        ' Without a plot the stored press point is discarded and nothing is redrawn.
        If ShowingPlot = False Then
            WindowP1 = ""
            Exit Sub
        End If

        ' A release with Ctrl or Alt held only clears that flag and leaves the axes unchanged.
        If CtrlDown = True Then
            CtrlDown = False
        ElseIf AltDown = True Then
            AltDown = False
        ElseIf ShiftDown = True Then  'Resume natural scale on the graph
            ' All limits and subdivisions go to zero together before DefinePlotAxes is called with
            ' them.
            PlotX1 = 0
            PlotX2 = 0
            PlotY1 = 0
            PlotY2 = 0
            PlotXSub = 0
            PlotYSub = 0
            WindowP1 = ""
            CoverPlot.PlotTitle = CurNodeOrGroup
            ' With no node or group selected, the title falls back to the third cell of the first
            ' grid row.
            If CurNodeOrGroup = "" Then
                CoverPlot.PlotTitle = PlotDataGrid.Rows(0).Cells(2).Value.trim
            End If
            CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2, 0, 0, PlotXSub, PlotYSub)
            PictureBox1.Refresh()
        Else
            ' ParseString sets SizeArray to the number of parts, so anything but two parts, such
            ' as an empty WindowP1, ends the zoom here.
            P1Parts = ParseString(WindowP1, ",", SizeArray, True)
            If Not (SizeArray = 2) Then Exit Sub
            MouseP1 = CoverData.GetPlotCoords(CSng(P1Parts(0)), CSng(P1Parts(1)))
            P2Parts = ParseString(e.X & "," & e.Y, ",", SizeArray, True)
            If Not (SizeArray = 2) Then Exit Sub
            MouseP2 = CoverData.GetPlotCoords(CSng(P2Parts(0)), CSng(P2Parts(1)))
            ' Orders the corners so that X1 < X2 and Y1 < Y2 for any drag direction; for example,
            ' P1 = (5,8) and P2 = (2,3) take the last branch and give X 2 to 5 and Y 3 to 8. If
            ' the points match on either axis, no branch runs and the previous limits are passed
            ' on unchanged.
            If MouseP1(0) < MouseP2(0) And MouseP1(1) < MouseP2(1) Then
                PlotX1 = MouseP1(0) : PlotX2 = MouseP2(0)
                PlotY1 = MouseP1(1) : PlotY2 = MouseP2(1)
            ElseIf MouseP1(0) > MouseP2(0) And MouseP1(1) < MouseP2(1) Then
                PlotX1 = MouseP2(0) : PlotX2 = MouseP1(0)
                PlotY1 = MouseP1(1) : PlotY2 = MouseP2(1)
            ElseIf MouseP1(0) < MouseP2(0) And MouseP1(1) > MouseP2(1) Then
                PlotX1 = MouseP1(0) : PlotX2 = MouseP2(0)
                PlotY1 = MouseP2(1) : PlotY2 = MouseP1(1)
            ElseIf MouseP1(0) > MouseP2(0) And MouseP1(1) > MouseP2(1) Then
                PlotX1 = MouseP2(0) : PlotX2 = MouseP1(0)
                PlotY1 = MouseP2(1) : PlotY2 = MouseP1(1)
            End If

            Pa = New Plotting.PlotAxis
            Pb = New Plotting.PlotAxis
            Pc = New Plotting.PlotAxis
            ' Pixel (0,0) gives the X minimum and Y maximum, and the far corner gives the X
            ' maximum and Y minimum, so Pa and Pb hold the visible range in start-to-end order.
            Pa.StartValue = CoverData.GetPlotCoords(0, 0)(0) 'These mins are the pentup advance 
            Pb.EndValue = CoverData.GetPlotCoords(0, 0)(1)   'min and max values for the plot.
            Pc.EndValue = CoverData.GetPlotCoords(0, 0)(2)
            Pa.EndValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(0) 'These maxs are the next pentup advance 
            Pb.StartValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(1)   'min and max values for the plot.
            Pc.StartValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(2)

            Pa.MajorDivision = CoverPlot.XAxis.MajorDivision
            Pb.MajorDivision = CoverPlot.YAxis.MajorDivision
            ' A press exactly on a visible edge, such as pixel x = 0, which maps to Pa.StartValue,
            ' opens the properties dialog instead of zooming.
            If MouseP1(0) = Pa.StartValue Or MouseP1(0) = Pa.EndValue Or
                MouseP1(1) = Pb.StartValue Or MouseP1(1) = Pb.EndValue Then

                Dim PlotR As New Plotting.PlotAxis
                Dim PlotP As New Plotting.PlotAxis
                PlotR.StartValue = Pa.StartValue  'Store the current plot axis values for the X-axis 
                PlotR.EndValue = Pa.EndValue
                PlotR.MajorDivision = Pa.MajorDivision

                PlotP.StartValue = Pb.StartValue  'Store the current plot axis values for the Y-axis 
                PlotP.EndValue = Pb.EndValue
                PlotP.MajorDivision = Pb.MajorDivision

                Dim DialogboxPlotProperties As New coverPlot_Properties(CoverPlot)
                DialogboxPlotProperties.ShowDialog()

                ' After the dialog closes, the grid is refilled and the tree selection state is
                ' cleared, so no node or group counts as selected.
                CoverPlot.UpdatePlotDataGrid(PlotDataGrid)
                WindowP1 = ""
                CurSelectionType = cSelectionType.Void
                CurNodeOrGroup = ""
                LastTempTreeNodeSelection = ""
                LastTempTreeSubmodelSelection = ""
                LastTempTreeGroupSelection = ""
                LastTempTreeGroupLevel = 0
                Exit Sub
            End If
            CoverPlot.PlotTitle = CurNodeOrGroup
            ' The remaining arguments are passed as Nothing, whereas the Shift path passes zeros.
            CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2 _
                                      , Nothing _
                                      , Nothing, Nothing, Nothing)

            WindowP1 = ""
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Loads the visible range into fresh axis objects, lets the properties dialog work on them,
    ''' and then applies whatever they hold as the new limits and subdivisions.
    ''' </summary>
    Private Sub EditAxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAxes.Click
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "EditAxes_Click"
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in EditAxes_Click Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If

        Dim Pa As Plotting.PlotAxis
        Dim Pb As Plotting.PlotAxis
        Dim Pc As Plotting.PlotAxis
        Pa = New Plotting.PlotAxis
        Pb = New Plotting.PlotAxis
        Pc = New Plotting.PlotAxis
        Pa.StartValue = CoverData.GetPlotCoords(0, 0)(0) 'These mins are the pentup advance 
        Pb.EndValue = CoverData.GetPlotCoords(0, 0)(1)   'min and max values for the plot.
        Pc.EndValue = CoverData.GetPlotCoords(0, 0)(2)
        Pa.EndValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(0) 'These maxs are the next pentup advance 
        Pb.StartValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(1)   'min and max values for the plot.
        Pc.StartValue = CoverData.GetPlotCoords(PictureBox1.Width, PictureBox1.Height)(2)

        ' The same axis objects are read back after ShowDialog, so any values the dialog leaves in
        ' them become the new limits.
        Dim DialogboxPlotProperties As New coverPlot_Properties(Pa, Pb, Pc)
        DialogboxPlotProperties.ShowDialog()

        ' Stored in the shared limits as well, so later handlers start from the same range.
        PlotX1 = Pa.StartValue : PlotX2 = Pa.EndValue
        PlotY1 = Pb.StartValue : PlotY2 = Pb.EndValue
        PlotXSub = Pa.MajorDivision : PlotYSub = Pb.MajorDivision


        CoverPlot.PlotTitle = CurNodeOrGroup
        CoverPlot.DefinePlotAxes(Pa.StartValue, Pa.EndValue, Pb.StartValue, Pb.EndValue _
                                  , Nothing _
                                  , Nothing, PlotXSub, PlotYSub)
        PictureBox1.Refresh()
    End Sub

#End Region


End Class
End Namespace
