' Builds a properties dialog for one user dataset, bound to a dataset and a preference object
' passed in by reference. The constructor first settles the shared default instance, then creates
' the designer controls. It then keeps the passed dataset as the one being edited, alongside a
' clone of its starting state, and fills the file, format and sheet fields from it. Initializing
' is True for the whole setup and is cleared at the end.
Option Strict Off

Imports TARP.TARP_Common_v4
Imports OpenTDv63

Namespace TARP
Partial Friend Class tarpUserDataSet_Properties
    Inherits System.Windows.Forms.Form
    Public Pattern As Boolean = False

    Public WithEvents InputFileView As System.Windows.Forms.Button
    Public WithEvents InputFileBrowse As System.Windows.Forms.Button
    Public WithEvents EnvHeatFileView As System.Windows.Forms.Button
    Public WithEvents EnvHeatFileBrowse As System.Windows.Forms.Button
    Public WithEvents RadkFileView As System.Windows.Forms.Button
    Public WithEvents RadkFileBrowse As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblNodeGroupi As System.Windows.Forms.Label
    Public WithEvents lblNodeGroupJ As System.Windows.Forms.Label
    Public WithEvents AddNodeGroupI As System.Windows.Forms.Button
    Public WithEvents AddNodeGroupJ As System.Windows.Forms.Button
    Public WithEvents AddToList As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents AddToListUser As System.Windows.Forms.Button

    Public Sub New(ByRef Dataset As tarpSession.tarpUserDataSetCollection.tarpUserDataSet, ByRef Preferences As tarpSession.tarpPreference)
        MyBase.New()

        Initializing = True
        ' The default instance is assigned only when none exists yet; if m_InitializingDefInstance
        ' is set, this instance becomes it.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing when the assembly is a library, so the empty Catch
                ' swallows that failure and leaves no default instance.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' CurrentDataSet refers to the caller's object itself, while OriginalDataSet holds a clone
        ' taken before any field is filled, keeping the state as it was when the dialog opened.
        CurrentDataSet = Dataset
        OriginalDataSet = Dataset.Clone
        CurrentPreferences = Preferences

        With CurrentDataSet
            OutputFile.Text = .SourceFile
            ' Format and parameter are joined by a hyphen, e.g. format "CSV" with parameter "1"
            ' shows as "CSV-1".
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserSheetName.Text = .SheetName
            CurrentSheetName = .SheetName
        End With
        Me.Text = "DataSet Properties for " & CurrentDataSet.SheetName
        ' Cleared only after the fields are filled, so any change events raised by setting the
        ' Text properties above occur while Initializing is still True.
        Initializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit dispose; the base Dispose runs in
        ' both cases.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer

    Public WithEvents Additional_Parameters As ListBox
    Public WithEvents Output_Frame As GroupBox
    Public WithEvents Include_notimesteps As TextBox
    Public WithEvents Skip_notimesteps As TextBox
    Public WithEvents Include_notimesteps_UpDown As Label
    Public WithEvents Skip_notimesteps_UpDown As Label
    Public WithEvents Filter_Renamed As GroupBox
    Public WithEvents UserFormat As ComboBox
    Public WithEvents UserSheetName As ComboBox
    Public WithEvents Last_Orbit_Label As Label
    Public WithEvents Timestep_List_Label As Label
End Class
End Namespace
