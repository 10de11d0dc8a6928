' Holds the session's user data sets in a collection looked up by sheet name. Each user data set
' extends the base data set with file names, row text, radiation constants kept as text, heat-flow
' data and groups.
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
#Region " tarpSession.UserDatasets "
    Partial Public Class tarpUserDataSetCollection
        Inherits CollectionBase
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpUserDataSet
            Get
                ' The search checks the list in order and returns the first match, so if two sets
                ' share a sheet name, the one added first is always returned.
                For c As Integer = 0 To Count - 1
                    If CType(List(c), tarpUserDataSet).SheetName = SheetName Then
                        Return CType(List(c), tarpUserDataSet)
                    End If
                Next c
                ' When no set matches, a message box is shown and Nothing is returned, so callers
                ' must check the result for Nothing.
                MsgBox("DataSet " & SheetName & " not found..")
                Return Nothing
            End Get
        End Property

        Partial Public Class tarpUserDataSet
            Inherits tarpDataSetCollection.tarpDataSet
            Public InputFile As String = ""
            Public RadkFile As String = ""
            Public EnvHeatFile As String = ""
            ''' <summary>
            ''' The upper bound is 0, so this starts as a one-element array whose only entry is
            ''' Nothing.
            ''' </summary>
            Public UserRows(0) As String
            ''' <summary>
            ''' Stefan-Boltzmann constant and temperature offset for radiation, kept as the text
            ''' the dialog shows; a new data set starts with the dialog's values.
            ''' </summary>
            Public Sigma As String = "5.67E-8"
            Public Toffset As String = "273.15"
            Public HeatFlowData As New coverDataObject
            Public Groups As New tarpGroupCollection
        End Class
    End Class
#End Region
End Class
End Namespace
