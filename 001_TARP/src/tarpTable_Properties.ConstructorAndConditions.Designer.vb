Namespace TARP
Partial Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Friend WithEvents Global_BackColor_5 As System.Windows.Forms.ComboBox
    Friend WithEvents Global_ForeColor_5 As System.Windows.Forms.ComboBox
    Public WithEvents Global_Compare_5 As System.Windows.Forms.ComboBox
    Public WithEvents Global_Limit_5 As System.Windows.Forms.ComboBox
    Public WithEvents Global_Margin_5 As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lbl_IfValueIs2 As System.Windows.Forms.Label
    Public WithEvents lbl_Than2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lbl_Background2 As System.Windows.Forms.Label
    Public WithEvents lbl_MakeText2 As System.Windows.Forms.Label
    Friend WithEvents IgnoreRedundant8 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant7 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant6 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant5 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant4 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant3 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant2 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreRedundant1 As System.Windows.Forms.CheckBox
    Public WithEvents IgnoreRedundantLabel As System.Windows.Forms.Label
    Public WithEvents IgnoreHeaterLabel As System.Windows.Forms.Label
    Public WithEvents Ignore_Limit_Number As System.Windows.Forms.ComboBox

    Public Sub New(ByRef Table As tarpSession.tarpTableCollection.tarpTable)
        TableChanged = False
        ColumnDragging = False
        SelectedColumn = -1
        PredefinedTables = New String(48) {}

        'Menu Stuff
        Initializing = True
        InitializeComponent()

        If IsNothing(tarpGlobals.CurSession) Then
            MsgBox("No tarpSession is Defined")
            Exit Sub
        End If

        CurrentTable = Table

        OriginalTable = Table.Clone

        Me.Text = "Table Properties for " & CurrentTable.SheetName

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents Apply_to_All As System.Windows.Forms.Button
    Public WithEvents Clear As System.Windows.Forms.Button
    Public WithEvents Data_Format_Label As System.Windows.Forms.Label
    Public WithEvents Color_Imagelist As System.Windows.Forms.ImageList
    Public WithEvents Predefined_Tables As System.Windows.Forms.GroupBox
    Public WithEvents switch_mode As System.Windows.Forms.MenuItem
    Public WithEvents shift_mode As System.Windows.Forms.MenuItem
    Public WithEvents divider1 As System.Windows.Forms.MenuItem
    Public WithEvents insert_mode As System.Windows.Forms.MenuItem
    Public WithEvents divider2 As System.Windows.Forms.MenuItem
    Public WithEvents Delete As System.Windows.Forms.MenuItem
    Public WithEvents PopActions As System.Windows.Forms.MenuItem
    Public WithEvents Condition1 As System.Windows.Forms.Label
    Public WithEvents Condition1_Make As System.Windows.Forms.Label
    Friend WithEvents Condition1_ForeColor As System.Windows.Forms.ComboBox
    Public WithEvents Condition1_Background As System.Windows.Forms.Label
    Friend WithEvents Condition1_BackColor As System.Windows.Forms.ComboBox
    Public WithEvents Condition1_If As System.Windows.Forms.Label
    Public WithEvents Condition1_Compare As System.Windows.Forms.ComboBox
    Public WithEvents Condition1_Than As System.Windows.Forms.Label
    Public WithEvents Condition1_Limit As System.Windows.Forms.ComboBox
    Public WithEvents Condition1_PlusMinus As System.Windows.Forms.Label
    Public WithEvents Condition1_Margin As System.Windows.Forms.TextBox
    Public WithEvents Condition2 As System.Windows.Forms.Label
    Public WithEvents Condition2_Make As System.Windows.Forms.Label
    Friend WithEvents Condition2_ForeColor As System.Windows.Forms.ComboBox
    Public WithEvents Condition2_Background As System.Windows.Forms.Label
    Friend WithEvents Condition2_BackColor As System.Windows.Forms.ComboBox
    Public WithEvents Condition2_If As System.Windows.Forms.Label
    Public WithEvents Condition2_Compare As System.Windows.Forms.ComboBox
    Public WithEvents Condition2_Than As System.Windows.Forms.Label
    Public WithEvents Condition2_Limit As System.Windows.Forms.ComboBox
    Public WithEvents Condition2_PlusMinus As System.Windows.Forms.Label
    Public WithEvents Condition2_Margin As System.Windows.Forms.TextBox
    Public WithEvents Condition3 As System.Windows.Forms.Label
    Public WithEvents Condition3_Make As System.Windows.Forms.Label
    Friend WithEvents Condition3_ForeColor As System.Windows.Forms.ComboBox
    Public WithEvents Condition3_Background As System.Windows.Forms.Label
    Friend WithEvents Condition3_BackColor As System.Windows.Forms.ComboBox
End Class
End Namespace
