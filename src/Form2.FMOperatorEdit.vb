' Builds the envelope-editing controls for the current part's FM voice whenever an operator or
' envelope radio button is clicked. Four envelope views are handled: a part pitch envelope, a
' per-operator pitch envelope, a filter envelope (which also fills the filter panel), and a
' per-operator amplitude envelope. Each view finds its parameter block in the part's dump data
' using an 11-byte header as a search key. It then creates one knob or combo box per parameter,
' loaded from a fixed offset past that header. The view finishes by redrawing the matching
' envelope graph.
Partial Public Class Form2
    Inherits Form
#Region "FM"
#Region "FMEGOp EditPanel5"
    ''' <summary>
    ''' Rebuilds FMEditPanel5, and for the filter envelope also FMEditPanel3, from f1.DumpP(PartNo).
    ''' It reads the selected operator and envelope from the FMOpSelect and FMEGSelect radio arrays
    ''' rather than from sender, so the same handler serves every button in both groups.
    ''' </summary>
    Private Sub FMOpEGSelect_Click(sender As RadioButton, e As EventArgs)
        Dim y, opno As Integer
        ' Scans for the checked operator and leaves opno at the first checked index. If no button
        ' is checked, the loop runs out and opno finishes at 8.
        For opno = 0 To 7
            If (FMOpSelect(opno).Checked = True) Then
                Exit For
            End If
        Next
        ' Same scan for the envelope type: 0 is the part pitch envelope, 1 the operator pitch
        ' envelope, 2 the filter envelope, 3 the amplitude envelope. If none is checked, y
        ' finishes at 4 and the final Else branch runs.
        For y = 0 To 3
            If (FMEGSelect(y).Checked = True) Then
                Exit For
            End If
        Next
        ' Both panels are emptied before any branch runs, so only the filter-envelope branch
        ' leaves anything in FMEditPanel3. The other three views show an empty filter panel.
        FMEditPanel3.Controls.ClearAndDispose()
        FMEditPanel5.Controls.ClearAndDispose()
        ' Eleven-byte pattern passed to ByteSearch with length 11. Bytes 0 through 7 are fixed for
        ' every view, and only bytes 8 and 9 are rewritten per branch to pick which block of the
        ' dump is located.
        Dim SendData(10) As Byte
        SendData(0) = &HF0
        SendData(1) = &H43
        SendData(2) = &H0
        SendData(3) = &H7F
        SendData(4) = &H1C
        SendData(5) = &HFF
        SendData(6) = &HFF
        ' The device's product identifier goes into the key, so a dump received under a different
        ' identifier will not match the search.
        SendData(7) = ProductId
        SendData(8) = &H48
        SendData(9) = &H0
        SendData(10) = &H0
        ' The branch is chosen from y here, before any branch reuses y as a byte offset into the
        ' dump. Reassigning y inside a branch therefore cannot change which branch runs.
        If (y = 0) Then
            SendData(8) = &H48
            ' Part-level block: byte 8 is &H48 and byte 9 is the bare part number, the same key
            ' the filter-envelope branch uses.
            SendData(9) = PartNo
            'Voice ID
            y = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SendData, 11, 0)
            ' Adding 11 moves y past the header, so each y + k below addresses the k-th byte after
            ' the 11-byte key. From here on y is an offset into f1.DumpP(PartNo), no longer the
            ' envelope selector.
            y += 11
            'PEG
            FMPEGAttackTime = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            ' Each control gets its stored value before AddHandler runs, so loading the panel does
            ' not raise ValueChanged and send the unchanged value back out.
            FMPEGAttackTime.Value = f1.DumpP(PartNo)(y + 64)
            FMEditPanel5.Controls.Add(FMPEGAttackTime, 1, 0)
            AddHandler FMPEGAttackTime.ValueChanged, AddressOf FMPEGAttackTime_ValueChanged
            FMPEGDecay1Time = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMPEGDecay1Time.Value = f1.DumpP(PartNo)(y + 65)
            FMEditPanel5.Controls.Add(FMPEGDecay1Time, 2, 0)
            AddHandler FMPEGDecay1Time.ValueChanged, AddressOf FMPEGDecay1Time_ValueChanged
            FMPEGDecay2Time = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMPEGDecay2Time.Value = f1.DumpP(PartNo)(y + 66)
            FMEditPanel5.Controls.Add(FMPEGDecay2Time, 3, 0)
            AddHandler FMPEGDecay2Time.ValueChanged, AddressOf FMPEGDecay2Time_ValueChanged
            FMPEGReleaseTime = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMPEGReleaseTime.Value = f1.DumpP(PartNo)(y + 67)
            FMEditPanel5.Controls.Add(FMPEGReleaseTime, 4, 0)
            AddHandler FMPEGReleaseTime.ValueChanged, AddressOf FMPEGReleaseTime_ValueChanged
            ' Pitch levels use a 0 to 100 range with the minus50 display callback, while the times
            ' above stop at 99. A stored 50 is the middle of the knob's travel.
            FMPEGInitialLevel = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
            FMPEGInitialLevel.Value = f1.DumpP(PartNo)(y + 59)
            FMEditPanel5.Controls.Add(FMPEGInitialLevel, 0, 1)
            AddHandler FMPEGInitialLevel.ValueChanged, AddressOf FMPEGInitialLevel_ValueChanged
            FMPEGAttackLevel = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
            FMPEGAttackLevel.Value = f1.DumpP(PartNo)(y + 60)
            FMEditPanel5.Controls.Add(FMPEGAttackLevel, 1, 1)
            AddHandler FMPEGAttackLevel.ValueChanged, AddressOf FMPEGAttackLevel_ValueChanged
            FMPEGDecay1Level = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
            FMPEGDecay1Level.Value = f1.DumpP(PartNo)(y + 61)
            FMEditPanel5.Controls.Add(FMPEGDecay1Level, 2, 1)
            AddHandler FMPEGDecay1Level.ValueChanged, AddressOf FMPEGDecay1Level_ValueChanged
            FMPEGDecay2Level = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
            FMPEGDecay2Level.Value = f1.DumpP(PartNo)(y + 62)
            FMEditPanel5.Controls.Add(FMPEGDecay2Level, 3, 1)
            AddHandler FMPEGDecay2Level.ValueChanged, AddressOf FMPEGDecay2Level_ValueChanged
            FMPEGReleaseLevel = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
            FMPEGReleaseLevel.Value = f1.DumpP(PartNo)(y + 63)
            FMEditPanel5.Controls.Add(FMPEGReleaseLevel, 4, 1)
            AddHandler FMPEGReleaseLevel.ValueChanged, AddressOf FMPEGReleaseLevel_ValueChanged
            ' PEGDepth
            FMPEGDepth = New ComboBox
            FMPEGDepth.Items.AddRange(New Object() {"8oct", "2oct", "1oct", "0.5oct"})
            FMPEGDepth.DropDownStyle = ComboBoxStyle.DropDownList
            ' SelectedIndex is taken straight from the dump byte. With four items the byte must be
            ' 0 to 3, because the combo box throws an out-of-range exception for any other index.
            FMPEGDepth.SelectedIndex = f1.DumpP(PartNo)(y + 69)
            FMEditPanel5.Controls.Add(FMPEGDepth, 5, 0)
            AddHandler FMPEGDepth.SelectedIndexChanged, AddressOf FMPEGDepth_SelectedIndexChanged
            ' The graph is drawn only after all nine knobs exist and hold their loaded values,
            ' since it is built from the same envelope as those knobs.
            FMPEGGraph()
            ' Op Pitch EG
        ElseIf (y = 1) Then
                SendData(8) = &H49
                ' Operator blocks use &H49 and pack the operator into the high nibble and the part
                ' into the low one. For example, operator 2 of part 1 gives 16 * 2 + 1 = 33.
                SendData(9) = 16 * opno + PartNo
                'Voice ID
                y = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SendData, 11, 0)
                ' The operator pitch envelope has only two times and two levels, at offsets 12 to
                ' 15 past the operator header. Its knobs are stored per operator in arrays indexed
                ' by opno.
                y += 11
                FMOpPEGAttackTime(opno) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMOpPEGAttackTime(opno).Value = f1.DumpP(PartNo)(y + 14)
                FMEditPanel5.Controls.Add(FMOpPEGAttackTime(opno), 1, 0)
                AddHandler FMOpPEGAttackTime(opno).ValueChanged, AddressOf FMOpPEGAttackTime_ValueChanged
                FMOpPEGDecayTime(opno) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMOpPEGDecayTime(opno).Value = f1.DumpP(PartNo)(y + 15)
                FMEditPanel5.Controls.Add(FMOpPEGDecayTime(opno), 2, 0)
                AddHandler FMOpPEGDecayTime(opno).ValueChanged, AddressOf FMOpPEGDecayTime_ValueChanged
                FMOpPEGInitialLevel(opno) = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
                FMOpPEGInitialLevel(opno).Value = f1.DumpP(PartNo)(y + 12)
                FMEditPanel5.Controls.Add(FMOpPEGInitialLevel(opno), 0, 1)
                AddHandler FMOpPEGInitialLevel(opno).ValueChanged, AddressOf FMOpPEGInitialLevel_ValueChanged
                FMOpPEGAttackLevel(opno) = New CustomKnob(100, 28, 0, 100, Color.Navy, Color.White, Color.ForestGreen, AddressOf minus50, Nothing)
                FMOpPEGAttackLevel(opno).Value = f1.DumpP(PartNo)(y + 13)
                FMEditPanel5.Controls.Add(FMOpPEGAttackLevel(opno), 1, 1)
                AddHandler FMOpPEGAttackLevel(opno).ValueChanged, AddressOf FMOpPEGAttackLevel_ValueChanged
                ' Redraws the pitch envelope graph for this operator only, after its four knobs
                ' are populated.
                FMOpPEGGraph(opno)
                ' FEG
            ElseIf (y = 2) Then
                SendData(8) = &H48
                SendData(9) = PartNo
                'Voice ID
                y = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SendData, 11, 0)
                y += 11
                ' Filter-envelope times span 0 to 127 and are drawn in blue, unlike the 0 to 99
                ' pitch and amplitude times. The hold time takes column 0, which the pitch views
                ' leave empty.
                FMFEGHoldTime = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFEGHoldTime.Value = f1.DumpP(PartNo)(y + 23)
                FMEditPanel5.Controls.Add(FMFEGHoldTime, 0, 0)
                AddHandler FMFEGHoldTime.ValueChanged, AddressOf FMFEGHoldTime_ValueChanged
                FMFEGAttackTime = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFEGAttackTime.Value = f1.DumpP(PartNo)(y + 24)
                FMEditPanel5.Controls.Add(FMFEGAttackTime, 1, 0)
                AddHandler FMFEGAttackTime.ValueChanged, AddressOf FMFEGAttackTime_ValueChanged
                FMFEGDecay1Time = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFEGDecay1Time.Value = f1.DumpP(PartNo)(y + 25)
                FMEditPanel5.Controls.Add(FMFEGDecay1Time, 2, 0)
                AddHandler FMFEGDecay1Time.ValueChanged, AddressOf FMFEGDecay1Time_ValueChanged
                FMFEGDecay2Time = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFEGDecay2Time.Value = f1.DumpP(PartNo)(y + 26)
                FMEditPanel5.Controls.Add(FMFEGDecay2Time, 3, 0)
                AddHandler FMFEGDecay2Time.ValueChanged, AddressOf FMFEGDecay2Time_ValueChanged
                FMFEGReleaseTime = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFEGReleaseTime.Value = f1.DumpP(PartNo)(y + 27)
                FMEditPanel5.Controls.Add(FMFEGReleaseTime, 4, 0)
                AddHandler FMFEGReleaseTime.ValueChanged, AddressOf FMFEGReleaseTime_ValueChanged
                FMFEGHoldLevel = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                ' Filter levels are split across two dump bytes and rejoined as high * 128 + low.
                ' For example, bytes 1 and 10 give 138. With a knob range of 0 to 255, only 0 and
                ' 1 are meaningful high bytes.
                FMFEGHoldLevel.Value = f1.DumpP(PartNo)(y + 28) * 128 + f1.DumpP(PartNo)(y + 29)
                FMEditPanel5.Controls.Add(FMFEGHoldLevel, 0, 1)
                AddHandler FMFEGHoldLevel.ValueChanged, AddressOf FMFEGHoldLevel_ValueChanged
                FMFEGAttackLevel = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                FMFEGAttackLevel.Value = f1.DumpP(PartNo)(y + 30) * 128 + f1.DumpP(PartNo)(y + 31)
                FMEditPanel5.Controls.Add(FMFEGAttackLevel, 1, 1)
                AddHandler FMFEGAttackLevel.ValueChanged, AddressOf FMFEGAttackLevel_ValueChanged
                FMFEGDecay1Level = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                FMFEGDecay1Level.Value = f1.DumpP(PartNo)(y + 32) * 128 + f1.DumpP(PartNo)(y + 33)
                FMEditPanel5.Controls.Add(FMFEGDecay1Level, 2, 1)
                AddHandler FMFEGDecay1Level.ValueChanged, AddressOf FMFEGDecay1Level_ValueChanged
                FMFEGDecay2Level = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                FMFEGDecay2Level.Value = f1.DumpP(PartNo)(y + 34) * 128 + f1.DumpP(PartNo)(y + 35)
                FMEditPanel5.Controls.Add(FMFEGDecay2Level, 3, 1)
                AddHandler FMFEGDecay2Level.ValueChanged, AddressOf FMFEGDecay2Level_ValueChanged
                FMFEGReleaseLevel = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                FMFEGReleaseLevel.Value = f1.DumpP(PartNo)(y + 36) * 128 + f1.DumpP(PartNo)(y + 37)
                FMEditPanel5.Controls.Add(FMFEGReleaseLevel, 4, 1)
                AddHandler FMFEGReleaseLevel.ValueChanged, AddressOf FMFEGReleaseLevel_ValueChanged
                ' FEGDepth
                FMFEGDepth = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
                FMFEGDepth.Value = f1.DumpP(PartNo)(y + 38)
                FMEditPanel5.Controls.Add(FMFEGDepth, 5, 0)
                AddHandler FMFEGDepth.ValueChanged, AddressOf FMFEGDepth_ValueChanged
                FMFEGGraph()
                'FM Filter
                FMFType = New ComboBox
                ' The list index is the stored filter type, so the order of these 22 entries must
                ' match the byte values 0 to 21. The "x" entries hold their positions so that
                ' later types keep their indices.
                FMFType.Items.AddRange(New Object() {"LPF24D", "LPF24A", "LPF18", "LPF18s", "LPF12+HPF12", "LPF6+HPF12", "HPF24D", "HPF12", "BPF12D", "x", "BPFw", "BPF6", "BEF12", "BEF6", "DualLPF", "DualHPF", "DualBPF", "DualBEF", "x", "LPF12+BPF6", "x", "Thru"})
                FMFType.DropDownStyle = ComboBoxStyle.DropDownList
                FMFType.SelectedIndex = f1.DumpP(PartNo)(y + 11)
                ' The filter controls share the part-level block already located for the filter
                ' envelope, reading offsets 11 to 22, which lie just before the envelope bytes at
                ' 23 onward.
                FMEditPanel3.Controls.Add(FMFType, 0, 0)
                AddHandler FMFType.SelectedIndexChanged, AddressOf FMFType_SelectedIndexchanged
                FMCutoff = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                ' Cutoff, HPF cutoff, gain and distance use the same two-byte high * 128 + low
                ' form as the envelope levels. Resonance and the two velocity sensitivities are
                ' single bytes.
                FMCutoff.Value = f1.DumpP(PartNo)(y + 12) * 128 + f1.DumpP(PartNo)(y + 13)
                FMEditPanel3.Controls.Add(FMCutoff, 1, 0)
                AddHandler FMCutoff.ValueChanged, AddressOf FMCutoff_ValueChanged
                FMHPFCutoff = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMHPFCutoff.Value = f1.DumpP(PartNo)(y + 17) * 128 + f1.DumpP(PartNo)(y + 18)
                FMEditPanel3.Controls.Add(FMHPFCutoff, 2, 0)
                AddHandler FMHPFCutoff.ValueChanged, AddressOf FMHPFCutoff_ValueChanged
                FMResonance = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMResonance.Value = f1.DumpP(PartNo)(y + 15)
                FMEditPanel3.Controls.Add(FMResonance, 3, 0)
                AddHandler FMResonance.ValueChanged, AddressOf FMResonance_ValueChanged
                FMFGain = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMFGain.Value = f1.DumpP(PartNo)(y + 21) * 128 + f1.DumpP(PartNo)(y + 22)
                FMEditPanel3.Controls.Add(FMFGain, 4, 0)
                AddHandler FMFGain.ValueChanged, AddressOf FMFGain_ValueChanged
                FMCutoffVSens = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
                FMCutoffVSens.Value = f1.DumpP(PartNo)(y + 14)
                FMEditPanel3.Controls.Add(FMCutoffVSens, 1, 1)
                AddHandler FMCutoffVSens.ValueChanged, AddressOf FMCutoffVSens_ValueChanged
                FMDistance = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128, Nothing)
                FMDistance.Value = f1.DumpP(PartNo)(y + 19) * 128 + f1.DumpP(PartNo)(y + 20)
                FMEditPanel3.Controls.Add(FMDistance, 2, 1)
                AddHandler FMDistance.ValueChanged, AddressOf FMDistance_ValueChanged
                FMResoVSens = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
                FMResoVSens.Value = f1.DumpP(PartNo)(y + 16)
                FMEditPanel3.Controls.Add(FMResoVSens, 3, 1)
                AddHandler FMResoVSens.ValueChanged, AddressOf FMResoVSens_ValueChanged
            Else
                ' Reached for the amplitude envelope (y = 3), and also when no envelope button is
                ' checked. It uses the same &H49 operator key as the operator pitch branch.
                SendData(8) = &H49
                SendData(9) = 16 * opno + PartNo
                'Voice ID
                y = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SendData, 11, 0)
                y += 11
                ' The hold time is read from offset 24, after the release time at 23, even though
                ' it sits in the first column of the panel.
                FMAEGHoldTime(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGHoldTime(opno).Value = f1.DumpP(PartNo)(y + 24)
                FMEditPanel5.Controls.Add(FMAEGHoldTime(opno), 0, 0)
                AddHandler FMAEGHoldTime(opno).ValueChanged, AddressOf FMAEGHoldTime_ValueChanged
                FMAEGAttackTime(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGAttackTime(opno).Value = f1.DumpP(PartNo)(y + 20)
                FMEditPanel5.Controls.Add(FMAEGAttackTime(opno), 1, 0)
                AddHandler FMAEGAttackTime(opno).ValueChanged, AddressOf FMAEGAttackTime_ValueChanged
                FMAEGDecay1Time(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGDecay1Time(opno).Value = f1.DumpP(PartNo)(y + 21)
                FMEditPanel5.Controls.Add(FMAEGDecay1Time(opno), 2, 0)
                AddHandler FMAEGDecay1Time(opno).ValueChanged, AddressOf FMAEGDecay1Time_ValueChanged
                FMAEGDecay2Time(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGDecay2Time(opno).Value = f1.DumpP(PartNo)(y + 22)
                FMEditPanel5.Controls.Add(FMAEGDecay2Time(opno), 3, 0)
                AddHandler FMAEGDecay2Time(opno).ValueChanged, AddressOf FMAEGDecay2Time_ValueChanged
                FMAEGReleaseTime(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGReleaseTime(opno).Value = f1.DumpP(PartNo)(y + 23)
                FMEditPanel5.Controls.Add(FMAEGReleaseTime(opno), 4, 0)
                AddHandler FMAEGReleaseTime(opno).ValueChanged, AddressOf FMAEGReleaseTime_ValueChanged
                ' The amplitude envelope has no initial-level knob, so column 0 of the second row
                ' stays empty. Its four levels come from offsets 16 to 19 and, like its times,
                ' range from 0 to 99.
                FMAEGAttackLevel(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGAttackLevel(opno).Value = f1.DumpP(PartNo)(y + 16)
                FMEditPanel5.Controls.Add(FMAEGAttackLevel(opno), 1, 1)
                AddHandler FMAEGAttackLevel(opno).ValueChanged, AddressOf FMAEGAttackLevel_ValueChanged
                FMAEGDecay1Level(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGDecay1Level(opno).Value = f1.DumpP(PartNo)(y + 17)
                FMEditPanel5.Controls.Add(FMAEGDecay1Level(opno), 2, 1)
                AddHandler FMAEGDecay1Level(opno).ValueChanged, AddressOf FMAEGDecay1Level_ValueChanged
                FMAEGDecay2Level(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGDecay2Level(opno).Value = f1.DumpP(PartNo)(y + 18)
                FMEditPanel5.Controls.Add(FMAEGDecay2Level(opno), 3, 1)
                AddHandler FMAEGDecay2Level(opno).ValueChanged, AddressOf FMAEGDecay2Level_ValueChanged
                FMAEGReleaseLevel(opno) = New CustomKnob(100, 28, 0, 99, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMAEGReleaseLevel(opno).Value = f1.DumpP(PartNo)(y + 19)
                FMEditPanel5.Controls.Add(FMAEGReleaseLevel(opno), 4, 1)
                AddHandler FMAEGReleaseLevel(opno).ValueChanged, AddressOf FMAEGReleaseLevel_ValueChanged
                ' Redraws this operator's amplitude envelope graph once all nine of its knobs have
                ' been created and loaded.
                FMAEGGraph(opno)
        End If
    End Sub
#End Region
#End Region

End Class
