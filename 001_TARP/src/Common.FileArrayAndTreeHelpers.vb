Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Windows.Forms

Namespace TARP
Partial Module Common
    Public Function BinarySearch(ByRef TestValue As String, ByRef LookupedArray(,) As String, Optional ByVal CompareMethod As CompareOptions = CompareOptions.LongThenString, Optional ByRef LookupIndexFor2D As Short = 0, Optional ByRef IndexLocation As Integer = -1) As Integer
        'Performs a binary search on the 2D array
        'Returns the index number N for LookupedArray(N, LookupIndexFor2D) = TestValue
        'Returns -1 if no values found for TestValue
        'Created 02/08/06
        'The array to be searched must be sorted in ascending order
        'On call, IndexLocation must be an integer.  If equal to 0, the closest index is calculated and stored in
        'IndexLocation.  Thus, number is the first time called, subsequent calls can supply IndexLocation to reduce
        'the number of calculations in the routine.  If a negative number, it is not filled.

        'example:
        '   Find if "VMS" is contained within LookupsArray(N,0) for N = 0 to UBound(LookupsArray)
        '   if BinarySearch(VMS, LookupedArray, CompareOptions.LongThenString, 0) <> -1 then
        '   ...VMS in LookupsArray(N,0)
        '   Find index N for VMS found within LookupsArray(N,0) for N = 0 to UBound(LookupsArray)
        '   Dim NS as Integer = -1
        '   If BinarySearch(VMS, LookupedArray, CompareOptions.LongThenString, 0, NS) <> -1 then
        On Error GoTo ErrorHandler

        Dim ArrayLength As Integer
        Dim TestIndex As Integer    'Starting index value
        Dim jumpsize As Integer     'Jump size for binary search
        Dim Compare1 As Boolean
        Dim LowerIndex As Integer   'largest number less than the search number
        Dim UpperIndex As Integer   'smallest number greater than the search number
        Dim FoundValue As Integer   'Value found by compare statements
        Dim FoundYet As Boolean = False  'Flag used to indicate function value has been determined

        ArrayLength = UBound(LookupedArray, 1)

        'Find closest TestIndex power of two to ArrayLength
        Dim I As Integer = 1
        Do Until I > ArrayLength
            I *= 2
        Loop
        ArrayLength = UBound(LookupedArray, 1)
        TestIndex = I / 2
        jumpsize = I / 2

        If LookupIndexFor2D = -1 Then
            'Do nothing
        Else
            If LookupedArray(0, LookupIndexFor2D) = TestValue Then
                TestIndex = 0
                FoundYet = True
                Return 0
            Else
                'Do nothing
            End If
        End If

        'Perform binary search
        Do
            If LookupIndexFor2D = -1 Then
            Else
                If TestIndex > ArrayLength Then
                    TestIndex -= jumpsize / 2
                    jumpsize /= 2
                Else
                    Compare1 = CompareValues(LookupedArray(TestIndex, LookupIndexFor2D), TestValue, "<", CompareMethod)
                    If Compare1 = True Then
                        TestIndex += jumpsize / 2
                        jumpsize /= 2

                    Else
                        Compare1 = CompareValues(LookupedArray(TestIndex, LookupIndexFor2D), TestValue, ">", CompareMethod)
                        If Compare1 = True Then
                            TestIndex -= jumpsize / 2
                            jumpsize /= 2
                        Else
                            Compare1 = CompareValues(LookupedArray(TestIndex, LookupIndexFor2D), TestValue, "=", CompareMethod)
                            If Compare1 = True Then
                                Return TestIndex
                            Else
                                TestIndex = ArrayLength / 2
                                jumpsize = ArrayLength / 2
                            End If

                        End If

                    End If

                End If

            End If
            If jumpsize <= 1 / 4 Then
                If IndexLocation = 0 Then IndexLocation = TestIndex
                If FoundYet = False Then
                    Return -1
                Else
                    System.Diagnostics.Debugger.Break()
                    Return FoundValue
                End If
            End If
        Loop
ErrorHandler:
        MsgBox("Error in BinarySearch" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact CalteBex at support@software.example")

    End Function
    Public Function GetDrivesList() As String()
        'Created 2/17/2010

        On Error GoTo ErrorHandler

        Dim J As Integer = 0
        Dim DriveList(100) As String
        Dim FSO2 As New FSO2
        Dim Drive As IO.DriveInfo

        For Each Drive In FSO2.Drives
            With Drive
                If .DriveType = IO.DriveType.Fixed Then
                    DriveList(J) = .Name.Substring(0, 1)
                    J += 1
                End If

            End With
        Next

        ReDim Preserve DriveList(J - 1)
        Return DriveList

ErrorHandler:
        MsgBox("Error in GetDrivesList" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact CalteBex at support@software.example")

        ReDim DriveList(0)
        DriveList(0) = "C"
        Return DriveList

    End Function
    Public Sub GenericRead(ByVal FileStr As String)
        Dim FSO As New FSO2
        If Not FSO.FileExists(FileStr) Then Exit Sub

        Dim FileSize As Long = FSO.GetFile(FileStr).Size
        Dim fs As StreamReaderPlus = OpenStreamReader(FileStr)
        Dim RL As String
        Dim bytesread As Long = 0
        Dim PCTFileRead As Byte = 5
        Dim PCTIncrement As Byte

        Do
            RL = fs.ReadLine
            If IsNothing(RL) Then Exit Do
            bytesread += RL.Length + 2
            If CByte(bytesread / FileSize * 100) > PCTFileRead Then PCTFileRead += PCTIncrement
        Loop

        fs.Close()
        fs = Nothing
        FSO = Nothing

    End Sub
    Public Sub FindFile(ByRef FileName As String, Optional ByVal FileDir As String = "")
        MsgBox("FindFile was called, which is no longer used.  this is most likely due to an inability to find the Excel.exe or PowerPnt.exe files." & vbCrLf & _
               "Please manually edit the TARP.ini file under \Users\<username>\AppData\Roaming\BRIRENEX to see if the problem is corrected.")

    End Sub
    Public Function EncryptStr(ByRef InputStr As String, ByRef Key As String) As String
        'Created 03/28/06 for Liquid File encryption
        Dim CharPos, KeyCharPos As Integer
        Dim KeyShift As Short
        Dim OutputBytes(InputStr.Length) As Byte
        Dim OutputStr As String = ""

        For CharPos = 1 To InputStr.Length()
            'Fill OutputVBytes with true byte values of InputStr 
            OutputBytes(CharPos) = Asc(InputStr.Chars(CharPos - 1))

            For KeyCharPos = 1 To Key.Length()
                ' Determine the level of byte shifting from Key
                ' CharPos is incremental changed at each byte position
                KeyShift = Asc(Mid(Key, KeyCharPos, 1)) + _
                          CharPos * -(1 ^ (KeyCharPos))

                ' Replace byte shifting values greater than 128 with 128
                If KeyShift > 128 Then KeyShift -= 128

                'Replace byte shifting values equal to or less than zero with 128
                If Not KeyShift > 0 Then KeyShift += 128

                ' Use XOR to combine Key shift values with the EncryptStringrbytes
                OutputBytes(CharPos) = OutputBytes(CharPos) Xor KeyShift

            Next KeyCharPos

            ' Use XOR to combine a "known" value with EncryptStringrbytes
            OutputBytes(CharPos) = OutputBytes(CharPos) Xor 1

            ' Create an output text string from the encrypted OutputBytes
            OutputStr = OutputStr + Chr(OutputBytes(CharPos))
        Next CharPos

        Return OutputStr & ""

    End Function
    Public Function DecryptStr(ByRef InputStr As String, ByRef Key As String) As String
        'Created 03/28/06 for opening liquid file encryption
        Dim CharPos, KeyCharPos As Integer
        Dim KeyShift As Short
        Dim OutputBytes(InputStr.Length) As Byte
        Dim OutputStr As String

        ' Make sure InputStr is not empty
        If Not InputStr Like "" Then

            OutputStr = ""

            For CharPos = 1 To InputStr.Length - 3
                ' Fill OutputVBytes with true byte values of InputStr
                OutputBytes(CharPos) = Asc(InputStr.Chars(CharPos - 1))

                ' Decrypt the output text string using XOR with the "known" value
                OutputBytes(CharPos) = OutputBytes(CharPos) Xor 1

                ' Loop through the Key characters to determine the encrypted values
                For KeyCharPos = (Key.Length) To 1 Step -1

                    ' Determine the level of byte shifting from Key
                    ' CharPos is incremental changed at each byte position
                    KeyShift = Asc(Mid(Key, KeyCharPos, 1)) + _
                              CharPos * -(1 ^ (KeyCharPos))

                    ' Replace byte shifting values greater than 128 with 128
                    If KeyShift > 128 Then KeyShift -= 128

                    'Replace byte shifting values equal to or less than zero with 128
                    If Not KeyShift > 0 Then KeyShift += 128

                    ' Use XOR to restore Key shift values to the decrypted basic bytes
                    OutputBytes(CharPos) = OutputBytes(CharPos) Xor KeyShift

                Next KeyCharPos

                ' Create the decrypted output text string
                OutputStr = OutputStr & Chr(OutputBytes(CharPos))

            Next CharPos

            Return OutputStr
        End If

    End Function
    Public Sub OpenInProgram(ByVal Filename As String, Optional ByVal Program As String = "", Optional ByVal Argument As String = "")
        Dim FSO4 As New FSO2
        If Program = "" Or Not FSO4.FileExists(Program) Then Exit Sub

        Dim Command As String = """" & Program & """ " & Argument & " """ & Filename & """"
        Dim RetVal As Integer

        RetVal = Shell(Command, vbNormalFocus)


    End Sub
    Public Function RedimArrayPreserve(ByVal NewIndex1 As Long, ByVal NewIndex2 As Long, ByVal BaseArray As Double(,)) As Double(,)
        '*** PURPOSE: ReDimension a 2-dimensional array while preserving the data
        '***
        '*** Accepts:
        '***    NewIndex1     New upper bound for first dimension
        '***    NewIndex2     New upper bound for second dimension
        '***    BaseArray     Array to be re-dimensioned, passed ByVal
        '***
        '*** Returns:
        '***    New array in RedimArrayPreserve(), with all data preserved
        '***
        Dim Index1 As Long
        Dim Index2 As Long
        Dim UpperBound1 As Long
        Dim UpperBound2 As Long
        Dim NewCount As Long

        '*** Get existing upper bounds into memory for fast access
        UpperBound1 = BaseArray.GetUpperBound(0)
        UpperBound2 = BaseArray.GetUpperBound(1)

        '*** Create the new array
        ReDim RedimArrayPreserve(NewIndex1, NewIndex2)

        '*** Copy orginal array's values
        NewCount = IIf(UpperBound1 > NewIndex1, NewIndex1, UpperBound1)
        For Index1 = 0 To NewCount
            NewCount = IIf(UpperBound2 > NewIndex2, NewIndex2, UpperBound2)
            For Index2 = 0 To NewCount
                RedimArrayPreserve.SetValue(BaseArray(Index1, Index2), Index1, Index2)
            Next Index2
        Next Index1
    End Function
    Public Function RedimArrayPreserve(ByVal NewIndex1 As Long, ByVal NewIndex2 As Long, ByVal BaseArray As Single(,)) As Single(,)
        '*** PURPOSE: ReDimension a 2-dimensional array while preserving the data
        '***
        '*** Accepts:
        '***    NewIndex1     New upper bound for first dimension
        '***    NewIndex2     New upper bound for second dimension
        '***    BaseArray     Array to be re-dimensioned, passed ByVal
        '***
        '*** Returns:
        '***    New array in RedimArrayPreserve(), with all data preserved
        '***
        Dim Index1 As Long
        Dim Index2 As Long
        Dim UpperBound1 As Long
        Dim UpperBound2 As Long
        Dim NewCount As Long

        '*** Get existing upper bounds into memory for fast access
        UpperBound1 = BaseArray.GetUpperBound(0)
        UpperBound2 = BaseArray.GetUpperBound(1)

        '*** Create the new array
        ReDim RedimArrayPreserve(NewIndex1, NewIndex2)

        '*** Copy orginal array's values
        NewCount = IIf(UpperBound1 > NewIndex1, NewIndex1, UpperBound1)
        For Index1 = 0 To NewCount
            NewCount = IIf(UpperBound2 > NewIndex2, NewIndex2, UpperBound2)
            For Index2 = 0 To NewCount
                RedimArrayPreserve.SetValue(BaseArray(Index1, Index2), Index1, Index2)
            Next Index2
        Next Index1
    End Function
    Public Function RedimArrayPreserve(ByVal NewIndex1 As Long, ByVal NewIndex2 As Long, ByVal BaseArray As String(,)) As String(,)
        '*** PURPOSE: ReDimension a 2-dimensional array while preserving the data
        '***
        '*** Accepts:
        '***    NewIndex1     New upper bound for first dimension
        '***    NewIndex2     New upper bound for second dimension
        '***    BaseArray     Array to be re-dimensioned, passed ByVal
        '***
        '*** Returns:
        '***    New array in RedimArrayPreserve(), with all data preserved
        '***
        Dim Index1 As Long
        Dim Index2 As Long
        Dim UpperBound1 As Long
        Dim UpperBound2 As Long
        Dim NewCount As Long

        '*** Get existing upper bounds into memory for fast access
        UpperBound1 = BaseArray.GetUpperBound(0)
        UpperBound2 = BaseArray.GetUpperBound(1)

        '*** Create the new array
        ReDim RedimArrayPreserve(NewIndex1, NewIndex2)

        '*** Copy orginal array's values
        NewCount = IIf(UpperBound1 > NewIndex1, NewIndex1, UpperBound1)
        For Index1 = 0 To NewCount
            NewCount = IIf(UpperBound2 > NewIndex2, NewIndex2, UpperBound2)
            For Index2 = 0 To NewCount
                RedimArrayPreserve.SetValue(BaseArray(Index1, Index2), Index1, Index2)
            Next Index2
        Next Index1
    End Function
    Public Function FormatArray(ByVal Data() As Object, ByVal NoValues As Integer, ByVal ArrayNo As Integer, ByVal ArrayComment As String) As String
        'Formats array data into SINDA format
        'Created 11/14/06

        Dim J As Long
        Dim Formatted As String
        Dim FormattedArray As String
        Dim PosCount As Integer = 0
        FormattedArray = Space(8) & CStr(ArrayNo) & " = $ " & ArrayComment & vbCrLf

        For J = 0 To NoValues - 1
            If CStr(Data(J)).Trim <> "SS" And CStr(Data(J)).Trim <> "Initial" Then
                If Math.Abs(CSng(Data(J))) < 0.001 And Data(J) <> 0.0 Then
                    If CSng(Data(J)) < 0 Then
                        Formatted = Format(CSng(Data(J)), "0.00###E+00")
                    Else
                        Formatted = Format(CSng(Data(J)), " 0.00###E+00")
                    End If
                Else
                    If CSng(Data(J)) < 0 Then
                        Formatted = Format(CSng(Data(J)), "0.00#####")
                    Else
                        Formatted = Format(CSng(Data(J)), " 0.00#####")
                    End If
                End If
                Formatted = Formatted & ","
                If Formatted.Length < 15 Then Formatted = Formatted & Space(15 - Formatted.Length)
                If (PosCount + 1) Mod 5 = 1 Then
                    If J = NoValues - 1 Then
                        FormattedArray = FormattedArray & Space(10) & Formatted.Replace(",", " ")
                    Else
                        FormattedArray = FormattedArray & Space(10) & Formatted
                    End If
                ElseIf (PosCount + 1) Mod 5 = 0 Then
                    If J = NoValues - 1 Then
                        FormattedArray = FormattedArray & Formatted.Replace(",", " ").Trim
                    Else
                        FormattedArray = FormattedArray & Formatted.Replace(",", " ").Trim & vbCrLf
                    End If
                Else
                    If J = NoValues - 1 Then
                        FormattedArray = FormattedArray & " " & Formatted.Replace(",", " ").Trim
                    Else
                        FormattedArray = FormattedArray & Formatted
                    End If
                End If
                PosCount += 1

            End If
        Next
        Return FormattedArray

    End Function
    Public Function IsNumericPlus(ByVal TestStr As String) As Boolean
        'IsNumeric also return true if the substring is a number, such as "6 of 6".  That is not what we want
        'IsNumericPlus returns true only if the entire string is a number.

        Dim ntvar As Double
        Dim ip As IFormatProvider

        If IsNothing(TestStr) Then Return False

        TestStr = TestStr.Replace("+", "")

        Try
            Return Double.TryParse(TestStr, NumberStyles.Any, ip, ntvar)

        Catch ex As Exception
            MsgBox(NumberFormatInfo.CurrentInfo.PositiveSign)
            MsgBox("Error in IsnumericPlus for TestStr: " & TestStr)

        End Try

        Return False

    End Function
    Public Function PiecewiseLinearInterpolation(ByVal DataArray As Single(,), ByVal XValue As Single) As Single
        'Assumes datapoints a forward monotonic non-duplicate, equally spaced X-values in row 1
        'Created 02/13/07
        'Revised 02/23/07

        'Uses YDot = mX + b to approximate Y values inside the range of input data pairs
        'Assumes that data range includes lower range XL but excludes the higher range XH, except for when i = End
        'Data ranges from DataArray(0,Start) to DataArray(0,End)
        'DataArray(0,Start or Index2 = 0) = -99999 on entry
        'DataArray(0,End or Index2 = UBound(DataArray,2)) <> -99999 on entry
        'DataArray(1,...) contains Y values
        'To speed processing, XValue is assumed to not be < DataArray(0,0) and grows monotonically higher
        'Starts comparing at the mid point of the index Start and End
        'If no input data < XValue, start from the beginning

        'Value(1,End) not used in calculations for i <> End
        'Value(1,Start) used in calculations for i = 1..End-1

        Dim i As Long
        Dim m As Single, b As Single
        Dim YDotValue As Single
        Dim NewStart As Integer

        If XValue > DataArray(0, DataArray.GetUpperBound(1)) Then XValue = XValue Mod DataArray(0, DataArray.GetUpperBound(1))

        If DataArray(0, 0) = -99999 Then
            NewStart = 2
        Else
            NewStart = 1
        End If

        'Search for data range which contains XValue in between
        For i = NewStart To DataArray.GetUpperBound(1)
            If DataArray(0, i - 1) <= XValue And DataArray(0, i) >= XValue Then
                m = (DataArray(1, i) - DataArray(1, i - 1)) / (DataArray(0, i) - DataArray(0, i - 1))
                b = DataArray(1, i) - m * DataArray(0, i)
                YDotValue = m * XValue + b

                GoTo ExitFunction

            End If
        Next

        If i = DataArray.GetUpperBound(1) + 1 Then System.Diagnostics.Debugger.Break()

ExitFunction:

        Return YDotValue

    End Function
    Public Function GetNodeFromName(ByVal NodeName As String, ByVal TreeViewControl As TreeView, Optional ByVal CurNode As TreeNode = Nothing, Optional ByVal ReturnWarningIfNotFound As Boolean = False) As TreeNode

        Dim I, J As Integer
        Dim CurNode_GetNodeFromName As TreeNode
        Dim StartNode As TreeNode
        Dim FullPath As Boolean = False

        If IsNothing(TreeViewControl) Then
            MsgBox("No TreeView object defined")
            Exit Function
        End If

        If NodeName.IndexOf("\") <> -1 Then FullPath = True

        GetNodeFromName = Nothing
        If IsNothing(CurNode) AndAlso TreeViewControl.Nodes.Count > 0 Then CurNode = TreeViewControl.Nodes.Item(0)
        If IsNothing(CurNode) Then Exit Function
        StartNode = CurNode

        Do
            If CurNode.Text = NodeName And Not FullPath Then
                GetNodeFromName = CurNode
                Exit Function
            End If

            If CurNode.FullPath = NodeName And FullPath Then
                GetNodeFromName = CurNode
                Exit Function
            End If

            If CurNode Is StartNode Then
                Do
                    If CurNode.Text = NodeName And Not FullPath Then
                        GetNodeFromName = CurNode
                        Exit Function
                    End If

                    If CurNode.FullPath = NodeName And FullPath Then
                        GetNodeFromName = CurNode
                        Exit Function
                    End If

                    CurNode = CurNode.NextNode

                    If IsNothing(CurNode) Then
                        Exit Do
                    End If

                Loop
                CurNode = StartNode
            End If

            If CurNode.Nodes.Count > 0 Then
                CurNode_GetNodeFromName = GetNodeFromName(NodeName, TreeViewControl, CurNode.Nodes.Item(0))
                If Not IsNothing(CurNode_GetNodeFromName) Then
                    GetNodeFromName = CurNode_GetNodeFromName
                    Exit Function
                End If
            End If

            CurNode = CurNode.NextNode
            If IsNothing(CurNode) Then
                Exit Do
            End If
        Loop

        If ReturnWarningIfNotFound And IsNothing(GetNodeFromName) Then MsgBox("Node Name not found in " & TreeViewControl.Name)

    End Function
    Public Function GetNodeFromName(ByVal NodeName As String, ByVal TreeViewControl As MSTreeView, Optional ByVal CurNode As TreeNode = Nothing, Optional ByVal ReturnWarningIfNotFound As Boolean = False) As TreeNode

        Dim I, J As Integer
        Dim CurNode_GetNodeFromName As TreeNode
        Dim StartNode As TreeNode
        Dim FullPath As Boolean = False
        Dim SkipToNextBranch As Boolean = False

        If IsNothing(TreeViewControl) Then
            MsgBox("No TreeView object defined")
            Exit Function
        End If

        If NodeName.IndexOf("\") <> -1 Then FullPath = True

        GetNodeFromName = Nothing
        If IsNothing(CurNode) AndAlso TreeViewControl.Nodes.Count > 0 Then CurNode = TreeViewControl.Nodes.Item(0)
        If IsNothing(CurNode) Then Exit Function
        StartNode = CurNode

        Do
            If CurNode.Text = NodeName And Not FullPath Then
                GetNodeFromName = CurNode
                Exit Function
            End If

            If CurNode.FullPath = NodeName And FullPath Then
                GetNodeFromName = CurNode
                Exit Function
            End If

            If CurNode Is StartNode Then
                Do
                    If CurNode.Text = NodeName And Not FullPath Then
                        GetNodeFromName = CurNode
                        Exit Function
                    End If

                    If CurNode.FullPath = NodeName And FullPath Then
                        GetNodeFromName = CurNode
                        Exit Function
                    End If

                    CurNode = CurNode.NextNode

                    If IsNothing(CurNode) Then
                        Exit Do
                    End If

                Loop
                CurNode = StartNode
            End If

            If CurNode.Nodes.Count > 0 Then
                CurNode_GetNodeFromName = GetNodeFromName(NodeName, TreeViewControl, CurNode.Nodes.Item(0))
                If Not IsNothing(CurNode_GetNodeFromName) Then
                    GetNodeFromName = CurNode_GetNodeFromName
                    Exit Function
                End If
            End If

            CurNode = CurNode.NextNode
            If IsNothing(CurNode) Then
                Exit Do
            End If
        Loop

        If ReturnWarningIfNotFound And IsNothing(GetNodeFromName) Then MsgBox("Node Name not found in " & TreeViewControl.Name)

    End Function
    Public Function IsInteger(ByVal Expression As Object) As Boolean
        'Created 10/3/2007
        'Returns true if the expression passed to it is an integer
        'In original Visual Basic, if expression is a string, checks whether the value
        '  would give the same value if converted to doubleing precision

        If IsNumericPlus(Expression) Then
            If TypeOf (Expression) Is String Then
                If Expression.Trim = CLng(Expression).ToString.Trim Then Return True
            ElseIf TypeOf (Expression) Is Short Or TypeOf (Expression) Is Integer Or TypeOf (Expression) Is Long Or TypeOf (Expression) Is Int16 Or TypeOf (Expression) Is Int32 Or TypeOf (Expression) Is Int64 Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function
    Public Function AutoDetermineFormat(ByVal Filename As String, Optional ByVal SourceFormat As String = "") As String
        'Created 12/12/07

        Dim RL As String
        Dim J As Integer
        Dim FileQ As StreamReaderPlus
        Dim UnitsType As String = ""

        FileQ = OpenStreamReader(Filename)
        J = 1
        Do
            RL = FileQ.ReadLine
            If IsNothing(RL) Then Exit Do

            If RL Like "*EUROPEAN  SPACE  AGENCY*" And Not SourceFormat Like "ESA*" Then
                SourceFormat = "ESABLK"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) Like "*'85 (SINDA '85)*" And Not SourceFormat Like "C&R_OUT*" Then
                SourceFormat = "C&R_OUT"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) Like "*S I N D A / F L U I N T*" And Not SourceFormat Like "C&R_OUT*" Then
                SourceFormat = "C&R_OUT"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) Like "*Cullimore and Ring Technologies, Inc.*" And Not SourceFormat Like "C&R_OUT*" Then
                SourceFormat = "C&R_OUT"
                UnitsType = "T"

                Exit Do

            ElseIf (RL Like "*J.D.GASKI SINDA/G*" Or RL Like "*GASKI SINDA/G*") And Not SourceFormat Like "SINDA/G*" Then
                SourceFormat = "SINDA/G"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) Like "-99999*" And Not SourceFormat Like "TMG*" Then
                SourceFormat = "TMG"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) Like "Options for run:*" And Not (SourceFormat Like "TMG-G*" Or SourceFormat Like "TMG-Q REPF*") Then
                SourceFormat = "TMG"
                UnitsType = "G"     'Generic

                Exit Do

            ElseIf Trim(RL) Like "Thermal Analysis Kit*" And Not SourceFormat Like "TAK-*" Then
                SourceFormat = "TAK"
                UnitsType = "T"

                Exit Do

            ElseIf Trim(RL) = "C ***************** HEATRATE ARRAY DATA *****************" And Not SourceFormat Like "TSS-*" Then
                SourceFormat = "TSS"
                UnitsType = "Q"

                Exit Do

            ElseIf Trim(RL) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not SourceFormat Like "DESKTOP-*" Then
                SourceFormat = "DESKTOP"
                UnitsType = "Q"

                Exit Do

            End If
            J += 1
        Loop Until J > 500

        If J = 501 Then
            MsgBox("Format could not be identified for " & vbCrLf & Filename)

        End If

        FileQ.Close()

        Return SourceFormat & "-" & UnitsType

    End Function
    Public Function OpenStreamReader(ByVal Filename As String, Optional ByVal CheckSessionDir As Boolean = True, Optional ByVal CheckHomePath As Boolean = True, Optional ByVal CheckAppPath As Boolean = True) As StreamReaderPlus
        Dim FSO As New FSO2

        Try
            If FSO.FileExists(Filename) Then
                'Everything is ok
            Else
                If CheckSessionDir Then
                    'Check for file in Session directory
                    If Filename Like "*\*" Then     'Filename contains backslash character
                        Filename = FSO.GetParentFolderName(TARPSession.SessionFilename) & "\" & Filename
                        Filename = CollapseDoubledSeparators(Filename)
                    Else
                        Filename = FSO.GetParentFolderName(TARPSession.SessionFilename) & "\" & FSO.GetFileName(Filename)
                        Filename = CollapseDoubledSeparators(Filename)
                    End If

                    If FSO.FileExists(Filename) Then
                        'Everything is ok
                    Else
                    End If

                End If

            End If

            Return New tarpSession.StreamReaderPlus(Filename)

        Catch ex As Exception
            Return Nothing

        End Try

    End Function


End Module
End Namespace
