' Four text fields each open a file picker on double-click, and each picked path is written back
' into the field it came from. Every handler reuses the form's single OpenFileDialog1, first
' setting that field's title and extension filter. A path is written only when the dialog returns
' OK and File.Exists confirms it.
Imports System.IO

Namespace TARP
Public Class spreadPerformance
    ''' <summary>
    ''' Runs on every change to ModelFile, including paths set by the double-click handler below,
    ''' and does nothing.
    ''' </summary>
    Private Sub ModelFile_TextChanged(sender As Object, e As EventArgs) Handles ModelFile.TextChanged

    End Sub

    Private Sub ModelFile_DoubleClick(sender As Object, e As EventArgs) Handles ModelFile.DoubleClick
        With OpenFileDialog1
            .Title = "Please select Model File"
            ' Filter text alternates label and pattern, so this gives a .dwg entry and a catch-all
            ' entry.
            .Filter = "Thermal Desktop Files (*.dwg)|*.dwg|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            ' Only a picked path to an existing file goes into the field. A cancel leaves the
            ' field as it was, though the shared OpenFileDialog1 still holds an earlier path.
            If File.Exists(.FileName) Then ModelFile.Text = .FileName
        End With
    End Sub
    Private Sub BOLOpticsFile_DoubleClick(sender As Object, e As EventArgs) Handles BOLOpticsFile.DoubleClick
        With OpenFileDialog1
            .Title = "Please select BOL Optics File"
            .Filter = "Thermal Desktop Files (*.rco)|*.rco|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If File.Exists(.FileName) Then BOLOpticsFile.Text = .FileName
        End With
    End Sub
    ''' <summary>
    ''' Only the title and target field differ from the BOL handler; the .rco filter is identical.
    ''' </summary>
    Private Sub EOLOpticsFile_DoubleClick(sender As Object, e As EventArgs) Handles EOLOpticsFile.DoubleClick
        With OpenFileDialog1
            .Title = "Please select EOL Optics File"
            .Filter = "Thermal Desktop Files (*.rco)|*.rco|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If File.Exists(.FileName) Then EOLOpticsFile.Text = .FileName
        End With
    End Sub
    ''' <summary>
    ''' The Handles clause binds this to MaterialsFile, whatever the method is called.
    ''' </summary>
    Private Sub Materials_DoubleClick(sender As Object, e As EventArgs) Handles MaterialsFile.DoubleClick
        With OpenFileDialog1
            .Title = "Please select Materials File"
            .Filter = "Thermal Desktop Files (*.tdp)|*.tdp|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            ' A path that fails File.Exists leaves MaterialsFile unchanged and shows no message.
            If File.Exists(.FileName) Then MaterialsFile.Text = .FileName
        End With
    End Sub
End Class
End Namespace
