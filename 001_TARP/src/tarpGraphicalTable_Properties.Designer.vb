Namespace TARP
Partial Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form

    Friend WithEvents MarkerColorImages As System.Windows.Forms.ImageList
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents UP5_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP6_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP5_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP5_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP6_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP6_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP2_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents Up3_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP4_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP5_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP6_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP2_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP2_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP3_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP3_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP4_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP4_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP2_Description As System.Windows.Forms.TextBox
    Friend WithEvents UP3_Description As System.Windows.Forms.TextBox
    Friend WithEvents UP4_Description As System.Windows.Forms.TextBox
    Friend WithEvents UP5_Description As System.Windows.Forms.TextBox
    Friend WithEvents UP6_Description As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
End Class
End Namespace
