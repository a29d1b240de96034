' Turns edits in a control-assignment grid into MIDI system-exclusive parameter writes for the
' instrument, and copies each value into the local dump buffers: DumpC at the common level (PartNo
' = -1), or DumpP(PartNo) for a part. To find where a value belongs, the code searches the dump
' for an 11-byte block header built from the sender's Ah and Am bytes, then writes at the header
' end plus the sender's Al offset. The Source and Destination handlers share lastSource and
' lastDestination so they can revert forbidden combinations. Both then call DecideSuperKnobParam,
' which colours the row's Cno label by checking the common assignment blocks. Handlers that build
' their own messages send them only when Online is 1, but always update the dump.
Partial Public Class Form2
    Inherits Form

    ''' <summary>
    ''' Row i comes from the sender's Index. At the common level, a row whose Destination lies in
    ''' 124..251 accepts only Source 8..15. Any other choice is put back to lastSource(i), and
    ''' nothing is sent or stored. The one-byte value goes in b1(9), between the three address bytes
    ''' and the closing F7.
    ''' </summary>
    Private Sub Source_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i, j As Integer
        Dim b1(10) As Byte
        Dim rq1(10) As Byte

        b1(0) = &HF0 : b1(1) = &H43 : b1(2) = &H10 : b1(3) = &H7F : b1(4) = &H1C : b1(5) = ProductID : b1(6) = &H38 : b1(7) = &H0 : b1(8) = &H0 : b1(9) = &H0 : b1(10) = &HF7

        ' rq1 is not sent. It is the header pattern searched for in the dump, and its address
        ' bytes 8 and 9 are overwritten below while byte 10 stays zero.
        rq1(0) = &HF0 : rq1(1) = &H43 : rq1(2) = &H0 : rq1(3) = &H7F : rq1(4) = &H1C : rq1(5) = &HFF : rq1(6) = &HFF : rq1(7) = ProductID
        rq1(8) = &H38 : rq1(9) = &H0 : rq1(10) = &H0

        i = sender.Index
        If PartNo = -1 And (Destination(i).SelectedIndex >= 124 And Destination(i).SelectedIndex < 252) Then
            If sender.selectedindex < 8 Or sender.selectedindex > 15 Then
                MsgBox("DestinationがPart Asgn Knobの場合、SourceはAsgn Knob以外選択できません")
                sender.selectedindex = lastSource(i)
                Exit Sub
            End If
        End If

        b1(6) = sender.Ah
        b1(7) = sender.Am
        b1(8) = sender.Al
        b1(9) = sender.SelectedIndex
        b1(10) = &HF7

        ' The dump copy is written even when offline, so the local data keeps the edit either way.
        If Online = 1 Then
            f1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, b1, 11)
        End If

        rq1(8) = sender.Ah
        rq1(9) = sender.am
        rq1(10) = &H0

        ' Adding 11 skips the matched header, so Al becomes an offset into the block's data rather
        ' than into the header.
        If PartNo = -1 Then
            j = f1.ByteSearch(f1.DumpC, RecvLenC, rq1, 11, 0)
            f1.DumpC(j + 11 + sender.al) = sender.selectedIndex
        Else
            j = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, rq1, 11, 0)
            f1.DumpP(PartNo)(j + 11 + sender.al) = sender.selectedIndex
        End If

        lastsource(i) = sender.selectedindex

        ' Runs after lastSource is updated, so the highlight reflects the newly accepted Source.
        DecideSuperKnobParam(i)

        ' Only the common level toggles these five controls. A row aimed at a part knob
        ' (Destination 124..251) has them disabled.
        If PartNo = -1 Then
            If Destination(i).SelectedIndex >= 124 And Destination(i).SelectedIndex < 252 Then
                Curve(i).Enabled = False
                Polarity(i).Enabled = False
                Ratio(i).Enabled = False
                Param1(i).Enabled = False
                Param2(i).Enabled = False
            Else
                Curve(i).Enabled = True
                Polarity(i).Enabled = True
                Ratio(i).Enabled = True
                Param1(i).Enabled = True
                Param2(i).Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as the Source handler, but the value can exceed 127, so it is split
    ''' into two 7-bit bytes and the message grows to 12 bytes. For example, j = 200 gives b1(9) =
    ''' Int(200/128) = 1 and b1(10) = 200 Mod 128 = 72.
    ''' </summary>
    Private Sub Destination_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i, j, m As Integer
        Dim b1(11) As Byte
        Dim rq1(10) As Byte

        b1(0) = &HF0 : b1(1) = &H43 : b1(2) = &H10 : b1(3) = &H7F : b1(4) = &H1C : b1(5) = ProductID : b1(6) = &H38 : b1(7) = &H0 : b1(8) = &H0 : b1(9) = &H0 : b1(10) = &HF7 : b1(11) = &HF7
        rq1(0) = &HF0 : rq1(1) = &H43 : rq1(2) = &H0 : rq1(3) = &H7F : rq1(4) = &H1C : rq1(5) = &HFF : rq1(6) = &HFF : rq1(7) = ProductID
        rq1(8) = &H38 : rq1(9) = &H0 : rq1(10) = &H0

        i = sender.index
        ' The mirror image of the Source rule: at the common level, destinations 124..251 need
        ' Source 8..15, and anything else reverts to lastDestination(i).
        If PartNo = -1 And (Source(i).SelectedIndex < 8 Or Source(i).SelectedIndex > 15) Then
            If sender.selectedindex > 123 And sender.selectedindex < 252 Then
                MsgBox("そのDestination(Part Asgn Knob)は、SourceがAsgn Knobの時しか選べません")
                sender.selectedIndex = lastDestination(i)
                Exit Sub
            End If
        End If

        b1(6) = sender.Ah
        b1(7) = sender.Am
        b1(8) = sender.Al
        j = sender.SelectedIndex
        b1(9) = Int(j / 128)
        b1(10) = j Mod 128
        b1(11) = &HF7

        If Online = 1 Then
            f1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, b1, 12)
        End If

        rq1(8) = sender.Ah
        rq1(9) = sender.am
        rq1(10) = &H0

        ' The high and low bytes go to offsets Al and Al+1, in the same order as in the message.
        If PartNo = -1 Then
            m = f1.ByteSearch(f1.DumpC, RecvLenC, rq1, 11, 0)
            f1.DumpC(m + 11 + sender.al) = Int(j / 128)
            f1.DumpC(m + 11 + sender.al + 1) = j Mod 128
        Else
            m = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, rq1, 11, 0)
            f1.DumpP(PartNo)(m + 11 + sender.al) = Int(j / 128)
            f1.DumpP(PartNo)(m + 11 + sender.al + 1) = j Mod 128
        End If

        lastDestination(i) = sender.selectedindex

        DecideSuperKnobParam(i)

        If PartNo = -1 Then
            If Destination(i).SelectedIndex >= 124 And Destination(i).SelectedIndex < 252 Then
                Curve(i).Enabled = False
                Polarity(i).Enabled = False
                Ratio(i).Enabled = False
                Param1(i).Enabled = False
                Param2(i).Enabled = False
            Else
                Curve(i).Enabled = True
                Polarity(i).Enabled = True
                Ratio(i).Enabled = True
                Param1(i).Enabled = True
                Param2(i).Enabled = True
            End If
        End If
        ' Columns 9..16 of row i are enabled only above a threshold that depends on the part type:
        ' above 58 for AWM and above 103 for FM. For example, AWM with j = 59 enables them and j =
        ' 58 disables them. Any other PartType leaves them as they were.
        If PartType = "AWM" Then
            If j > 58 Then
                For h = 0 To 7
                    CTable.GetControlFromPosition(h + 9, i).Enabled = True
                Next
            Else
                For h = 0 To 7
                    CTable.GetControlFromPosition(h + 9, i).Enabled = False
                Next
            End If
        ElseIf PartType = "FM" Then
            If j > 103 Then
                For h = 0 To 7
                    CTable.GetControlFromPosition(h + 9, i).Enabled = True
                Next
            Else
                For h = 0 To 7
                    CTable.GetControlFromPosition(h + 9, i).Enabled = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Highlights row setno's Cno label in DarkCyan when its Source is 8..15 and the assignment is
    ''' considered active. Any other Source leaves the label transparent.
    ''' </summary>
    Private Sub DecideSuperKnobParam(ByVal setno As Integer)
        Dim rq1(10) As Byte
        Dim i, j, m As Integer

        rq1(0) = &HF0 : rq1(1) = &H43 : rq1(2) = &H0 : rq1(3) = &H7F : rq1(4) = &H1C : rq1(5) = &HFF : rq1(6) = &HFF : rq1(7) = ProductID
        rq1(8) = &H38 : rq1(9) = &H0 : rq1(10) = &H0

        If Source(setno).SelectedIndex < 8 Or Source(setno).SelectedIndex > 15 Then
            Cno(setno).BackColor = Color.Transparent
            Exit Sub
        End If
        Cno(setno).BackColor = Color.Transparent

        ' For a part row, the code scans all 16 common assignments: entries 0..12 in block 30 51
        ' and entries 13..15 in block 30 52. Each entry is 9 bytes, and its destination is the
        ' 14-bit value at bytes 1 and 2. A match means a common entry targets this part's knob.
        ' For example, PartNo 2 with Source 10 looks for 124 + 16 + 2 = 142. The range 124..251
        ' holds 16 × 8 such values.
        If PartNo >= 0 Then
            For i = 0 To 12
                rq1(8) = &H30
                rq1(9) = &H51
                ' The search pattern does not change inside the loop, so each pass finds the same
                ' block start. The +11 skips the header.
                j = f1.ByteSearch(f1.DumpC, f1.RecvLenC, rq1, 11, 0) + 11
                m = f1.DumpC(j + 9 * i + 1) * 2 ^ 7 + f1.DumpC(j + 9 * i + 2)
                If m = 124 + PartNo * 8 + (Source(setno).SelectedIndex - 8) Then
                    Cno(setno).BackColor = Color.DarkCyan
                    Exit For
                End If
            Next i
            For i = 13 To 15
                rq1(8) = &H30
                rq1(9) = &H52
                j = f1.ByteSearch(f1.DumpC, f1.RecvLenC, rq1, 11, 0) + 11
                m = f1.DumpC(j + 9 * (i - 13) + 1) * 2 ^ 7 + f1.DumpC(j + 9 * (i - 13) + 2)
                If m = 124 + PartNo * 8 + (Source(setno).SelectedIndex - 8) Then
                    Cno(setno).BackColor = Color.DarkCyan
                    Exit For
                End If
            Next i
            ' A part row with Destination 0 stays unhighlighted even if a common entry points at
            ' its knob.
            If Destination(setno).SelectedIndex = 0 Then Cno(setno).BackColor = Color.Transparent
        ElseIf Destination(setno).SelectedIndex <> 0 Then
            Cno(setno).BackColor = Color.DarkCyan
        End If
    End Sub

    ''' <summary>
    ''' Writes the curve to the instrument and to the memory copy, then reads Param1 and Param2 for
    ''' the same row back from the instrument. It stores both in memory and shows them in the row's
    ''' controls. Both parameters sit at 9 × row + 5 and 9 × row + 6. Rows 13 and above use a second
    ''' block with the row reduced by 13, so row 14 reads offsets 14 and 15.
    ''' </summary>
    Private Sub Curve_SelectedIndexChanged(ByVal sender As MontageEditor.EComboBox, ByVal e As System.EventArgs)
        Dim data(2) As Byte

        data(0) = sender.SelectedIndex
        f1.PutSysParam(sender.Ah, sender.Am, sender.Al, data, 1)
        f1.PutSysParamMem(PartNo, sender.Ah, sender.Am, sender.Al, data, 1)
        Threading.Thread.Sleep(20)  '   System wait

        Select Case sender.Index
            Case Is < 13
                If PartNo = -1 Then
                    f1.GetSysParam(&H30, &H51, (9 * sender.index + 5), data, 1)
                    f1.PutSysParamMem(PartNo, &H30, &H51, (9 * sender.index + 5), data, 1)
                    Param1(sender.index).Value = data(0)
                    f1.GetSysParam(&H30, &H51, (9 * sender.index + 6), data, 1)
                    f1.PutSysParamMem(PartNo, &H30, &H51, (9 * sender.index + 6), data, 1)
                    Param2(sender.index).Value = data(0)
                Else
                    ' At the part level, rows 0..12 use address 38 PartNo and rows 13..15 use 38
                    ' (10 + PartNo).
                    f1.GetSysParam(&H38, PartNo, (9 * sender.index + 5), data, 1)
                    f1.PutSysParamMem(PartNo, &H38, PartNo, (9 * sender.index + 5), data, 1)
                    Param1(sender.index).Value = data(0)
                    f1.GetSysParam(&H38, PartNo, (9 * sender.index + 6), data, 1)
                    f1.PutSysParamMem(PartNo, &H38, PartNo, (9 * sender.index + 6), data, 1)
                    Param2(sender.index).Value = data(0)
                End If
            Case Else
                If PartNo = -1 Then
                    f1.GetSysParam(&H30, &H52, (9 * (sender.index - 13) + 5), data, 1)
                    f1.PutSysParamMem(PartNo, &H30, &H52, (9 * (sender.index - 13) + 5), data, 1)
                    Param1(sender.index).Value = data(0)
                    f1.GetSysParam(&H30, &H52, (9 * (sender.index - 13) + 6), data, 1)
                    f1.PutSysParamMem(PartNo, &H30, &H52, (9 * (sender.index - 13) + 6), data, 1)
                    Param2(sender.index).Value = data(0)
                Else
                    f1.GetSysParam(&H38, &H10 + PartNo, (9 * (sender.index - 13) + 5), data, 1)
                    f1.PutSysParamMem(PartNo, &H38, &H10 + PartNo, (9 * (sender.index - 13) + 5), data, 1)
                    Param1(sender.index).Value = data(0)
                    f1.GetSysParam(&H38, &H10 + PartNo, (9 * (sender.index - 13) + 6), data, 1)
                    f1.PutSysParamMem(PartNo, &H38, &H10 + PartNo, (9 * (sender.index - 13) + 6), data, 1)
                    Param2(sender.index).Value = data(0)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The selected index is sent unchanged as the polarity value.
    ''' </summary>
    Private Sub Polarity_SelectedIndexChanged(ByVal sender As MontageEditor.EComboBox, ByVal e As System.EventArgs)
        Dim data(2) As Byte

        data(0) = sender.SelectedIndex
        f1.PutSysParam(sender.Ah, sender.Am, sender.Al, data, 1)
        f1.PutSysParamMem(PartNo, sender.Ah, sender.Am, sender.Al, data, 1)
    End Sub

    Private Sub Ratio_ValueChanged(ByVal sender As MontageEditor.ENumericUpDown, ByVal e As System.EventArgs)
        Dim data(2) As Byte

        ' Stored with an offset of 64, so -10 becomes 54 and 0 becomes 64.
        data(0) = sender.Value + 64
        f1.PutSysParam(sender.Ah, sender.Am, sender.Al, data, 1)
        f1.PutSysParamMem(PartNo, sender.Ah, sender.Am, sender.Al, data, 1)
    End Sub

    ''' <summary>
    ''' Param1 and Param2 send their value without any offset.
    ''' </summary>
    Private Sub Param1_ValueChanged(ByVal sender As MontageEditor.ENumericUpDown, ByVal e As System.EventArgs)
        Dim data(2) As Byte

        data(0) = sender.Value
        f1.PutSysParam(sender.Ah, sender.Am, sender.Al, data, 1)
        f1.PutSysParamMem(PartNo, sender.Ah, sender.Am, sender.Al, data, 1)
    End Sub
    Private Sub Param2_ValueChanged(ByVal sender As MontageEditor.ENumericUpDown, ByVal e As System.EventArgs)
        Dim data(2) As Byte

        data(0) = sender.Value
        f1.PutSysParam(sender.Ah, sender.Am, sender.Al, data, 1)
        f1.PutSysParamMem(PartNo, sender.Ah, sender.Am, sender.Al, data, 1)
    End Sub

    ''' <summary>
    ''' Packs the 16 switch checkboxes of one element into three 7-bit bytes and sends five data
    ''' bytes: two zeros, then valSW3, valSW2 and valSW1. The address depends on PartType. Byte 7 is
    ''' &amp;H10 × element + PartNo, so element 2 of part 3 gives &amp;H23. Only DumpP(PartNo) is
    ''' updated.
    ''' </summary>
    Private Sub ElSw_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim element, valSW1, valSW2, valSW3, iBt, pos As Integer
        Dim rq1(14), receive(10) As Byte
        Dim j As ECheckBox

        element = sender.element
        rq1(0) = &HF0 : rq1(1) = &H43 : rq1(2) = &H10 : rq1(3) = &H7F : rq1(4) = &H1C : rq1(5) = ProductID : rq1(6) = &H38 : rq1(7) = &H0 : rq1(8) = &H0 : rq1(9) = &H0 : rq1(10) = &H0 : rq1(11) = &H0 : rq1(12) = &H0 : rq1(13) = &H0 : rq1(14) = &HF7
        receive(0) = &HF0 : receive(1) = &H43 : receive(2) = &H0 : receive(3) = &H7F : receive(4) = &H1C : receive(5) = &HFF : receive(6) = &HFF : receive(7) = ProductID
        receive(8) = &H38 : receive(9) = &H0 : receive(10) = &H0

        If PartType = "AWM" Then
            rq1(6) = &H41 : rq1(7) = &H10 * element + PartNo : rq1(8) = &H19
        Else
            rq1(6) = &H49 : rq1(7) = &H10 * element + PartNo : rq1(8) = &H25
        End If

        ' Checkboxes 0..6, 7..13 and 14..15 fill bits of valSW1, valSW2 and valSW3 in turn. For
        ' example, ticking boxes 0, 8 and 15 gives valSW1 = 1, valSW2 = 2 and valSW3 = 2.
        valSW1 = 0 : valSW2 = 0 : valSW3 = 0
        For iBt = 0 To 6
            j = FindSw(iBt, element)
            If j.Checked = True Then
                valSW1 = valSW1 + 1 * 2 ^ iBt
            End If
        Next iBt

        For iBt = 7 To 13
            j = FindSw(iBt, element)
            If j.Checked = True Then
                valSW2 = valSW2 + 1 * 2 ^ (iBt - 7)
            End If
        Next iBt

        For iBt = 14 To 15
            j = FindSw(iBt, element)
            If j.Checked = True Then
                valSW3 = valSW3 + 1 * 2 ^ (iBt - 14)
            End If
        Next iBt

        rq1(11) = valSW3 : rq1(12) = valSW2 : rq1(13) = valSW1
        rq1(14) = &HF7

        If Online = 1 Then
            f1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, rq1, 15)
        End If

        ' The dump header reuses the message's address bytes 6 and 7. The five bytes written from
        ' offset rq1(8) mirror message bytes 9..13.
        receive(8) = rq1(6)
        receive(9) = rq1(7)
        receive(10) = &H0
        pos = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, receive, 11, 0)

        f1.DumpP(PartNo)(pos + 11 + rq1(8)) = &H0
        f1.DumpP(PartNo)(pos + 11 + rq1(8) + 1) = &H0
        f1.DumpP(PartNo)(pos + 11 + rq1(8) + 2) = valSW3
        f1.DumpP(PartNo)(pos + 11 + rq1(8) + 3) = valSW2
        f1.DumpP(PartNo)(pos + 11 + rq1(8) + 4) = valSW1
    End Sub
    ''' <summary>
    ''' Scans CTable linearly and compares the type name string, then matches the late-bound index
    ''' and element. Returns Nothing when no checkbox matches.
    ''' </summary>
    Private Function FindSw(ByVal i As Integer, ByVal el As Integer) As ECheckBox
        For Each o As Object In CTable.Controls
            If o.GetType.ToString = "MontageEditor.ECheckBox" Then
                If o.index = i And o.element = el Then
                    Return o
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The value is shifted by 7 in both the message and the dump, so 0 is stored as 7. The handler
    ''' writes only DumpP(PartNo), so PartNo must be a valid part index here.
    ''' </summary>
    Private Sub LoopCS_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim RecvLenCheck As Integer
        Dim b1(10), rq1(10) As Byte

        b1(0) = &HF0 : b1(1) = &H43 : b1(2) = &H10 : b1(3) = &H7F : b1(4) = &H1C : b1(5) = ProductID : b1(6) = &H38 : b1(7) = &H0 : b1(8) = &H0 : b1(9) = &H0 : b1(10) = &HF7
        rq1(0) = &HF0 : rq1(1) = &H43 : rq1(2) = &H0 : rq1(3) = &H7F : rq1(4) = &H1C : rq1(5) = &HFF : rq1(6) = &HFF : rq1(7) = ProductID
        rq1(8) = &H38 : rq1(9) = &H0 : rq1(10) = &H0

        b1(6) = sender.Ah
        b1(7) = sender.Am
        b1(8) = sender.Al
        b1(9) = sender.value + 7
        b1(10) = &HF7
        If Online = 1 Then
            f1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, b1, 11)
        End If

        rq1(8) = sender.Ah
        rq1(9) = sender.am
        rq1(10) = &H0
        RecvLenCheck = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, rq1, 11, 0)
        f1.DumpP(PartNo)(RecvLenCheck + 11 + sender.al) = sender.value + 7

    End Sub

    ''' <summary>
    ''' Uses the same encoding as LoopCS: value + 7 in an 11-byte message, with only the part dump
    ''' updated.
    ''' </summary>
    Private Sub PhaseCS_ValueChanged(sender As Object, e As EventArgs)

        Dim LCSA() As Byte = {&HF0, &H43, &H10, &H7F, &H1C, ProductId, &H38, &H0, &H0, &H0, &HF7} 'LCS_1 Temp Edit buffer
        Dim LCSA2() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H38, &H0, &H0}
        Dim off As Integer
        ' Address and value come from the sender's late-bound members.
        LCSA(6) = sender.Ah
        LCSA(7) = sender.Am
        LCSA(8) = sender.Al
        LCSA(9) = sender.value + 7
        LCSA(10) = &HF7
        If Online = 1 Then
            Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, LCSA, 11)
        End If
        LCSA2(8) = sender.Ah
        LCSA2(9) = sender.am
        LCSA2(10) = 0
        ' LCSA2 is the header pattern for the dump search. Its address comes from Ah and Am, and
        ' the value is stored at the block start + 11 + Al.
        off = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, LCSA2, 11, 0)
        f1.DumpP(PartNo)(off + 11 + sender.al) = sender.value + 7
    End Sub
End Class
