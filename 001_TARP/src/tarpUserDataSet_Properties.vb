' Holds the state of a Windows Forms dialog tied to a user data set: shared references to a
' current data set, an original data set and a preference object, plus a sheet name, an
' initializing flag and the labels, text boxes, radio buttons, list box and tree view it shows.
' Because the data-set and preference fields are Shared, every instance of the form sees the same
' three references, which stay Nothing until something assigns them. Option Strict Off allows late
' binding and implicit narrowing conversions here, so such type errors show up at run time rather
' than compile time.
Option Strict Off
Option Explicit On

Namespace TARP
Partial Friend Class tarpUserDataSet_Properties
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' One value for the whole class, not per form instance, so opening a second form replaces what
	''' the first sees.
	''' </summary>
	Friend Shared CurrentDataSet As tarpSession.tarpUserDataSetCollection.tarpUserDataSet
	''' <summary>
	''' A separate reference from CurrentDataSet; if both point to one object, changes made through
	''' either show through the other.
	''' </summary>
	Friend Shared OriginalDataSet As tarpSession.tarpUserDataSetCollection.tarpUserDataSet
	Friend Shared CurrentPreferences As tarpSession.tarpPreference
	Public CurrentSheetName As String
	Public Initializing As Boolean

	''' <summary>
	''' WithEvents lets methods hook these controls' events with Handles clauses, and assigning a
	''' new control to a field moves those handlers onto it.
	''' </summary>
	Friend WithEvents lblToffset As System.Windows.Forms.Label
	Friend WithEvents lblSigma As System.Windows.Forms.Label
	Friend WithEvents txtToffset As System.Windows.Forms.TextBox
	Friend WithEvents txtSigma As System.Windows.Forms.TextBox
	Friend WithEvents InputFile As System.Windows.Forms.TextBox
	Friend WithEvents OutputFile As System.Windows.Forms.TextBox
	Friend WithEvents EnvHeatFile As System.Windows.Forms.TextBox
	Friend WithEvents RadkFile As System.Windows.Forms.TextBox
	Public WithEvents OutputFileBrowse As System.Windows.Forms.Button
	Public WithEvents OutputFileView As System.Windows.Forms.Button
	Friend WithEvents lblOutputFile As System.Windows.Forms.Label
	Friend WithEvents lblInputFile As System.Windows.Forms.Label
	Friend WithEvents lblEnvHeatFile As System.Windows.Forms.Label
	Friend WithEvents lblRadkFile As System.Windows.Forms.Label
	Friend WithEvents Group As System.Windows.Forms.RadioButton
	Friend WithEvents Submodel As System.Windows.Forms.RadioButton
	Friend WithEvents Nodal As System.Windows.Forms.RadioButton
	Friend WithEvents RadkHeatFlow As System.Windows.Forms.RadioButton
	Friend WithEvents Backload As System.Windows.Forms.RadioButton
	Friend WithEvents SinkTemp As System.Windows.Forms.RadioButton
	Friend WithEvents RadHeatFlow As System.Windows.Forms.RadioButton
	Friend WithEvents LinHeatFlow As System.Windows.Forms.RadioButton
	Friend WithEvents TotHeatFlow As System.Windows.Forms.RadioButton
	Friend WithEvents Capacitance As System.Windows.Forms.RadioButton
	Friend WithEvents EnvHeat As System.Windows.Forms.RadioButton
	Friend WithEvents Heat As System.Windows.Forms.RadioButton
	Friend WithEvents MaxTemp As System.Windows.Forms.RadioButton
	Friend WithEvents MinTemp As System.Windows.Forms.RadioButton
	Friend WithEvents Temperature As System.Windows.Forms.RadioButton
	Friend WithEvents NodeGroupJ As System.Windows.Forms.TextBox
	Friend WithEvents NodeGroupI As System.Windows.Forms.TextBox
	Friend WithEvents DataList As System.Windows.Forms.ListBox
	Friend WithEvents RadkCond As System.Windows.Forms.RadioButton
	Friend WithEvents RadCond As System.Windows.Forms.RadioButton
	Friend WithEvents LinCond As System.Windows.Forms.RadioButton
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents UserInput As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents GroupTree As System.Windows.Forms.TreeView
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

	''' <summary>
	''' Shared, so at most one form instance is held here per application, and it is Nothing until
	''' assigned.
	''' </summary>
	Private Shared m_vb6FormDefInstance As tarpUserDataSet_Properties
	Private Shared m_InitializingDefInstance As Boolean
End Class
End Namespace
