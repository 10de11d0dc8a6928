Namespace My
    ''' <summary>
    ''' On the first start, before the main window opens, the user must agree to the EULA; a
    ''' disagreement ends the program.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim Preferences As New Global.TARP.tarpSession.tarpPreference
            If Global.TARP.tarpSession.tarpPreference.EULA = 0 Then
                Dim EULA As New Global.TARP.tarpEULA(Preferences)
                EULA.ShowDialog()
                If Global.TARP.tarpSession.tarpPreference.EULA = 0 Then
                    e.Cancel = True
                    Exit Sub
                End If
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Preferences.PreferenceFile))
                Preferences.SavePreferences()
            End If
        End Sub
    End Class
End Namespace
