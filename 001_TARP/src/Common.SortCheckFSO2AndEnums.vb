' Holds range checks 5 to 8 of CheckIfSorted, a small wrapper over System.IO file and folder
' lookups, a path-separator helper, and shared enums and a settings structure. Each CheckBlock
' method reads the array, the sort direction and the compare option already set on its
' CheckIfSorted instance. It tests one eighth of the array pair by pair through CompareValues and
' writes only its own Qn_Sorted flag. Most FSO2 methods build a fresh FileInfo or DirectoryInfo
' into the public File or Folder field, so those fields reflect only the most recent call.
' FileExists can fall back to a list of alternate folders, joining paths through
' CollapseDoubledSeparators.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Collections.Generic
Imports System.Reflection
Imports TARP.OpenTD_Lib
Imports Microsoft.VisualBasic.FileIO

Namespace TARP
Partial Module Common

    Partial Public Class CheckIfSorted


        ''' <summary>
        ''' Checks the fifth eighth of the array, from upper bound/8*4 to upper bound/8*5, comparing
        ''' each element with the next. "/" is floating division and the result is rounded to Long.
        ''' With an upper bound of 100 the range is 50 to 62 (62.5 rounds to even), and the last
        ''' pair read is 63 against 62. CheckBlock6 also starts at 62, so the pair across each
        ''' boundary is covered by at least one block.
        ''' </summary>
        Private Sub CheckBlock5()
            Dim SearchCounter As Long, LoopBegin As Long, SortPosn As Long
            If Not (IsNothing(StringArray)) Then
                ' StringArray is checked first, so it wins when both arrays are set.
                LoopBegin = StringArray.GetUpperBound(0) / 8 * 4
                SortPosn = StringArray.GetUpperBound(0) / 8 * 5
            ElseIf Not (IsNothing(IntArray)) Then
                LoopBegin = IntArray.GetUpperBound(0) / 8 * 4
                SortPosn = IntArray.GetUpperBound(0) / 8 * 5
            Else
                ' With neither array set, no branch below matches, and the flag still ends True
                ' after this message.
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If

            'Start it off
            If (Not (IsNothing(StringArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), ">=", CompareOption))) Then
                        Q5_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(StringArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), "<=", CompareOption))) Then
                        Q5_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    ' Integer values also go through CompareValues, so CompareOption applies to
                    ' them too.
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), ">=", CompareOption) = False) Then
                        Q5_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), "<=", CompareOption) = False) Then
                        Q5_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter
            End If
            ' Reached only when every pair in the range passed, or when no array was set.
            Q5_Sorted = True
        End Sub

        ''' <summary>
        ''' Same pattern for the sixth eighth, upper bound/8*5 to upper bound/8*6, writing only
        ''' Q6_Sorted; with an upper bound of 100 that is 62 to 75.
        ''' </summary>
        Private Sub CheckBlock6()
            Dim SearchCounter As Long, LoopBegin As Long, SortPosn As Long
            If Not (IsNothing(StringArray)) Then
                LoopBegin = StringArray.GetUpperBound(0) / 8 * 5
                SortPosn = StringArray.GetUpperBound(0) / 8 * 6
            ElseIf Not (IsNothing(IntArray)) Then
                LoopBegin = IntArray.GetUpperBound(0) / 8 * 5
                SortPosn = IntArray.GetUpperBound(0) / 8 * 6
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If

            'Start it off
            If (Not (IsNothing(StringArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), ">=", CompareOption))) Then
                        Q6_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(StringArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), "<=", CompareOption))) Then
                        Q6_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), ">=", CompareOption) = False) Then
                        Q6_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), "<=", CompareOption) = False) Then
                        Q6_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter
            End If
            Q6_Sorted = True
        End Sub

        ''' <summary>
        ''' Same pattern for the seventh eighth, upper bound/8*6 to upper bound/8*7, writing only
        ''' Q7_Sorted; with an upper bound of 100 that is 75 to 88 (87.5 rounds to 88).
        ''' </summary>
        Private Sub CheckBlock7()
            Dim SearchCounter As Long, LoopBegin As Long, SortPosn As Long
            If Not (IsNothing(StringArray)) Then
                LoopBegin = StringArray.GetUpperBound(0) / 8 * 6
                SortPosn = StringArray.GetUpperBound(0) / 8 * 7
            ElseIf Not (IsNothing(IntArray)) Then
                LoopBegin = IntArray.GetUpperBound(0) / 8 * 6
                SortPosn = IntArray.GetUpperBound(0) / 8 * 7
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If

            'Start it off
            If (Not (IsNothing(StringArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), ">=", CompareOption))) Then
                        Q7_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(StringArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), "<=", CompareOption))) Then
                        Q7_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), ">=", CompareOption) = False) Then
                        Q7_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), "<=", CompareOption) = False) Then
                        Q7_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter
            End If
            Q7_Sorted = True
        End Sub

        ''' <summary>
        ''' Last block, writing only Q8_Sorted. It starts at upper bound/8*7 and runs to the end of
        ''' the array; with an upper bound of 100 that is 88 to 99.
        ''' </summary>
        Private Sub CheckBlock8()
            Dim SearchCounter As Long, LoopBegin As Long, SortPosn As Long
            If Not (IsNothing(StringArray)) Then
                LoopBegin = StringArray.GetUpperBound(0) / 8 * 7
                ' Ending one short of the upper bound keeps SearchCounter + 1 inside the array, so
                ' the final pair read is the last element against the one before it. With an upper
                ' bound of 0 the loop is empty and the flag ends True.
                SortPosn = StringArray.GetUpperBound(0) - 1
            ElseIf Not (IsNothing(IntArray)) Then
                LoopBegin = IntArray.GetUpperBound(0) / 8 * 7
                SortPosn = IntArray.GetUpperBound(0) - 1
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If

            'Start it off
            If (Not (IsNothing(StringArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), ">=", CompareOption))) Then
                        Q8_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(StringArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (Not (CompareValues(StringArray(SearchCounter + 1), StringArray(SearchCounter), "<=", CompareOption))) Then
                        Q8_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = True) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), ">=", CompareOption) = False) Then
                        Q8_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter

            ElseIf (Not (IsNothing(IntArray)) And SortAscending = False) Then
                For SearchCounter = LoopBegin To SortPosn
                    If (CompareValues(IntArray(SearchCounter + 1), IntArray(SearchCounter), "<=", CompareOption) = False) Then
                        Q8_Sorted = False
                        Exit Sub
                    End If
                Next SearchCounter
            End If
            Q8_Sorted = True
        End Sub

    End Class


    Public Class FSO2

        ''' <summary>
        ''' Replaced by most methods below. After FileExists it holds the last path tried, which is
        ''' the alternate-folder match when one is found.
        ''' </summary>
        Public File As FileInfo
        Public File2 As FileInfo
        Public Folder As DirectoryInfo
        ''' <summary>
        ''' Folders FileExists searches in index order, only when CheckAlternateDirectories is True;
        ''' entries may end in "\" or not, since the joined path is collapsed.
        ''' </summary>
        Public AlternateDirectories() As String
        Public CheckAlternateDirectories As Boolean = False
        ''' <summary>
        ''' Filled once when each FSO2 instance is constructed, so drives attached later are not
        ''' listed.
        ''' </summary>
        Public Drives() As DriveInfo = DriveInfo.GetDrives()

        ''' <summary>
        ''' Blank or Nothing names, and any exception such as an invalid path, give False through
        ''' the NotExists handler. If the file is missing and the fallback is on, only the name part
        ''' is tried in each alternate folder. For example, C:\run\model.inp with alternate D:\lib\
        ''' tests D:\lib\\model.inp, collapsed to D:\lib\model.inp.
        ''' </summary>
        Public Function FileExists(ByVal FileName As String) As Boolean
          On Error GoTo NotExists
            If IsNothing(FileName) Then
                Return False
            ElseIf FileName = "" Then
                Return False
            End If

            File = New FileInfo(FileName)
            FileExists = File.Exists

            If Not (File.Exists) And CheckAlternateDirectories And Not IsNothing(AlternateDirectories) Then
                Dim iii As Long, strTestFile As String
                For iii = 0 To AlternateDirectories.GetUpperBound(0)
                    strTestFile = AlternateDirectories(iii) & "\" & GetFileName(FileName)
                    strTestFile = CollapseDoubledSeparators(strTestFile)

                    File = New FileInfo(strTestFile)
                    FileExists = File.Exists
                    ' Leaves with True and File pointing at the match; if no folder matches, the
                    ' result stays False from the last test.
                    If FileExists Then Exit Function
                Next iii
            End If

            ' Needed so the success path does not fall into the label and turn the result into
            ' False.
            Exit Function
NotExists:
            Return False
        End Function

        ''' <summary>
        ''' Blank or Nothing names and any exception give False. The NotExists label is reached only
        ''' through an error, because Return leaves first on the normal path.
        ''' </summary>
        Public Function FolderExists(ByVal FolderName As String) As Boolean
          On Error GoTo NotExists
            If IsNothing(FolderName) Then
                Return False
            ElseIf FolderName = "" Then
                Return False
            End If

            Folder = New DirectoryInfo(FolderName)
            Return Folder.Exists
NotExists:
            Return False
        End Function

        ''' <summary>
        ''' Relative names resolve against the process's current directory. No handler is set, so an
        ''' invalid path throws to the caller.
        ''' </summary>
        Public Function GetAbsolutePathName(ByVal FileName As String) As String
            File = New FileInfo(FileName)
            GetAbsolutePathName = File.FullName
        End Function

        ''' <summary>
        ''' An empty or Nothing name returns Nothing, since VB treats Nothing = "" as True. For
        ''' C:\a.txt, DirectoryName gives C:\, which is cut to C:. Deeper folders such as C:\run
        ''' already come back without a trailing separator.
        ''' </summary>
        Public Function GetParentFolderName(ByVal FileName As String) As String
            If FileName = "" Then Exit Function
            File = New FileInfo(FileName)
            GetParentFolderName = File.DirectoryName
            If GetParentFolderName Like "?:\" Then GetParentFolderName = GetParentFolderName.Substring(0, 2)
        End Function

        ''' <summary>
        ''' Trim is used only for the blank test, and calling it means a Nothing argument throws. A
        ''' blank name returns a marker built from the markers of GetBaseName and GetExtensionName.
        ''' </summary>
        Public Function GetFileName(ByVal filename As String) As String
            If filename.Trim = "" Then
                GetFileName = "DoesNotExist.!!!"
            Else
                File = New FileInfo(filename)
                GetFileName = File.Name
            End If
        End Function

        Public Function GetBaseName(ByVal FileName As String) As String
            If FileName.Trim = "" Then
                GetBaseName = "DoesNotExist"
            Else
                File = New FileInfo(FileName)
                ' Only the last extension is removed: model.run.inp has Extension .inp, so the
                ' base name is model.run.
                GetBaseName = File.Name.Substring(0, File.Name.Length - File.Extension.Length)
            End If
        End Function

        Public Function GetExtensionName(ByVal filename As String) As String
            If filename.Trim = "" Then
                GetExtensionName = "!!!"
            Else
                File = New FileInfo(filename)
                ' Extension keeps its leading dot, so .inp becomes inp, and a name with no
                ' extension gives "".
                GetExtensionName = If(File.Extension.Length > 0, File.Extension.Substring(1), "")
            End If
        End Function

        ''' <summary>
        ''' Throws when the file is missing, because FileLen in FSO_File does.
        ''' </summary>
        Public Function GetFile(ByVal FileName As String) As FSO_File
            Return New FSO_File(FileName)
        End Function

        ''' <summary>
        ''' FileInfo.CopyTo throws when the destination exists and OverWrite is False.
        ''' </summary>
        Public Sub CopyFile(ByVal SourceFile As String, ByVal DestinationFile As String, ByVal OverWrite As Boolean)
            File = New FileInfo(SourceFile)
            File.CopyTo(DestinationFile, OverWrite)
        End Sub

        ''' <summary>
        ''' The untyped parameter is Object and is converted to String at run time under Option
        ''' Strict Off. FileInfo.Delete does not throw when the file is already absent.
        ''' </summary>
        Public Sub DeleteFile(ByVal FileName)
            File = New FileInfo(FileName)
            File.Delete()
        End Sub

        ''' <summary>
        ''' The values are read once in the constructor and are not refreshed when the file changes.
        ''' </summary>
        Public Class FSO_File
            Public Size As Long
            Public Path As String
            Public DateLastModified As DateTime

            Public Sub New(ByVal FileName As String)
                Size = FileLen(FileName)
                Path = New FileInfo(FileName).DirectoryName
                ' LastWriteTime passes through its string form and is converted back to DateTime
                ' under Option Strict Off, so it keeps only what that text holds: whole seconds in
                ' the default format.
                DateLastModified = New FileInfo(FileName).LastWriteTime.ToString
            End Sub
        End Class

        Public Class FSO_Drives
            Public DriveLetter As String
            Public FSODriveType As DriveType

            Enum DriveType
                Unknown
                NoRootDirectory
                RemoveableDisk
                LocalDisk
                NetworkDrive
                CompactDisk
                RamDisk
            End Enum

            Public Function GetDriveType(ByVal strDrive As String) As DriveType
            End Function

            Public Sub New(ByVal Drive As String)
                DriveLetter = Drive
                ' Keeps only the first character, so "D:\" becomes "D".
                If DriveLetter.Length > 1 Then DriveLetter = DriveLetter.Substring(0, 1)
                FSODriveType = GetDriveType(DriveLetter)
            End Sub

        End Class

        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Collapses the doubled "\" left when a folder that ends in "\" is joined with "\" and a
    ''' name, and keeps the leading "\\" of a network path.
    ''' </summary>
    Public Function CollapseDoubledSeparators(ByVal FilePath As String) As String
        ' \\srv\share\\a.inp becomes \srv\share\a.inp after Replace, and the "\" prefix restores
        ' \\srv\share\a.inp. Replace makes one left-to-right pass, so a run of three separators
        ' becomes two.
        Return If(FilePath.StartsWith("\\"), "\", "") & FilePath.Replace("\\", "\")
    End Function

    ''' <summary>
    ''' Chosen per CheckIfSorted instance and handed to CompareValues for each comparison.
    ''' LongThenString is 0 and is BinarySearch's default. The names after Values are the ones
    ''' callers use for lists sorted by node or group name, so they compare as LongThenString;
    ''' ByUserSelectionThenBus sorts numbers held as text and compares as Values.
    ''' </summary>
    Public Enum CompareOptions
        ''' <summary>
        ''' Every alias below shares a value with a real member, so at run time None, Binary,
        ''' Ordinal and the rest cannot be told apart from LongThenString. A Select Case on any of
        ''' them matches all of them. The real members run 0 to 4.
        ''' </summary>
        LongThenString = 0
        StringLength
        CommaSeparatedHeirarchy
        NodePair
        Values
        None = LongThenString
        Binary = LongThenString
        Text = LongThenString
        [String] = LongThenString
        StringOnly = LongThenString
        DoubleAndString = LongThenString
        ArrayAndString = LongThenString
        ExactMatchOnly = LongThenString
        Ordinal = LongThenString
        ''' <summary>
        ''' Has the same value as Values (4).
        ''' </summary>
        ByUserSelectionThenBus = Values
    End Enum

    ''' <summary>
    ''' The node or conductor block an output value was read from, kept per node as IDType and
    ''' shown as D, A, B, H, L or R in NodeTypeList.
    ''' </summary>
    Public Enum CellTypes As Byte
        ''' <summary>
        ''' Numbering starts at 1, so a default CellTypes value of 0 matches no member.
        ''' </summary>
        DiffusionNodes = 1
        ArithmeticNodes
        BoundaryNodes
        HeaterNodes
        LinearConductors
        RadiationConductors
    End Enum

    ''' <summary>
    ''' Groups folder and file location strings with Boolean switches. As a Structure, assignment
    ''' copies every field, so a change to a copy does not reach the original.
    ''' </summary>
    Public Structure ini_info
        Public GeoMainDir As String
        Public GeoSubDir As String
        Public OptMainDir As String
        Public OptSubDir As String
        Public ExcelDir As String
        Public WordPadDir As String
        Public RadkDir As String
        Public HRDir As String
        Public TempInpDir As String
        Public TempInpFile1 As String
        Public TempInpFile2 As String
        Public TempInpFile3 As String
        Public TempInpFile4 As String
        Public TempInpFile5 As String
        Public TempInpFile6 As String
        Public TempInpFile7 As String
        Public TempInpFile8 As String
        Public TempInpFile9 As String
        Public TempOutDir As String
        Public CSVDir As String 'Comma delimited for easy nastranization
        Public BLFileLoc As String
        Public IrDir As String
        Public UvDir As String
        Public BLDir As String
        Public GeoInfoFileLoc As String
        Public MODPRFileLoc As String
        Public RadkFuncFileLoc As String
        Public ReadOutputFileLoc As String
        Public initprompt As Boolean
        Public desiredmode As String
        Public SessionFileLoc As String
        Public LicenseAgreed As Boolean
        Public IncludeSINDA85 As Boolean
        Public IncludeSINDAG As Boolean
        Public IncludeCOVeR As Boolean
        Public IncludeESATAN As Boolean
        Public IncludeTMG As Boolean
        Public IncludeTSS As Boolean
        Public IncludeTAK2000 As Boolean
        Public IncludeMisc As Boolean
        Public SheetsEqFiles As Boolean
        Public ShowFullPath As Boolean
        Public RemoveAfterGroup As Boolean
        Public RemoveAfterTable As Boolean
        Public RemoveAfterPlot As Boolean
        Public DoNotOutputGroups As Boolean
        Public PromoteSubGroupOnDelete As Boolean
        Public RenOpticsFileLoc As String
        Public ReplAssyFileLoc As String
        Public BatDir As String
        Public TSSConvFileLoc As String
        Public TSSFuncFileLoc As String
    End Structure


End Module
End Namespace
