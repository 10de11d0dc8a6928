' Saves and restores five four-dimensional heat-flow arrays in a sparse binary file. There is a
' set of group arrays and a parallel set of submodel-group arrays, and the file keeps only the
' (gg, tt) index pairs that carry nonzero data. Each writer emits the timestep count once. It then
' writes one section per array in a fixed order: upper bound, record count and records, where each
' record is two Int32 indices followed by six values per timestep. The count is unknown until the
' scan ends, so the writer reserves four bytes and seeks back to fill them. Each reader must take
' the sections in the same order, reallocating each array and setting the shared Temps.NoTimesteps
' from the file.
#Region " Imports "

Imports System.IO

Imports TARP.MathString

#End Region

Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap




            ''' <summary>
            ''' Writes the five group arrays in the order Major, Minor, Sub, Sub2, Sub3, which is
            ''' the order ReadGroupHeatFlowsFromBINSparse reads them. A pair is written when any of
            ''' slots 0 to 5 is nonzero at any stored timestep, and then all of its timesteps are
            ''' written, zeros included. Example: with NoTimesteps = 3 and 2 of 4 pairs nonzero, the
            ''' Major section takes 4 + 4 + 2 × (8 + 3 × 6 × 4) = 168 bytes, counting the values as
            ''' the 4-byte Singles the reader expects.
            ''' </summary>
            Public Sub WriteGroupHeatFlowsToBINSparse(ByVal filename As String)

                ' FileMode.Create replaces any existing file, so if an exception stops the write
                ' partway, the file keeps only what was written before it.
                Dim fs As New FileStream(filename, FileMode.Create)
                Dim BW As New BinaryWriter(fs)
                ' The Finally closes both objects whether the body completes or throws. The stream
                ' is opened before Try, so a failure to open propagates with nothing to close.
                Try

                ' This is the file's first field. Readers take it back with ReadInt32 into
                ' Temps.NoTimesteps, so it fixes the record length for every section below.
                BW.Write(Temps.NoTimesteps)

                Dim gUpper As Integer
                ' This is the upper bound of dimension 3, not its length: an array declared to 5
                ' gives 5, and pairs 0 to 5 are scanned. Both loops below use this bound, so
                ' dimension 2 must reach at least as far.
                gUpper = MajorGroupHeatFlows.GetUpperBound(3)
                ' Written first in the section; the reader reallocates the array to exactly this
                ' bound in both pair dimensions.
                BW.Write(gUpper)
                Dim gg As Integer
                Dim tt As Integer

                ' These are Long because, besides serving as loop indices, they later hold
                ' fs.Position values, which are Long.
                Dim i As Long
                Dim j As Long
                ' Counts the records written in the current section. It is Long here but is stored
                ' in the file as Int32.
                Dim disp As Long = 0

                ' Saves the offset of the count field. Writing gUpper, an Integer, reserves
                ' exactly the four bytes that the Int32 count later overwrites.
                j = fs.Position
                BW.Write(gUpper)

                ' gg is the outer loop and tt the inner one. The reader does not depend on record
                ' order, since each record carries its own indices.
                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        ' Scans timesteps only until the first nonzero one. A pair that is zero
                        ' throughout is skipped, and it reads back as zero anyway because the
                        ' reader starts from a freshly zeroed array.
                        For i = 0 To (Temps.NoTimesteps - 1)
                            ' True when any of slots 0 to 5 is nonzero at timestep i; slots 6 and
                            ' 7 are never tested or written. Example: if slots 0 to 4 are zero and
                            ' slot 5 is 2.5, the Not clause is False but the OrElse clause is
                            ' True, so the pair is kept.
                            If Not ((MajorGroupHeatFlows(0, i, gg, tt) = 0) AndAlso
                                    (MajorGroupHeatFlows(1, i, gg, tt) = 0) AndAlso
                                    (MajorGroupHeatFlows(2, i, gg, tt) = 0) AndAlso
                                    (MajorGroupHeatFlows(3, i, gg, tt) = 0) AndAlso
                                    (MajorGroupHeatFlows(4, i, gg, tt) = 0)) OrElse
                                (MajorGroupHeatFlows(5, i, gg, tt) <> 0) Then
                                ' Counted before any of the record's bytes are written, so disp
                                ' always matches the number of records emitted in this section.
                                disp += 1
                                Dim ii As Long
                                ' tt is written first and gg second. The reader reads them into i
                                ' then j and stores at (…, j, i), which is (…, gg, tt) again, so
                                ' swapping these two writes would transpose the array on reload.
                                BW.Write(tt)
                                BW.Write(gg)
                                ' Writes every timestep starting from 0, not from i. This keeps
                                ' zero steps that come before the first nonzero one and gives
                                ' every record a fixed length of six values per timestep.
                                For ii = 0 To (Temps.NoTimesteps - 1)
                                    BW.Write(MajorGroupHeatFlows(0, ii, gg, tt))
                                    BW.Write(MajorGroupHeatFlows(1, ii, gg, tt))
                                    BW.Write(MajorGroupHeatFlows(2, ii, gg, tt))
                                    BW.Write(MajorGroupHeatFlows(3, ii, gg, tt))
                                    BW.Write(MajorGroupHeatFlows(4, ii, gg, tt))
                                    BW.Write(MajorGroupHeatFlows(5, ii, gg, tt))
                                Next
                                ' Leaves only the timestep loop, so the pair is written once and
                                ' the scan moves on to the next tt.
                                Exit For
                            End If
                        Next i
                    Next tt
                Next gg

                ' Back-patch: i now holds the end of the records, the count is written at j, and
                ' the position then returns to the end so the next section follows the records. BW
                ' writes into fs as each Write is called, so setting fs.Position redirects the
                ' next Write.
                i = fs.Position
                fs.Position = j
                ' The cast keeps the count at four bytes. Writing the Long itself would put eight
                ' bytes there, spilling four bytes past the reserved field into the first record's
                ' tt index.
                BW.Write(CType(disp, Int32))
                fs.Position = i


                ' The Minor section uses the same header, scan and back-patch as the Major one.
                ' Its bound comes from this array alone, so each section can have its own pair
                ' range.
                gUpper = MinorGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                ' Reset so that this section's count excludes the records of the section before
                ' it.
                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        For i = 0 To (Temps.NoTimesteps - 1)
                            If Not ((MinorGroupHeatFlows(0, i, gg, tt) = 0) AndAlso
                                    (MinorGroupHeatFlows(1, i, gg, tt) = 0) AndAlso
                                    (MinorGroupHeatFlows(2, i, gg, tt) = 0) AndAlso
                                    (MinorGroupHeatFlows(3, i, gg, tt) = 0) AndAlso
                                    (MinorGroupHeatFlows(4, i, gg, tt) = 0)) OrElse
                                (MinorGroupHeatFlows(5, i, gg, tt) <> 0) Then
                                disp += 1
                                Dim ii As Long
                                BW.Write(tt)
                                BW.Write(gg)
                                For ii = 0 To (Temps.NoTimesteps - 1)
                                    BW.Write(MinorGroupHeatFlows(0, ii, gg, tt))
                                    BW.Write(MinorGroupHeatFlows(1, ii, gg, tt))
                                    BW.Write(MinorGroupHeatFlows(2, ii, gg, tt))
                                    BW.Write(MinorGroupHeatFlows(3, ii, gg, tt))
                                    BW.Write(MinorGroupHeatFlows(4, ii, gg, tt))
                                    BW.Write(MinorGroupHeatFlows(5, ii, gg, tt))
                                Next
                                Exit For
                            End If
                        Next i
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                ' SubGroupHeatFlows goes third; the reader expects it directly after the last
                ' Minor record.
                gUpper = SubGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        For i = 0 To (Temps.NoTimesteps - 1)
                            If Not ((SubGroupHeatFlows(0, i, gg, tt) = 0) AndAlso
                                    (SubGroupHeatFlows(1, i, gg, tt) = 0) AndAlso
                                    (SubGroupHeatFlows(2, i, gg, tt) = 0) AndAlso
                                    (SubGroupHeatFlows(3, i, gg, tt) = 0) AndAlso
                                    (SubGroupHeatFlows(4, i, gg, tt) = 0)) OrElse
                                (SubGroupHeatFlows(5, i, gg, tt) <> 0) Then
                                disp += 1
                                Dim ii As Long
                                BW.Write(tt)
                                BW.Write(gg)
                                For ii = 0 To (Temps.NoTimesteps - 1)
                                    BW.Write(SubGroupHeatFlows(0, ii, gg, tt))
                                    BW.Write(SubGroupHeatFlows(1, ii, gg, tt))
                                    BW.Write(SubGroupHeatFlows(2, ii, gg, tt))
                                    BW.Write(SubGroupHeatFlows(3, ii, gg, tt))
                                    BW.Write(SubGroupHeatFlows(4, ii, gg, tt))
                                    BW.Write(SubGroupHeatFlows(5, ii, gg, tt))
                                Next
                                Exit For
                            End If
                        Next i
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i

                ' Sub2GroupHeatFlows goes fourth, with the same section layout.
                gUpper = Sub2GroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        For i = 0 To (Temps.NoTimesteps - 1)
                            If Not ((Sub2GroupHeatFlows(0, i, gg, tt) = 0) AndAlso
                                    (Sub2GroupHeatFlows(1, i, gg, tt) = 0) AndAlso
                                    (Sub2GroupHeatFlows(2, i, gg, tt) = 0) AndAlso
                                    (Sub2GroupHeatFlows(3, i, gg, tt) = 0) AndAlso
                                    (Sub2GroupHeatFlows(4, i, gg, tt) = 0)) OrElse
                                (Sub2GroupHeatFlows(5, i, gg, tt) <> 0) Then
                                disp += 1
                                Dim ii As Long
                                BW.Write(tt)
                                BW.Write(gg)
                                For ii = 0 To (Temps.NoTimesteps - 1)
                                    BW.Write(Sub2GroupHeatFlows(0, ii, gg, tt))
                                    BW.Write(Sub2GroupHeatFlows(1, ii, gg, tt))
                                    BW.Write(Sub2GroupHeatFlows(2, ii, gg, tt))
                                    BW.Write(Sub2GroupHeatFlows(3, ii, gg, tt))
                                    BW.Write(Sub2GroupHeatFlows(4, ii, gg, tt))
                                    BW.Write(Sub2GroupHeatFlows(5, ii, gg, tt))
                                Next
                                Exit For
                            End If
                        Next i
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                ' Sub3GroupHeatFlows goes last. After its count is patched, the position is back
                ' at the end of the file.
                gUpper = Sub3GroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        For i = 0 To (Temps.NoTimesteps - 1)
                            If Not ((Sub3GroupHeatFlows(0, i, gg, tt) = 0) AndAlso
                                    (Sub3GroupHeatFlows(1, i, gg, tt) = 0) AndAlso
                                    (Sub3GroupHeatFlows(2, i, gg, tt) = 0) AndAlso
                                    (Sub3GroupHeatFlows(3, i, gg, tt) = 0) AndAlso
                                    (Sub3GroupHeatFlows(4, i, gg, tt) = 0)) OrElse
                                (Sub3GroupHeatFlows(5, i, gg, tt) <> 0) Then
                                disp += 1
                                Dim ii As Long
                                BW.Write(tt)
                                BW.Write(gg)
                                For ii = 0 To (Temps.NoTimesteps - 1)
                                    BW.Write(Sub3GroupHeatFlows(0, ii, gg, tt))
                                    BW.Write(Sub3GroupHeatFlows(1, ii, gg, tt))
                                    BW.Write(Sub3GroupHeatFlows(2, ii, gg, tt))
                                    BW.Write(Sub3GroupHeatFlows(3, ii, gg, tt))
                                    BW.Write(Sub3GroupHeatFlows(4, ii, gg, tt))
                                    BW.Write(Sub3GroupHeatFlows(5, ii, gg, tt))
                                Next
                                Exit For
                            End If
                        Next i
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                Finally
                ' Closing the BinaryWriter also flushes and closes the FileStream it wraps, so the
                ' later fs.Close has no further effect.
                If Not IsNothing(BW) Then
                    BW.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try

            End Sub

            ''' <summary>
            ''' Reads a file written by WriteGroupHeatFlowsToBINSparse and replaces
            ''' Temps.NoTimesteps and all five group arrays. Each array is reallocated, so its
            ''' earlier contents are discarded, and only the listed pairs receive values. If a count
            ''' or index does not match the data, an exception is thrown: reading past the end
            ''' raises EndOfStreamException, and an index above gUpper raises
            ''' IndexOutOfRangeException. When that happens, the sections already read stay replaced
            ''' and the later arrays are untouched.
            ''' </summary>
            Public Sub ReadGroupHeatFlowsFromBINSparse(ByVal filename As String)

                ' FileMode.Open throws if the file does not exist, before Try is entered.
                Dim fs As New FileStream(filename, FileMode.Open)
                Dim BR As New BinaryReader(fs)
                Try


                ' Assigned before any ReDim so each array's timestep dimension follows the file.
                ' This also changes the shared count seen by all other code that reads Temps.
                Temps.NoTimesteps = BR.ReadInt32
                Dim gUpper As Integer
                Dim gg As Integer
                Dim tt As Integer
                Dim disp As Integer = 0

                ' The section header is read in the writer's order: bound first, then the
                ' back-patched record count.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ' ReDim without Preserve gives a zero-filled array. So pairs absent from the file,
                ' slots 6 and 7 of dimension 0 and timestep index NoTimesteps all stay zero.
                ' Example: with NoTimesteps = 3 and gUpper = 1, the array has 8 × 4 × 2 × 2 = 128
                ' elements, and one record fills 18 of them.
                ReDim MajorGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                Dim i As Integer
                Dim j As Integer
                ' Here gg counts records and is not a group index. A count of zero, or a negative
                ' one, reads nothing and leaves the array all zero.
                For gg = 0 To (disp - 1)
                    ' i receives the writer's tt and j its gg, so (…, j, i) is the same cell the
                    ' writer read.
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    ' Here tt is the timestep index. Six values are read per step, in the writer's
                    ' slot order 0 to 5.
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        MajorGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        MajorGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        MajorGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        MajorGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        MajorGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        MajorGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                ' The Minor section starts right after the last Major record. There is no marker
                ' between sections, so its position depends on the Major count being exact.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim MinorGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        MinorGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        MinorGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        MinorGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        MinorGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        MinorGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        MinorGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg

                ' SubGroupHeatFlows is the third section in the file.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim SubGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        SubGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        SubGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        SubGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        SubGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        SubGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        SubGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg

                ' Sub2GroupHeatFlows is the fourth section in the file.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim Sub2GroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        Sub2GroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        Sub2GroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        Sub2GroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        Sub2GroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        Sub2GroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        Sub2GroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                ' Sub3GroupHeatFlows is the last section read; any bytes after it are ignored.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim Sub3GroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        Sub3GroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        Sub3GroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        Sub3GroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        Sub3GroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        Sub3GroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        Sub3GroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                Finally
                ' Closing the BinaryReader also closes fs, so the second Close has no further
                ' effect.
                If Not IsNothing(BR) Then
                    BR.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try

            End Sub

            ''' <summary>
            ''' Uses the same format as the group reader but fills the five submodel-group arrays,
            ''' in the order WriteSubmodelGroupHeatFlowsToBINSparse writes them. The layout is
            ''' identical and the file holds no marker of its kind, so a group file whose indices
            ''' fit would also load here without error.
            ''' </summary>
            Public Sub ReadSubmodelGroupHeatFlowsFromBINSparse(ByVal filename As String)

                Dim fs As New FileStream(filename, FileMode.Open)
                Dim BR As New BinaryReader(fs)
                Try


                ' Overwrites Temps.NoTimesteps just as the group reader does, so after loading
                ' both kinds of file the count is the one from whichever file was read last.
                Temps.NoTimesteps = BR.ReadInt32
                Dim gUpper As Integer
                Dim gg As Integer
                Dim tt As Integer
                Dim disp As Integer = 0

                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ' As in the group reader, the timestep dimension runs 0 to NoTimesteps: one slot
                ' past the stored timesteps for the average. Slots 6 and 7 of dimension 0 stay zero.
                ReDim MajorSubmodelGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                Dim i As Integer
                Dim j As Integer
                ' For each record, i takes the writer's tt and j its gg, giving the same (…, gg,
                ' tt) cell the writer read.
                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        MajorSubmodelGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        MajorSubmodelGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        MajorSubmodelGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        MajorSubmodelGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        MajorSubmodelGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        MajorSubmodelGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                ' The Minor submodel section follows the last Major record directly.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim MinorSubmodelGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        MinorSubmodelGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        MinorSubmodelGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        MinorSubmodelGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        MinorSubmodelGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        MinorSubmodelGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        MinorSubmodelGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg

                ' SubSubmodelGroupHeatFlows is the third section.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim SubSubmodelGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        SubSubmodelGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        SubSubmodelGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        SubSubmodelGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        SubSubmodelGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        SubSubmodelGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        SubSubmodelGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                ' Sub2SubmodelGroupHeatFlows is the fourth section.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim Sub2SubmodelGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        Sub2SubmodelGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        Sub2SubmodelGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        Sub2SubmodelGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        Sub2SubmodelGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        Sub2SubmodelGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        Sub2SubmodelGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                ' Sub3SubmodelGroupHeatFlows is the fifth and last section.
                gUpper = BR.ReadInt32
                disp = BR.ReadInt32

                ReDim Sub3SubmodelGroupHeatFlows(7, Temps.NoTimesteps, gUpper, gUpper)

                For gg = 0 To (disp - 1)
                    i = BR.ReadInt32
                    j = BR.ReadInt32
                    For tt = 0 To (Temps.NoTimesteps - 1)
                        Sub3SubmodelGroupHeatFlows(0, tt, j, i) = BR.ReadSingle
                        Sub3SubmodelGroupHeatFlows(1, tt, j, i) = BR.ReadSingle
                        Sub3SubmodelGroupHeatFlows(2, tt, j, i) = BR.ReadSingle
                        Sub3SubmodelGroupHeatFlows(3, tt, j, i) = BR.ReadSingle
                        Sub3SubmodelGroupHeatFlows(4, tt, j, i) = BR.ReadSingle
                        Sub3SubmodelGroupHeatFlows(5, tt, j, i) = BR.ReadSingle
                    Next tt
                Next gg


                Finally
                ' The Finally closes the reader and stream on both success and exception.
                If Not IsNothing(BR) Then
                    BR.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try

            End Sub


            ''' <summary>
            ''' Uses the group writer's file layout, but chooses pairs by the last stored timestep
            ''' only: a pair is written when any of slots 0 to 5 at index NoTimesteps - 1 is
            ''' nonzero. Example: with 3 timesteps, a pair with values at steps 0 and 1 but all
            ''' zeros at step 2 is left out and reads back as zero. NoTimesteps must be at least 1
            ''' when any pair is scanned, because index -1 raises IndexOutOfRangeException.
            ''' </summary>
            Public Sub WriteSubmodelGroupHeatFlowsToBINSparse(ByVal filename As String)

                Dim fs As New FileStream(filename, FileMode.Create)
                Dim BW As New BinaryWriter(fs)
                Try

                ' Read back with ReadInt32 into Temps.NoTimesteps, as in the group format.
                BW.Write(Temps.NoTimesteps)

                Dim gUpper As Integer
                ' Both pair loops use the bound of dimension 3, so dimension 2 must reach at least
                ' as far.
                gUpper = MajorSubmodelGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)
                Dim gg As Integer
                Dim tt As Integer

                Dim i As Long
                Dim j As Long
                Dim disp As Long = 0

                ' Saves the offset of the count field and reserves four bytes for it by writing
                ' the Integer gUpper.
                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        ' There is no timestep scan here, so each pair is tested exactly once and
                        ' needs no Exit For. Or evaluates all six comparisons, which gives the
                        ' same result as OrElse because none of them has side effects.
                        If (MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps - 1, gg, tt) <> 0) Then
                            disp += 1
                            Dim ii As Long
                            BW.Write(tt)
                            BW.Write(gg)
                            ' Even though selection looks only at the last step, the full
                            ' timeseries from step 0 is written, keeping the fixed record length
                            ' the reader expects.
                            For ii = 0 To (Temps.NoTimesteps - 1)
                                BW.Write(MajorSubmodelGroupHeatFlows(0, ii, gg, tt))
                                BW.Write(MajorSubmodelGroupHeatFlows(1, ii, gg, tt))
                                BW.Write(MajorSubmodelGroupHeatFlows(2, ii, gg, tt))
                                BW.Write(MajorSubmodelGroupHeatFlows(3, ii, gg, tt))
                                BW.Write(MajorSubmodelGroupHeatFlows(4, ii, gg, tt))
                                BW.Write(MajorSubmodelGroupHeatFlows(5, ii, gg, tt))
                            Next
                        End If
                    Next tt
                Next gg

                ' Patches the Int32 count into the reserved field, then returns to the end of the
                ' records.
                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                ' The Minor submodel section uses its own bound from dimension 3.
                gUpper = MinorSubmodelGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        If (MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps - 1, gg, tt) <> 0) Then
                            disp += 1
                            Dim ii As Long
                            BW.Write(tt)
                            BW.Write(gg)
                            For ii = 0 To (Temps.NoTimesteps - 1)
                                BW.Write(MinorSubmodelGroupHeatFlows(0, ii, gg, tt))
                                BW.Write(MinorSubmodelGroupHeatFlows(1, ii, gg, tt))
                                BW.Write(MinorSubmodelGroupHeatFlows(2, ii, gg, tt))
                                BW.Write(MinorSubmodelGroupHeatFlows(3, ii, gg, tt))
                                BW.Write(MinorSubmodelGroupHeatFlows(4, ii, gg, tt))
                                BW.Write(MinorSubmodelGroupHeatFlows(5, ii, gg, tt))
                            Next
                        End If
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                ' SubSubmodelGroupHeatFlows goes third, matching the reader's order.
                gUpper = SubSubmodelGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        If (SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps - 1, gg, tt) <> 0) Then
                            disp += 1
                            Dim ii As Long
                            BW.Write(tt)
                            BW.Write(gg)
                            For ii = 0 To (Temps.NoTimesteps - 1)
                                BW.Write(SubSubmodelGroupHeatFlows(0, ii, gg, tt))
                                BW.Write(SubSubmodelGroupHeatFlows(1, ii, gg, tt))
                                BW.Write(SubSubmodelGroupHeatFlows(2, ii, gg, tt))
                                BW.Write(SubSubmodelGroupHeatFlows(3, ii, gg, tt))
                                BW.Write(SubSubmodelGroupHeatFlows(4, ii, gg, tt))
                                BW.Write(SubSubmodelGroupHeatFlows(5, ii, gg, tt))
                            Next
                        End If
                    Next tt
                Next gg


                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i

                ' Sub2SubmodelGroupHeatFlows goes fourth.
                gUpper = Sub2SubmodelGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        If (Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps - 1, gg, tt) <> 0) Then
                            disp += 1
                            Dim ii As Long
                            BW.Write(tt)
                            BW.Write(gg)
                            For ii = 0 To (Temps.NoTimesteps - 1)
                                BW.Write(Sub2SubmodelGroupHeatFlows(0, ii, gg, tt))
                                BW.Write(Sub2SubmodelGroupHeatFlows(1, ii, gg, tt))
                                BW.Write(Sub2SubmodelGroupHeatFlows(2, ii, gg, tt))
                                BW.Write(Sub2SubmodelGroupHeatFlows(3, ii, gg, tt))
                                BW.Write(Sub2SubmodelGroupHeatFlows(4, ii, gg, tt))
                                BW.Write(Sub2SubmodelGroupHeatFlows(5, ii, gg, tt))
                            Next
                        End If
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i

                ' Sub3SubmodelGroupHeatFlows goes last; after its count is patched, the position
                ' is at the end of the file.
                gUpper = Sub3SubmodelGroupHeatFlows.GetUpperBound(3)
                BW.Write(gUpper)

                disp = 0

                j = fs.Position
                BW.Write(gUpper)

                For gg = 0 To gUpper
                    For tt = 0 To gUpper
                        If (Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps - 1, gg, tt) <> 0) Or
                           (Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps - 1, gg, tt) <> 0) Then
                            disp += 1
                            Dim ii As Long
                            BW.Write(tt)
                            BW.Write(gg)
                            For ii = 0 To (Temps.NoTimesteps - 1)
                                BW.Write(Sub3SubmodelGroupHeatFlows(0, ii, gg, tt))
                                BW.Write(Sub3SubmodelGroupHeatFlows(1, ii, gg, tt))
                                BW.Write(Sub3SubmodelGroupHeatFlows(2, ii, gg, tt))
                                BW.Write(Sub3SubmodelGroupHeatFlows(3, ii, gg, tt))
                                BW.Write(Sub3SubmodelGroupHeatFlows(4, ii, gg, tt))
                                BW.Write(Sub3SubmodelGroupHeatFlows(5, ii, gg, tt))
                            Next
                        End If
                    Next tt
                Next gg

                i = fs.Position
                fs.Position = j
                BW.Write(CType(disp, Int32))
                fs.Position = i


                Finally
                ' Closing the writer flushes and closes fs as well, on both success and exception.
                If Not IsNothing(BW) Then
                    BW.Close()
                End If

                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                End Try

            End Sub

        End Class

    End Class


End Class
End Namespace
