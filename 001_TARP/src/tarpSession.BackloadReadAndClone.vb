' Reads one backload's settings from a saved session stream, and makes independent copies of a
' backload. ReadFromSession consumes Name=Value lines until the stream ends or a line lacks an
' equals sign. It routes each value by name into a field, swaps bad numbers for defaults after a
' message box, and stores node lists in arrays filled from index 1. Clone builds a new backload
' field by field and copies the three node arrays element by element, so the copy's arrays can
' change without touching the original's. Clone needs those arrays already dimensioned, as
' ReadFromSession leaves them after reading each node-list line.
Option Explicit On 
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class tarpSession
    Inherits Control
    Partial Public Class tarpBackloadCollection
        Inherits CollectionBase
        Partial Public Class tarpBackload

            ''' <summary>
            ''' The reader is shared with the caller, so every line consumed here is gone from it,
            ''' including the line that ends this section.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As tarpSession.StreamReaderPlus)
' Any runtime error, such as a failed CBool or CSng conversion, jumps to PROC_ERR, which reports
' it and leaves the sub. Fields set before the error keep their new values, and the rest of the
' section stays unread.
On Error GoTo PROC_ERR

                Dim CurrentString As String, ParameterID As String, ParameterValue As String
                ' The loops below read n as the number of pieces ParseString produced, and m
                ' indexes those pieces.
                Dim ValueStrings() As String, n As Integer = 0
                Dim m As Integer = 0

                Do
                    'This is the standard part; these lines will fill the ParameterID and ParameterValue variables
                    CurrentString = SessionTextStream.ReadLine
                    ' ReadLine gives Nothing at end of stream, which ends the section without
                    ' error.
                    If IsNothing(CurrentString) Then Exit Do
                    ' A line without "=" marks the end of this backload's settings; it has already
                    ' been read, so the caller continues after it.
                    If CurrentString.IndexOf("=") = -1 Then Exit Do
                    ' Splitting at the first "=" lets values themselves contain "=", e.g.
                    ' "TMMFilename=a=b" gives value "a=b". Only the ID is trimmed, so "TempOffset
                    ' = 273.15" gives ID "TempOffset" and value " 273.15".
                    ParameterID = Trim(CurrentString.Substring(0, CurrentString.IndexOf("=")))
                    ' Nothing after the "=" yields an empty value, which the node-list cases turn
                    ' into an empty array.
                    If CurrentString.Substring(CurrentString.IndexOf("=") + 1) = "" Then
                        ParameterValue = ""
                    Else
                        ParameterValue = CurrentString.Substring(CurrentString.IndexOf("=") + 1)
                    End If
                    ' This rewrite applies to every value but the file names, so saved sessions
                    ' that still say SINDA85 load as C&R_OUT.
                    If Not ParameterID Like "*Filename" Then ParameterValue = ParameterValue.Replace("SINDA85", "C&R_OUT")

                    ' Each recognised ID sets exactly one field; IDs absent from the section leave
                    ' their fields untouched.
                    Select Case ParameterID
                        Case "SheetName"
                            SheetName = ParameterValue
                        Case "TempOffset"
                            ' Checking before converting turns a bad entry into a default and a
                            ' message instead of a jump to the error handler.
                            If Not IsNumericPlus(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.TempOffset property: " & ParameterValue & vbCrLf & "Defaulting to 273.15")
                                TempOffset = 273.15
                            Else
                                TempOffset = CSng(ParameterValue)
                            End If
                        Case "StefanBoltzman"
                            If Not IsNumericPlus(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.StefanBoltzman property: " & ParameterValue & vbCrLf & "Defaulting to 5.67E-08")
                                StefanBoltzman = 0.0000000567
                            Else
                                StefanBoltzman = CSng(ParameterValue)
                            End If
                        Case "StartingArrayNo"
                            ' The three starting numbers are checked as integers and stored via
                            ' CLng; a non-integer such as "2.5" falls back to 1.
                            If Not IsInteger(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.StartingArrayNo property: " & ParameterValue & vbCrLf & "Defaulting to 1")
                                StartingArrayNo = 1
                            Else
                                StartingArrayNo = CLng(ParameterValue)
                            End If
                        Case "StartingCondNo"
                            If Not IsInteger(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.StartingCondNo property: " & ParameterValue & vbCrLf & "Defaulting to 1")
                                StartingCondNo = 1
                            Else
                                StartingCondNo = CLng(ParameterValue)
                            End If
                        Case "StartingNodeNo"
                            If Not IsInteger(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.StartingNodeNo property: " & ParameterValue & vbCrLf & "Defaulting to 1")
                                StartingNodeNo = 1
                            Else
                                StartingNodeNo = CLng(ParameterValue)
                            End If
                        Case "DegradedEmissivity"
                            ' Emissivity must also lie in 0 to 1 inclusive, so "1.2" or "-0.1" is
                            ' replaced by 1.0 with the same message as non-numeric text.
                            If Not IsNumeric(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.DegradedEmissivity property: " & ParameterValue & vbCrLf & "Defaulting to 1.0")
                                DegradedEmissivity = 1.0
                            ElseIf CSng(ParameterValue) < 0 Or CSng(ParameterValue) > 1 Then
                                MsgBox("Illegal value detected for Backload.DegradedEmissivity property: " & ParameterValue & vbCrLf & "Defaulting to 1.0")
                                DegradedEmissivity = 1.0
                            Else
                                DegradedEmissivity = CSng(ParameterValue)
                            End If
                        Case "LowerTemperatureConstraint"
                            If Not IsNumericPlus(ParameterValue) Then
                                MsgBox("Illegal value detected for Backload.LowerTemperatureConstraint property: " & ParameterValue & vbCrLf & "Defaulting to -273.15")
                                LowerTemperatureConstraint = -273.15
                            Else
                                LowerTemperatureConstraint = CSng(ParameterValue)
                            End If
                        Case "IgnoreNodes"
                            ' An empty list gives a one-slot array whose only element, index 0, is
                            ' never used, matching the layout of non-empty lists.
                            If IsNothing(ParameterValue) Then
                                ReDim IgnoreNodes(0)
                            ElseIf ParameterValue = "" Then
                                ReDim IgnoreNodes(0)
                            Else
                                ' Pieces go into slots 1 to n, leaving slot 0 unused. For example,
                                ' if "5,7,9" parses into three pieces with n = 3, IgnoreNodes(1)
                                ' to IgnoreNodes(3) hold 5, 7 and 9.
                                ValueStrings = ParseString(ParameterValue, ",", n, True)
                                ReDim IgnoreNodes(n)
                                For m = 0 To n - 1
                                    IgnoreNodes(m + 1) = ValueStrings(m)
                                Next
                            End If
                        Case "UseTMMNodes"
                            If IsNothing(ParameterValue) Then
                                ReDim UseTMMNodes(0)
                            ElseIf ParameterValue = "" Then
                                ReDim UseTMMNodes(0)
                            Else
                                ' Same one-based layout as IgnoreNodes.
                                ValueStrings = ParseString(ParameterValue, ",", n, True)
                                ReDim UseTMMNodes(n)
                                For m = 0 To n - 1
                                    UseTMMNodes(m + 1) = ValueStrings(m)
                                Next
                            End If
                        Case "IgnoreSelfView"
                            ' CBool accepts "True", "False" or numeric text. Anything else raises
                            ' an error that PROC_ERR reports, ending the read.
                            IgnoreSelfView = CBool(ParameterValue)
                        Case "BLNodes"
                            ' ParseString runs even on an empty value, but its result is only used
                            ' when the value is non-empty.
                            ValueStrings = ParseString(ParameterValue, ",", n, True)
                            If ParameterValue <> "" Then
                                ' Non-empty lists use the same one-based layout, with slot 0
                                ' unused.
                                ReDim BLNodes(n)
                                For m = 0 To n - 1
                                    BLNodes(m + 1) = ValueStrings(m)
                                Next
                            Else
                                ReDim BLNodes(0)
                            End If
                        Case "RadkFilename"
                            RadkFilename = ParameterValue
                        Case "RadkFormat"
                            RadkFormat = ParameterValue
                        Case "RadkScale"
                            ' The saved key RadkScale feeds the BLScale field, so the key and
                            ' field names differ.
                            BLScale = ParameterValue
                        Case "TempFilename"
                            TempFilename = ParameterValue
                        Case "TempFormat"
                            TempFormat = ParameterValue
                        Case "HeatRateFilename1"
                            HeatRateFilename1 = ParameterValue
                        Case "HeatRateFormat1"
                            HeatRateFormat1 = ParameterValue
                        Case "HeatRateScale1"
                            HeatRateScale1 = ParameterValue
                        Case "HeatRateFilename2"
                            HeatRateFilename2 = ParameterValue
                        Case "HeatRateFormat2"
                            HeatRateFormat2 = ParameterValue
                        Case "HeatRateScale2"
                            HeatRateScale2 = ParameterValue
                        Case "TMMFilename"
                            TMMFilename = ParameterValue
                        Case "TMMFormat"
                            TMMFormat = ParameterValue
                        Case "OutputFilename"
                            OutputFilename = ParameterValue
                        Case "OutputFormat"
                            OutputFormat = ParameterValue
                        Case "ValidationFilename"
                            ValidationFilename = ParameterValue
                        Case "OutputBackloadsToExcel"
                            ' The saved key is plural ("Backloads") while the field is singular.
                            OutputBackloadToExcel = CBool(ParameterValue)
                        Case "OutputSinksToExcel"
                            OutputSinksToExcel = CBool(ParameterValue)
                        ' The saved key keeps the caret, "UseT^4Average", though the field name
                        ' drops it.
                        Case "UseT^4Average"
                            UseT4Average = CBool(ParameterValue)
                        Case Else
                            ' An unknown ID is reported and skipped, and reading continues with
                            ' the next line.
                            MsgBox("Unknown parameter " & ParameterID & " found.")
                    End Select
                Loop
' Exit Sub keeps the normal path from falling into the error handler.
Exit Sub
PROC_ERR:
    ' Including the last line read helps locate which entry in the session caused the failure.
    MsgBox("Error occurred in tarpBackload.ReadFromSession" & vbCrLf & _
            "Last line read was " & CurrentString & vbCrLf & _
            Err.Description & vbCrLf & _
            "Please contact Northwind Engineering at support@northwind.example")
                Exit Sub
            End Sub

            ''' <summary>
            ''' Clone copies every field that ReadFromSession can set, so the two must be kept in
            ''' step when a setting is added.
            ''' </summary>
            Public Function Clone() As tarpBackload
                Clone = New tarpBackload

                With Clone
                    .SheetName = SheetName
                    .TempOffset = TempOffset
                    .StefanBoltzman = StefanBoltzman
                    .StartingArrayNo = StartingArrayNo
                    .StartingCondNo = StartingCondNo
                    .StartingNodeNo = StartingNodeNo
                    .IgnoreSelfView = IgnoreSelfView

                    ' Each copy gets the same upper bound, unused slot 0 included. GetUpperBound
                    ' fails if an array was never dimensioned, and Clone has no handler, so that
                    ' error reaches the caller.
                    ReDim .BLNodes(BLNodes.GetUpperBound(0))
                    ReDim .IgnoreNodes(IgnoreNodes.GetUpperBound(0))
                    ReDim .UseTMMNodes(UseTMMNodes.GetUpperBound(0))

                    Dim q As Long
                    ' Copying element by element from index 0 gives the clone its own arrays
                    ' rather than references to the original's.
                    For q = 0 To BLNodes.GetUpperBound(0)
                        .BLNodes(q) = BLNodes(q)
                    Next
                    For q = 0 To IgnoreNodes.GetUpperBound(0)
                        .IgnoreNodes(q) = IgnoreNodes(q)
                    Next
                    For q = 0 To UseTMMNodes.GetUpperBound(0)
                        .UseTMMNodes(q) = UseTMMNodes(q)
                    Next

                    .RadkFilename = RadkFilename
                    .RadkFormat = RadkFormat
                    .TempFilename = TempFilename
                    .TempFormat = TempFormat
                    .HeatRateFilename1 = HeatRateFilename1
                    .HeatRateFormat1 = HeatRateFormat1
                    .HeatRateFilename2 = HeatRateFilename2
                    .HeatRateFormat2 = HeatRateFormat2
                    .TMMFilename = TMMFilename
                    .TMMFormat = TMMFormat
                    .OutputFilename = OutputFilename
                    .OutputFormat = OutputFormat
                    .ValidationFilename = ValidationFilename
                    ' BLScale holds the value loaded from the RadkScale key.
                    .BLScale = BLScale
                    .HeatRateScale1 = HeatRateScale1
                    .HeatRateScale2 = HeatRateScale2
                    ' DegradedEmissivity and LowerTemperatureConstraint are copied as stored,
                    ' without repeating the range checks done on load.
                    .DegradedEmissivity = DegradedEmissivity
                    .LowerTemperatureConstraint = LowerTemperatureConstraint
                    .UseT4Average = UseT4Average
                    .OutputBackloadToExcel = OutputBackloadToExcel
                    .OutputSinksToExcel = OutputSinksToExcel
                End With

            End Function

        End Class

    End Class
End Class
End Namespace
