Namespace TARP
Partial Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Friend WithEvents PredefinedTableSample As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Table_Preview As DataGridView
    Friend WithEvents TextColorImages As ImageList

    Public WithEvents UseNodeSheetRowFormat As CheckBox
    Public WithEvents GroupBox1 As GroupBox


#Region " Global "

    Friend WithEvents Global_BackColor_1 As ComboBox
    Friend WithEvents Global_ForeColor_1 As ComboBox
    Public WithEvents Global_Compare_1 As ComboBox
    Public WithEvents Global_Limit_1 As ComboBox
    Public WithEvents Global_Margin_1 As TextBox
    Public WithEvents Label12 As Label
    Public WithEvents lbl_IfValueIs1 As Label
    Public WithEvents lbl_Than1 As Label
    Public WithEvents Label15 As Label
    Public WithEvents lbl_Background1 As Label
    Public WithEvents lbl_MakeText1 As Label

    Friend WithEvents Global_BackColor_8 As ComboBox
    Friend WithEvents Global_ForeColor_8 As ComboBox
    Public WithEvents Global_Compare_8 As ComboBox
    Public WithEvents Global_Limit_8 As ComboBox
    Public WithEvents Global_Margin_8 As TextBox
    Public WithEvents Label11 As Label
    Public WithEvents Label17 As Label

    Friend WithEvents Global_BackColor_4 As ComboBox
    Friend WithEvents Global_ForeColor_4 As ComboBox
    Public WithEvents Global_Compare_4 As ComboBox
    Public WithEvents Global_Limit_4 As ComboBox
    Public WithEvents Global_Margin_4 As TextBox
    Public WithEvents Label19 As Label
    Public WithEvents Label20 As Label

    Friend WithEvents Global_BackColor_7 As ComboBox
    Friend WithEvents Global_ForeColor_7 As ComboBox
    Public WithEvents Global_Compare_7 As ComboBox
    Public WithEvents Global_Limit_7 As ComboBox
    Public WithEvents Global_Margin_7 As TextBox
    Public WithEvents Label21 As Label
    Public WithEvents Label22 As Label

    Friend WithEvents Global_BackColor_3 As ComboBox
    Friend WithEvents Global_ForeColor_3 As ComboBox
    Public WithEvents Global_Compare_3 As ComboBox
    Public WithEvents Global_Limit_3 As ComboBox
    Public WithEvents Global_Margin_3 As TextBox
    Public WithEvents Label23 As Label
    Public WithEvents Label24 As Label

    Friend WithEvents Global_BackColor_6 As ComboBox
    Friend WithEvents Global_ForeColor_6 As ComboBox
    Public WithEvents Global_Compare_6 As ComboBox
    Public WithEvents Global_Limit_6 As ComboBox
    Public WithEvents Global_Margin_6 As TextBox
    Public WithEvents Label7 As Label
    Public WithEvents Label8 As Label

    Friend WithEvents Global_BackColor_2 As ComboBox
    Friend WithEvents Global_ForeColor_2 As ComboBox
    Public WithEvents Global_Compare_2 As ComboBox
    Public WithEvents Global_Limit_2 As ComboBox
    Public WithEvents Global_Margin_2 As TextBox
    Public WithEvents Label9 As Label
    Public WithEvents Label10 As Label

#End Region

End Class
End Namespace
