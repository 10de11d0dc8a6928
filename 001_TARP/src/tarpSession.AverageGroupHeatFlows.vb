' Computes a last-cycle mean for each cell of five heat-flow arrays (major, minor, sub, sub2 and
' sub3 groups), each indexed as (component, timestep, i, j). For every (i, j) pair and every
' component index 0 through 5, the values at timesteps from Temps.LastCycleStart to
' Temps.LastCycleEnd inclusive are summed. The sum is then divided by the number of timesteps
' counted. The result goes in the timestep slot at index Temps.NoTimesteps, one past the last
' timestep the loops read. It relies on the per-timestep values and the Temps cycle bounds being
' filled before the call, and it reports any runtime error in a message box instead of raising it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Each of the five arrays gets the same treatment in turn. Each (i, j) pair is handled
            ''' independently, so one cell's timestep window or count never affects another cell's
            ''' result.
            ''' </summary>
            Public Sub MakeAverageGroupHeatFlows()
                ' Any runtime error, such as an index past an array's bounds, jumps to L0. Arrays
                ' finished before the error keep their averages. The cell being processed may be
                ' left holding a partial sum rather than a mean.
                On Error GoTo L0
                Dim i, j, k As Integer
                Dim sumel As Integer
                Dim HXMass As Single
                Dim T1 As Single
                Dim T2 As Single
                Dim Q As Single
                Dim A1 As Single
                Dim A2 As Single
                Dim U As Single
                Dim Area As Single
                Dim t As Integer

                ' The method proceeds only when the upper bound of OutputTimeStepsBool equals
                ' NoTimesteps. Otherwise it returns silently and leaves every result slot
                ' unchanged.
                If Not Temps.OutputTimeStepsBool.GetUpperBound(0) = Temps.NoTimesteps Then Exit Sub
                ' Dimensions 2 and 3 are walked over their full bounds, so every (i, j) pair is
                ' averaged, including pairs whose timestep values are all zero.
                For i = 0 To MajorGroupHeatFlows.GetUpperBound(2)
                    For j = 0 To MajorGroupHeatFlows.GetUpperBound(3)
                        ' The counter restarts for each pair, so every mean divides only by the
                        ' timesteps counted for that pair.
                        sumel = 0
                        ' The result slot is cleared before accumulating with +=. Without this, a
                        ' second call would add the new sum onto the previous average.
                        MajorGroupHeatFlows(0, Temps.NoTimesteps, i, j) = 0
                        MajorGroupHeatFlows(1, Temps.NoTimesteps, i, j) = 0
                        MajorGroupHeatFlows(2, Temps.NoTimesteps, i, j) = 0
                        MajorGroupHeatFlows(3, Temps.NoTimesteps, i, j) = 0
                        MajorGroupHeatFlows(4, Temps.NoTimesteps, i, j) = 0
                        MajorGroupHeatFlows(5, Temps.NoTimesteps, i, j) = 0
                        ' The loop stops at NoTimesteps - 1, so it never reads the result slot it
                        ' is writing into. If LastCycleEnd is NoTimesteps or more, the window is
                        ' cut off at the last real timestep.
                        For t = 0 To Temps.NoTimesteps - 1
                            ' Both ends of the window are inclusive. For example, with
                            ' LastCycleStart = 90, LastCycleEnd = 99 and NoTimesteps = 100,
                            ' timesteps 90 to 99 are added and sumel reaches 10.
                            If t >= Temps.LastCycleStart And t <= Temps.LastCycleEnd Then
                                sumel = sumel + 1
                                ' Between here and the division below, the result slot holds a
                                ' running sum, not a mean.
                                MajorGroupHeatFlows(0, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(0, t, i, j)
                                MajorGroupHeatFlows(1, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(1, t, i, j)
                                MajorGroupHeatFlows(2, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(2, t, i, j)
                                MajorGroupHeatFlows(3, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(3, t, i, j)
                                MajorGroupHeatFlows(4, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(4, t, i, j)
                                MajorGroupHeatFlows(5, Temps.NoTimesteps, i, j) += MajorGroupHeatFlows(5, t, i, j)
                            End If
                        Next
                        ' The integer count is tested as a Boolean, so any nonzero count divides.
                        ' When no timestep falls in the window (for example, LastCycleStart
                        ' greater than LastCycleEnd), the slot stays 0 instead of dividing by
                        ' zero.
                        If sumel Then
                            ' The summed slot is replaced by the mean. For example, window values
                            ' 2, 4 and 6 give a sum of 12 and sumel = 3, which stores 4.
                            MajorGroupHeatFlows(0, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(0, Temps.NoTimesteps, i, j) / sumel
                            MajorGroupHeatFlows(1, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(1, Temps.NoTimesteps, i, j) / sumel
                            MajorGroupHeatFlows(2, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(2, Temps.NoTimesteps, i, j) / sumel
                            MajorGroupHeatFlows(3, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(3, Temps.NoTimesteps, i, j) / sumel
                            MajorGroupHeatFlows(4, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(4, Temps.NoTimesteps, i, j) / sumel
                            MajorGroupHeatFlows(5, Temps.NoTimesteps, i, j) = MajorGroupHeatFlows(5, Temps.NoTimesteps, i, j) / sumel
                        End If
                    Next
                Next

                ' The minor-group array gets the same clear, sum and divide sequence, over its own
                ' dimension-2 and dimension-3 bounds.
                For i = 0 To MinorGroupHeatFlows.GetUpperBound(2)
                    For j = 0 To MinorGroupHeatFlows.GetUpperBound(3)
                        sumel = 0
                        ' This clears the minor-group result slot so the += below starts from zero
                        ' on every call.
                        MinorGroupHeatFlows(0, Temps.NoTimesteps, i, j) = 0
                        MinorGroupHeatFlows(1, Temps.NoTimesteps, i, j) = 0
                        MinorGroupHeatFlows(2, Temps.NoTimesteps, i, j) = 0
                        MinorGroupHeatFlows(3, Temps.NoTimesteps, i, j) = 0
                        MinorGroupHeatFlows(4, Temps.NoTimesteps, i, j) = 0
                        MinorGroupHeatFlows(5, Temps.NoTimesteps, i, j) = 0
                        ' As with the major group, t stops before the result slot at index
                        ' NoTimesteps.
                        For t = 0 To Temps.NoTimesteps - 1
                            If t >= Temps.LastCycleStart And t <= Temps.LastCycleEnd Then
                                sumel = sumel + 1
                                MinorGroupHeatFlows(0, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(0, t, i, j)
                                MinorGroupHeatFlows(1, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(1, t, i, j)
                                MinorGroupHeatFlows(2, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(2, t, i, j)
                                MinorGroupHeatFlows(3, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(3, t, i, j)
                                MinorGroupHeatFlows(4, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(4, t, i, j)
                                MinorGroupHeatFlows(5, Temps.NoTimesteps, i, j) += MinorGroupHeatFlows(5, t, i, j)
                            End If
                        Next
                        ' An empty window leaves the minor-group slot at 0.
                        If sumel Then
                            MinorGroupHeatFlows(0, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(0, Temps.NoTimesteps, i, j) / sumel
                            MinorGroupHeatFlows(1, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(1, Temps.NoTimesteps, i, j) / sumel
                            MinorGroupHeatFlows(2, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(2, Temps.NoTimesteps, i, j) / sumel
                            MinorGroupHeatFlows(3, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(3, Temps.NoTimesteps, i, j) / sumel
                            MinorGroupHeatFlows(4, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(4, Temps.NoTimesteps, i, j) / sumel
                            MinorGroupHeatFlows(5, Temps.NoTimesteps, i, j) = MinorGroupHeatFlows(5, Temps.NoTimesteps, i, j) / sumel
                        End If
                    Next
                Next

                ' The sub-group array is averaged the same way, over its own bounds.
                For i = 0 To SubGroupHeatFlows.GetUpperBound(2)
                    For j = 0 To SubGroupHeatFlows.GetUpperBound(3)
                        sumel = 0
                        ' This clears the sub-group result slot before accumulating.
                        SubGroupHeatFlows(0, Temps.NoTimesteps, i, j) = 0
                        SubGroupHeatFlows(1, Temps.NoTimesteps, i, j) = 0
                        SubGroupHeatFlows(2, Temps.NoTimesteps, i, j) = 0
                        SubGroupHeatFlows(3, Temps.NoTimesteps, i, j) = 0
                        SubGroupHeatFlows(4, Temps.NoTimesteps, i, j) = 0
                        SubGroupHeatFlows(5, Temps.NoTimesteps, i, j) = 0
                        ' The loop covers only real timesteps, filtered to the inclusive
                        ' last-cycle window.
                        For t = 0 To Temps.NoTimesteps - 1
                            If t >= Temps.LastCycleStart And t <= Temps.LastCycleEnd Then
                                sumel = sumel + 1
                                SubGroupHeatFlows(0, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(0, t, i, j)
                                SubGroupHeatFlows(1, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(1, t, i, j)
                                SubGroupHeatFlows(2, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(2, t, i, j)
                                SubGroupHeatFlows(3, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(3, t, i, j)
                                SubGroupHeatFlows(4, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(4, t, i, j)
                                SubGroupHeatFlows(5, Temps.NoTimesteps, i, j) += SubGroupHeatFlows(5, t, i, j)
                            End If
                        Next
                        ' Division happens only when at least one timestep was counted.
                        If sumel Then
                            SubGroupHeatFlows(0, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(0, Temps.NoTimesteps, i, j) / sumel
                            SubGroupHeatFlows(1, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(1, Temps.NoTimesteps, i, j) / sumel
                            SubGroupHeatFlows(2, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(2, Temps.NoTimesteps, i, j) / sumel
                            SubGroupHeatFlows(3, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(3, Temps.NoTimesteps, i, j) / sumel
                            SubGroupHeatFlows(4, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(4, Temps.NoTimesteps, i, j) / sumel
                            SubGroupHeatFlows(5, Temps.NoTimesteps, i, j) = SubGroupHeatFlows(5, Temps.NoTimesteps, i, j) / sumel
                        End If
                    Next
                Next

                ' The sub2-group array is averaged the same way, over its own bounds.
                For i = 0 To Sub2GroupHeatFlows.GetUpperBound(2)
                    For j = 0 To Sub2GroupHeatFlows.GetUpperBound(3)
                        sumel = 0
                        ' This clears the sub2-group result slot before accumulating.
                        Sub2GroupHeatFlows(0, Temps.NoTimesteps, i, j) = 0
                        Sub2GroupHeatFlows(1, Temps.NoTimesteps, i, j) = 0
                        Sub2GroupHeatFlows(2, Temps.NoTimesteps, i, j) = 0
                        Sub2GroupHeatFlows(3, Temps.NoTimesteps, i, j) = 0
                        Sub2GroupHeatFlows(4, Temps.NoTimesteps, i, j) = 0
                        Sub2GroupHeatFlows(5, Temps.NoTimesteps, i, j) = 0
                        ' The window test matches the other arrays, so all five means cover the
                        ' same timesteps.
                        For t = 0 To Temps.NoTimesteps - 1
                            If t >= Temps.LastCycleStart And t <= Temps.LastCycleEnd Then
                                sumel = sumel + 1
                                Sub2GroupHeatFlows(0, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(0, t, i, j)
                                Sub2GroupHeatFlows(1, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(1, t, i, j)
                                Sub2GroupHeatFlows(2, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(2, t, i, j)
                                Sub2GroupHeatFlows(3, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(3, t, i, j)
                                Sub2GroupHeatFlows(4, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(4, t, i, j)
                                Sub2GroupHeatFlows(5, Temps.NoTimesteps, i, j) += Sub2GroupHeatFlows(5, t, i, j)
                            End If
                        Next
                        ' A zero count leaves the sub2-group slot at 0.
                        If sumel Then
                            Sub2GroupHeatFlows(0, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(0, Temps.NoTimesteps, i, j) / sumel
                            Sub2GroupHeatFlows(1, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(1, Temps.NoTimesteps, i, j) / sumel
                            Sub2GroupHeatFlows(2, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(2, Temps.NoTimesteps, i, j) / sumel
                            Sub2GroupHeatFlows(3, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(3, Temps.NoTimesteps, i, j) / sumel
                            Sub2GroupHeatFlows(4, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(4, Temps.NoTimesteps, i, j) / sumel
                            Sub2GroupHeatFlows(5, Temps.NoTimesteps, i, j) = Sub2GroupHeatFlows(5, Temps.NoTimesteps, i, j) / sumel
                        End If
                    Next
                Next

                ' The sub3-group array is averaged last. An error in an earlier array skips it
                ' entirely.
                For i = 0 To Sub3GroupHeatFlows.GetUpperBound(2)
                    For j = 0 To Sub3GroupHeatFlows.GetUpperBound(3)
                        sumel = 0
                        ' This clears the sub3-group result slot before accumulating.
                        Sub3GroupHeatFlows(0, Temps.NoTimesteps, i, j) = 0
                        Sub3GroupHeatFlows(1, Temps.NoTimesteps, i, j) = 0
                        Sub3GroupHeatFlows(2, Temps.NoTimesteps, i, j) = 0
                        Sub3GroupHeatFlows(3, Temps.NoTimesteps, i, j) = 0
                        Sub3GroupHeatFlows(4, Temps.NoTimesteps, i, j) = 0
                        Sub3GroupHeatFlows(5, Temps.NoTimesteps, i, j) = 0
                        ' The loop covers real timesteps inside the inclusive last-cycle window.
                        For t = 0 To Temps.NoTimesteps - 1
                            If t >= Temps.LastCycleStart And t <= Temps.LastCycleEnd Then
                                sumel = sumel + 1
                                Sub3GroupHeatFlows(0, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(0, t, i, j)
                                Sub3GroupHeatFlows(1, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(1, t, i, j)
                                Sub3GroupHeatFlows(2, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(2, t, i, j)
                                Sub3GroupHeatFlows(3, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(3, t, i, j)
                                Sub3GroupHeatFlows(4, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(4, t, i, j)
                                Sub3GroupHeatFlows(5, Temps.NoTimesteps, i, j) += Sub3GroupHeatFlows(5, t, i, j)
                            End If
                        Next
                        ' Division happens only when the window held at least one timestep.
                        If sumel Then
                            Sub3GroupHeatFlows(0, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(0, Temps.NoTimesteps, i, j) / sumel
                            Sub3GroupHeatFlows(1, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(1, Temps.NoTimesteps, i, j) / sumel
                            Sub3GroupHeatFlows(2, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(2, Temps.NoTimesteps, i, j) / sumel
                            Sub3GroupHeatFlows(3, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(3, Temps.NoTimesteps, i, j) / sumel
                            Sub3GroupHeatFlows(4, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(4, Temps.NoTimesteps, i, j) / sumel
                            Sub3GroupHeatFlows(5, Temps.NoTimesteps, i, j) = Sub3GroupHeatFlows(5, Temps.NoTimesteps, i, j) / sumel
                        End If
                    Next
                Next
                ' Exiting here keeps a successful run from falling into the error handler and
                ' showing a message.
                Exit Sub
' Control reaches this label only through the On Error jump.
L0:
                ' The method name and error description are joined with a carriage return and line
                ' feed. After the message the Sub ends normally, so callers see no exception and
                ' cannot tell that averaging stopped early.
                MsgBox("Error in MakeAverageGroupHeatFlows:" & Chr(13) & Chr(10) & Err.Description)
            End Sub
        End Class
    End Class
End Class
End Namespace
