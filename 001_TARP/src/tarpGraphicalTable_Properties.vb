' Defines a Windows Forms dialog for editing the properties of one graphical table. It holds list
' boxes for low and high limits and sheet bounds, image lists and a line color picker, and six
' numbered groups of sheet, symbol and timestep combo boxes. The constructor builds the controls
' first. Only when a current session exists does it keep the table, keep a copy made with Clone
' and put the sheet name in the title. The two public fields expose both the edited table and that
' copy.
Namespace TARP
Partial Public Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Table is passed ByRef but never reassigned here; the form only stores it and reads from it.
    ''' </summary>
    Public Sub New(ByRef Table As tarpSession.tarpGraphicalTableCollection.tarpGraphicalTable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        If IsNothing(tarpGlobals.CurSession) Then
            ' With no session nothing is stored, so CurrentTable and OriginalTable stay Nothing
            ' and the title is not set; code using these fields must allow for that.
            MsgBox("No tarpSession is Defined")
        Else
            Me.CurrentTable = Table
            ' The copy is taken before any editing happens, so OriginalTable reflects the table as
            ' it was when the dialog opened.
            OriginalTable = Table.Clone()
            ' SheetName is read through CurrentTable, which was just assigned, so the title names
            ' the table being edited.
            Me.Text = "Table Properties for " & Me.CurrentTable.SheetName
        End If

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit dispose, not when disposing is
        ' False.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form disposal runs in both cases, after the components are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The list boxes cover low and high outer and inner limits and the min and max sheet; the
    ''' labels that follow caption them.
    ''' </summary>
    Friend WithEvents OuterLimitLow As System.Windows.Forms.ListBox
    Friend WithEvents InnerLimitLow As System.Windows.Forms.ListBox
    Friend WithEvents MinSheet As System.Windows.Forms.ListBox
    Friend WithEvents MaxSheet As System.Windows.Forms.ListBox
    Friend WithEvents OuterLimitHigh As System.Windows.Forms.ListBox
    Friend WithEvents InnerLimitHigh As System.Windows.Forms.ListBox
    Friend WithEvents lblOuterLimitLow As System.Windows.Forms.Label
    Friend WithEvents lblLowerInnerLimit As System.Windows.Forms.Label
    Friend WithEvents LowerTemperature As System.Windows.Forms.Label
    Friend WithEvents lblUpperInnerLimit As System.Windows.Forms.Label
    Friend WithEvents lblMaxSheet As System.Windows.Forms.Label
    Friend WithEvents lblUpperOuterLimit As System.Windows.Forms.Label
    Friend WithEvents LineColorImages As System.Windows.Forms.ImageList
    Friend WithEvents LineTypeImages As System.Windows.Forms.ImageList
    Friend WithEvents Line_Color As System.Windows.Forms.ComboBox
    Friend WithEvents WeightImages As System.Windows.Forms.ImageList
    Friend WithEvents SymbolImages As System.Windows.Forms.ImageList
    Friend WithEvents lbl_UP1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The UP1 to UP6 groups each have Sheet, Symbol and Timestep combo boxes, while ForeColor
    ''' exists only for UP1 to UP4 and Size, Shadow, Description and BackColor only for UP1.
    ''' </summary>
    Friend WithEvents UP1_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents UP1_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP2_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP2_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents UP3_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP3_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents UP4_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP4_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents UP5_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP5_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents UP6_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents UP6_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_UP2 As System.Windows.Forms.Label
    Friend WithEvents lbl_UP3 As System.Windows.Forms.Label
    Friend WithEvents lbl_UP4 As System.Windows.Forms.Label
    Friend WithEvents lbl_UP5 As System.Windows.Forms.Label
    Friend WithEvents lbl_UP6 As System.Windows.Forms.Label
    Friend WithEvents UP6_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP5_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP4_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP3_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP2_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP1_Timestep As System.Windows.Forms.ComboBox
    Friend WithEvents UP1_Size As System.Windows.Forms.NumericUpDown
    Friend WithEvents UP1_Shadow As System.Windows.Forms.CheckBox
    Friend WithEvents UP1_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP2_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP3_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP4_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents UP1_Description As System.Windows.Forms.TextBox
    Friend WithEvents UP1_BackColor As System.Windows.Forms.ComboBox

#End Region


    ''' <summary>
    ''' The table being edited, exactly as passed to the constructor.
    ''' </summary>
    Public CurrentTable As tarpSession.tarpGraphicalTableCollection.tarpGraphicalTable
    ''' <summary>
    ''' The Clone copy made at construction; Nothing when no session existed.
    ''' </summary>
    Public OriginalTable As tarpSession.tarpGraphicalTableCollection.tarpGraphicalTable

End Class
End Namespace
