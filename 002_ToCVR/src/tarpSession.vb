''' <summary>
''' Holds one session's file name, preferences and a typed group collection, plus shared helpers
''' that open text files for reading or writing. Both openers take a file name and, when it does not
''' resolve, rebuild it from the folder of the current session's file (CurSession) and then from the
''' TARP_HOME environment variable. They return reader and writer subclasses that record the path
''' finally used. Any failure while searching or opening yields Nothing, so callers must check the
''' result before use.
''' </summary>
Public Class tarpSession
    Public SessionFilename As String
    Public tarpPreferences As New tarpPreferences2
    Public Class tarpPreferences2
        Public OptimizeDataStorage As Byte
        Public MaxAllowableGroupLevel As Byte
        Public CompressNonVaryingConds As Byte
    End Class
    Public tarpGroups As New tarpGroups2
    ''' <summary>
    ''' Item casts the stored entry back to tarpGroup, so an entry of another type raises
    ''' InvalidCastException, and a bad index raises the list's out-of-range error.
    ''' </summary>
    Public Class tarpGroups2 : Inherits CollectionBase
        Public Class tarpGroup
            Public GroupLevel As Byte
        End Class
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpGroup
            Get
                Return CType(List(index), tarpGroup)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps the path the stream was opened with, so callers can tell which fallback location was
    ''' chosen.
    ''' </summary>
    Public Class StreamReaderPlus : Inherits System.IO.StreamReader
        Public Filename As String
        Public Sub New(ByVal Path As String)
            MyBase.New(Path)
            Filename = Path
        End Sub
    End Class
    Public Class StreamWriterPlus : Inherits System.IO.StreamWriter
        Public Filename As String
        Public Sub New(ByVal Path As String)
            MyBase.New(Path)
            Filename = Path
        End Sub
        Public Sub New(ByVal Path As String, _
        ByVal Append As Boolean)
            MyBase.New(Path, Append)
            Filename = Path
        End Sub
    End Class
    Public Shared Function OpenStreamReader(ByVal Filename As String, _
    Optional ByVal CheckSessionDir As Boolean = True, _
    Optional ByVal CheckHomePath As Boolean = True, _
    Optional ByVal CheckAppPath As Boolean = True) As StreamReaderPlus
        Dim FSO2 As New Common.FSO2
        Try
            ' An empty Then keeps the name unchanged when the file already exists as given.
            If FSO2.FileExists(Filename) Then
            ElseIf CheckSessionDir Then
                ' Only the bare file name is kept, so for example a missing "data\x.txt" with a
                ' session file at "C:\s\a.ses" becomes "C:\s\x.txt".
                If Filename Like "*\*" Then
                    Filename = FSO2.GetParentFolderName(CurSession.SessionFilename) & "\" & FSO2.GetFileName(Filename)
                    Filename = CollapseDoubledSeparators(Filename)
                Else
                    Filename = FSO2.GetParentFolderName(CurSession.SessionFilename) & "\" & Filename
                    Filename = CollapseDoubledSeparators(Filename)
                End If
                If FSO2.FileExists(Filename) Then
                ElseIf CheckHomePath _
                And Environment.GetEnvironmentVariable("TARP_HOME") <> vbNullString Then
                    Filename = Environment.GetEnvironmentVariable("TARP_HOME") & "\" & FSO2.GetFileName(Filename)
                    Filename = CollapseDoubledSeparators(Filename)
                    If FSO2.FileExists(Filename) Then
                    ElseIf CheckAppPath Then
                    End If
                End If
            End If
            ' The last candidate is opened even if none was found; the resulting exception is
            ' caught and turns into Nothing.
            Return New StreamReaderPlus(Filename)
        Catch
            Return Nothing
        End Try
    End Function
    Public Shared Function OpenStreamWriter(ByVal Filename As String, _
    Optional ByVal CheckSessionDir As Boolean = True, _
    Optional ByVal CheckHomePath As Boolean = True, _
    Optional ByVal CheckAppPath As Boolean = True) As StreamWriterPlus
        Dim FSO2 As New Common.FSO2
        Try
            ' This tests only that the target folder exists, not the file, so a new file can be
            ' created there.
            If FSO2.FolderExists(FSO2.GetParentFolderName(Filename)) Then
            ElseIf CheckSessionDir Then
                If Filename Like "*\*" Then
                    Filename = FSO2.GetParentFolderName(CurSession.SessionFilename) & "\" & FSO2.GetFileName(Filename)
                    Filename = CollapseDoubledSeparators(Filename)
                Else
                    Filename = FSO2.GetParentFolderName(CurSession.SessionFilename) & "\" & FSO2.GetFileName(Filename)
                    Filename = CollapseDoubledSeparators(Filename)
                End If
                ' The session-folder name is kept only if a file with that name already exists
                ' there; otherwise TARP_HOME is used when set.
                If FSO2.FileExists(Filename) Then
                ElseIf CheckHomePath _
                And Environment.GetEnvironmentVariable("TARP_HOME") <> vbNullString Then
                    Filename = Environment.GetEnvironmentVariable("TARP_HOME") & "\" & FSO2.GetFileName(Filename)
                    Filename = CollapseDoubledSeparators(Filename)
                    If FSO2.FileExists(Filename) Then
                    ElseIf CheckAppPath Then
                    End If
                End If
            End If
            ' The one-argument StreamWriter constructor overwrites any existing file rather than
            ' appending.
            Return New StreamWriterPlus(Filename)
        Catch
            Return Nothing
        End Try
    End Function
End Class
