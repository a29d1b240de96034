' Builds the per-element AWM editing controls on Form2 from a stored parameter dump, one element
' at a time. DispAWMEdit resets the editor panels, adds three radio buttons that choose which
' envelope to show, and then clicks the first element button; ElEGSelect_Click does the building.
' That handler reads the checked element and envelope buttons, searches the part's dump for one of
' two 11-byte headers, and fills knobs and combo boxes from fixed offsets after the header.
' Envelope and filter controls go into panels 3 and 4, while the LFO and EQ controls in panels 5
' and 6 are rebuilt on every call whatever envelope is chosen. Shared state comes from PartNo,
' PartType, RecvLenP and the per-element control arrays indexed by element number.
Imports System.Math
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the element editor for the current part; the panels are reset before the guards
    ''' run, so with no part selected (PartNo = -1) or a part whose type is not "AWM" they stay
    ''' empty.
    ''' </summary>
    Private Sub DispAWMEdit()
        AWMEditPanel2.Controls.ClearAndDispose()
        AWMEditPanel3.Controls.ClearAndDispose()
        AWMEditPanel4.Controls.ClearAndDispose()
        AWMEditPanel5.Controls.ClearAndDispose()
        AWMEditPanel6.Controls.ClearAndDispose()

        If PartNo = -1 Then Exit Sub

        If PartType <> "AWM" Then Exit Sub

        ' The three envelope selector buttons share one Click handler, which works out the choice
        ' from the Checked states rather than from sender.
        For i = 0 To 2
            EGSelect(i) = New RadioButton()
            ' The two extra Add arguments give column and row, so the buttons stack in column 0,
            ' rows 0 to 2 of panel 2.
            AWMEditPanel2.Controls.Add(EGSelect(i), 0, i)
            AddHandler EGSelect(i).Click, AddressOf ElEGSelect_Click
        Next
        ' Setting Checked in code does not raise Click, so this only preselects the third button;
        ' the build happens through the simulated click below.
        EGSelect(2).Checked = True

        ' Checking the first element button and then calling PerformClick raises its Click event,
        ' so whatever handlers are attached to ElSelect(0) run as if the user had clicked it, with
        ' EGSelect(2) already selected.
        ElSelect(0).Checked = True
        ElSelect(0).PerformClick()

    End Sub

    ''' <summary>
    ''' Rebuilds the controls for one element and one envelope view; any of the three EGSelect
    ''' buttons can be the sender, since the choice comes only from which buttons are checked.
    ''' </summary>
    Private Sub ElEGSelect_Click(sender As RadioButton, e As EventArgs)

        Dim i, j As Integer
        Dim storemark As Integer
        ' The loop expects one of the eight element buttons to be checked and leaves i at the
        ' first checked index; the next loop likewise leaves j at the checked envelope button, 0
        ' to 2.
        For i = 0 To 7
            If ElSelect(i).Checked = True Then Exit For
        Next
        For j = 0 To 2
            If EGSelect(j).Checked = True Then Exit For
        Next

        ' Only panels 3 and 4 are reset here; panels 5 and 6 are reset further down just before
        ' they are refilled, so every call rebuilds all four.
        AWMEditPanel3.Controls.ClearAndDispose()
        AWMEditPanel4.Controls.ClearAndDispose()
        ' Search header for the element's block in the dump. Byte 7 carries ProductId, and bytes 8
        ' and 9 are overwritten before each search; byte 9 packs the element index in the high
        ' four bits and the part in the low four, so element 2 of part 3 gives 16*2+3 = 35.
        Dim sendcodeEG() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}
        If j = 0 Then   'EGselect(0)=PEG"
            sendcodeEG(8) = &H41
            sendcodeEG(9) = 16 * i + PartNo
            ' The header with byte 8 = &H41 is found again by the AEG view and by the extended LFO
            ' fields further down.
            storemark = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sendcodeEG, 11, 0)

            ' Adding the 11-byte pattern length makes every offset below count from the first byte
            ' after the matched header.
            storemark = storemark + 11
            ' Each knob gets its stored value before its ValueChanged handler is attached, so
            ' loading the value does not run the handler.
            PEGHoldTime(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            PEGHoldTime(i).Value = f1.DumpP(PartNo)(storemark + 81)
            ' Times fill row 0 of the panel 3 grid in columns 0 to 4 and levels fill row 1 in the
            ' same columns, so each level sits under its time.
            AWMEditPanel3.Controls.Add(PEGHoldTime(i), 0, 0)
            AddHandler PEGHoldTime(i).ValueChanged, AddressOf PEGHoldTime_ValueChanged
            PEGAttackTime(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            PEGAttackTime(i).Value = f1.DumpP(PartNo)(storemark + 82)
            AWMEditPanel3.Controls.Add(PEGAttackTime(i), 1, 0)
            AddHandler PEGAttackTime(i).ValueChanged, AddressOf PEGAttackTime_ValueChanged
            PEGDecay1Time(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            PEGDecay1Time(i).Value = f1.DumpP(PartNo)(storemark + 83)
            AWMEditPanel3.Controls.Add(PEGDecay1Time(i), 2, 0)
            AddHandler PEGDecay1Time(i).ValueChanged, AddressOf PEGDecay1Time_ValueChanged
            PEGDecay2Time(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            PEGDecay2Time(i).Value = f1.DumpP(PartNo)(storemark + 84)
            AWMEditPanel3.Controls.Add(PEGDecay2Time(i), 3, 0)
            AddHandler PEGDecay2Time(i).ValueChanged, AddressOf PEGDecay2Time_ValueChanged
            PEGReleaseTime(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            PEGReleaseTime(i).Value = f1.DumpP(PartNo)(storemark + 85)
            AWMEditPanel3.Controls.Add(PEGReleaseTime(i), 4, 0)
            AddHandler PEGReleaseTime(i).ValueChanged, AddressOf PEGReleaseTime_ValueChanged
            ' Levels are stored as two bytes, a high part times 128 plus a low part; bytes 1 and 5
            ' give 1*128+5 = 133, and the knob accepts 0 to 255, shown through EGLevel128.
            PEGHoldLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            PEGHoldLevel(i).Value = f1.DumpP(PartNo)(storemark + 86) * 128 + f1.DumpP(PartNo)(storemark + 87)
            AWMEditPanel3.Controls.Add(PEGHoldLevel(i), 0, 1)
            AddHandler PEGHoldLevel(i).ValueChanged, AddressOf PEGHoldLevel_ValueChanged
            PEGAttackLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            PEGAttackLevel(i).Value = f1.DumpP(PartNo)(storemark + 88) * 128 + f1.DumpP(PartNo)(storemark + 89)
            AWMEditPanel3.Controls.Add(PEGAttackLevel(i), 1, 1)
            AddHandler PEGAttackLevel(i).ValueChanged, AddressOf PEGAttackLevel_ValueChanged
            PEGDecay1Level(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            PEGDecay1Level(i).Value = f1.DumpP(PartNo)(storemark + 90) * 128 + f1.DumpP(PartNo)(storemark + 91)
            AWMEditPanel3.Controls.Add(PEGDecay1Level(i), 2, 1)
            AddHandler PEGDecay1Level(i).ValueChanged, AddressOf PEGDecay1Level_ValueChanged
            PEGDecay2Level(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            PEGDecay2Level(i).Value = f1.DumpP(PartNo)(storemark + 92) * 128 + f1.DumpP(PartNo)(storemark + 93)
            AWMEditPanel3.Controls.Add(PEGDecay2Level(i), 3, 1)
            AddHandler PEGDecay2Level(i).ValueChanged, AddressOf PEGDecay2Level_ValueChanged
            PEGReleaseLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            PEGReleaseLevel(i).Value = f1.DumpP(PartNo)(storemark + 94) * 128 + f1.DumpP(PartNo)(storemark + 95)
            AWMEditPanel3.Controls.Add(PEGReleaseLevel(i), 4, 1)
            AddHandler PEGReleaseLevel(i).ValueChanged, AddressOf PEGReleaseLevel_ValueChanged
            ' Depth takes column 5 of row 0, next to the five times, and is shown through EGOffset
            ' rather than as a plain number.
            PEGDepth(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset)
            PEGDepth(i).Value = f1.DumpP(PartNo)(storemark + 96)
            AWMEditPanel3.Controls.Add(PEGDepth(i), 5, 0)
            AddHandler PEGDepth(i).ValueChanged, AddressOf PEGDepth_ValueChanged
            ' PEGGraph runs only after all ten PEG knobs of this element are created and loaded.
            PEGGraph(i)
        ElseIf j = 1 Then   'EGselect(1)=FEG"
            sendcodeEG(8) = &H42
            sendcodeEG(9) = 16 * i + PartNo
            storemark = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sendcodeEG, 11, 0)

            ' Same skip past the 11-byte header as in the PEG branch; offsets 0 to 13 of this
            ' block hold the filter fields read further down.
            storemark = storemark + 11
            FEGHoldTime(i) = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen)
            FEGHoldTime(i).Value = f1.DumpP(PartNo)(storemark + 14)
            AWMEditPanel3.Controls.Add(FEGHoldTime(i), 0, 0)
            AddHandler FEGHoldTime(i).ValueChanged, AddressOf FEGHoldTime_ValueChanged
            FEGAttackTime(i) = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen)
            FEGAttackTime(i).Value = f1.DumpP(PartNo)(storemark + 15)
            AWMEditPanel3.Controls.Add(FEGAttackTime(i), 1, 0)
            AddHandler FEGAttackTime(i).ValueChanged, AddressOf FEGAttackTime_ValueChanged
            FEGDecay1Time(i) = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen)
            FEGDecay1Time(i).Value = f1.DumpP(PartNo)(storemark + 16)
            AWMEditPanel3.Controls.Add(FEGDecay1Time(i), 2, 0)
            AddHandler FEGDecay1Time(i).ValueChanged, AddressOf FEGDecay1Time_ValueChanged
            FEGDecay2Time(i) = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen)
            FEGDecay2Time(i).Value = f1.DumpP(PartNo)(storemark + 17)
            AWMEditPanel3.Controls.Add(FEGDecay2Time(i), 3, 0)
            AddHandler FEGDecay2Time(i).ValueChanged, AddressOf FEGDecay2Time_ValueChanged
            FEGReleaseTime(i) = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen)
            FEGReleaseTime(i).Value = f1.DumpP(PartNo)(storemark + 18)
            AWMEditPanel3.Controls.Add(FEGReleaseTime(i), 4, 0)
            AddHandler FEGReleaseTime(i).ValueChanged, AddressOf FEGReleaseTime_ValueChanged
            FEGHoldLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            FEGHoldLevel(i).Value = f1.DumpP(PartNo)(storemark + 19) * 128 + f1.DumpP(PartNo)(storemark + 20)
            AWMEditPanel3.Controls.Add(FEGHoldLevel(i), 0, 1)
            AddHandler FEGHoldLevel(i).ValueChanged, AddressOf FEGHoldLevel_ValueChanged
            FEGAttackLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            FEGAttackLevel(i).Value = f1.DumpP(PartNo)(storemark + 21) * 128 + f1.DumpP(PartNo)(storemark + 22)
            AWMEditPanel3.Controls.Add(FEGAttackLevel(i), 1, 1)
            AddHandler FEGAttackLevel(i).ValueChanged, AddressOf FEGAttackLevel_ValueChanged
            FEGDecay1Level(i) = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            FEGDecay1Level(i).Value = f1.DumpP(PartNo)(storemark + 23) * 128 + f1.DumpP(PartNo)(storemark + 24)
            AWMEditPanel3.Controls.Add(FEGDecay1Level(i), 2, 1)
            AddHandler FEGDecay1Level(i).ValueChanged, AddressOf FEGDecay1Level_ValueChanged
            FEGDecay2Level(i) = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            FEGDecay2Level(i).Value = f1.DumpP(PartNo)(storemark + 25) * 128 + f1.DumpP(PartNo)(storemark + 26)
            AWMEditPanel3.Controls.Add(FEGDecay2Level(i), 3, 1)
            AddHandler FEGDecay2Level(i).ValueChanged, AddressOf FEGDecay2Level_ValueChanged
            FEGReleaseLevel(i) = New CustomKnob(100, 28, 0, 255, Color.Blue, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            FEGReleaseLevel(i).Value = f1.DumpP(PartNo)(storemark + 27) * 128 + f1.DumpP(PartNo)(storemark + 28)
            AWMEditPanel3.Controls.Add(FEGReleaseLevel(i), 4, 1)
            AddHandler FEGReleaseLevel(i).ValueChanged, AddressOf FEGReleaseLevel_ValueChanged
            ' Unlike the other FEG knobs this one is drawn in Navy and wired to its own handler
            ' name, AWMEditFEGDepth_ValueChanged.
            FEGDepth(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset)
            FEGDepth(i).Value = f1.DumpP(PartNo)(storemark + 29)
            AWMEditPanel3.Controls.Add(FEGDepth(i), 5, 0)
            AddHandler FEGDepth(i).ValueChanged, AddressOf AWMEditFEGDepth_ValueChanged
            FEGGraph(i)

            ' The list keeps "x" entries so that each item's index equals the stored byte at
            ' offset 0 of the block; a stored value above 21 lies outside the 22 items and makes
            ' the SelectedIndex assignment throw.
            FType(i) = New ComboBox()
            FType(i).Items.AddRange(New Object() {"LPF24D",
            "LPF24A",
            "LPF18",
            "LPF18s",
            "LPF12+HPF12",
            "LPF6+HPF12",
            "HPF24D",
            "HPF12",
            "BPF12D",
            "x",
            "BPFw",
            "BPF6",
            "BEF12",
            "BEF6",
            "DualLPF",
            "DualHPF",
            "DualBPF",
            "DualBEF",
            "x",
            "LPF12+BPF6",
            "x",
            "Thru"})
            FType(i).DropDownStyle = ComboBoxStyle.DropDownList
            ' The selection is loaded before the handler is attached, so the initial value does
            ' not raise FType_SelectedIndexchanged.
            FType(i).SelectedIndex = f1.DumpP(PartNo)(storemark)
            AWMEditPanel4.Controls.Add(FType(i), 0, 0)
            AddHandler FType(i).SelectedIndexChanged, AddressOf FType_SelectedIndexchanged
            ' Cutoff, HPF cutoff, gain and distance are two-byte values at offsets 1-2, 7-8, 12-13
            ' and 10-11, combined as high*128+low; resonance and the two velocity sensitivities
            ' are single bytes at 5, 3 and 6.
            Cutoff(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen)
            Cutoff(i).Value = f1.DumpP(PartNo)(storemark + 1) * 128 + f1.DumpP(PartNo)(storemark + 2)
            AWMEditPanel4.Controls.Add(Cutoff(i), 1, 0)
            AddHandler Cutoff(i).ValueChanged, AddressOf Cutoff_ValueChanged
            HPFCutoff(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen)
            HPFCutoff(i).Value = f1.DumpP(PartNo)(storemark + 7) * 128 + f1.DumpP(PartNo)(storemark + 8)
            AWMEditPanel4.Controls.Add(HPFCutoff(i), 2, 0)
            AddHandler HPFCutoff(i).ValueChanged, AddressOf HPFCutoff_ValueChanged
            Resonance(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen)
            Resonance(i).Value = f1.DumpP(PartNo)(storemark + 5)
            AWMEditPanel4.Controls.Add(Resonance(i), 3, 0)
            AddHandler Resonance(i).ValueChanged, AddressOf Resonance_ValueChanged
            FGain(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen)
            FGain(i).Value = f1.DumpP(PartNo)(storemark + 12) * 128 + f1.DumpP(PartNo)(storemark + 13)
            AWMEditPanel4.Controls.Add(FGain(i), 4, 0)
            AddHandler FGain(i).ValueChanged, AddressOf FGain_ValueChanged
            ' Row 1 of panel 4 holds the sensitivities and distance in columns 1 to 3, leaving
            ' column 0 under the type list empty.
            CutoffVSens(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset)
            CutoffVSens(i).Value = f1.DumpP(PartNo)(storemark + 3)
            AWMEditPanel4.Controls.Add(CutoffVSens(i), 1, 1)
            AddHandler CutoffVSens(i).ValueChanged, AddressOf CutoffVSens_ValueChanged
            Distance(i) = New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGLevel128)
            Distance(i).Value = f1.DumpP(PartNo)(storemark + 10) * 128 + f1.DumpP(PartNo)(storemark + 11)
            AWMEditPanel4.Controls.Add(Distance(i), 2, 1)
            AddHandler Distance(i).ValueChanged, AddressOf Distance_ValueChanged
            ResoVSens(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset)
            ResoVSens(i).Value = f1.DumpP(PartNo)(storemark + 6)
            AWMEditPanel4.Controls.Add(ResoVSens(i), 3, 1)
            AddHandler ResoVSens(i).ValueChanged, AddressOf ResoVSens_ValueChanged

        Else    'EGselect(2)=AEG
            ' The AEG view is the default set in DispAWMEdit and is reached for any envelope index
            ' other than 0 or 1; it reads single bytes from the &H41 block at 45 to 53, skipping
            ' 48.
            sendcodeEG(8) = &H41
            sendcodeEG(9) = 16 * i + PartNo
            storemark = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sendcodeEG, 11, 0)

            storemark = storemark + 11
            ' There is no hold knob in this view, so column 0 of row 0 in panel 3 stays empty and
            ' attack starts at column 1 to line up with the other views.
            AEGAttackTime(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGAttackTime(i).Value = f1.DumpP(PartNo)(storemark + 45)
            AWMEditPanel3.Controls.Add(AEGAttackTime(i), 1, 0)
            AddHandler AEGAttackTime(i).ValueChanged, AddressOf AEGAttackTime_ValueChanged
            AEGDecay1Time(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGDecay1Time(i).Value = f1.DumpP(PartNo)(storemark + 46)
            AWMEditPanel3.Controls.Add(AEGDecay1Time(i), 2, 0)
            AddHandler AEGDecay1Time(i).ValueChanged, AddressOf AEGDecay1Time_ValueChanged
            AEGDecay2Time(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGDecay2Time(i).Value = f1.DumpP(PartNo)(storemark + 47)
            AWMEditPanel3.Controls.Add(AEGDecay2Time(i), 3, 0)
            AddHandler AEGDecay2Time(i).ValueChanged, AddressOf AEGDecay2Time_ValueChanged
            AEGReleaseTime(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGReleaseTime(i).Value = f1.DumpP(PartNo)(storemark + 49)
            AWMEditPanel3.Controls.Add(AEGReleaseTime(i), 4, 0)
            AddHandler AEGReleaseTime(i).ValueChanged, AddressOf AEGReleaseTime_ValueChanged
            ' Initial level takes column 0 of row 1, where the PEG and FEG views put their hold
            ' level; every AEG level is one byte, 0 to 127, unlike the two-byte PEG and FEG
            ' levels.
            AEGInitialLevel(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGInitialLevel(i).Value = f1.DumpP(PartNo)(storemark + 50)
            AWMEditPanel3.Controls.Add(AEGInitialLevel(i), 0, 1)
            AddHandler AEGInitialLevel(i).ValueChanged, AddressOf AEGInitialLevel_ValueChanged
            AEGAttackLevel(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGAttackLevel(i).Value = f1.DumpP(PartNo)(storemark + 51)
            AWMEditPanel3.Controls.Add(AEGAttackLevel(i), 1, 1)
            AddHandler AEGAttackLevel(i).ValueChanged, AddressOf AEGAttackLevel_ValueChanged
            AEGDecay1Level(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGDecay1Level(i).Value = f1.DumpP(PartNo)(storemark + 52)
            AWMEditPanel3.Controls.Add(AEGDecay1Level(i), 2, 1)
            AddHandler AEGDecay1Level(i).ValueChanged, AddressOf AEGDecay1Level_ValueChanged
            AEGDecay2Level(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
            AEGDecay2Level(i).Value = f1.DumpP(PartNo)(storemark + 53)
            AWMEditPanel3.Controls.Add(AEGDecay2Level(i), 3, 1)
            AddHandler AEGDecay2Level(i).ValueChanged, AddressOf AEGDecay2Level_ValueChanged
            ' AEGGraph runs after all eight AEG knobs are loaded.
            AEGGraph(i)
        End If


        ' From here on the LFO and EQ panels are rebuilt for the element in every envelope view,
        ' so switching envelope also recreates these controls and their handlers.
        AWMEditPanel5.Controls.ClearAndDispose()
        AWMEditPanel6.Controls.ClearAndDispose()
        ' The LFO and EQ fields are read from the &H42 block, so the header is searched again even
        ' when the FEG branch has just found it.
        sendcodeEG(8) = &H42
        sendcodeEG(9) = 16 * i + PartNo
        storemark = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sendcodeEG, 11, 0)

        storemark = storemark + 11
        ' Wave and the plain LFO knobs take the stored byte directly: wave at 58, key-on reset at
        ' 59, delay 60, speed 61, AMD 62, PMD 63, FMD 64 and fade-in 65.
        ElLFOWave(i) = New ComboBox()
        ElLFOWave(i).Items.AddRange(New Object() {"Saw", "Triangle", "Square"})
        ElLFOWave(i).DropDownStyle = ComboBoxStyle.DropDownList
        ElLFOWave(i).SelectedIndex = f1.DumpP(PartNo)(storemark + 58)
        AWMEditPanel5.Controls.Add(ElLFOWave(i), 0, 0)
        AddHandler ElLFOWave(i).SelectedIndexChanged, AddressOf ElLFOWave_SelectedIndexchanged
        ' Speed is the only LFO knob bounded 0 to 63; the others here use 0 to 127.
        ElLFOSpeed(i) = New CustomKnob(100, 28, 0, 63, Color.Red, Color.White, Color.ForestGreen)
        ElLFOSpeed(i).Value = f1.DumpP(PartNo)(storemark + 61)
        AWMEditPanel5.Controls.Add(ElLFOSpeed(i), 1, 0)
        AddHandler ElLFOSpeed(i).ValueChanged, AddressOf ElLFOSpeed_ValueChanged
        ElLFODelayTime(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
        ElLFODelayTime(i).Value = f1.DumpP(PartNo)(storemark + 60)
        AWMEditPanel5.Controls.Add(ElLFODelayTime(i), 2, 0)
        AddHandler ElLFODelayTime(i).ValueChanged, AddressOf ElLFODelayTime_ValueChanged
        ElLFOFadeIn(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
        ElLFOFadeIn(i).Value = f1.DumpP(PartNo)(storemark + 65)
        AWMEditPanel5.Controls.Add(ElLFOFadeIn(i), 3, 0)
        AddHandler ElLFOFadeIn(i).ValueChanged, AddressOf ElLFOFadeIn_ValueChanged
        ' The extended LFO fields live in the &H41 block; j is reused as that block's offset from
        ' here on, so it no longer holds the envelope index.
        sendcodeEG(8) = &H41
        sendcodeEG(9) = 16 * i + PartNo
        j = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sendcodeEG, 11, 0)

        j = j + 11
        ' IsElLFOExOn is one shared checkbox, not a per-element array; its handler is detached
        ' while the byte at offset 31 is written and reattached afterwards, so loading does not
        ' fire CheckedChanged. The byte is converted to CheckState, where 0 is Unchecked, 1
        ' Checked and 2 Indeterminate.
        RemoveHandler IsElLFOExOn.CheckedChanged, AddressOf IsElLFOExOn_CheckedChanged
        IsElLFOExOn.CheckState = f1.DumpP(PartNo)(j + 31)
        AddHandler IsElLFOExOn.CheckedChanged, AddressOf IsElLFOExOn_CheckedChanged
        ' Extended speed combines offsets 32 and 33 as high*128+low; the knob's upper bound of 415
        ' equals 3*128+31.
        ElLFOExSpeed(i) = New CustomKnob(100, 28, 0, 415, Color.Red, Color.White, Color.ForestGreen)
        ElLFOExSpeed(i).Value = f1.DumpP(PartNo)(j + 32) * 128 + f1.DumpP(PartNo)(j + 33)
        AWMEditPanel5.Controls.Add(ElLFOExSpeed(i), 4, 0)
        AddHandler ElLFOExSpeed(i).ValueChanged, AddressOf ElLFOExSpeed_ValueChanged
        ElLFOKeyOnReset(i) = New ComboBox()
        ElLFOKeyOnReset(i).Items.AddRange(New Object() {"Off", "On"})
        ElLFOKeyOnReset(i).DropDownStyle = ComboBoxStyle.DropDownList
        ' Key-on reset is loaded from the &H42 block through storemark, not through j, even though
        ' it follows the &H41 fields.
        ElLFOKeyOnReset(i).SelectedIndex = f1.DumpP(PartNo)(storemark + 59)
        AWMEditPanel5.Controls.Add(ElLFOKeyOnReset(i), 1, 1)
        AddHandler ElLFOKeyOnReset(i).SelectedIndexChanged, AddressOf ElLFOKeyOnReset_SelectedIndexchanged
        ElLFOPMD(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
        ElLFOPMD(i).Value = f1.DumpP(PartNo)(storemark + 63)

        AWMEditPanel5.Controls.Add(ElLFOPMD(i), 2, 1)
        AddHandler ElLFOPMD(i).ValueChanged, AddressOf ElLFOPMD_ValueChanged
        ElLFOFMD(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
        ElLFOFMD(i).Value = f1.DumpP(PartNo)(storemark + 64)
        AWMEditPanel5.Controls.Add(ElLFOFMD(i), 3, 1)
        AddHandler ElLFOFMD(i).ValueChanged, AddressOf ElLFOFMD_ValueChanged
        ElLFOAMD(i) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen)
        ElLFOAMD(i).Value = f1.DumpP(PartNo)(storemark + 62)
        AWMEditPanel5.Controls.Add(ElLFOAMD(i), 4, 1)
        AddHandler ElLFOAMD(i).ValueChanged, AddressOf ElLFOAMD_ValueChanged

        ' The EQ type at offset 50 decides which knobs follow; only types 0 and 1 add knobs, so
        ' for the other four types panel 6 holds only the list.
        ElEQType(i) = New ComboBox()
        ElEQType(i).Items.AddRange(New Object() {"2-band", "P.EQ", "Boost6", "Boost12", "Boost18", "Thru"})
        ElEQType(i).SelectedIndex = f1.DumpP(PartNo)(storemark + 50)
        ElEQType(i).DropDownStyle = ComboBoxStyle.DropDownList

        AWMEditPanel6.Controls.Add(ElEQType(i), 0, 0)
        AddHandler ElEQType(i).SelectedIndexChanged, AddressOf ElEQType_SelectedIndexChanged
        ' The branch tests the index just loaded from the dump; a later change of type goes
        ' through ElEQType_SelectedIndexChanged, not through this code.
        If ElEQType(i).SelectedIndex = 0 Then   'EQ2band
            ' In 2-band mode the band 1 frequency is a two-byte value at 52-53 bounded 46 to 182,
            ' and band 2 at 55-56 is bounded 131 to 241; the gains are single bytes at 54 and 57
            ' bounded 32 to 96.
            ElEQ1Freq(i) = New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str)
            ElEQ1Freq(i).Value = f1.DumpP(PartNo)(storemark + 52) * 128 + f1.DumpP(PartNo)(storemark + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(i), 1, 0)
            AddHandler ElEQ1Freq(i).ValueChanged, AddressOf ElEQ1Freq_ValueChanged
            ElEQ1Gain(i) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G)
            ElEQ1Gain(i).Value = f1.DumpP(PartNo)(storemark + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(i), 2, 0)
            AddHandler ElEQ1Gain(i).ValueChanged, AddressOf ElEQ1Gain_ValueChanged
            ElEQ2Freq(i) = New CustomKnob(100, 28, 131, 241, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str)
            ElEQ2Freq(i).Value = f1.DumpP(PartNo)(storemark + 55) * 128 + f1.DumpP(PartNo)(storemark + 56)
            AWMEditPanel6.Controls.Add(ElEQ2Freq(i), 1, 1)
            AddHandler ElEQ2Freq(i).ValueChanged, AddressOf ElEQ2Freq_ValueChanged
            ElEQ2Gain(i) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G)
            ElEQ2Gain(i).Value = f1.DumpP(PartNo)(storemark + 57)
            AWMEditPanel6.Controls.Add(ElEQ2Gain(i), 2, 1)
            AddHandler ElEQ2Gain(i).ValueChanged, AddressOf ElEQ2Gain_ValueChanged
        ElseIf ElEQType(i).SelectedIndex = 1 Then   'PEQ
            ' In P.EQ mode the same bytes 52-53 feed a frequency knob bounded 83 to 251 instead.
            ElEQ1Freq(i) = New CustomKnob(100, 28, 83, 251, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str)
            ElEQ1Freq(i).Value = f1.DumpP(PartNo)(storemark + 52) * 128 + f1.DumpP(PartNo)(storemark + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(i), 1, 0)
            AddHandler ElEQ1Freq(i).ValueChanged, AddressOf ElEQ1Freq_ValueChanged
            ElEQ1Gain(i) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G)
            ElEQ1Gain(i).Value = f1.DumpP(PartNo)(storemark + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(i), 2, 0)
            AddHandler ElEQ1Gain(i).ValueChanged, AddressOf ElEQ1Gain_ValueChanged
            ' A Q knob from offset 51, bounded 0 to 31, takes column 0 of row 1 in place of the
            ' second band used by the 2-band layout.
            ElEQQ(i) = New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, AddressOf ElEQQStr)
            ElEQQ(i).Value = f1.DumpP(PartNo)(storemark + 51)
            AWMEditPanel6.Controls.Add(ElEQQ(i), 0, 1)
            AddHandler ElEQQ(i).ValueChanged, AddressOf ElEQQ_ValueChanged
        End If
    End Sub
End Class
