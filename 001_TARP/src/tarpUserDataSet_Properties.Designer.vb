Namespace TARP
Partial Friend Class tarpUserDataSet_Properties
    Inherits System.Windows.Forms.Form

    Public WithEvents lblUserFormat As Label
    Public WithEvents lblUserSheetName As Label
    Friend WithEvents FileOpen As OpenFileDialog
    Friend WithEvents Timestep_List As ListBox
    Friend WithEvents Last_Orbit_Definition As ListBox
    Friend WithEvents IncludeCount As NumericUpDown
    Friend WithEvents SkipCount As NumericUpDown
    Public WithEvents lblIncludeTimesteps As Label
    Public WithEvents lblSkipTimesteps As Label
    Friend WithEvents lblTimestepCount As Label
    Friend WithEvents lblOutputTimestepCount As Label
    Friend WithEvents lblLastCycleTimestepCount As Label
End Class
End Namespace
