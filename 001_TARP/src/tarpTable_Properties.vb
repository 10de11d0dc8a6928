' Holds the state of a Windows Forms dialog: two table references of the same type, session
' preferences, status flags, a selected column index and several string arrays.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace TARP
Partial Friend Class tarpTable_Properties
	Inherits System.Windows.Forms.Form

    Friend CurrentTable As tarpSession.tarpTableCollection.tarpTable
	Friend OriginalTable As tarpSession.tarpTableCollection.tarpTable
	Friend CurrentPreferences As tarpSession.tarpPreference
    Public Initializing As Boolean
    Public CurrentLimitFile As String
	Public TableChanged As Boolean
	Public ColumnDragging As Boolean
	''' <summary>
	''' As an Integer field, SelectedColumn starts at zero until it is assigned.
	''' </summary>
	Public SelectedColumn As Integer
	Private PredefinedTables() As String

    ''' <summary>
    ''' Dim at class level makes FormattingClipboard private to this form.
    ''' </summary>
    Dim FormattingClipboard As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public MainMenu1 As System.Windows.Forms.MainMenu

	Public ColorNames() As String
End Class
End Namespace
