' Holds a list of HMBox objects that can be reached by position or by name, where each HMBox
' carries a box's layout, two text lines, thermal results and drag or resize state. Both setters
' copy the incoming box's fields into the box already stored, instead of swapping the reference,
' so any code holding that box sees the new values. The name indexer builds a sorted copy of the
' names, with a parallel array of list positions, on first use and then binary-searches it.
' Lookups keep using those arrays as first built until SortedNameList is set back to Nothing.
Option Strict Off
Option Explicit On


Namespace TARP
Partial Public Class GraphicalHMObjects
	Partial Public Class HMBoxCollection
		Inherits CollectionBase
		
		Default Property Item(ByVal index As Integer) As HMBox
			Get 
				' An out-of-range index returns Nothing instead of throwing, so an empty
				' collection returns Nothing for every index.
				If index < 0 Or index > Count - 1 Then 
					Return Nothing
				Else
					Return List(index)
				End If
			End Get
			Set(ByVal Value As HMBox)
				'This Set procedure is critical as it allows full values to be set
				Dim Box As HMBox = Item(index)
				With Box
				
				    .Top = Value.Top
				    .Left = Value.Left
				    .Width = Value.Width
                    .Height = Value.Height
                    .TextTop = Value.TextTop
                    .TextBot = Value.TextBot
                    ' Clone gives the stored box its own Font copy, so disposing or changing the
                    ' source's font does not affect it.
                    .TextFont = Value.TextFont.Clone
                    .Visible = Value.Visible
                    .IsSelected = Value.IsSelected
                    .Tag = Value.Tag
                    .HeatApplied = Value.HeatApplied
                    .Temperature = Value.Temperature
                    .Tmin = Value.Tmin
                    .Tmax = Value.Tmax
                    .HeatImbalance = Value.HeatImbalance
                    ' The fresh eight-slot array keeps the target from sharing the source's array,
                    ' and the source must have at least slots 0 to 7.
                    ReDim .HeatSummary(7)
                    .HeatSummary(0) = Value.HeatSummary(0)
                    .HeatSummary(1) = Value.HeatSummary(1)
                    .HeatSummary(2) = Value.HeatSummary(2)
                    .HeatSummary(3) = Value.HeatSummary(3)
                    .HeatSummary(4) = Value.HeatSummary(4)
                    .HeatSummary(5) = Value.HeatSummary(5)
                    .HeatSummary(6) = Value.HeatSummary(6)
                    .HeatSummary(7) = Value.HeatSummary(7)
                    ' HeatFlows may be Nothing; otherwise a new array with the same bounds is
                    ' filled element by element, for example bounds (2, 4) give 3 by 5, so 15
                    ' copies.
                    If IsNothing(Value.HeatFlows) Then
                        .HeatFlows = Nothing
                    Else 
                        ReDim .HeatFlows(Value.HeatFlows.GetUpperBound(0), Value.HeatFlows.GetUpperBound(1))
                        Dim i As Integer, j As Integer
                        For i = 0 To Value.HeatFlows.GetUpperBound(0)
                            For j = 0 To Value.HeatFlows.GetUpperBound(1)
                                .HeatFlows(i, j) = Value.HeatFlows(i, j)
                            Next
                        Next
                    End If
                    .TextColor = Value.TextColor
                    .BackgroundColor = Value.BackgroundColor
				    .Moving = Value.Moving
				    .Resizing = Value.Resizing
				    .MovingLeft = Value.MovingLeft
				    .MovingTop = Value.MovingTop
				    .MovingOffsetLeft = Value.MovingOffsetLeft
				    .MovingOffsetTop = Value.MovingOffsetTop
				    .ResizingWidth = Value.ResizingWidth
				    .ResizingHeight = Value.ResizingHeight
				    .OriginX = Value.OriginX
				    .OriginY = Value.OriginY
                    ' PointLocations is always rebuilt as 2 by 4 and copied slot by slot, so later
                    ' edits to the source array do not reach the target.
                    ReDim .PointLocations(1, 3)
                    .PointLocations(0, 0) = Value.PointLocations(0, 0)
                    .PointLocations(0, 1) = Value.PointLocations(0, 1)
                    .PointLocations(0, 2) = Value.PointLocations(0, 2)
                    .PointLocations(0, 3) = Value.PointLocations(0, 3)
                    .PointLocations(1, 0) = Value.PointLocations(1, 0)
                    .PointLocations(1, 1) = Value.PointLocations(1, 1)
                    .PointLocations(1, 2) = Value.PointLocations(1, 2)
                    .PointLocations(1, 3) = Value.PointLocations(1, 3)
                    ' Bottom and Right are copied as stored values, not recomputed from Top plus
                    ' Height or Left plus Width. Unlike the name setter, TempVisible is left
                    ' unchanged here.
                    .Bottom = Value.Bottom
                    .Right = Value.Right

				End With
			End Set
		End Property
		
		Default Public Property Item(ByVal Name As String, Optional ByVal CheckIfExists As Boolean = False) As HMBox
			Get
				Dim Found, i, j As Integer
				
				' The sorted arrays are built only while SortedNameList is Nothing, so later
				' lookups skip straight to the search.
				If IsNothing(SortedNameList) Then
					
					' With Count 0 these become empty arrays (upper bound -1).
					ReDim SortedNameList(Count - 1)
					ReDim SortedIndexList(Count - 1)
					For i = 0 To Count - 1
						SortedNameList(i) = List(i).name
						SortedIndexList(i) = i
					Next
					
					' SortedIndexList is reordered along with the names, so SortedIndexList(k)
					' stays the list position of the k-th sorted name. For example, if the sort
					' puts the box at position 1 first, then SortedIndexList(0) = 1.
					QuickSort(SortedNameList, 0, Count - 1, True, Common.CompareOptions.LongThenString, SortedIndexList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
					
				End If
				
				' A result of -1 means no match; any other value is a slot in the sorted arrays,
				' which is then mapped back to a list position.
				Found = BinarySearch(Name, SortedNameList, Common.CompareOptions.LongThenString, -1, 0, -1)
				
				If Not Found = -1 Then 
					Return List(SortedIndexList(Found))
				Else
					' Passing CheckIfExists = True suppresses the message box, so callers can
					' probe for a name quietly. Either way Nothing is returned.
					If Not CheckIfExists Then MsgBox("GHMBox " & Name & " not found..")
					Return Nothing
				End If
				
			End Get
			Set(ByVal Value As HMBox)
				'This Set procedure is critical as it allows full values to be set
				
				Dim Found, i, j As Integer
				
				' Uses the same sorted arrays as the getter and builds them the same way if they
				' are not there yet.
				If IsNothing(SortedNameList) Then
					
					ReDim SortedNameList(Count - 1)
					ReDim SortedIndexList(Count - 1)
					For i = 0 To Count - 1
						SortedNameList(i) = List(i).name
						SortedIndexList(i) = i
					Next
					
					QuickSort(SortedNameList, 0, Count - 1, True, Common.CompareOptions.LongThenString, SortedIndexList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
					
				End If
			
				Found = BinarySearch(Name, SortedNameList, Common.CompareOptions.LongThenString, -1, 0, -1)
				
				' An unknown name makes this setter do nothing, with no message.
				If Not Found = -1 Then 
					
					' Goes through the integer indexer to reach the stored object itself, so the
					' assignments below change the box in the list.
					With Item(SortedIndexList(Found))
										
					.Top = Value.Top
				    .Left = Value.Left
				    .Width = Value.Width
                    .Height = Value.Height
                    .TextTop = Value.TextTop
                    .TextBot = Value.TextBot
                    .TextFont = Value.TextFont.Clone
                    .Visible = Value.Visible
                    ' TempVisible is synced to the newly copied Visible value.
                    .TempVisible = .Visible
                    .IsSelected = Value.IsSelected
                    .Tag = Value.Tag
                    .HeatApplied = Value.HeatApplied
                    .Temperature = Value.Temperature
                    .Tmin = Value.Tmin
                    .Tmax = Value.Tmax
                    .HeatImbalance = Value.HeatImbalance
                    ReDim .HeatSummary(7)
                    .HeatSummary(0) = Value.HeatSummary(0)
                    .HeatSummary(1) = Value.HeatSummary(1)
                    .HeatSummary(2) = Value.HeatSummary(2)
                    .HeatSummary(3) = Value.HeatSummary(3)
                    .HeatSummary(4) = Value.HeatSummary(4)
                    .HeatSummary(5) = Value.HeatSummary(5)
                    .HeatSummary(6) = Value.HeatSummary(6)
                    .HeatSummary(7) = Value.HeatSummary(7)
                    If IsNothing(Value.HeatFlows) Then
                        .HeatFlows = Nothing
                    Else
                        ReDim .HeatFlows(Value.HeatFlows.GetUpperBound(0), Value.HeatFlows.GetUpperBound(1))
                        For i = 0 To Value.HeatFlows.GetUpperBound(0)
                            For j = 0 To Value.HeatFlows.GetUpperBound(1)
                                .HeatFlows(i, j) = Value.HeatFlows(i, j)
                            Next
                        Next
                    End If
                    .TextColor = Value.TextColor
                    .BackgroundColor = Value.BackgroundColor
				    .Moving = Value.Moving
				    .Resizing = Value.Resizing
				    .MovingLeft = Value.MovingLeft
				    .MovingTop = Value.MovingTop
				    .MovingOffsetLeft = Value.MovingOffsetLeft
				    .MovingOffsetTop = Value.MovingOffsetTop
				    .ResizingWidth = Value.ResizingWidth
				    .ResizingHeight = Value.ResizingHeight
				    .OriginX = Value.OriginX
				    .OriginY = Value.OriginY
                    ReDim .PointLocations(1, 3)
                    .PointLocations(0, 0) = Value.PointLocations(0, 0)
                    .PointLocations(0, 1) = Value.PointLocations(0, 1)
                    .PointLocations(0, 2) = Value.PointLocations(0, 2)
                    .PointLocations(0, 3) = Value.PointLocations(0, 3)
                    .PointLocations(1, 0) = Value.PointLocations(1, 0)
                    .PointLocations(1, 1) = Value.PointLocations(1, 1)
                    .PointLocations(1, 2) = Value.PointLocations(1, 2)
                    .PointLocations(1, 3) = Value.PointLocations(1, 3)
                    .Bottom = Value.Bottom
                    .Right = Value.Right
                End With
                
                End If
			End Set
		End Property
		
	Partial Public Class HMBox
        ''' <summary>
        ''' Name is the key the name indexer sorts and searches on. Neither setter copies it, so a
        ''' box keeps its key when its values are replaced.
        ''' </summary>
        Public Name As String
        Public Top As Single
        Public Left As Single
        Public Bottom As Single
        Public Right As Single
        Public Width As Single
        Public Height As Single
        Public TextTop As String
        Public TextBot As String
        Public TextFont As Font
        Public Visible As Boolean = True
        Public TempVisible As Boolean = True
        Public IsSelected As Boolean
        Public IsInsulation As Boolean = False
        Public HasInsulation As Boolean = False
        Public Tag As String
        Public HeatApplied As Single
        Public Temperature As Single
        Public Tmax As Single
        Public Tmin As Single
        Public HeatImbalance As Single
        Public Environment As Single
        Public LinHeatInImbalance As Single
        Public LinHeatOutImbalance As Single
        Public RadHeatInImbalance As Single
        Public RadHeatOutImbalance As Single
        Public RdkHeatInImbalance As Single
        Public RdkHeatOutImbalance As Single
        Public InsLinHeatInImbalance As Single
        Public InsLinHeatOutImbalance As Single
        Public InsRadHeatInImbalance As Single
        Public InsRadHeatOutImbalance As Single
        Public InsRdkHeatInImbalance As Single
        Public InsRdkHeatOutImbalance As Single
        Public HeatThruInsulation As Single
        Public ShowLinUnconnected As Boolean = True
        Public ShowRadUnconnected As Boolean = True
        Public LocalBoxValue As Byte
        ''' <summary>
        ''' Has eight slots, 0 to 7, and both setters copy exactly these.
        ''' </summary>
        Public HeatSummary(7) As Single
        ''' <summary>
        ''' Two-dimensional and may be Nothing; the setters copy whatever bounds it has.
        ''' </summary>
        Public HeatFlows(,) As Single
        ''' <summary>
        ''' Colors are kept as strings, not Color values.
        ''' </summary>
        Public TextColor As String = "Red"
        Public BackgroundColor As String = "White"
        Public Version As Integer
        ''' <summary>
        ''' Drag and resize state; the setters copy it along with layout.
        ''' </summary>
        Public Moving As Boolean = False
        Public Resizing As Boolean = False
        Public MovingLeft As Single
        Public MovingTop As Single
        Public MovingOffsetLeft As Single
        Public MovingOffsetTop As Single
        Public ResizingWidth As Single
        Public ResizingHeight As Single
        Public OriginX As Single
        Public OriginY As Single
        ''' <summary>
        ''' Holds 2 rows by 4 columns, the shape both setters rebuild.
        ''' </summary>
        Public PointLocations(1, 3) As Single
        Public GraphicsObject As Graphics
        
		''' <summary>
		''' Only ever enlarges the box so both text lines fit with a 10% margin, and never shrinks
		''' it. For example, if TextTop measures 80 wide, TextBot 60 wide, and each is 15 high,
		''' Width becomes at least 88 and Height at least 33.
		''' </summary>
		Public Sub SetMinHeightAndWidth()
            ' The bitmap exists only to give a Graphics surface for MeasureString, and both are
            ' disposed at the end.
            Dim X As Bitmap = New Bitmap(1000, 1000)
            Dim DrawingGraphics As Graphics = Graphics.FromImage(X)
            ' Width is driven by the wider of the two lines; when both are equal, the TextBot
            ' branch gives the same result.
            If DrawingGraphics.MeasureString(TextTop, TextFont).Width > _
                DrawingGraphics.MeasureString(TextBot, TextFont).Width Then
                If Width < DrawingGraphics.MeasureString(TextTop, TextFont).Width * 1.1 Then
                    Width = DrawingGraphics.MeasureString(TextTop, TextFont).Width * 1.1
                End If
            Else
                If Width < DrawingGraphics.MeasureString(TextBot, TextFont).Width * 1.1 Then
                    Width = DrawingGraphics.MeasureString(TextBot, TextFont).Width * 1.1
                End If
            End If
            ' Height must cover both lines stacked, so their heights are added before the 10%
            ' margin.
            If Height < (DrawingGraphics.MeasureString(TextTop, TextFont).Height _
            + DrawingGraphics.MeasureString(TextBot, TextFont).Height) * 1.1 Then
                Height = (DrawingGraphics.MeasureString(TextTop, TextFont).Height _
                + DrawingGraphics.MeasureString(TextBot, TextFont).Height) * 1.1
            End If
            DrawingGraphics.Dispose()
            X.Dispose()
		End Sub
	End Class
	End Class
End Class
End Namespace
