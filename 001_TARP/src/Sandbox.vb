' Fills dictionaries keyed by Doubles that lie close together, then reads one entry back, to check
' that a key computed again from the same arithmetic finds its entry. Each key is a whole-number
' bucket plus iii/10^9, and the entries are split across four dictionaries by iii.
Imports System.Collections.Generic

Namespace TARP
Module Sandbox
    Sub TestFloatStorage()
        Dim NodeNames As New List(Of String)
        NodeNames.Add("Sub1")
        NodeNames.Add("Sub2")
        NodeNames.Add("Sub3")
        NodeNames.Add("Sub4")
        NodeNames.Add("Sub5")
        NodeNames.Add("Sub6")
        NodeNames.IndexOf("Sub1")

        Dim iii As Long, decVal As Double, jjj As Long, yList As List(Of Integer)
        Dim Dict1 As New Dictionary(Of Double, List(Of Integer))
        Dim Dict2 As New Dictionary(Of Double, List(Of Integer))
        Dim Dict3 As New Dictionary(Of Double, List(Of Integer))
        Dim Dict4 As New Dictionary(Of Double, List(Of Integer))
        For iii = 1 To 150000000
            If iii < 100000 Then
                jjj = 1
            ElseIf iii < 200000 Then
                jjj = 2
            ElseIf iii < 300000 Then
                jjj = 3
            ElseIf iii < 400000 Then
                jjj = 4
            ElseIf iii < 500000 Then
                jjj = 5
            ElseIf iii < 600000 Then
                jjj = 6
            Else
                jjj = 10
            End If

            ' For iii = 654321 the bucket is 10, so the key is 10.000654321; integer parts differ
            ' between buckets, so keys never collide.
            decVal = jjj + iii / 10 ^ 9
            yList = New List(Of Integer)
            yList.Add(iii)
            yList.Add(iii + 1)
            If iii < 45000000 Then
                Dict1.Add(decVal, yList)
            ElseIf iii < 90000000 Then
                Dict2.Add(decVal, yList)
            ElseIf iii < 135000000 Then
                Dict3.Add(decVal, yList)
            ElseIf iii < 180000000 Then
                Dict4.Add(decVal, yList)
            End If
        Next iii

        ' Rebuilds the iii = 654321 key with the same expression, which lands in Dict1, and shows
        ' "654321, 654322".
        MsgBox(String.Join(", ", Dict1(10 + 654321 / 10 ^ 9)))

        ' Breaks into an attached debugger so the dictionaries can be inspected.
        Stop

    End Sub
End Module
End Namespace
