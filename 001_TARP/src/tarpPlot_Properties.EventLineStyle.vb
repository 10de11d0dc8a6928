' Rebuilds the selected event's list entry from the form fields whenever one of the three line
' dropdowns changes, and copies the same fields into the matching event of the current plot.
Imports TARP.tarpSession.tarpPlotCollection.tarpPlotSeries
Namespace TARP
Partial Class tarpPlot_Properties
    Inherits System.Windows.Forms.Form

    Private Sub Event_LineStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Event_LineStyle.SelectedIndexChanged,
                                                                                               Event_LineColor.SelectedIndexChanged,
                                                                                               Event_LineWeight.SelectedIndexChanged
        ' The pattern only matches entries shaped "name:time (style/color/weight)", so other
        ' entries and an empty selection are left unchanged.
        If Event_List.SelectedItem Like "*[:]* [(]*[/]*[/]*[)]" Then
            Event_List.Items(Event_List.SelectedIndex) = _
                               Event_Name.Text & ":" & _
                               Event_Time.Text & " (" & _
                               Event_LineStyle.Text & "/" & _
                               Event_LineColor.Text & "/" & _
                               Event_LineWeight.Text & ")"
            ' EventData is indexed from one and the list box from zero, so list row 0 maps to
            ' event 1.
            With CurrentPlot.EventData(Event_List.SelectedIndex + 1)
                .LabelText = Event_Name.Text
                .NodeNo = Event_Time.Text
                .Linetype = Event_LineStyle.Text
                .Color = Event_LineColor.Text
                .Weight = Event_LineWeight.Text
            End With
        End If
    End Sub


End Class
End Namespace
