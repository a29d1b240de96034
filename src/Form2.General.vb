' Builds the General page's editor controls from bytes of a received dump held on f1. DispGeneral
' first empties the seven panels it fills. It then finds a block in the dump by searching for an
' 11-byte pattern whose bytes 8 and 9 select the block, and reads each setting at a fixed offset
' past that match. When PartNo is -1 it reads the combination dump DumpC, searching twice: one
' block for volume and EQ, another for the envelope settings. Otherwise it reads DumpP(PartNo)
' once, and adds pitch-bend, portamento and envelope controls only when PartType is "AWM" or "FM".
' Every control receives its value before its change handler is attached, and both branches attach
' the same set of handlers.
Partial Public Class Form2
    Inherits Form

    ''' <summary>
    ''' Rebuilds every General-page control from the current dump. It relies on shared fields
    ''' PartNo, PartType, ProductId, RecvLenC and RecvLenP and on f1's dump arrays, so these must be
    ''' filled before it is called. No offset is range-checked, so a part block must hold at least
    ''' 105 bytes past the header, and the combination envelope block at least 43.
    ''' </summary>
    Private Sub DispGeneral()
        'display general page
        Dim i As Integer
        ' The 11-byte search pattern (indices 0 to 10). Only b(8) and b(9) change between
        ' searches, and they decide which block of the dump is matched.
        Dim b(10) As Byte
        ' These knob variables serve only the combination branch; the part branch declares its own
        ' locals with a P_ prefix.
        Dim Volume, VarSend, RevSend, DryLevel, Pan As CustomKnob
        Dim EQ1Gain, EQ2Gain, EQ2OutGain, EQ1Q, EQ2Q As CustomKnob
        Dim EQ1Freq, EQ2Freq As CustomKnob
        Dim EQ1Type, EQ2Type As ComboBox


        ' Each panel is emptied before it is refilled, so a repeated call replaces the page
        ' instead of appending to it. PBPanel and PortaPanel stay empty for a combination and for
        ' any part type other than AWM or FM.
        VolumePanPanel.Controls.ClearAndDispose()
        PBPanel.Controls.ClearAndDispose()
        PortaPanel.Controls.ClearAndDispose()
        G_FEGPanel.Controls.ClearAndDispose()
        G_AEGPanel.Controls.ClearAndDispose()
        EQ3Panel.Controls.ClearAndDispose()
        EQ2Panel.Controls.ClearAndDispose()

        ' Bytes 0 to 7 are the same for every search, except that b(7) carries ProductId, so a
        ' match also depends on that value. The defaults given to b(8) and b(9) here are
        ' overwritten in both branches before any search.
        b(0) = &HF0
        b(1) = &H43
        b(2) = &H0
        b(3) = &H7F
        b(4) = &H1C
        b(5) = &HFF
        b(6) = &HFF
        b(7) = ProductId
        b(8) = &H31
        b(9) = &H0
        b(10) = &H0
        If PartNo = -1 Then
            'This is a combination
            b(8) = &H30
            ' The first combination search puts &H30 &H4E in bytes 8 and 9. The envelope settings
            ' live in another block, found by a second search further down.
            b(9) = &H4E
            ' Searches DumpC, over the received length RecvLenC, for the pattern b with its full
            ' length of 11.
            i = f1.ByteSearch(f1.DumpC, RecvLenC, b, 11, 0)
            ' Adding the pattern length makes each offset below count from just past the 11
            ' matched bytes, assuming ByteSearch returns where the match starts. For example,
            ' Volume at i + 1 is then the second byte after the header.
            i = i + 11
            'Volume
            Volume = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            ' Volume reads offset 1 and Pan offset 2. Offset 0 of this block is not read anywhere
            ' on the page.
            Volume.Value = f1.DumpC(i + 1)
            VolumePanPanel.Controls.Add(Volume, 0, 0)
            ' The handler is attached only after Value is set, so loading the dump value cannot
            ' reach Volume_ValueChanged. Every control below follows the same order.
            AddHandler Volume.ValueChanged, AddressOf Volume_ValueChanged
            'Pan
            Pan = New CustomKnob(100, 28, 1, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf V2Pan), Nothing)
            Pan.Value = f1.DumpC(i + 2)
            VolumePanPanel.Controls.Add(Pan, 1, 0)
            AddHandler Pan.ValueChanged, AddressOf Pan_ValueChanged
            'Dry Level
            DryLevel = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            DryLevel.Value = f1.DumpC(i + 7)
            VolumePanPanel.Controls.Add(DryLevel, 2, 0)
            AddHandler DryLevel.ValueChanged, AddressOf DryLevel_ValueChanged
            'Reverb Send
            VarSend = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            ' VarSend reads offset 4 and RevSend offset 3, so in the panel these two columns run
            ' opposite to their byte order.
            VarSend.Value = f1.DumpC(i + 4)
            VolumePanPanel.Controls.Add(VarSend, 3, 0)
            AddHandler VarSend.ValueChanged, AddressOf VarSend_ValueChanged
            'Reverb Send
            RevSend = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            RevSend.Value = f1.DumpC(i + 3)
            VolumePanPanel.Controls.Add(RevSend, 4, 0)
            AddHandler RevSend.ValueChanged, AddressOf RevSend_ValueChanged
            '************
            'EQ Page
            '************
            'EQ1
            EQ1Type = New ComboBox
            EQ1Type.Items.AddRange(New Object() {"Thru", "LPF", "HPF", "Low Shelf", "Hi Shelf", "Peak/Dip"})
            ' SelectedIndex takes the raw byte, so the byte must be 0 to 5 to match the six type
            ' names; any other value makes this assignment throw ArgumentOutOfRangeException.
            EQ1Type.SelectedIndex = f1.DumpC(i + 11)
            EQ1Type.DropDownStyle = ComboBoxStyle.DropDownList
            EQ2Panel.Controls.Add(EQ1Type, 0, 0)
            AddHandler EQ1Type.SelectedIndexChanged, AddressOf EQ1Type_SelectedIndexChanged
            'EQ1 Freq
            EQ1Freq = New CustomKnob(100, 28, 48, 244, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2Str), Nothing)
            ' The frequency spans two 7-bit bytes combined as high * 128 + low. For example, bytes
            ' 1 and 40 give 168, inside the 48 to 244 bounds this knob is built with.
            EQ1Freq.Value = f1.DumpC(i + 12) * 128 + f1.DumpC(i + 13)
            EQ2Panel.Controls.Add(EQ1Freq, 1, 0)
            AddHandler EQ1Freq.ValueChanged, AddressOf EQ1Freq_ValueChanged
            'EQ1 Gain
            EQ1Gain = New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            EQ1Gain.Value = f1.DumpC(i + 14)
            EQ2Panel.Controls.Add(EQ1Gain, 2, 0)
            AddHandler EQ1Gain.ValueChanged, AddressOf EQ1Gain_ValueChanged
            'EQ1 Q
            EQ1Q = New CustomKnob(100, 28, 1, 120, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2QStr), Nothing)
            EQ1Q.Value = f1.DumpC(i + 15)
            EQ2Panel.Controls.Add(EQ1Q, 3, 0)
            AddHandler EQ1Q.ValueChanged, AddressOf EQ1Q_ValueChanged
            'EQ2
            EQ2Type = New ComboBox
            EQ2Type.Items.AddRange(New Object() {"Thru", "LPF", "HPF", "Low Shelf", "Hi Shelf", "Peak/Dip"})
            ' The second band's type must also be 0 to 5, and it sits at offset 16, right after
            ' band one's five bytes at 11 to 15.
            EQ2Type.SelectedIndex = f1.DumpC(i + 16)
            EQ2Type.DropDownStyle = ComboBoxStyle.DropDownList
            EQ2Panel.Controls.Add(EQ2Type, 4, 0)
            AddHandler EQ2Type.SelectedIndexChanged, AddressOf EQ2Type_SelectedIndexChanged
            'EQ2 Freq
            EQ2Freq = New CustomKnob(100, 28, 48, 244, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2Str), Nothing)
            ' Same two-byte form as EQ1Freq, read from offsets 17 and 18.
            EQ2Freq.Value = f1.DumpC(i + 17) * 128 + f1.DumpC(i + 18)
            EQ2Panel.Controls.Add(EQ2Freq, 5, 0)
            AddHandler EQ2Freq.ValueChanged, AddressOf EQ2Freq_ValueChanged
            'EQ2 Gain
            EQ2Gain = New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            EQ2Gain.Value = f1.DumpC(i + 19)
            EQ2Panel.Controls.Add(EQ2Gain, 6, 0)
            AddHandler EQ2Gain.ValueChanged, AddressOf EQ2Gain_ValueChanged
            'EQ2 Q
            EQ2Q = New CustomKnob(100, 28, 1, 120, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2QStr), Nothing)
            EQ2Q.Value = f1.DumpC(i + 20)
            EQ2Panel.Controls.Add(EQ2Q, 7, 0)
            AddHandler EQ2Q.ValueChanged, AddressOf EQ2Q_ValueChanged
            'EQ3 Output Gain
            EQ2OutGain = New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            EQ2OutGain.Value = f1.DumpC(i + 21)
            EQ2Panel.Controls.Add(EQ2OutGain, 8, 0)
            AddHandler EQ2OutGain.ValueChanged, AddressOf EQ2OutGain_ValueChanged
            '************
            'G Page
            '************
            'G00 FEG
            b(8) = &H30
            b(9) = &H40
            i = f1.ByteSearch(f1.DumpC, RecvLenC, b, 11, 0)
            i = i + 11
            'Attack
            Dim FEGAttack As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            FEGAttack.Visible = True
            FEGAttack.Value = f1.DumpC(i + 37)
            G_FEGPanel.Controls.Add(FEGAttack, 0, 0)
            AddHandler FEGAttack.ValueChanged, AddressOf FEGAttack_ValueChanged
            'Decay
            Dim FEGDecay As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            FEGDecay.Visible = True
            FEGDecay.Value = f1.DumpC(i + 38)
            G_FEGPanel.Controls.Add(FEGDecay, 1, 0)
            AddHandler FEGDecay.ValueChanged, AddressOf FEGDecay_ValueChanged
            'Release
            Dim FEGRelease As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            FEGRelease.Visible = True
            FEGRelease.Value = f1.DumpC(i + 40)
            ' Release goes to column 3, and column 2 stays empty because no FEG sustain byte is
            ' read for a combination. Depth, cutoff and resonance are placed in columns 6, 4 and
            ' 5, which does not follow their byte order of 41, 42 and 43.
            G_FEGPanel.Controls.Add(FEGRelease, 3, 0)
            AddHandler FEGRelease.ValueChanged, AddressOf FEGRelease_ValueChanged
            'FEG Depth
            Dim G_FEGDepth As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            G_FEGDepth.Visible = True
            G_FEGDepth.Value = f1.DumpC(i + 41)
            G_FEGPanel.Controls.Add(G_FEGDepth, 6, 0)
            AddHandler G_FEGDepth.ValueChanged, AddressOf G_FEGDepth_ValueChanged
            'Filter Cutoff 
            Dim G_Cutoff As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            G_Cutoff.Visible = True
            G_Cutoff.Value = f1.DumpC(i + 42)
            G_FEGPanel.Controls.Add(G_Cutoff, 4, 0)
            AddHandler G_Cutoff.ValueChanged, AddressOf G_Cutoff_ValueChanged
            'FIlter Resonance  
            Dim G_Resonance As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            G_Resonance.Visible = True
            G_Resonance.Value = f1.DumpC(i + 43)
            G_FEGPanel.Controls.Add(G_Resonance, 5, 0)
            AddHandler G_Resonance.ValueChanged, AddressOf G_Resonance_ValueChanged

            'G01 AEG
            'Attack
            Dim AEGAttack As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            AEGAttack.Visible = True
            ' The AEG bytes 33 to 36 come just before the FEG bytes 37 to 43 in the same block.
            ' The AEG reads all four stages, so G_AEGPanel fills columns 0 to 3.
            AEGAttack.Value = f1.DumpC(i + 33)
            G_AEGPanel.Controls.Add(AEGAttack, 0, 0)
            AddHandler AEGAttack.ValueChanged, AddressOf AEGAttack_ValueChanged
            'Decay
            Dim AEGDecay As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            AEGDecay.Visible = True
            AEGDecay.Value = f1.DumpC(i + 34)
            G_AEGPanel.Controls.Add(AEGDecay, 1, 0)
            AddHandler AEGDecay.ValueChanged, AddressOf AEGDecay_ValueChanged
            'Sustain
            Dim AEGSustain As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            AEGSustain.Visible = True
            AEGSustain.Value = f1.DumpC(i + 35)
            G_AEGPanel.Controls.Add(AEGSustain, 2, 0)
            AddHandler AEGSustain.ValueChanged, AddressOf AEGSustain_ValueChanged
            'Release
            Dim AEGRelease As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
            AEGRelease.Visible = True
            AEGRelease.Value = f1.DumpC(i + 36)
            G_AEGPanel.Controls.Add(AEGRelease, 3, 0)
            AddHandler AEGRelease.ValueChanged, AddressOf AEGRelease_ValueChanged

        Else
            ' For a part, byte 8 is &H31 and byte 9 is the part number itself. The search runs
            ' over that part's own array DumpP(PartNo) with length RecvLenP.
            b(8) = &H31
            b(9) = PartNo
            i = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, b, 11, 0)
            i = i + 11
            'dump organised differently by song and track
            'Volume
            Dim P_Volume As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            ' Part offsets are much larger than the combination ones: volume 36, pan 37, dry level
            ' 44, and the two sends 42 and 41. The same handlers as the combination knobs are
            ' attached.
            P_Volume.Value = f1.DumpP(PartNo)(i + 36)
            VolumePanPanel.Controls.Add(P_Volume, 0, 0)
            AddHandler P_Volume.ValueChanged, AddressOf Volume_ValueChanged
            'Pan
            Dim P_Pan As New CustomKnob(100, 28, 1, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf V2Pan), Nothing)
            P_Pan.Value = f1.DumpP(PartNo)(i + 37)
            VolumePanPanel.Controls.Add(P_Pan, 1, 0)
            AddHandler P_Pan.ValueChanged, AddressOf Pan_ValueChanged
            'Volume DryLevel
            Dim P_DryLevel As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            P_DryLevel.Value = f1.DumpP(PartNo)(i + 44)
            VolumePanPanel.Controls.Add(P_DryLevel, 2, 0)
            AddHandler P_DryLevel.ValueChanged, AddressOf DryLevel_ValueChanged
            'Reverb Send
            Dim P_VarSend As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            P_VarSend.Value = f1.DumpP(PartNo)(i + 42)
            VolumePanPanel.Controls.Add(P_VarSend, 3, 0)
            AddHandler P_VarSend.ValueChanged, AddressOf VarSend_ValueChanged
            'Chorus Send
            Dim P_RevSend As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            P_RevSend.Value = f1.DumpP(PartNo)(i + 41)
            VolumePanPanel.Controls.Add(P_RevSend, 4, 0)
            AddHandler P_RevSend.ValueChanged, AddressOf RevSend_ValueChanged
            'Velocity Limit
            Dim P_VeloLimit As New RangeBar(100, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), Nothing, Nothing)
            P_VeloLimit.Value1 = f1.DumpP(PartNo)(i + 28)
            P_VeloLimit.Value2 = f1.DumpP(PartNo)(i + 29)
            VolumePanPanel.Controls.Add(P_VeloLimit, 5, 0)
            AddHandler P_VeloLimit.Value1Changed, AddressOf VeloLimit_ValueLowChanged
            AddHandler P_VeloLimit.Value2Changed, AddressOf VeloLimit_ValueHighChanged
            'Note Limit
            Dim P_NoteLimit As New RangeBar(100, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), New RangeBar.v2tDelegate(AddressOf k2tone2), Nothing)
            P_NoteLimit.Value1 = f1.DumpP(PartNo)(i + 30)
            P_NoteLimit.Value2 = f1.DumpP(PartNo)(i + 31)
            VolumePanPanel.Controls.Add(P_NoteLimit, 6, 0)
            AddHandler P_NoteLimit.Value1Changed, AddressOf NoteLimit_ValueLowChanged
            AddHandler P_NoteLimit.Value2Changed, AddressOf NoteLimit_ValueHighChanged
            '***********
            'EQ Page
            '***********
            'Low Frequency
            Dim P_LowFreq As New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3Str), Nothing)
            P_LowFreq.Value = f1.DumpP(PartNo)(i + 83) * 128 + f1.DumpP(PartNo)(i + 84)
            EQ3Panel.Controls.Add(P_LowFreq, 0, 0)
            AddHandler P_LowFreq.ValueChanged, AddressOf LowFreq_ValueChanged
            'Low Gain
            Dim P_LowGain As New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3G), Nothing)
            P_LowGain.Value = f1.DumpP(PartNo)(i + 85)
            EQ3Panel.Controls.Add(P_LowGain, 1, 0)
            AddHandler P_LowGain.ValueChanged, AddressOf LowGain_ValueChanged
            'Mid Frequency
            Dim P_MidFreq As New CustomKnob(100, 28, 83, 241, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3Str), Nothing)
            P_MidFreq.Value = f1.DumpP(PartNo)(i + 87) * 128 + f1.DumpP(PartNo)(i + 88)
            EQ3Panel.Controls.Add(P_MidFreq, 2, 0)
            AddHandler P_MidFreq.ValueChanged, AddressOf MidFreq_ValueChanged
            'Mid Gain
            Dim P_MidGain As New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3G), Nothing)
            P_MidGain.Value = f1.DumpP(PartNo)(i + 89)
            EQ3Panel.Controls.Add(P_MidGain, 3, 0)
            AddHandler P_MidGain.ValueChanged, AddressOf MidGain_ValueChanged
            'Mid Q
            Dim P_MidQ As New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3QStr), Nothing)
            P_MidQ.Value = f1.DumpP(PartNo)(i + 90)
            EQ3Panel.Controls.Add(P_MidQ, 4, 0)
            AddHandler P_MidQ.ValueChanged, AddressOf MidQ_ValueChanged
            'High Freq
            Dim P_HighFreq As New CustomKnob(100, 28, 131, 255, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3Str), Nothing)
            P_HighFreq.Value = f1.DumpP(PartNo)(i + 91) * 128 + f1.DumpP(PartNo)(i + 92)
            EQ3Panel.Controls.Add(P_HighFreq, 5, 0)
            AddHandler P_HighFreq.ValueChanged, AddressOf HighFreq_ValueChanged
            'Hi Gain
            Dim P_HighGain As New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ3G), Nothing)
            P_HighGain.Value = f1.DumpP(PartNo)(i + 93)
            EQ3Panel.Controls.Add(P_HighGain, 6, 0)
            AddHandler P_HighGain.ValueChanged, AddressOf HighGain_ValueChanged
            'EQ1
            Dim P_EQ1Type As New ComboBox
            P_EQ1Type.Items.AddRange(New Object() {"Thru", "LPF", "HPF", "Low Shelf", "Hi Shelf", "Peak/Dip"})
            ' As in the combination branch, the byte must be 0 to 5 or the assignment throws
            ' ArgumentOutOfRangeException.
            P_EQ1Type.SelectedIndex = f1.DumpP(PartNo)(i + 95)
            P_EQ1Type.DropDownStyle = ComboBoxStyle.DropDownList
            EQ2Panel.Controls.Add(P_EQ1Type, 0, 0)
            AddHandler P_EQ1Type.SelectedIndexChanged, AddressOf EQ1Type_SelectedIndexChanged
            'EQ1 Freq
            Dim P_EQ1Freq As New CustomKnob(100, 28, 48, 244, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2Str), Nothing)
            P_EQ1Freq.Value = f1.DumpP(PartNo)(i + 96) * 128 + f1.DumpP(PartNo)(i + 97)
            EQ2Panel.Controls.Add(P_EQ1Freq, 1, 0)
            AddHandler P_EQ1Freq.ValueChanged, AddressOf EQ1Freq_ValueChanged
            'EQ1 Gain
            Dim P_EQ1Gain As New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            P_EQ1Gain.Value = f1.DumpP(PartNo)(i + 98)
            EQ2Panel.Controls.Add(P_EQ1Gain, 2, 0)
            AddHandler P_EQ1Gain.ValueChanged, AddressOf EQ1Gain_ValueChanged
            'EQ1 Q
            Dim P_EQ1Q As New CustomKnob(100, 28, 1, 120, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2QStr), Nothing)
            P_EQ1Q.Value = f1.DumpP(PartNo)(i + 99)
            EQ2Panel.Controls.Add(P_EQ1Q, 3, 0)
            AddHandler P_EQ1Q.ValueChanged, AddressOf EQ1Q_ValueChanged
            'EQ2
            Dim P_EQ2Type As New ComboBox
            P_EQ2Type.Items.AddRange(New Object() {"Thru", "LPF", "HPF", "Low Shelf", "Hi Shelf", "Peak/Dip"})
            P_EQ2Type.SelectedIndex = f1.DumpP(PartNo)(i + 100)
            P_EQ2Type.DropDownStyle = ComboBoxStyle.DropDownList
            EQ2Panel.Controls.Add(P_EQ2Type, 4, 0)
            AddHandler P_EQ2Type.SelectedIndexChanged, AddressOf EQ2Type_SelectedIndexChanged
            'EQ2 Freq
            Dim P_EQ2Freq As New CustomKnob(100, 28, 48, 244, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2Str), Nothing)
            P_EQ2Freq.Value = f1.DumpP(PartNo)(i + 101) * 128 + f1.DumpP(PartNo)(i + 102)
            EQ2Panel.Controls.Add(P_EQ2Freq, 5, 0)
            AddHandler P_EQ2Freq.ValueChanged, AddressOf EQ2Freq_ValueChanged
            'EQ2 Gain
            Dim P_EQ2Gain As New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            P_EQ2Gain.Value = f1.DumpP(PartNo)(i + 103)
            EQ2Panel.Controls.Add(P_EQ2Gain, 6, 0)
            AddHandler P_EQ2Gain.ValueChanged, AddressOf EQ2Gain_ValueChanged
            'EQ2 Q
            Dim P_EQ2Q As New CustomKnob(100, 28, 1, 120, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2QStr), Nothing)
            P_EQ2Q.Value = f1.DumpP(PartNo)(i + 104)
            EQ2Panel.Controls.Add(P_EQ2Q, 7, 0)
            AddHandler P_EQ2Q.ValueChanged, AddressOf EQ2Q_ValueChanged
            'Output Gain
            Dim P_EQ2OutGain As New CustomKnob(100, 28, 40, 88, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EQ2G), Nothing)
            P_EQ2OutGain.Value = f1.DumpP(PartNo)(i + 105)
            EQ2Panel.Controls.Add(P_EQ2OutGain, 8, 0)
            AddHandler P_EQ2OutGain.ValueChanged, AddressOf EQ2OutGain_ValueChanged
            ' Only these two part types get pitch-bend, portamento and envelope controls. Or
            ' evaluates both comparisons, which changes nothing here because both are plain string
            ' tests.
            If PartType = "AWM" Or PartType = "FM" Then

                '***********
                'PB page
                '**********/
                'PB Mode(1)
                Dim KeyAssignMode As New ComboBox
                KeyAssignMode.Items.AddRange(New Object() {"Mono", "Poly"})
                ' Byte 54 must be 0 (Mono) or 1 (Poly). This combo is wired to poly_textChanged.
                KeyAssignMode.SelectedIndex = f1.DumpP(PartNo)(i + 54)
                KeyAssignMode.DropDownStyle = ComboBoxStyle.DropDownList
                PBPanel.Controls.Add(KeyAssignMode, 0, 0)
                AddHandler KeyAssignMode.SelectedIndexChanged, AddressOf poly_textChanged
                'PB Lower (2)
                Dim PBLower As New NumericUpDown
                ' Minimum and Maximum are set before Value because NumericUpDown's default range
                ' of 0 to 100 would reject negative bends. The stored byte is offset by 64: 64
                ' shows 0 and 40 shows -24. Only bytes 16 to 88 fit the -48 to 24 range; any other
                ' byte throws ArgumentOutOfRangeException.
                PBLower.Minimum = -48
                PBLower.Maximum = 24
                PBLower.Value = f1.DumpP(PartNo)(i + 33) - 64
                PBPanel.Controls.Add(PBLower, 1, 0)
                AddHandler PBLower.ValueChanged, AddressOf pblower_ValueChanged
                'PB Upper(3)
                Dim PBUpper As New NumericUpDown
                PBUpper.Minimum = -48
                PBUpper.Maximum = 24
                ' Upper reads byte 32 and lower byte 33, so in the panel they sit opposite to
                ' their byte order.
                PBUpper.Value = f1.DumpP(PartNo)(i + 32) - 64
                PBPanel.Controls.Add(PBUpper, 2, 0)
                AddHandler PBUpper.ValueChanged, AddressOf pbupper_ValueChanged
                'Key Assign mode
                Dim MultiMode As New ComboBox
                MultiMode.Items.AddRange(New Object() {"Single", "Multi"})
                ' Byte 53 must be 0 (Single) or 1 (Multi). This combo is wired to
                ' KeyAssignMode_SelectedIndexChanged.
                MultiMode.SelectedIndex = f1.DumpP(PartNo)(i + 53)
                MultiMode.DropDownStyle = ComboBoxStyle.DropDownList
                PBPanel.Controls.Add(MultiMode, 3, 0)
                AddHandler MultiMode.SelectedIndexChanged, AddressOf KeyAssignMode_SelectedIndexChanged
                '*************
                'Portamento Page
                '*************
                'Porta SW(4)
                Dim PortaSW As New CheckBox
                ' CheckState takes the byte as its enum value: 0 is Unchecked, 1 is Checked and 2
                ' is Indeterminate.
                PortaSW.CheckState = f1.DumpP(PartNo)(i + 49)
                PortaPanel.Controls.Add(PortaSW, 0, 0)
                AddHandler PortaSW.CheckedChanged, AddressOf portasw_checkedChanged
                'PortaMode(5)
                Dim PortaMode As New ComboBox
                PortaMode.Items.AddRange(New Object() {"Fingered", "Fulltime"})
                ' Portamento mode is byte 51 with two names, so it must be 0 or 1. Time mode is
                ' byte 52 with four names, so it must be 0 to 3. Time is byte 50.
                PortaMode.SelectedIndex = f1.DumpP(PartNo)(i + 51)
                PortaMode.DropDownStyle = ComboBoxStyle.DropDownList
                PortaPanel.Controls.Add(PortaMode, 1, 0)
                AddHandler PortaMode.SelectedIndexChanged, AddressOf portaMode_textChanged
                'PortaTimeMode (6)
                Dim PortaTimeMode As New ComboBox
                PortaTimeMode.Items.AddRange(New Object() {"Rate1", "Time1", "Rate2", "Time2"})
                PortaTimeMode.SelectedIndex = f1.DumpP(PartNo)(i + 52)
                PortaTimeMode.DropDownStyle = ComboBoxStyle.DropDownList
                PortaPanel.Controls.Add(PortaTimeMode, 2, 0)
                AddHandler PortaTimeMode.SelectedIndexChanged, AddressOf portaTimeMode_textChanged
                'Porta Time (7)
                Dim PortaTime As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                PortaTime.Visible = True
                PortaTime.Value = f1.DumpP(PartNo)(i + 50)
                PortaPanel.Controls.Add(PortaTime, 3, 0)
                AddHandler PortaTime.ValueChanged, AddressOf portaTime_ValueChanged
                '*************
                'G-page
                '*************
                'G00 FEG
                'Attack(8)
                Dim P_FEGAttack As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_FEGAttack.Visible = True
                ' Part FEG has a sustain byte, so columns 0 to 6 are all filled. Attack to release
                ' run over bytes 74 to 77 and depth is 78, then cutoff 80 and resonance 81; byte
                ' 79 is not read.
                P_FEGAttack.Value = f1.DumpP(PartNo)(i + 74)
                G_FEGPanel.Controls.Add(P_FEGAttack, 0, 0)
                AddHandler P_FEGAttack.ValueChanged, AddressOf FEGAttack_ValueChanged
                'Decay(9)
                Dim P_FEGDecay As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_FEGDecay.Visible = True
                P_FEGDecay.Value = f1.DumpP(PartNo)(i + 75)
                G_FEGPanel.Controls.Add(P_FEGDecay, 1, 0)
                AddHandler P_FEGDecay.ValueChanged, AddressOf FEGDecay_ValueChanged
                'Sustain(10)
                Dim P_FEGSustain As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_FEGSustain.Visible = True
                P_FEGSustain.Value = f1.DumpP(PartNo)(i + 76)
                G_FEGPanel.Controls.Add(P_FEGSustain, 2, 0)
                AddHandler P_FEGSustain.ValueChanged, AddressOf FEGSustain_ValueChanged
                'Release(11)
                Dim P_FEGRelease As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_FEGRelease.Visible = True
                P_FEGRelease.Value = f1.DumpP(PartNo)(i + 77)
                G_FEGPanel.Controls.Add(P_FEGRelease, 3, 0)
                AddHandler P_FEGRelease.ValueChanged, AddressOf FEGRelease_ValueChanged
                'FEG Depth(14)
                Dim P_G_FEGDepth As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_G_FEGDepth.Visible = True
                P_G_FEGDepth.Value = f1.DumpP(PartNo)(i + 78)
                G_FEGPanel.Controls.Add(P_G_FEGDepth, 6, 0)
                AddHandler P_G_FEGDepth.ValueChanged, AddressOf G_FEGDepth_ValueChanged
                'Cutoff(12)
                Dim P_G_Cutoff As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_G_Cutoff.Visible = True
                P_G_Cutoff.Value = f1.DumpP(PartNo)(i + 80)
                G_FEGPanel.Controls.Add(P_G_Cutoff, 4, 0)
                AddHandler P_G_Cutoff.ValueChanged, AddressOf G_Cutoff_ValueChanged
                'Resonace(13)
                Dim P_G_Resonance As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_G_Resonance.Visible = True
                P_G_Resonance.Value = f1.DumpP(PartNo)(i + 81)
                G_FEGPanel.Controls.Add(P_G_Resonance, 5, 0)
                AddHandler P_G_Resonance.ValueChanged, AddressOf G_Resonance_ValueChanged
                'G01 AEG
                'Attack(15)
                Dim P_AEGAttack As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_AEGAttack.Visible = True
                ' The part AEG uses bytes 70 to 73, just ahead of the FEG bytes, mirroring the
                ' combination layout where the AEG also comes before the FEG.
                P_AEGAttack.Value = f1.DumpP(PartNo)(i + 70)
                G_AEGPanel.Controls.Add(P_AEGAttack, 0, 0)
                AddHandler P_AEGAttack.ValueChanged, AddressOf AEGAttack_ValueChanged
                'Decay(16)
                Dim P_AEGDecay As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_AEGDecay.Visible = True
                P_AEGDecay.Value = f1.DumpP(PartNo)(i + 71)
                G_AEGPanel.Controls.Add(P_AEGDecay, 1, 0)
                AddHandler P_AEGDecay.ValueChanged, AddressOf AEGDecay_ValueChanged
                'Sustain(17)
                Dim P_AEGSustain As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_AEGSustain.Visible = True
                P_AEGSustain.Value = f1.DumpP(PartNo)(i + 72)
                G_AEGPanel.Controls.Add(P_AEGSustain, 2, 0)
                AddHandler P_AEGSustain.ValueChanged, AddressOf AEGSustain_ValueChanged
                'Release(18)
                Dim P_AEGRelease As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, New CustomKnob.v2tDelegate(AddressOf EGOffset), Nothing)
                P_AEGRelease.Visible = True
                P_AEGRelease.Value = f1.DumpP(PartNo)(i + 73)
                G_AEGPanel.Controls.Add(P_AEGRelease, 3, 0)
                AddHandler P_AEGRelease.ValueChanged, AddressOf AEGRelease_ValueChanged
            End If
        End If

    End Sub


End Class
