' Lets the user pick four input files for the form through one shared open-file dialog, writing
' each chosen path into its matching text box. A user can start a pick by double-clicking a box or
' by pressing its button. Every button goes through a single click handler, which calls the
' matching double-click handler.
Namespace TARP
Public Class spreadModel

    Private Sub ModelFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModelFile.DoubleClick
        With Me.OpenFileDialog1
            .Title = "Please select Model File"
            .Filter = "Thermal Desktop Files (*.dwg)|*.dwg|All Files (*.*)|*.*"
            .FilterIndex = 0
            ' If the user cancels, the handler exits and the text box keeps its current text.
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            ' The path is written only if the file exists on disk; otherwise the box silently
            ' keeps its old text.
            If System.IO.File.Exists(.FileName) Then
                Me.ModelFile.Text = .FileName
            End If
        End With
    End Sub

    Private Sub BOLOpticsFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BOLOpticsFile.DoubleClick
        With Me.OpenFileDialog1
            ' The dialog object is shared by all four pickers, so Title and Filter are reset every
            ' time before it is shown.
            .Title = "Please select BOL Optics File"
            .Filter = "Thermal Desktop Files (*.rco)|*.rco|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If System.IO.File.Exists(.FileName) Then
                Me.BOLOpticsFile.Text = .FileName
            End If
        End With
    End Sub

    Private Sub EOLOpticsFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EOLOpticsFile.DoubleClick
        With Me.OpenFileDialog1
            .Title = "Please select EOL Optics File"
            .Filter = "Thermal Desktop Files (*.rco)|*.rco|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If System.IO.File.Exists(.FileName) Then
                Me.EOLOpticsFile.Text = .FileName
            End If
        End With
    End Sub

    Private Sub MaterialsFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaterialsFile.DoubleClick
        With Me.OpenFileDialog1
            .Title = "Please select Materials File"
            .Filter = "Thermal Desktop Files (*.tdp)|*.tdp|All Files (*.*)|*.*"
            .FilterIndex = 0
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If System.IO.File.Exists(.FileName) Then
                Me.MaterialsFile.Text = .FileName
            End If
        End With
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenModel.Click, btnOpenBOLOptics.Click, btnOpenEOLOptics.Click, btnOpenMaterials.Click
        ' The handler compares the sender's name through late binding on Object. A name that
        ' matches no case does nothing. For example, pressing btnOpenEOLOptics runs
        ' EOLOpticsFile_DoubleClick, passing the EOL text box as sender.
        Select Case sender.name
            Case Is = "btnOpenModel"
                ModelFile_DoubleClick(Me.ModelFile, New EventArgs)
            Case Is = "btnOpenBOLOptics"
                BOLOpticsFile_DoubleClick(Me.BOLOpticsFile, New EventArgs)
            Case Is = "btnOpenEOLOptics"
                EOLOpticsFile_DoubleClick(Me.EOLOpticsFile, New EventArgs)
            Case Is = "btnOpenMaterials"
                MaterialsFile_DoubleClick(Me.MaterialsFile, New EventArgs)
        End Select
    End Sub

End Class
End Namespace
