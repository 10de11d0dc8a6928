Imports TARP.MathTools
Imports TARP.FileTools
Imports TARP.GraphicTools
Imports TARP.TablesListView
Imports TARP.PlotListView

Namespace TARP
Partial Public Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    '0224082
    ''' <summary>
    ''' These fields are Public, unlike the Friend ones above, so code outside this assembly can
    ''' reach them. Making them Friend would cut that access.
    ''' </summary>
    Public WithEvents Plot_Sheet As System.Windows.Forms.TextBox
    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls through Handles clauses, and
    ''' assigning a new control to a field moves those handlers from the old control to the new one.
    ''' </summary>
    Public WithEvents Plot_Title As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _Plot_Labels_1 As System.Windows.Forms.Label
    Public WithEvents Line_Style As System.Windows.Forms.ComboBox
    Public WithEvents Line_Weight As System.Windows.Forms.ComboBox
    Public WithEvents Label_Style As System.Windows.Forms.Label
    Public WithEvents Label_Color As System.Windows.Forms.Label
    Public WithEvents Label_Weight As System.Windows.Forms.Label

    ''' <summary>
    ''' Like every field here, each lbl_UP_ label holds Nothing until a control is assigned, so
    ''' reading its members before then throws NullReferenceException.
    ''' </summary>
    Public WithEvents lbl_UP_Symbol As System.Windows.Forms.Label
    Public WithEvents lbl_UP_Sheet As System.Windows.Forms.Label
    Public WithEvents lbl_UP_Timestep As System.Windows.Forms.Label
    Public WithEvents lbl_UP_Color As System.Windows.Forms.Label
    ''' <summary>
    ''' Label4 and Label5 keep their generic names, so code that refers to them must use these exact
    ''' names.
    ''' </summary>
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label

#End Region

End Class
End Namespace
