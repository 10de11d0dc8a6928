Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Public WithEvents Condition3_If As System.Windows.Forms.Label
    Public WithEvents Condition3_Compare As System.Windows.Forms.ComboBox
    Public WithEvents Condition3_Than As System.Windows.Forms.Label
    Public WithEvents Condition3_Limit As System.Windows.Forms.ComboBox
    Public WithEvents Condition3_PlusMinus As System.Windows.Forms.Label
    Public WithEvents Condition3_Margin As System.Windows.Forms.TextBox
    Public WithEvents Sheets_NonMulti2 As System.Windows.Forms.ListBox
    Public WithEvents Parameters2 As System.Windows.Forms.ListBox
    Public WithEvents Timesteps2 As System.Windows.Forms.ListBox
    Public WithEvents Sheets_NonMulti1 As System.Windows.Forms.ListBox
    Public WithEvents Timesteps1 As System.Windows.Forms.ListBox
    Public WithEvents Operation_List As System.Windows.Forms.ListBox
    Public WithEvents Sheets_Multi1 As System.Windows.Forms.ListBox
    Public WithEvents Parameters1 As System.Windows.Forms.ListBox
    Public WithEvents Sheets_Multi2 As System.Windows.Forms.ListBox
    Public WithEvents Limits1 As System.Windows.Forms.ListBox
    Public WithEvents Limits2 As System.Windows.Forms.ListBox
    Public WithEvents Predefined_Table_List As System.Windows.Forms.ListBox
    Public WithEvents Formatting_Options As System.Windows.Forms.GroupBox
    Public WithEvents Repeat_Headers As System.Windows.Forms.CheckBox
    Public WithEvents Format_Borders As System.Windows.Forms.CheckBox
    Public WithEvents Conditionals_Are_Bold As System.Windows.Forms.CheckBox
    Public WithEvents Sheets_On_Top As System.Windows.Forms.CheckBox
    Public WithEvents Sheet_Name As System.Windows.Forms.TextBox
    Public WithEvents Data_Available As System.Windows.Forms.GroupBox
    Public WithEvents Add_To_Table As System.Windows.Forms.Button
    Public WithEvents Parameters_Label2 As System.Windows.Forms.Label
    Public WithEvents Timesteps_Label2 As System.Windows.Forms.Label
    Public WithEvents Timesteps_Label1 As System.Windows.Forms.Label
    Public WithEvents Operation_Label As System.Windows.Forms.Label
    Public WithEvents Sheets_Label2 As System.Windows.Forms.Label
    Public WithEvents Parameters_Label1 As System.Windows.Forms.Label
    Public WithEvents Sheets_Label1 As System.Windows.Forms.Label
    Public WithEvents PreDefined_Table_Label As System.Windows.Forms.Label
    Public WithEvents Conditional_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Sheet_Name_Label As System.Windows.Forms.Label
    Friend WithEvents Data_Format As System.Windows.Forms.ComboBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents GroupSubHeadingsAtLeft As System.Windows.Forms.CheckBox
    Friend WithEvents CopyFormatting As System.Windows.Forms.Button
    Friend WithEvents PasteFormatting As System.Windows.Forms.Button

End Class
End Namespace
