' Declares fields for the controls of a Windows Forms dialog: labels, from/to combo boxes, buttons
' and group boxes. Each field is Public and WithEvents, so other code can reach the controls
' directly, and handlers in the partial class can attach to their events with Handles clauses.
Namespace TARP
Partial Friend Class tarpDerivedDataSet_Properties
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Despite the UpDown suffix, these two fields are typed as Label, so code using them gets only
    ''' Label members.
    ''' </summary>
    Public WithEvents Include_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents Skip_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents Filter_Renamed As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' From/To combo box pairs for two parameters and for time, whose selections callers can read
    ''' or set directly.
    ''' </summary>
    Public WithEvents Param2_To As System.Windows.Forms.ComboBox
    Public WithEvents Param2_From As System.Windows.Forms.ComboBox
    Public WithEvents Param1_To As System.Windows.Forms.ComboBox
    Public WithEvents Param1_From As System.Windows.Forms.ComboBox
    Public WithEvents Time_To As System.Windows.Forms.ComboBox
    Public WithEvents Time_From As System.Windows.Forms.ComboBox
    Public WithEvents Val_Conversion2 As System.Windows.Forms.Label
    Public WithEvents Val_Conversion1 As System.Windows.Forms.Label
    Public WithEvents Time_Label As System.Windows.Forms.Label
    Public WithEvents To_Label As System.Windows.Forms.Label
    Public WithEvents From_Label As System.Windows.Forms.Label
    Public WithEvents Unit_Conversion As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Clicks on these two buttons can be handled through WithEvents.
    ''' </summary>
    Public WithEvents UserFileViewA As System.Windows.Forms.Button
    Public WithEvents UserFileBrowseA As System.Windows.Forms.Button
    Public WithEvents Last_Orbit_Label As System.Windows.Forms.Label
    Public WithEvents Timestep_List_Label As System.Windows.Forms.Label
    Public WithEvents lblUserFilenameA As System.Windows.Forms.Label
    Public WithEvents lblUserFormatA As System.Windows.Forms.Label
    Public WithEvents lblUserSheetName As System.Windows.Forms.Label
    Public WithEvents lblIncludeTimesteps As System.Windows.Forms.Label
    Public WithEvents lblSkipTimesteps As System.Windows.Forms.Label
End Class
End Namespace
