Namespace TARP
Partial Class tarpPlot_Properties
    Inherits System.Windows.Forms.Form

    Public WithEvents YMajor As System.Windows.Forms.TextBox
    Public WithEvents YMinor As System.Windows.Forms.TextBox
    Public WithEvents XMin As System.Windows.Forms.ComboBox
    Public WithEvents YMin As System.Windows.Forms.ComboBox
    Public WithEvents XMax As System.Windows.Forms.ComboBox
    Public WithEvents YMax As System.Windows.Forms.ComboBox
    Public WithEvents SecY As System.Windows.Forms.Label
    Public WithEvents X As System.Windows.Forms.Label
    Public WithEvents Y As System.Windows.Forms.Label
    Public WithEvents Series_Frame As System.Windows.Forms.GroupBox
    Friend WithEvents LineTypeImages As System.Windows.Forms.ImageList
    Friend WithEvents SymbolImages As System.Windows.Forms.ImageList
    Friend WithEvents WeightImages As System.Windows.Forms.ImageList
    Public WithEvents Line_Style As System.Windows.Forms.ComboBox
    Friend WithEvents Line_Color As System.Windows.Forms.ComboBox
    Public WithEvents Line_Weight As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_BackColor As System.Windows.Forms.ComboBox
    Public WithEvents Label_SecYMin As System.Windows.Forms.Label
    Public WithEvents Label_SecYMax As System.Windows.Forms.Label
    Public WithEvents Label_SecYMajor As System.Windows.Forms.Label
    Public WithEvents Label_SecYMinor As System.Windows.Forms.Label
    Public WithEvents Label_Xmin As System.Windows.Forms.Label
    Public WithEvents Label_XMax As System.Windows.Forms.Label
    Public WithEvents Label_XMajor As System.Windows.Forms.Label
    Public WithEvents Label_XMinor As System.Windows.Forms.Label
    Public WithEvents Label_YMin As System.Windows.Forms.Label
    Public WithEvents Label_YMax As System.Windows.Forms.Label
    Public WithEvents Label_YMajor As System.Windows.Forms.Label
    Public WithEvents Label_YMinor As System.Windows.Forms.Label
    Friend WithEvents LineColorImages As System.Windows.Forms.ImageList
    Friend WithEvents MarkerColorImages As System.Windows.Forms.ImageList
    Public WithEvents Set_Back_to_None_for_NonFillable As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Back_Same_As_Fore As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Color_Same_As_Line As System.Windows.Forms.CheckBox
    Friend WithEvents MakeDefaults As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelText As TextBox
    Friend WithEvents UseDescAsLabels As CheckBox
End Class
End Namespace
