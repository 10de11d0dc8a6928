' Gathers temperature limits and fills a component-link grid for the SpreadObjects class.
' GetTempLimits reads the Requirements list and then the Designs list. For each item it takes the
' last entry of each limit series and writes it into a string table, one column per item, with the
' first index choosing the field. PopulateComponentLinks works only from the first entry of
' SpreadGlobals.SpreadData.Analysis. It lists that entry's non-blank requirement names, then its
' non-blank design element names with their types. Both methods put requirements ahead of design
' elements in their output.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Collections.Generic


Namespace TARP
Partial Public Class SpreadObjects

    ''' <summary>
    ''' Returns a table indexed (field, item). Field 0 is the name, fields 1 to 4 are survival low,
    ''' operating low, operating high and survival high, field 5 is gradient and field 6 is
    ''' stability.
    ''' </summary>
    Public Function GetTempLimits() As String(,)
        Dim i, j As Integer
        ' ReDim Preserve can only change the last dimension, so items run along the second index;
        ' the table starts with 101 item slots.
        Dim tempAry(6, 100) As String

        j = 1 '0,0 is blank
        For i = 0 To Requirements.Count - 1
            With Requirements(i)
                tempAry(0, j) = .ComponentName
                tempAry(1, j) = .SurvLow.Last.ToString()
                tempAry(2, j) = .OpLow.Last.ToString()
                tempAry(3, j) = .OpHigh.Last.ToString()
                tempAry(4, j) = .SurvHigh.Last.ToString()
                tempAry(5, j) = .Gradient.Last.ToString()
                tempAry(6, j) = .Stability.Last.ToString()
                j += 1
                ' When j passes the upper bound the table grows by about 100 slots. For example,
                ' after the 100th item j is 101, which is greater than 100, so the bound becomes
                ' 201.
                If j > tempAry.GetUpperBound(1) Then
                    ReDim Preserve tempAry(6, j + 100)
                End If

            End With
        Next

        For i = 0 To Designs.Count - 1

            ' Only the five listed element types are copied, and any other type string adds no
            ' column. Heatpipe and Insulation leave gradient and stability as Nothing, and Sensor
            ' leaves gradient as Nothing.
            Select Case Designs(i).DesignElementType

                Case "Radiator"

                    With Designs(i).ToRadiator()
                        tempAry(0, j) = .DesignElementName
                        tempAry(1, j) = .SurvLow.Last.ToString()
                        tempAry(2, j) = .OpLow.Last.ToString()
                        tempAry(3, j) = .OpHigh.Last.ToString()
                        tempAry(4, j) = .SurvHigh.Last.ToString()
                        tempAry(5, j) = .Gradient.Last.ToString()
                        tempAry(6, j) = .Stability.Last.ToString()
                        j += 1
                        If j > tempAry.GetUpperBound(1) Then
                            ReDim Preserve tempAry(6, j + 100)
                        End If

                    End With

                Case "Heatpipe"

                    With Designs(i).ToHeatpipe()
                        tempAry(0, j) = .DesignElementName
                        tempAry(1, j) = .SurvLow.Last.ToString()
                        tempAry(2, j) = .OpLow.Last.ToString()
                        tempAry(3, j) = .OpHigh.Last.ToString()
                        tempAry(4, j) = .SurvHigh.Last.ToString()
                        j += 1
                        If j > tempAry.GetUpperBound(1) Then
                            ReDim Preserve tempAry(6, j + 100)
                        End If

                    End With

                Case "Sensor"

                    With Designs(i).ToSensor()
                        tempAry(0, j) = .DesignElementName
                        tempAry(1, j) = .SurvLow.Last.ToString()
                        tempAry(2, j) = .OpLow.Last.ToString()
                        tempAry(3, j) = .OpHigh.Last.ToString()
                        tempAry(4, j) = .SurvHigh.Last.ToString()
                        tempAry(6, j) = .Stability.Last.ToString()
                        j += 1
                        If j > tempAry.GetUpperBound(1) Then
                            ReDim Preserve tempAry(6, j + 100)
                        End If

                    End With

                Case "Insulation"

                    With Designs(i).ToInsulation()
                        tempAry(0, j) = .DesignElementName
                        tempAry(1, j) = .SurvLow.Last.ToString()
                        tempAry(2, j) = .OpLow.Last.ToString()
                        tempAry(3, j) = .OpHigh.Last.ToString()
                        tempAry(4, j) = .SurvHigh.Last.ToString()
                        j += 1
                        If j > tempAry.GetUpperBound(1) Then
                            ReDim Preserve tempAry(6, j + 100)
                        End If

                    End With

                Case "Doubler/Spreader"

                    With Designs(i).ToDoublerOrSpreader()
                        tempAry(0, j) = .DesignElementName
                        tempAry(1, j) = .SurvLow.Last.ToString()
                        tempAry(2, j) = .OpLow.Last.ToString()
                        tempAry(3, j) = .OpHigh.Last.ToString()
                        tempAry(4, j) = .SurvHigh.Last.ToString()
                        tempAry(5, j) = .Gradient.Last.ToString()
                        tempAry(6, j) = .Stability.Last.ToString()
                        j += 1
                        If j > tempAry.GetUpperBound(1) Then
                            ReDim Preserve tempAry(6, j + 100)
                        End If

                    End With

            End Select
        Next

        ' Trims the table to the last written item, so its upper bound equals the item count. With
        ' no items j is still 1, and the table becomes (6, 0), holding only the blank column.
        ReDim Preserve tempAry(6, j - 1)

        Return tempAry
    End Function

    Public Sub PopulateComponentLinks(ByVal DGV As DataGridView)

        Dim strName As String
        Dim intRow As Integer = 0

        ' With no analysis the method returns before clearing, so the grid keeps whatever rows it
        ' already had.
        If SpreadGlobals.SpreadData.Analysis.Count = 0 Then
            Exit Sub
        End If

        ' Rows are added in a counting pass and then filled in a second pass. Both passes follow
        ' the same order and skip the same blank names, so intRow never runs past the rows added.
        DGV.Rows.Clear()

        With SpreadGlobals.SpreadData.Analysis(0)

            'Gets count of rows needed
            For Each strName In .RequirementsName
                If Not strName = "" Then
                    DGV.Rows.Add()
                End If
            Next

            For Each strName In .DesignElementsName
                If Not strName = "" Then
                    DGV.Rows.Add()
                End If
            Next


            For Each strName In .RequirementsName

                If Not strName = "" Then

                    DGV.Rows(intRow).Cells(0).Value = strName
                    DGV.Rows(intRow).Cells(1).Value = "Requirement"
                    intRow += 1

                End If

            Next


            For Each strName In .DesignElementsName

                If Not strName = "" Then

                    ' A design row follows the rows already written, blank names
                    ' skipped.
                    DGV.Rows(intRow).Cells(0).Value = strName
                    ' The type is looked up at the position of the name's first occurrence in
                    ' DesignElementsName. A repeated name therefore gets the first match's type.
                    DGV.Rows(intRow).Cells(1).Value =
                                 .DesignElementsType(.DesignElementsName.IndexOf(strName))
                    intRow += 1

                End If

            Next



        End With

    End Sub

End Class
End Namespace
