' Builds the LFO editing controls for the selected part from the part's received dump bytes, and
' sends each edit back as a one-byte parameter. DispPartLFO clears six panels. It then finds the
' part's LFO block in f1.DumpP(PartNo) by searching for an 11-byte header whose bytes 8 and 9
' carry the block address, and reads each field at a fixed offset after that header into a
' ComboBox or CustomKnob. For AWM parts it repeats the search for eight element blocks and keeps
' those controls in the form-level arrays LFOPhaseOffset, LFODest1DepthRatio, LFODest2DepthRatio
' and LFODest3DepthRatio so their handlers can tell which element fired. Each handler turns the
' control's value back into the stored encoding and calls f1.PutSysParam and then
' f1.PutSysParamMem with the same address, offset and byte, so every read offset in DispPartLFO
' must stay paired with the offset its handler writes.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds every LFO control from scratch on each call, so it can be called again whenever
    ''' PartNo or the dump changes; controls from the previous call are disposed, not reused.
    ''' </summary>
    Private Sub DispPartLFO()
        Dim idx() As Byte
        Dim c As Integer

        ' Clearing happens before the PartNo and Drum checks, so an unselected part or a drum part
        ' leaves all six panels empty instead of showing the previous part's controls.
        PartLFOPanel1.Controls.ClearAndDispose()
        PartLFOPanel2.Controls.ClearAndDispose()
        PartLFOPanel3.Controls.ClearAndDispose()
        PartLFOPanel4.Controls.ClearAndDispose()
        FMLFO2Panel1.Controls.ClearAndDispose()
        FMLFO2Panel2.Controls.ClearAndDispose()

        ' Search pattern for the block header; only bytes 8 and 9 change below, and the pattern
        ' length of 11 is also used as the skip past the header after each search.
        idx = New Byte() {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H31, &H40, &H0}

        If PartNo = -1 Then Exit Sub
        If PartType = "Drum" Then Exit Sub

        Dim i As Integer

        ' Byte 9 is the part-specific address, so part 2 searches for &H42 here; the handlers send
        ' the same &H40 + PartNo pair, which keeps reads and writes on one block.
        idx(8) = &H31
        idx(9) = &H40 + PartNo

        ' ByteSearch is given the part's dump buffer, its length RecvLenP, the pattern and its
        ' length 11; adding 11 moves c past the header, so every field below is read as c plus its
        ' offset in the block.
        c = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, idx, 11, 0)
        c = c + 11

        Dim p1 As New ComboBox()
        p1.Items.AddRange(New Object() {"Triangle", "Triangle+", "SawUp", "SawDown", "Squ1/4", "Squ1/3", "Square", "Squ2/3", "Squ3/4", "Trapezoid", "S/H1", "S/H2", "User"})
        ' Offset 1 is a plain index into the 13 wave names, and LFOWave_SelectedIndexChanged
        ' writes SelectedIndex unchanged to the same offset.
        p1.SelectedIndex = f1.DumpP(PartNo)(c + &H1)
        p1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel1.Controls.Add(p1, 0, 0)
        AddHandler p1.SelectedIndexChanged, AddressOf LFOWave_SelectedIndexChanged

        Dim p9 As New ComboBox()
        p9.Items.AddRange(New Object() {"Off", "On"})
        p9.SelectedIndex = f1.DumpP(PartNo)(c + &H4)
        p9.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel1.Controls.Add(p9, 1, 0)
        ' Each control gets its stored value before AddHandler runs, so filling the form never
        ' calls a handler and never sends the loaded values straight back.
        AddHandler p9.SelectedIndexChanged, AddressOf LFOTempoSync_SelectedIndexChanged

        Dim p11 As New ComboBox()
        p11.Items.AddRange(New Object() {"16th", "8th/3", "16th.", "8th", "4th/3", "8th.", "4th", "2nd/3", "4th.", "2nd", "Whole/3", "2nd.", "4thx4", "4thx5", "4thx6", "4thx7", "4thx8", "4thx16", "4thx32", "4thx64"})
        ' The stored tempo speed is offset by 5 from the list index, so a stored 5 shows "16th"
        ' and a stored 24 shows "4thx64"; LFOTempoSpeed_SelectedIndexChanged adds the 5 back.
        p11.SelectedIndex = f1.DumpP(PartNo)(c + &H3) - 5
        p11.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel1.Controls.Add(p11, 2, 0)
        AddHandler p11.SelectedIndexChanged, AddressOf LFOTempoSpeed_SelectedIndexChanged

        ' Unlike the other knobs, the speed knob is limited to 0..&H3F; all other knobs here use
        ' 0..&H7F.
        Dim p2 As New CustomKnob(100, 28, &H0, &H3F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p2.Value = f1.DumpP(PartNo)(c + &H2)
        Me.PartLFOPanel1.Controls.Add(p2, 3, 0)
        AddHandler p2.ValueChanged, AddressOf LFOSpeed_ValueChanged

        Dim p12 As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        ' Offset &H26 lies well past the destination and depth fields, which end at &H12.
        p12.Value = f1.DumpP(PartNo)(c + &H26)
        Me.PartLFOPanel1.Controls.Add(p12, 4, 0)
        AddHandler p12.ValueChanged, AddressOf LFORandomSpeed_ValueChanged

        Dim p8 As New ComboBox()
        p8.Items.AddRange(New Object() {"Off", "Each-On", "1st-On"})
        p8.SelectedIndex = f1.DumpP(PartNo)(c + &H9)
        p8.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel1.Controls.Add(p8, 5, 0)
        AddHandler p8.SelectedIndexChanged, AddressOf LFOKeyOnReset_SelectedIndexChanged

        Dim p7 As New ComboBox()
        p7.Items.AddRange(New Object() {"On", "Off"})
        ' The list order is "On", "Off", so index 0 means On; the stored byte is used unchanged as
        ' the index.
        p7.SelectedIndex = f1.DumpP(PartNo)(c + &HA)
        p7.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel1.Controls.Add(p7, 6, 0)
        AddHandler p7.SelectedIndexChanged, AddressOf LFOLoop_SelectedIndexChanged

        Dim p3 As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p3.Value = f1.DumpP(PartNo)(c + &H5)
        Me.PartLFOPanel2.Controls.Add(p3, 0, 0)
        AddHandler p3.ValueChanged, AddressOf LFODelay_ValueChanged

        Dim p4 As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p4.Value = f1.DumpP(PartNo)(c + &H6)
        Me.PartLFOPanel2.Controls.Add(p4, 1, 0)
        AddHandler p4.ValueChanged, AddressOf LFOFadeIn_ValueChanged

        Dim p5 As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p5.Value = f1.DumpP(PartNo)(c + &H7)
        Me.PartLFOPanel2.Controls.Add(p5, 2, 0)
        AddHandler p5.ValueChanged, AddressOf LFOHold_ValueChanged

        Dim p6 As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p6.Value = f1.DumpP(PartNo)(c + &H8)
        Me.PartLFOPanel2.Controls.Add(p6, 3, 0)
        AddHandler p6.ValueChanged, AddressOf LFOFadeOut_ValueChanged

        Dim p13 As New ComboBox()
        p13.Items.AddRange(New Object() {"0", "90", "120", "180", "240", "270"})
        ' Offset 0 is the first byte after the header; LFOPhase_SelectedIndexChanged writes back
        ' to offset 0.
        p13.SelectedIndex = f1.DumpP(PartNo)(c)
        p13.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel3.Controls.Add(p13, 0, 0)
        AddHandler p13.SelectedIndexChanged, AddressOf LFOPhase_SelectedIndexChanged

        Dim ctlDest As New ComboBox()
        ctlDest.Width = 260

        ' AWM parts get 54 entries: the 48 insertion parameter slots plus six fixed destinations.
        ' Other part types get only the 48 slots, so their stored destination must map to an index
        ' below 48.
        If PartType = "AWM" Then
            ctlDest.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24", "Level", "Pitch", "Cotoff", "Resonance", "Pan", "E.LFO Speed"})
        Else
            ctlDest.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24"})
        End If

        ' Replaces the 48 placeholder labels with the insertion effect type and parameter names
        ' held for this part; the six extra AWM labels keep their fixed text.
        For i = 0 To 23
            ctlDest.Items.Item(i) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsAParamName(PartNo)(i)
            ctlDest.Items.Item(i + 24) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsBParamName(PartNo)(i)
        Next i

        ' The stored destination code has gaps: codes below &H18 map straight to indexes 0..23,
        ' and higher codes are shifted down by 8 or 16 to close the gaps. For example stored 32
        ' (&H20) becomes index 24, the first InsB slot, and stored 64 (&H40) becomes index 48, the
        ' first extra AWM entry.
        Dim iDest As Byte = f1.DumpP(PartNo)(c + &HB)
        If iDest >= &H18 Then
            If iDest < &H38 Then
                iDest = iDest - &H8
            Else
                iDest = iDest - &H10
            End If
        End If
        ctlDest.SelectedIndex = iDest
        ctlDest.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel4.Controls.Add(ctlDest, 0, 0)
        ' LFODest1_SelectedIndexChanged reverses this shift by adding 8 or 16, so the encode and
        ' decode must stay matched across all three destination rows.
        AddHandler ctlDest.SelectedIndexChanged, AddressOf LFODest1_SelectedIndexChanged

        Dim ctlDest2 As New ComboBox()
        ctlDest2.Width = 260

        If PartType = "AWM" Then
            ctlDest2.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24", "Level", "Pitch", "Cotoff", "Resonance", "Pan", "E.LFO Speed"})
        Else
            ctlDest2.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24"})
        End If

        For i = 0 To 23
            ctlDest2.Items.Item(i) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsAParamName(PartNo)(i)
            ctlDest2.Items.Item(i + 24) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsBParamName(PartNo)(i)
        Next i

        ' The second destination sits 3 bytes after the first (&HE versus &HB), with its depth at
        ' &HF; the three destination and depth pairs repeat every 3 bytes.
        Dim iDest2 As Byte = f1.DumpP(PartNo)(c + &HE)
        If (iDest2 >= &H18) Then
            If (iDest2 < &H38) Then
                iDest2 = iDest2 - &H8
            Else
                iDest2 = iDest2 - &H10
            End If
        End If
        ctlDest2.SelectedIndex = iDest2
        ctlDest2.DropDownStyle = ComboBoxStyle.DropDownList
        ' Destinations fill column 0 of PartLFOPanel4 in rows 0 to 2, their depth knobs fill
        ' column 1, and the AWM element ratio knobs take columns 2 to 9 in the same rows.
        Me.PartLFOPanel4.Controls.Add(ctlDest2, 0, 1)
        AddHandler ctlDest2.SelectedIndexChanged, AddressOf LFODest2_SelectedIndexChanged

        Dim ctlDest3 As New ComboBox()
        ctlDest3.Width = 260

        If PartType = "AWM" Then
            ctlDest3.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24", "Level", "Pitch", "Cotoff", "Resonance", "Pan", "E.LFO Speed"})
        Else
            ctlDest3.Items.AddRange(New Object() {"InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4", "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8", "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12", "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16", "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20", "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24", "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4", "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8", "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12", "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16", "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20", "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24"})
        End If

        For i = 0 To 23
            ctlDest3.Items.Item(i) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsAParamName(PartNo)(i)
            ctlDest3.Items.Item(i + 24) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (i + 1).ToString & " " & f1.InsBParamName(PartNo)(i)
        Next i

        ' Same gap-closing shift as the first destination, applied to the byte at offset &H11.
        Dim iDest3 As Byte = f1.DumpP(PartNo)(c + &H11)
        If iDest3 >= &H18 Then
            If iDest3 < &H38 Then
                iDest3 = iDest3 - &H8
            Else
                iDest3 = iDest3 - &H10
            End If
        End If
        ctlDest3.SelectedIndex = iDest3
        ctlDest3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PartLFOPanel4.Controls.Add(ctlDest3, 0, 2)
        AddHandler ctlDest3.SelectedIndexChanged, AddressOf LFODest3_SelectedIndexChanged

        Dim p11a As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        ' Depth 1 is at &HC, right after destination 1 at &HB; LFODepth1_ValueChanged writes
        ' offset 12, the same byte.
        p11a.Value = f1.DumpP(PartNo)(c + &HC)
        Me.PartLFOPanel4.Controls.Add(p11a, 1, 0)
        AddHandler p11a.ValueChanged, AddressOf LFODepth1_ValueChanged

        Dim p11b As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p11b.Value = f1.DumpP(PartNo)(c + &HF)
        Me.PartLFOPanel4.Controls.Add(p11b, 1, 1)
        AddHandler p11b.ValueChanged, AddressOf LFODepth2_ValueChanged

        Dim p11c As New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        p11c.Value = f1.DumpP(PartNo)(c + &H12)
        Me.PartLFOPanel4.Controls.Add(p11c, 1, 2)
        AddHandler p11c.ValueChanged, AddressOf LFODepth3_ValueChanged

        'AWM2
        If PartType = "AWM" Then
            ' Each of the eight elements has its own block, addressed &H42 with low byte &H10 * ii
            ' + PartNo. For example element 2 of part 3 searches for &H23. c is recomputed for
            ' each element, so the part block's c is no longer valid after this loop.
            Dim ii As Integer
            For ii = 0 To 7
                idx(8) = &H42
                idx(9) = &H10 * ii + PartNo

                c = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, idx, 11, 0)
                c = c + 11

                ' The controls are stored in form-level arrays rather than locals because the
                ' shared handlers find the element number through Array.IndexOf on these arrays.
                LFOPhaseOffset(ii) = New ComboBox()
                LFOPhaseOffset(ii).Items.AddRange(New Object() {"0", "90", "120", "180", "240", "270"})
                ' Offsets 66 to 69 are decimal and relative to each element block, unlike the hex
                ' offsets used for the part block above.
                LFOPhaseOffset(ii).SelectedIndex = f1.DumpP(PartNo)(c + 66)
                LFOPhaseOffset(ii).DropDownStyle = ComboBoxStyle.DropDownList
                ' Column 0 of PartLFOPanel3 holds the part phase, so element ii goes in column 1 +
                ' ii.
                Me.PartLFOPanel3.Controls.Add(LFOPhaseOffset(ii), 1 + ii, 0)
                AddHandler LFOPhaseOffset(ii).SelectedIndexChanged, AddressOf LFOPhaseOffset_SelectedIndexChanged

                LFODest1DepthRatio(ii) = New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                LFODest1DepthRatio(ii).Value = f1.DumpP(PartNo)(c + 67)
                Me.PartLFOPanel4.Controls.Add(LFODest1DepthRatio(ii), 2 + ii, 0)
                AddHandler LFODest1DepthRatio(ii).ValueChanged, AddressOf LFODest1DepthRatio_ValueChanged

                LFODest2DepthRatio(ii) = New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                LFODest2DepthRatio(ii).Value = f1.DumpP(PartNo)(c + 68)
                Me.PartLFOPanel4.Controls.Add(LFODest2DepthRatio(ii), 2 + ii, 1)
                AddHandler LFODest2DepthRatio(ii).ValueChanged, AddressOf LFODest2DepthRatio_ValueChanged

                LFODest3DepthRatio(ii) = New CustomKnob(100, 28, &H0, &H7F, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                LFODest3DepthRatio(ii).Value = f1.DumpP(PartNo)(c + 69)
                Me.PartLFOPanel4.Controls.Add(LFODest3DepthRatio(ii), 2 + ii, 2)
                AddHandler LFODest3DepthRatio(ii).ValueChanged, AddressOf LFODest3DepthRatio_ValueChanged

            Next ii
        End If

    End Sub
    ''' <summary>
    ''' Every handler below builds a three-byte array but sends only its first byte, because the
    ''' length argument is 1.
    ''' </summary>
    Private Sub LFOWave_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim bytes(2) As Byte
        bytes(0) = sender.SelectedIndex

        ' PutSysParam takes the block address pair and field offset; PutSysParamMem takes the same
        ' values plus PartNo first, the same index DispPartLFO uses to pick the DumpP buffer.
        f1.PutSysParam(&H31, &H40 + PartNo, &H1, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H1, bytes, 1)
    End Sub
    Private Sub LFOTempoSync_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim bytes(2) As Byte
        bytes(0) = sender.SelectedIndex
        f1.PutSysParam(&H31, &H40 + PartNo, &H4, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H4, bytes, 1)
    End Sub
    Private Sub LFOTempoSpeed_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim bytes(2) As Byte
        ' Adds back the 5 that DispPartLFO subtracted, so index 0 ("16th") is sent as 5.
        bytes(0) = sender.SelectedIndex + 5
        f1.PutSysParam(&H31, &H40 + PartNo, &H3, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H3, bytes, 1)
    End Sub
    Private Sub LFOSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        ' The knob value goes into a Byte, so it relies on the knob range 0..&H3F set in
        ' DispPartLFO.
        bytes(0) = e.Value
        f1.PutSysParam(&H31, &H40 + PartNo, &H2, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H2, bytes, 1)
    End Sub
    Private Sub LFORandomSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        bytes(0) = e.Value
        ' Writes offset &H26, the byte DispPartLFO reads for the random speed knob.
        f1.PutSysParam(&H31, &H40 + PartNo, &H26, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H26, bytes, 1)
    End Sub
    Private Sub LFOKeyOnReset_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim bytes(2) As Byte
        bytes(0) = sender.SelectedIndex
        ' Index 0 means Off, 1 Each-On and 2 1st-On, sent as is.
        f1.PutSysParam(&H31, &H40 + PartNo, &H9, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H9, bytes, 1)
    End Sub
    Private Sub LFOLoop_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim bytes(2) As Byte
        bytes(0) = sender.SelectedIndex
        ' Sends index 0 for On and 1 for Off, following the list order built in DispPartLFO.
        f1.PutSysParam(&H31, &H40 + PartNo, &HA, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &HA, bytes, 1)
    End Sub
    Private Sub LFODelay_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        bytes(0) = e.Value
        ' Delay, fade in, hold and fade out use the four consecutive offsets 5 to 8, each matching
        ' the knob that DispPartLFO fills from the same offset.
        f1.PutSysParam(&H31, &H40 + PartNo, &H5, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H5, bytes, 1)
    End Sub
    Private Sub LFOFadeIn_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        bytes(0) = e.Value
        f1.PutSysParam(&H31, &H40 + PartNo, &H6, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H6, bytes, 1)
    End Sub
    Private Sub LFOHold_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        bytes(0) = e.Value
        f1.PutSysParam(&H31, &H40 + PartNo, &H7, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H7, bytes, 1)
    End Sub
    Private Sub LFOFadeOut_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim bytes(2) As Byte
        bytes(0) = e.Value
        f1.PutSysParam(&H31, &H40 + PartNo, &H8, bytes, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, &H8, bytes, 1)
    End Sub

    Private Sub LFOPhase_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte
        'For Montage
        PutData(0) = sender.SelectedIndex
        ' Offset 0 is the first data byte after the block header, matching the phase read in
        ' DispPartLFO.
        f1.PutSysParam(&H31, &H40 + PartNo, 0, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 0, PutData, 1)
    End Sub

    Private Sub LFODest1_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte
        Dim val As Integer
        ' Turns the list index back into the stored destination code, the reverse of the shift in
        ' DispPartLFO. Indexes 0..23 pass unchanged, 24..47 gain 8 and 48 or more gain 16. For
        ' example index 24 is sent as 32 and index 50 as 66.
        val = sender.SelectedIndex
        'For Montage
        If val >= 24 Then
            If val < 48 Then
                val += 8
            Else
                val += 16
            End If
        End If
        PutData(0) = val
        ' Decimal 11 is the same byte as the &HB offset read for destination 1.
        f1.PutSysParam(&H31, &H40 + PartNo, 11, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 11, PutData, 1)
    End Sub

    Private Sub LFODest2_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte
        Dim val As Integer
        ' Same index-to-code shift as LFODest1_SelectedIndexChanged; only the written offset, 14
        ' (&HE), differs.
        val = sender.SelectedIndex
        'For Montage
        If val >= 24 Then
            If val < 48 Then
                val += 8
            Else
                val += 16
            End If
        End If
        PutData(0) = val
        f1.PutSysParam(&H31, &H40 + PartNo, 14, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 14, PutData, 1)
    End Sub

    Private Sub LFODest3_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte
        Dim val As Integer
        ' Same index-to-code shift again, written to offset 17 (&H11).
        val = sender.SelectedIndex
        'For Montage
        If val >= 24 Then
            If val < 48 Then
                val += 8
            Else
                val += 16
            End If
        End If
        PutData(0) = val
        f1.PutSysParam(&H31, &H40 + PartNo, 17, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 17, PutData, 1)
    End Sub

    Private Sub LFODepth1_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte
        'For Montage
        PutData(0) = e.Value
        ' Depth 1 is written to offset 12 (&HC), one byte after destination 1.
        f1.PutSysParam(&H31, &H40 + PartNo, 12, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 12, PutData, 1)
    End Sub

    Private Sub LFODepth2_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte
        'For Montage
        PutData(0) = e.Value
        ' Offset 15 (&HF) pairs with destination 2 at offset 14.
        f1.PutSysParam(&H31, &H40 + PartNo, 15, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 15, PutData, 1)
    End Sub

    Private Sub LFODepth3_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte
        'For Montage
        PutData(0) = e.Value
        ' Offset 18 (&H12) pairs with destination 3 at offset 17.
        f1.PutSysParam(&H31, &H40 + PartNo, 18, PutData, 1)
        f1.PutSysParamMem(PartNo, &H31, &H40 + PartNo, 18, PutData, 1)
    End Sub

    Private Sub LFOPhaseOffset_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim Idx As Integer

        Dim PutData(2) As Byte
        ' The element number is the sender's position in LFOPhaseOffset, filled by DispPartLFO in
        ' element order 0..7; the address low byte 16 * Idx + PartNo matches the one used for that
        ' element's search.
        Idx = Array.IndexOf(LFOPhaseOffset, sender)
        'For Montage
        PutData(0) = sender.SelectedIndex
        ' Unlike the part-level handlers, these handlers use address byte &H42 with a per-element
        ' low byte, and the decimal offsets 66 to 69 inside the element block.
        f1.PutSysParam(&H42, 16 * Idx + PartNo, 66, PutData, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * Idx + PartNo, 66, PutData, 1)
    End Sub

    Private Sub LFODest1DepthRatio_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Idx As Integer

        Dim PutData(2) As Byte
        ' Finds the element number from the LFODest1DepthRatio array in the same way and writes
        ' offset 67, the byte this knob was read from.
        Idx = Array.IndexOf(LFODest1DepthRatio, sender)
        'For Montage
        PutData(0) = e.Value
        f1.PutSysParam(&H42, 16 * Idx + PartNo, 67, PutData, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * Idx + PartNo, 67, PutData, 1)
    End Sub

    Private Sub LFODest2DepthRatio_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Idx As Integer

        Dim PutData(2) As Byte
        ' Element number from LFODest2DepthRatio; offset 68 matches the second ratio row in
        ' DispPartLFO.
        Idx = Array.IndexOf(LFODest2DepthRatio, sender)
        'For Montage
        PutData(0) = e.Value
        f1.PutSysParam(&H42, 16 * Idx + PartNo, 68, PutData, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * Idx + PartNo, 68, PutData, 1)
    End Sub

    Private Sub LFODest3DepthRatio_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Idx As Integer

        Dim PutData(2) As Byte
        ' Element number from LFODest3DepthRatio; offset 69 matches the third ratio row, so each
        ' element block's ratio fields run 67, 68 and 69.
        Idx = Array.IndexOf(LFODest3DepthRatio, sender)
        'For Montage
        PutData(0) = e.Value
        f1.PutSysParam(&H42, 16 * Idx + PartNo, 69, PutData, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * Idx + PartNo, 69, PutData, 1)
    End Sub
End Class
