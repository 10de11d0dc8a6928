' Shows and edits the source settings of one derived dataset, with source file A, source file B
' and a sheet name. The constructor takes the dataset, keeps it as the live object and also stores
' a clone made before any control is filled. It then copies the dataset's values into the
' controls, with each source shown as format and parameter. The dataset, clone and preferences sit
' in Shared fields, so every instance of the form reads and overwrites the same three references.
Namespace TARP
Partial Class tarpDerivedDataSet_Properties
    Inherits Windows.Forms.Form

    ''' <summary>
    ''' Holds the very object passed to the constructor, not a copy, so changes made through it
    ''' reach the caller's dataset.
    ''' </summary>
    Friend Shared CurrentDerivedDataSet As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet
    ''' <summary>
    ''' Clone taken before any control is filled, keeping the dataset's starting values.
    ''' </summary>
    Friend Shared OriginalDerivedDataSet As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet
    Friend Shared CurrentPreferences As tarpSession.tarpPreference

#Region "Windows Form Designer generated code "
	Public CurrentSheetName As String
	''' <summary>
	''' Stays True until the constructor has filled every control, so code that checks it can tell
	''' setup changes from user edits.
	''' </summary>
	Public Initializing As Boolean = True
    Public WithEvents UserFilenameB As TextBox
    Public WithEvents UserFileViewB As Button
    Public WithEvents UserFileBrowseB As Button
    Public WithEvents lblUserFilenameB As Label
    Public WithEvents UserFormatB As ComboBox
    Public WithEvents lblUserFormatB As Label
	Public WithEvents DerivedType As ComboBox
    Public WithEvents Label1 As Label
    Friend WithEvents lblTimeIncrement As Label
    Friend WithEvents txtTimeIncrement As TextBox
    Friend WithEvents SmallDifference As TextBox
    Friend WithEvents lblSmallDifference As Label
    Public Pattern As Boolean = False
    Public Sub New(ByRef Dataset As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet, ByRef Preferences As tarpSession.tarpPreference)
        MyBase.New()
        InitializeComponent()
        CurrentDerivedDataSet = Dataset
        OriginalDerivedDataSet = Dataset.Clone()
        CurrentPreferences = Preferences
        With CurrentDerivedDataSet
            UserFilenameA.Text = .SourceFileA
            ' Joins format and parameter with a hyphen, e.g. format "CSV" and parameter "Flow"
            ' show as "CSV-Flow".
            UserFormatA.Text = .SourceFormatA & "-" & .SourceParameterA
            UserFilenameB.Text = .SourceFileB
            UserFormatB.Text = .SourceFormatB & "-" & .SourceParameterB
            UserSheetName.Text = .SheetName
            ' Keeps the starting sheet name apart from the combo box text, which the user can
            ' change afterwards.
            CurrentSheetName = .SheetName
        End With
        Me.Text = "DataSet Properties for " & CurrentDerivedDataSet.SheetName
        Initializing = False
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only an explicit Dispose call releases the designer components, while the base form is
        ' disposed in both cases.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Filter_Criteria As TextBox

    Public WithEvents Filter_Output As System.Windows.Forms.CheckBox
    Public WithEvents Referenced_Nodes_Only As System.Windows.Forms.CheckBox
    Public WithEvents Additional_Parameters As System.Windows.Forms.ListBox
    Public WithEvents Transpose_Output As System.Windows.Forms.CheckBox
    Public WithEvents Output_Only_Label As System.Windows.Forms.Label
    Public WithEvents Additional_Parameters_Label As System.Windows.Forms.Label
    Public WithEvents Output_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Include_notimesteps As System.Windows.Forms.TextBox
    Public WithEvents Skip_notimesteps As System.Windows.Forms.TextBox

#End Region

	Public WithEvents UserFilenameA As System.Windows.Forms.TextBox
    Public WithEvents UserFormatA As System.Windows.Forms.ComboBox
	Public WithEvents UserSheetName As System.Windows.Forms.ComboBox
	Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timestep_List As System.Windows.Forms.ListBox
    Friend WithEvents Last_Orbit_Definition As System.Windows.Forms.ListBox
    Friend WithEvents IncludeCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents SkipCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTimestepCount As Label
    Friend WithEvents lblOutputTimestepCount As Label
    Friend WithEvents lblLastCycleTimestepCount As Label

    Private Shared m_vb6FormDefInstance As tarpDerivedDataSet_Properties
    Private Shared m_InitializingDefInstance As Boolean

End Class
End Namespace
