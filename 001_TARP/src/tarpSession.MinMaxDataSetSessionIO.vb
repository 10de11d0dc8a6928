' Saves, restores and copies the settings of a min/max data set. WriteToSession emits a
' "[MinMaxDataSet]" header, indented "Key = value" lines and a closing blank line. ReadFromSession
' consumes the lines after that header until one lacks "=", so that blank line ends its read. The
' output-timestep mask is written in one of three forms: "All", a repeating "(shown,skipped)"
' pair, or one T/F letter per timestep. The reader turns the first two forms into interval fields
' and only the third back into the mask. Clone builds a new instance from the same settings,
' filling its arrays element by element.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security
Imports System.IO.Compression

Namespace TARP
Partial Public Class tarpSession
  Inherits System.Windows.Forms.Control

#Region "tarpMinMaxDataSetCollection Class"
  Partial Public Class tarpMinMaxDataSetCollection
    Inherits CollectionBase

#Region "tarpMinMaxDataSet Class"
    Partial Public Class tarpMinMaxDataSet
      Inherits tarpDataSetCollection.tarpDataSet


#Region "Debug Dataset Procedures"

#Region "tarpMinMaxDataSet Procedures"

      ''' <summary>
      ''' ReadFromSession matches keys by name, so the order of lines is free, but each key must
      ''' still equal its Case label there after trimming. The final empty line is what stops the
      ''' reader.
      ''' </summary>
      Public Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)
        Dim Counter As Integer, TimestepCounter As Integer
        Dim SourceFilesString As String

        ' A missing stream only shows a message and returns, so not even the header is written.
        If IsNothing(SessionTextStream) Then
          MsgBox("Session Text Stream is not valid.  Exiting")
          Exit Sub
        End If

        If DebugDataset = True Then
          MsgBox(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning DataSet output to TextStream")
        End If

        With SessionTextStream
          .WriteLine("[MinMaxDataSet]")
          ' Joins the file list with "|" and drops the trailing separator, e.g. {"a.out","b.out"}
          ' gives "a.out|b.out". With no list the key is written with an empty value, which the
          ' reader turns into a single empty entry.
          SourceFilesString = "  SourceFiles="
          If IsNothing(SourceFiles) = False Then
            For Counter = 0 To UBound(SourceFiles)
              SourceFilesString &= SourceFiles(Counter) & "|"
            Next
            If SourceFilesString Like "*|" Then
              SourceFilesString = Mid(SourceFilesString, 1, Len(SourceFilesString) - 1)
            End If
          End If
          .WriteLine(SourceFilesString)
          .WriteLine("  Format = " & SourceFormat)
          .WriteLine("  Parameter = " & SourceParameter)
          .WriteLine("  SheetName = " & SheetName)
          .WriteLine("  Convert Time From = " & ConvertTimeFrom)
          .WriteLine("  Convert Time To = " & ConvertTimeTo)
          .WriteLine("  Convert Param1 From = " & ConvertParam1From)
          .WriteLine("  Convert Param1 To = " & ConvertParam1To)
          .WriteLine("  Convert Param2 From = " & ConvertParam2From)
          .WriteLine("  Convert Param2 To = " & ConvertParam2To)
          .WriteLine("  Filter = " & FilterOutput)
          .WriteLine("  FilterCriteria = " & FilterCriteria)
          .WriteLine("  ReferencedNodes = " & ReferencedNodesOnly)
          .WriteLine("  IncludeMin = " & IncludeMin)
          .WriteLine("  IncludeAvg = " & IncludeAvg)
          .WriteLine("  IncludeMax = " & IncludeMax)
          .WriteLine("  IncludeTimeMin = " & IncludeTimeMin)
          .WriteLine("  IncludeTimeMax = " & IncludeTimeMax)
          .WriteLine("  IncludeDelta = " & IncludeDelta)
          .WriteLine("  ProcessAllTimesteps = " & ProcessAllTimesteps)
          .WriteLine("  StartTime = " & StartTime)
          .WriteLine("  EndTime = " & EndTime)
          .WriteLine("  SS Timestep Index = " & SSIndex)
          .WriteLine("  TR Timestep Start Index = " & LastCycleStart)
          .WriteLine("  TR Timestep End Index = " & LastCycleEnd)
          Dim StartSkip, EndSkip As Integer
          Dim NoContinuous As Boolean
          Dim OutputString As String
          OutputString = "  Output Timesteps = "
          ' With no mask or zero timesteps the key is written with nothing after "=", which the
          ' reader skips, leaving its timestep fields unchanged.
          If IsNothing(OutputTimeStepsBool) = False And NoTimesteps > 0 Then
            Dim AllTimesteps As Boolean
            AllTimesteps = True
            ' Any False among the first NoTimesteps entries rules out the "All" form.
            For TimestepCounter = 0 To NoTimesteps - 1

              If OutputTimeStepsBool(TimestepCounter) = False Then
                AllTimesteps = False
                Exit For
              End If
            Next
            ' Measures the leading run of True (StartSkip) and the False run after it (EndSkip). A
            ' mask starting with False leaves at once with NoContinuous False, forcing the letter
            ' form.
            If AllTimesteps = False Then
              StartSkip = 0
              EndSkip = 0
              NoContinuous = True
              For TimestepCounter = 0 To NoTimesteps - 1

                ' For T,T,F,F,F,T,T,F,F,F, StartSkip becomes 2 at index 1, EndSkip becomes 4+1-2 =
                ' 3 at index 4, and the loop exits at index 5.
                If StartSkip = 0 And OutputTimeStepsBool(TimestepCounter) = False Then
                  NoContinuous = False
                  Exit For
                ElseIf OutputTimeStepsBool(TimestepCounter) = True And StartSkip = 0 And EndSkip = 0 Then
                  If TimestepCounter < NoTimesteps - 1 Then
                    If OutputTimeStepsBool(TimestepCounter + 1) = False Then
                      StartSkip = TimestepCounter + 1
                    End If
                  End If
                ElseIf OutputTimeStepsBool(TimestepCounter) = False And StartSkip <> 0 And EndSkip = 0 Then
                  If TimestepCounter < NoTimesteps - 1 Then
                    If OutputTimeStepsBool(TimestepCounter + 1) = True Then
                      EndSkip = TimestepCounter + 1 - StartSkip
                    End If
                  End If
                ElseIf StartSkip <> 0 And EndSkip <> 0 Then
                  Exit For
                End If

              Next
              ' Checks from index 0 that StartSkip Trues and EndSkip Falses repeat across the
              ' whole mask. Reaching NoTimesteps exits with NoContinuous still True, so a final
              ' partial cycle is accepted. The example above passes and is written as "(2,3)".
              TimestepCounter = 0
              Do While StartSkip <> 0

                For Counter = 1 To StartSkip
                  If OutputTimeStepsBool(TimestepCounter) = False Then
                    NoContinuous = False
                    Exit Do
                  End If
                  TimestepCounter = TimestepCounter + 1
                  If TimestepCounter = NoTimesteps Then
                    Exit Do
                  End If
                Next
                For Counter = 1 To EndSkip
                  If OutputTimeStepsBool(TimestepCounter) = True Then
                    NoContinuous = False
                    Exit Do
                  End If
                  TimestepCounter = TimestepCounter + 1
                  If TimestepCounter = NoTimesteps Then
                    Exit Do
                  End If
                Next
              Loop

              If NoContinuous = True Then
                OutputString &= "(" & StartSkip & "," & EndSkip & ")"
              Else
                For TimestepCounter = 0 To NoTimesteps - 1
                  OutputString &= IIf(OutputTimeStepsBool(TimestepCounter) = True, "T", "F")
                Next
              End If
            Else
              OutputString &= "All"
            End If
          End If
          .WriteLine(OutputString)
          .WriteLine("")
        End With

        If DebugDataset = True Then
          MsgBox(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": DataSet written output to TextStream")
        End If

      End Sub

      ''' <summary>
      ''' Reads "Key = value" lines following the header. It stops at the end of the stream or at
      ''' the first line with no "=", and that line is consumed. Keys that are absent or have an
      ''' empty value leave the current field unchanged, except SourceFiles, which becomes one
      ''' empty entry.
      ''' </summary>
      Public Sub ReadFromSession(ByRef SessionTextStream As tarpSession.StreamReaderPlus)
        Dim Counter As Integer
        Dim Parameter As String, Value As String, Values() As String
        Dim ValuesCount As Integer

        ' A missing stream only shows a message, and no field changes.
        If IsNothing(SessionTextStream) Then
          MsgBox("Session Text Stream is not valid.  Exiting")
          Exit Sub
        End If

        If DebugDataset = True Then
          MsgBox(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning DataSet input from TextStream")
        End If

        ' The "[MinMaxDataSet]" header itself has no "=", so the caller must already have read it,
        ' or the loop ends on the first pass.
        While 1
          Value = SessionTextStream.ReadLine
          If IsNothing(Value) Then Exit While

          If Value.IndexOf("=") = -1 Then

            Exit While
          End If

          ' The key is the text before the first "=" and the value is everything after it, both
          ' trimmed, so later "=" characters stay in the value.
          Parameter = Value.Substring(0, Value.IndexOf("=")).Trim
          If Value.Substring(Value.IndexOf("=") + 1).Trim = "" Then
            Value = ""
          Else
            Value = Value.Substring(Value.IndexOf("=") + 1).Trim
          End If

          ' This replacement applies to every value but the file list, so a stored SINDA85
          ' format loads as C&R_OUT.
          If Parameter <> "SourceFiles" Then Value = Value.Replace("SINDA85", "C&R_OUT")
          If Value = "" And Parameter <> "SourceFiles" Then
            Continue While
          End If

          Select Case Parameter
            Case "SourceFiles"
              If Value.Trim = "" Then
                ReDim SourceFiles(0)
              Else
                ' If the split yields no pieces, SourceFiles still gets one empty slot rather than
                ' being left unallocated.
                Values = ParseString(Value, "|", ValuesCount, True)
                If ValuesCount > 0 Then
                  ReDim SourceFiles(ValuesCount - 1)
                Else
                  ReDim SourceFiles(0)
                End If

                For Counter = 0 To ValuesCount - 1
                  SourceFiles(Counter) = Values(Counter)
                Next
              End If
            Case "Format"
              SourceFormat = Value
            Case "Parameter"
              SourceParameter = Value
            Case "SheetName"
              SheetName = Value
            Case "Convert Time From"
              ' CInt and CBool throw on text they cannot convert, leaving the keys read before it
              ' applied and the rest unread. CBool accepts the "True"/"False" text the writer's
              ' concatenation produces.
              ConvertTimeFrom = CInt(Value)
            Case "Convert Param1 From"
              ConvertParam1From = CInt(Value)
            Case "Convert Param2 From"
              ConvertParam2From = CInt(Value)
            Case "Convert Time To"
              ConvertTimeTo = CInt(Value)
            Case "Convert Param1 To"
              ConvertParam1To = CInt(Value)
            Case "Convert Param2 To"
              ConvertParam2To = CInt(Value)
            Case "Filter"
              FilterOutput = CBool(Value)
            Case "FilterCriteria"
              FilterCriteria = Value
            Case "ReferencedNodes"
              ReferencedNodesOnly = CBool(Value)
            Case "IncludeMin"
              IncludeMin = CBool(Value)
            Case "IncludeAvg"
              IncludeAvg = CBool(Value)
            Case "IncludeMax"
              IncludeMax = CBool(Value)
            Case "IncludeTimeMin"
              IncludeTimeMin = CBool(Value)
            Case "IncludeTimeMax"
              IncludeTimeMax = CBool(Value)
            Case "IncludeDelta"
              IncludeDelta = CBool(Value)
            Case "ProcessAllTimesteps"
              ProcessAllTimesteps = CBool(Value)
            Case "StartTime"
              StartTime = Value
            Case "EndTime"
              EndTime = Value
            Case "SS Timestep Index"
              SSIndex = CInt(Value)
            Case "TR Timestep Start Index"
              LastCycleStart = CInt(Value)
            Case "TR Timestep End Index"
              LastCycleEnd = CInt(Value)
            ' "All" and the "(a,b)" form set only the two interval fields and leave
            ' OutputTimeStepsBool as it was; only the letter form replaces the mask.
            Case "Output Timesteps"
              Dim TimestepBool() As Boolean, counter2 As Integer
              If Value = "All" Then
                TimestepOutputInterval = 1
                TimestepSkipInterval = 0
              ElseIf Value.Substring(0, 1) = "(" Then
                TimestepOutputInterval = CInt(Value.Substring(1, Value.IndexOf(",") - 1))
                TimestepSkipInterval = CInt(Value.Substring(Value.IndexOf(",") + 1, Value.Length - Value.IndexOf(",") - 2))
              Else
                ' The mask takes the string's length, and only "T" maps to True while any other
                ' character becomes False, e.g. "TFX" gives True, False, False.
                ReDim Preserve TimestepBool(Len(Value) - 1)
                For counter2 = 0 To Len(Value) - 1
                  TimestepBool(counter2) = IIf(Value.Substring(counter2, 1) = "T", True, False)

                Next
                OutputTimeStepsBool = TimestepBool
              End If
            Case Else
              ' An unrecognised key shows a message and reading continues with the next line.
              MsgBox("Unknown parameter " & Parameter & " found.")
          End Select
        End While

        If DebugDataset = True Then
          MsgBox(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": MinMaxDataSet created from TextStream")
        End If

      End Sub

      ''' <summary>
      ''' OutputTimeStepsBool and TimeSteps must both be allocated, since their upper bounds are
      ''' read unconditionally. SourceFiles is copied only when present; otherwise the copy keeps
      ''' whatever its constructor gives it. The copy's arrays are new and filled element by
      ''' element, so resizing or replacing them leaves this instance's arrays unchanged.
      ''' </summary>
      Public Function Clone() As tarpMinMaxDataSet
        Dim NewMinMaxDataSet As New tarpMinMaxDataSet
        Dim counter As Long

        With NewMinMaxDataSet
          .SourceFile = SourceFile
          .SourceFormat = SourceFormat
          .SourceParameter = SourceParameter
          .SheetName = SheetName
          .UseFormulaForConversion = UseFormulaForConversion
          .ConvertTimeFrom = ConvertTimeFrom
          .ConvertParam1From = ConvertParam1From
          .ConvertParam2From = ConvertParam2From
          .ConvertTimeTo = ConvertTimeTo
          .ConvertParam1To = ConvertParam1To
          .ConvertParam2To = ConvertParam2To
          .ReferencedNodesOnly = ReferencedNodesOnly
          .FilterOutput = FilterOutput
          .FilterCriteria = FilterCriteria
          .IncludeMin = IncludeMin
          .IncludeMax = IncludeMax
          .IncludeAvg = IncludeAvg
          .IncludeTimeMin = IncludeTimeMin
          .IncludeTimeMax = IncludeTimeMax
          .IncludeDelta = IncludeDelta
          ' Both arrays of the copy are sized to this instance's bounds before any element is
          ' filled.
          ReDim .OutputTimeStepsBool(OutputTimeStepsBool.GetUpperBound(0))
          ReDim .TimeSteps(TimeSteps.GetUpperBound(0))
          For counter = 0 To OutputTimeStepsBool.GetUpperBound(0)
            .OutputTimeStepsBool(counter) = OutputTimeStepsBool(counter)
            ' TimeSteps is copied here up to the smaller of the two upper bounds, and any
            ' further elements after the loop.
            If counter <= TimeSteps.GetUpperBound(0) Then
              .TimeSteps(counter) = TimeSteps(counter)
            End If
          Next
          ' Copies the TimeSteps entries beyond the mask's upper bound, e.g. mask bound 4 and
          ' TimeSteps bound 6 copies indexes 5 and 6 here. When TimeSteps is not longer than the
          ' mask, this range is empty.
          For counter = OutputTimeStepsBool.GetUpperBound(0) + 1 To TimeSteps.GetUpperBound(0)
            .TimeSteps(counter) = TimeSteps(counter)
          Next
          If IsNothing(SourceFiles) = False Then
            ReDim .SourceFiles(SourceFiles.GetUpperBound(0))
            For counter = 0 To SourceFiles.GetUpperBound(0)
              .SourceFiles(counter) = SourceFiles(counter)
            Next
          End If
          .ProcessAllTimesteps = ProcessAllTimesteps
          .StartTime = StartTime
          .EndTime = EndTime
          .SSIndex = SSIndex
          .LastCycleStart = LastCycleStart
          .LastCycleEnd = LastCycleEnd
          ' The interval fields are copied even though WriteToSession does not store them; they
          ' come only from reading an "All" or "(a,b)" value.
          .TimestepOutputInterval = TimestepOutputInterval
          .TimestepSkipInterval = TimestepSkipInterval

        End With

        Return NewMinMaxDataSet
      End Function

#End Region

#End Region

    End Class
#End Region

  End Class
#End Region

End Class
End Namespace
