Option Strict Off
Option Explicit On

Namespace TARP
Partial Public Class GraphicalHMObjects
#Region "GHMBoxes"

    Partial Class HMBoxCollection
        Inherits CollectionBase
        ''' <summary>
        ''' The corner codes HMBox.HitTest returns.
        ''' </summary>
        Public Enum SizingVarsEnum
            NorthWest = 11
            NorthEast = 12
            SouthEast = 13
            SouthWest = 14
        End Enum
        Partial Public Class HMBox
            '** HITTEST determines if the point supplied as X,Y is inside the GHMBox
            Public Function HitTest(ByVal x As Single, ByVal y As Single) As Byte
                ' A hidden box returns 0, the default value of a Byte, so it never reports a hit.
                If Visible = False Then
                    Exit Function
                ElseIf x <= Left - 10 AndAlso x >= Right + 10 AndAlso y <= Top - 10 AndAlso y >= Bottom + 10 Then
                    HitTest = 0
                ElseIf Math.Sqrt((x - Left) ^ 2 + (y - Top) ^ 2) < 10 Then '   'check corners if the point is in any
                    HitTest = SizingVarsEnum.NorthWest   'top left hand corner
                ElseIf Math.Sqrt((x - Right) ^ 2 + (y - Top) ^ 2) < 10 Then
                    HitTest = SizingVarsEnum.NorthEast  'top right hand corner
                ElseIf Math.Sqrt((x - Right) ^ 2 + (y - Bottom) ^ 2) < 10 Then
                    HitTest = SizingVarsEnum.SouthEast   'bottom right hand corner
                ElseIf Math.Sqrt((x - Left) ^ 2 + (y - Bottom) ^ 2) < 10 Then
                    HitTest = SizingVarsEnum.SouthWest   'bottom left hand corner
                ElseIf x >= Left And x <= Right And y >= Top And y <= Bottom Then
                    HitTest = 1  ' point is inside box or bang on edge
                Else
                    HitTest = 0
                End If
            End Function
            ''' <summary>
            ''' Field order here must match LoadBox exactly. Width and Height are not written;
            ''' LoadBox rebuilds them from the edges.
            ''' </summary>
            Public Sub SaveBox(ByVal w As System.IO.BinaryWriter)
                'Consistent format for all box reading and writing

                w.Write(Name)
                w.Write(Top)
                w.Write(Left)
                w.Write(Bottom)
                w.Write(Right)
                w.Write(TextTop)
                w.Write(TextBot)
                w.Write(TextFont.Name)
                ' The font size is stored as a whole number. CInt rounds to nearest with halves to
                ' even, so 8.25 reloads as 8 and 10.5 as 10.
                w.Write(CInt(TextFont.Size))
                w.Write(Visible)
                w.Write(ShowLinUnconnected)
                w.Write(ShowRadUnconnected)
                w.Write(LocalBoxValue)

            End Sub

            ''' <summary>
            ''' Version decides which trailing fields are read. Below 3, reading stops after
            ''' Visible. Version 3 adds the two unconnected flags, and 4 or more adds LocalBoxValue.
            ''' SaveBox always writes all of them, so its output must be read with Version 4 or
            ''' more. Otherwise the stream is left positioned before the unread fields.
            ''' </summary>
            Public Sub LoadBox(ByVal w As System.IO.BinaryReader, Optional ByVal Version As Integer = 0)
                With Me
                    'Consistent format for all box reading and writing
                    Dim FontName As String
                    Dim FontSize As Integer

                    .Name = w.ReadString
                    .Top = w.ReadSingle
                    .Left = w.ReadSingle
                    .Bottom = w.ReadSingle
                    .Right = w.ReadSingle
                    .TextTop = w.ReadString
                    .TextBot = w.ReadString
                    FontName = w.ReadString
                    FontSize = w.ReadInt32
                    .Visible = w.ReadBoolean
                    If Version >= 3 Then
                        .ShowLinUnconnected = w.ReadBoolean
                        .ShowRadUnconnected = w.ReadBoolean
                    End If
                    If Version >= 4 Then
                        .LocalBoxValue = w.ReadByte
                    End If

                    ' TempVisible restarts equal to the stored Visible each time a box is loaded.
                    .TempVisible = .Visible
                    ' The font is rebuilt from the stored name and whole-number size, so font
                    ' style is not kept across save and load.
                    .TextFont = New Font(FontName, FontSize)

                    ' Example: Left 10, Right 110, Top 20, Bottom 70 gives Width 100 and Height
                    ' 50.
                    .Width = .Right - .Left
                    .Height = .Bottom - .Top
                End With
            End Sub
            Public Function Clone() As HMBox
                Dim i, j As Integer
                Dim G As New HMBox

                G.Top = Top
                G.Left = Left
                G.Width = Width
                G.Height = Height
                G.TextTop = TextTop
                G.TextBot = TextBot
                ' The font is cloned so the copy and the original each own their own Font.
                G.TextFont = CType(TextFont.Clone, Font)
                G.Visible = Visible
                G.TempVisible = TempVisible
                G.IsSelected = IsSelected
                G.Tag = Tag
                G.HeatApplied = HeatApplied
                G.Temperature = Temperature
                G.Tmin = Tmin
                G.Tmax = Tmax
                G.HeatImbalance = HeatImbalance
                ' The source must have HeatSummary with at least 8 elements and PointLocations of
                ' at least 2 by 4, or these copies throw. The copy always gets exactly these
                ' sizes.
                ReDim G.HeatSummary(7)
                G.HeatSummary(0) = HeatSummary(0)
                G.HeatSummary(1) = HeatSummary(1)
                G.HeatSummary(2) = HeatSummary(2)
                G.HeatSummary(3) = HeatSummary(3)
                G.HeatSummary(4) = HeatSummary(4)
                G.HeatSummary(5) = HeatSummary(5)
                G.HeatSummary(6) = HeatSummary(6)
                G.HeatSummary(7) = HeatSummary(7)
                G.LinHeatInImbalance = LinHeatInImbalance
                G.RadHeatInImbalance = RadHeatInImbalance
                G.RdkHeatInImbalance = RdkHeatInImbalance
                G.LinHeatOutImbalance = LinHeatOutImbalance
                G.RadHeatOutImbalance = RadHeatOutImbalance
                G.RdkHeatOutImbalance = RdkHeatOutImbalance
                G.ShowLinUnconnected = ShowLinUnconnected
                G.ShowRadUnconnected = ShowRadUnconnected
                ' A missing HeatFlows stays missing in the copy instead of becoming an empty
                ' array.
                If IsNothing(HeatFlows) Then
                    G.HeatFlows = Nothing
                Else
                    ' ReDim takes upper bounds, so the copy keeps the source shape; a source with
                    ' bounds 2 and 4 gives a 3 by 5 copy.
                    ReDim G.HeatFlows(HeatFlows.GetUpperBound(0), HeatFlows.GetUpperBound(1))
                    For i = 0 To HeatFlows.GetUpperBound(0)
                        For j = 0 To HeatFlows.GetUpperBound(1)
                            G.HeatFlows(i, j) = HeatFlows(i, j)
                        Next
                    Next
                End If
                G.TextColor = TextColor
                G.BackgroundColor = BackgroundColor
                G.Moving = Moving
                G.Resizing = Resizing
                G.MovingLeft = MovingLeft
                G.MovingTop = MovingTop
                G.MovingOffsetLeft = MovingOffsetLeft
                G.MovingOffsetTop = MovingOffsetTop
                G.ResizingWidth = ResizingWidth
                G.ResizingHeight = ResizingHeight
                G.OriginX = OriginX
                G.OriginY = OriginY
                ReDim G.PointLocations(1, 3)
                G.PointLocations(0, 0) = PointLocations(0, 0)
                G.PointLocations(0, 1) = PointLocations(0, 1)
                G.PointLocations(0, 2) = PointLocations(0, 2)
                G.PointLocations(0, 3) = PointLocations(0, 3)
                G.PointLocations(1, 0) = PointLocations(1, 0)
                G.PointLocations(1, 1) = PointLocations(1, 1)
                G.PointLocations(1, 2) = PointLocations(1, 2)
                G.PointLocations(1, 3) = PointLocations(1, 3)
                G.Bottom = Bottom
                G.Right = Right

                Return G
            End Function
        End Class

    End Class
#End Region
#Region "Connectors"

    Partial Class HMConnectorCollection
        Inherits CollectionBase

        'The next Four Variables are only used (and badly) for the Name defined array. Theey are used for after their initial assignment
        'in this class only, but are not updated when members are removed from Teh Collection. (ie they would be wrong if used in the main body of code)

        Private SortedNameList() As String
        Private SortedIndexList() As Integer
        Private SortedName2List() As String
        Private SortedIndex2List() As Integer

        Public Sub Add(ByVal ConnectorName As String)

            Dim c As New Connector
            c.Name = ConnectorName

            MyBase.List.Add(c)

        End Sub
        ' Removes specified Connector from the collection
        ' * Name                    STRING - The Name of the connector to be removed
        Public Sub Remove(ByVal Name As String)
            Dim i As Integer
            Dim MatchIndex As Integer

            ' Only the first connector whose name matches exactly, including case, is removed.
            For i = 0 To Count - 1
                If Me.Item(i).Name = Name Then
                    MatchIndex = i
                    Exit For
                End If

            Next i
            ' After a For loop runs to completion i equals Count. Reaching here with i = Count
            ' therefore means no match, which includes an empty collection.
            If i = Me.Count Then
                MsgBox(Name & " is not defined as a GHMConnector")
            Else
                If MatchIndex > Me.Count - 1 Or MatchIndex < 0 Then
                    MessageBox.Show("Invalid Index")
                Else
                    List.RemoveAt(MatchIndex) 'removes the object from the collection
                    'note That in general we need to follow the remove with a
                    'doevents so that the system can cleanup any baggage created by the
                    'object. in this case no
                End If
            End If

        End Sub
        Default Public Overloads Property Item(ByVal index As Integer) As Connector
            Get

                ' An index outside 0 to Count - 1 returns Nothing instead of throwing.
                If index < 0 Or index > Me.Count - 1 Then
                    Return Nothing
                Else
                    Return List(index) 'returns the class object from the collection
                End If

            End Get
            Set(ByVal Value As Connector)

                ' for each item accessed by index, we are affectively replacing
                'what is in the collection at that index with the value passed to the property

                'Also Collection can also be observed like array doesn't require add thing except for the name

                Dim i, j As Integer

                ' In the setter an index outside 0 to Count - 1 throws from the underlying list
                ' here, unlike the getter, which returns Nothing.
                List(index) = CType(List(index), Connector)

                ' Fields are copied into the stored object rather than replacing it, so references
                ' already held to it see the change. Name is kept.
                With List.Item(index)
                    .AutoDraw = Value.AutoDraw
                    .BoxStart = Value.BoxStart
                    .BoxEnd = Value.BoxEnd
                    .StartLocation = Value.StartLocation
                    .EndLocation = Value.EndLocation
                    .TextLocation = Value.TextLocation
                    .Visible = Value.Visible
                    ' TempVisible is taken from Value.Visible, not Value.TempVisible, so assigning
                    ' a connector clears any temporary hide.
                    .TempVisible = Value.Visible
                    .Color = Value.Color
                    .LineType = Value.LineType
                    .IsSelected = Value.IsSelected
                    .Tag = Value.Tag
                    .Moving = Value.Moving
                    .OriginX = Value.OriginX
                    .OriginY = Value.OriginY

                    .MovingLeft = Value.MovingLeft
                    .MovingTop = Value.MovingTop
                    .MovingText = Value.MovingText
                    .UpdatePoints = Value.UpdatePoints
                    ' The font is cloned so the stored connector does not share Value's Font.
                    ' Value.TextFont must not be Nothing.
                    .TextFont = Value.TextFont.Clone
                    .TextStr = Value.TextStr
                    .TotHeatFlow = Value.TotHeatFlow
                    .LinHeatFlow = Value.LinHeatFlow
                    .RadHeatFlow = Value.RadHeatFlow
                    .RdkHeatFlow = Value.RdkHeatFlow
                    .LinConductance = Value.LinConductance
                    .RadConductance = Value.RadConductance
                    .RdkConductance = Value.RdkConductance

                    ' PointLocations is copied element by element with Value's bounds, so later
                    ' edits to Value's array do not reach the stored connector. Nothing stays
                    ' Nothing.
                    If IsNothing(Value.PointLocations) Then
                        Me.Item(index).PointLocations = Nothing
                    Else
                        ReDim Me.Item(index).PointLocations(Value.PointLocations.GetUpperBound(0), Value.PointLocations.GetUpperBound(1))
                        For i = 0 To Me.Item(index).PointLocations.GetUpperBound(0)
                            For j = 0 To Me.Item(index).PointLocations.GetUpperBound(1)
                                Me.Item(index).PointLocations(i, j) = Value.PointLocations(i, j)
                            Next j
                        Next i
                    End If
                End With

            End Set

        End Property
        Default Public Overloads Property Item(ByVal Name As String) As Connector
            Get


                'We know after the connectors have been loaded they will not change. So we can save the data if it has not
                'been read. Note value will be reset in load as it is read from file.
                '
                'Note unlike the GHMBox we mainatain a seperate sorting array for speed and keep the arrangement of the 
                'collection the same as the first read in from the file.
                '
                'Testing / Postpro - If you need to access any field such as the names in the connector.
                'Remember the order of anyarray listing the names, will not be the same as the order in the 
                'collection
                'Use  the property directly e.g.  GHMConnectors.item(2).name to get the name from the array.

                Dim m As Integer
                Dim Connector As Connector
                Dim LOC As Integer

                ' The lookup arrays are built once, on the first name lookup, and never rebuilt.
                ' Connectors added after that call cannot be found by name. Keys are upper-cased
                ' here and the searched name is upper-cased too, so this lookup ignores case.
                If IsNothing(SortedNameList) OrElse IsNothing(SortedName2List) Then
                    ReDim SortedNameList(Count - 1)
                    ReDim SortedIndexList(Count - 1)
                    ReDim SortedName2List(Count - 1)
                    ReDim SortedIndex2List(Count - 1)
                    For m = 0 To Count - 1
                        ' Position m in each unsorted list records the collection index m.
                        ' QuickSort reorders the index arrays along with the names, so a hit at a
                        ' sorted position maps back to the collection slot.
                        SortedNameList(m) = List(m).name.toupper
                        SortedIndexList(m) = m
                        ' When the connector's own name is already "BoxStart-BoxEnd", the
                        ' alternate key is the reversed pair. So a link named "A-B" between boxes
                        ' A and B is also found as "B-A". A link with any other name gets "A-B" as
                        ' its alternate key.
                        If List(m).Name.toupper = (List(m).BoxStart & "-" & List(m).BoxEnd).toupper Then
                            SortedName2List(m) = (List.Item(m).BoxEnd & "-" & List.Item(m).BoxStart).ToUpper
                        Else
                            SortedName2List(m) = (List.Item(m).BoxStart & "-" & List.Item(m).BoxEnd).ToUpper
                        End If
                        SortedIndex2List(m) = m
                    Next m

                    'Sort the Name Array into the sorted Index Array as well (maintain the same order as the
                    'array
                    QuickSort(SortedNameList, 0, Count - 1, True, CompareOptions.LongThenString, SortedIndexList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                    ' The alternate keys get their own index array because they sort into a
                    ' different order from the names.
                    QuickSort(SortedName2List, 0, Count - 1, True, CompareOptions.LongThenString, SortedIndex2List, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                End If
                ' The connector's own name is tried before the box-pair key. If a name matches one
                ' connector's name and another's box pair, the first is returned.
                LOC = BinarySearch(Name.ToUpper, SortedNameList, CompareOptions.LongThenString, -1, 0, -1)
                If LOC <> -1 Then
                    ' The collection order is left untouched; only the sorted copies are searched.
                    Connector = List(SortedIndexList(LOC))
                Else
                    LOC = BinarySearch(Name.ToUpper, SortedName2List, CompareOptions.LongThenString, -1, 0, -1)
                    If LOC <> -1 Then
                        Connector = List(SortedIndex2List(LOC))
                    Else
                        ' A name matching neither key returns Nothing rather than raising an
                        ' error.
                        Return Nothing
                    End If
                End If
                Return Connector

            End Get
            Set(ByVal Value As Connector)

                Dim m, j As Integer
                Dim i As Integer

                'We know after the connectors have been loaded they will not change. So we can save the data if it has not
                'been read. Note value will be reset in load as it is read from file.
                '
                'Note unlike the GHMBox we mainatain a seperate sorting array for speed and keep the arrangement of the 
                'collection the same as the first read in from the file.
                '
                'Testing / Postpro - If you need to access any field such as the names in the connector.
                'Remember the order of anyarray listing the names,connector will not be the same as the order in the 
                'collection
                'Use  the property directly e.g.  GHMConnectors.item(2).name to get the name from the array.

                If IsNothing(SortedNameList) Then
                    ReDim SortedNameList(Count - 1)
                    ReDim SortedIndexList(Count - 1)
                    For m = 0 To Count - 1
                        SortedNameList(m) = List(m).name.toupper
                        SortedIndexList(m) = m
                    Next m

                    'Sort the Name Array into the sorted Index Array as well (maintain the same order as the
                    'array
                    QuickSort(SortedNameList, 0, Count - 1, True, CompareOptions.LongThenString, SortedIndexList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                End If

                ' This search ignores case and looks only at connector names, never at
                ' the box-pair keys.
                m = BinarySearch(Name.ToUpper, SortedNameList, CompareOptions.LongThenString, -1, 0, -1)

                ' An unmatched name leaves the collection unchanged and shows no message.
                If m <> -1 Then
                    m = SortedIndexList(m)
                    i = m
                    MyBase.List(i) = CType(List(i), Connector)

                    ' Fields are copied into the existing object instead of replacing it, so any
                    ' reference already held to this connector sees the new values. Name is kept
                    ' as it was.
                    With List.Item(i)
                        .AutoDraw = Value.AutoDraw
                        .BoxStart = Value.BoxStart
                        .BoxEnd = Value.BoxEnd
                        .StartLocation = Value.StartLocation
                        .EndLocation = Value.EndLocation
                        .TextLocation = Value.TextLocation
                        .Visible = Value.Visible
                        .TempVisible = Value.Visible
                        .Color = Value.Color
                        .LineType = Value.LineType
                        .IsSelected = Value.IsSelected
                        .Tag = Value.Tag
                        .Moving = Value.Moving
                        .OriginX = Value.OriginX
                        .OriginY = Value.OriginY
                        .MovingLeft = Value.MovingLeft
                        .MovingTop = Value.MovingTop
                        .MovingText = Value.MovingText
                        .UpdatePoints = Value.UpdatePoints
                        .TextFont = Value.TextFont.Clone
                        .TextStr = Value.TextStr
                        .TotHeatFlow = Value.TotHeatFlow
                        .LinHeatFlow = Value.LinHeatFlow
                        .RadHeatFlow = Value.RadHeatFlow
                        .RdkHeatFlow = Value.RdkHeatFlow
                        .LinConductance = Value.LinConductance
                        .RadConductance = Value.RadConductance
                        .RdkConductance = Value.RdkConductance
                        If IsNothing(Value.PointLocations) Then
                            ' m now holds the collection index, because i is reused as a loop
                            ' counter below.
                            Me.Item(m).PointLocations = Nothing
                        Else
                            ReDim Me.Item(m).PointLocations(Value.PointLocations.GetUpperBound(0), Value.PointLocations.GetUpperBound(1))
                            For i = 0 To Me.Item(m).PointLocations.GetUpperBound(0)
                                For j = 0 To Me.Item(m).PointLocations.GetUpperBound(1)
                                    Me.Item(m).PointLocations(i, j) = Value.PointLocations(i, j)
                                Next j
                            Next i
                        End If
                    End With
                End If
            End Set
        End Property
#Region "Connector Class"

        Partial Class Connector
            Public Name As String 'GHM Box OBJECT
            Public AutoDraw As Boolean = True
            Public BoxStart As String 'Name of Starting GHM Box
            Public BoxEnd As String 'Name of Ending GHM Box
            Public StartLocation As Double '% along Starting Box
            Public EndLocation As Double '% along Ending Box
            Public TextLocation As Double = 0.5 ' Location Of the Text, (0 = StartBox 1=Endbox
            Public Visible As Boolean = True 'Careful. This ones not graphical either: rather a record of whether this field has
            Public TempVisible As Boolean = True 'been identified by a user to not draw for some reason.
            Public Version As Integer
            Public Color As String = "Black"
            Public LineType As String = "Solid"
            Public Weight As Integer = 1
            Public IsSelected As Boolean

            Public Tag As String  'Field of text previously used to identify number of connectors in Parralell box.
            Public Moving As Boolean
            Public OriginX, OriginY, MovingLeft, MovingTop As Single
            Public MovingText As Boolean
            Public UpdatePoints As Boolean = False
            Public TextFont As Font  'Font for the text
            Public TextStr As String
            Public TotHeatFlow As Single
            Public LinHeatFlow As Single
            Public RadHeatFlow As Single
            Public RdkHeatFlow As Single
            Public LinConductance As Single
            Public RadConductance As Single
            Public RdkConductance As Single

            'Note this field is not used For Validity test as is used for redrawing
            'So This is Not Tested or Valid
            Public PointLocations(,) As Single

        End Class
#End Region
    End Class
#End Region

End Class
End Namespace
