' Shows and edits the settings of one drum key of the current drum part. DispDrumKey finds that
' key's block in the part dump f1.DumpP(PartNo), rebuilds the name, parameter, level/pan, EG,
' filter and EQ panels from its bytes, and attaches a change handler to each control. Each handler
' sends one byte with PutSysParam and writes the same byte with PutSysParamMem. The address is 80
' + PartNo, DrumKey - 24 and the byte's offset in the block, so the dump matches what was sent and
' a later DispDrumKey shows the edit. DrumKey, set by DispDrumKey, is the state every handler
' reads.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispDrumKey(k As Integer)
        'Disp DrumKey status
        If k < 24 Or k > 96 Then
            Exit Sub
        End If
        ' The old key's controls leave every panel before the part check below. If that check
        ' fails, the panels are left empty rather than showing a stale key.
        DrumKeyNamePanel.Controls.ClearAndDispose()
        DrumKeyParamPanel.Controls.ClearAndDispose()
        DrumKeyLPPanel.Controls.ClearAndDispose()
        DrumKeyEGPanel.Controls.ClearAndDispose()
        DrumKeyFPanel.Controls.ClearAndDispose()
        DrumKeyEQPanel.Controls.ClearAndDispose()
        ' The EG picture is dropped here, and DAEGGraph further down is called for the new key.
        DrumKeyEGCanvas.Image?.Dispose()
        DrumKeyEGCanvas.Image = Nothing
        ' This is the header searched for in the part dump. Bytes 8 and 9 are filled in below with
        ' the part and key, so the search finds this key's block.
        Dim tempDrum() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H50, &H0, &H0}
        Dim off As Integer
        If PartNo = -1 OrElse PartType <> "Drum" Then
            Exit Sub
        End If
        ' &H50 is 80, so this matches the 80 + PartNo the handlers pass to PutSysParam. For key
        ' 36, byte 9 becomes 12, the same DrumKey - 24 the handlers pass.
        tempDrum(8) = &H50 + PartNo
        tempDrum(9) = k - 24
        DrumKey = k
        off = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, tempDrum, 11, 0)
        ' off now points at the first byte after the 11-byte header. Each off + n read below uses
        ' the same n its handler passes as the third argument of PutSysParam: mode at 4, alt group
        ' at 5, connect at 14.
        off += 11
        'drumkey on/off
        RemoveHandler DrumKeySw.CheckedChanged, AddressOf DrumKeySw_CheckedChanged
        DrumKeySw.CheckState = f1.DumpP(PartNo)(off)
        AddHandler DrumKeySw.CheckedChanged, AddressOf DrumKeySw_CheckedChanged

        'name
        Dim name As New Label()
        name.Text = k2tone(k)
        name.TextAlign = ContentAlignment.MiddleCenter
        name.BorderStyle = BorderStyle.Fixed3D
        DrumKeyNamePanel.Controls.Add(name, 0, 0)
        'wavcname

        Dim l3 As New Label()
        l3.TextAlign = ContentAlignment.MiddleCenter
        l3.BorderStyle = BorderStyle.Fixed3D
        l3.Text = "Preset"
        DrumKeyNamePanel.Controls.Add(l3, 1, 0)
        Dim l1 As New Label()
        ' Two 7-bit bytes form one number as high * 128 + low, so stored bytes 2 and 3 give 259.
        DrumWFNumber = f1.DumpP(PartNo)(off + 6) * 128 + f1.DumpP(PartNo)(off + 7)
        l1.Text = DrumWFNumber.ToString
        l1.TextAlign = ContentAlignment.MiddleCenter
        l1.BorderStyle = BorderStyle.Fixed3D
        DrumKeyNamePanel.Controls.Add(l1, 2, 0)
        Dim l2 As New Label()
        ' The waveform number counts from 1 and the Waveform rows count from 0, so number 133
        ' reads row 132. Number 0, no waveform, leaves the names empty.
        If DrumWFNumber > 0 Then l2.Text = f1.Waveform(DrumWFNumber - 1)(2)
        l2.TextAlign = ContentAlignment.MiddleCenter
        l2.BorderStyle = BorderStyle.Fixed3D
        DrumKeyNamePanel.Controls.Add(l2, 3, 0)

        Dim l4 As New Label()
        If DrumWFNumber > 0 Then l4.Text = f1.Waveform(DrumWFNumber - 1)(3)
        l4.TextAlign = ContentAlignment.MiddleCenter
        l4.BorderStyle = BorderStyle.Fixed3D
        DrumKeyNamePanel.Controls.Add(l4, 4, 0)
        Dim b1 As New Button()
        b1.ForeColor = Color.White
        b1.BackColor = Color.FromArgb(82, 144, 139)
        ' The button shows column 1 of the waveform row, and clicking it opens the waveform
        ' search.
        If DrumWFNumber > 0 Then b1.Text = f1.Waveform(DrumWFNumber - 1)(1)
        b1.Width = 180
        DrumKeyNamePanel.Controls.Add(b1, 5, 0)
        AddHandler b1.Click, AddressOf DrumKeyName_Click


        'partial mode
        Dim dm As New ComboBox
        dm.Items.AddRange(New Object() {"Single", "Multi"})
        ' The stored byte is used directly as the list index, 0 Single and 1 Multi. The handler is
        ' attached only after the value is set, so loading sends nothing; every control below
        ' follows the same order.
        dm.SelectedIndex = f1.DumpP(PartNo)(off + 4)
        dm.DropDownStyle = ComboBoxStyle.DropDownList
        DrumKeyParamPanel.Controls.Add(dm, 0, 0)
        AddHandler dm.SelectedIndexChanged, AddressOf DrumKeyMode_SelectedIndexChanged
        'DrumKeyAltGroup
        Dim gr As New NumericUpDown
        gr.Minimum = 0
        gr.Maximum = 127
        gr.Value = f1.DumpP(PartNo)(off + 5)
        DrumKeyParamPanel.Controls.Add(gr, 1, 0)
        AddHandler gr.ValueChanged, AddressOf DrumKeyAltGroup_ValueChanged

        'Connect
        Dim cnt As New ComboBox()
        cnt.Items.AddRange(New Object() {"Thru", "InsA", "InsB"})
        cnt.SelectedIndex = f1.DumpP(PartNo)(off + 14)
        cnt.DropDownStyle = ComboBoxStyle.DropDownList
        DrumKeyParamPanel.Controls.Add(cnt, 2, 0)
        AddHandler cnt.SelectedIndexChanged, AddressOf DrumKeyConnect_SelectedIndexChanged
        'wfsubtle
        Dim s1 As New CustomKnob(100, 28, 16, 112, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        s1.Value = f1.DumpP(PartNo)(off + 28)
        DrumKeyParamPanel.Controls.Add(s1, 3, 0)
        AddHandler s1.ValueChanged, AddressOf DrumKeyCoarse_ValueChanged
        'wffinetune
        Dim s2 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        s2.Value = f1.DumpP(PartNo)(off + 29)
        DrumKeyParamPanel.Controls.Add(s2, 4, 0)
        AddHandler s2.ValueChanged, AddressOf DrumKeyFine_ValueChanged

        'pvsensitivity
        Dim s3 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        s3.Value = f1.DumpP(PartNo)(off + 30)
        DrumKeyParamPanel.Controls.Add(s3, 5, 0)
        AddHandler s3.ValueChanged, AddressOf DrumKeyPVSens_ValueChanged

        'ReceiveNoteOff
        Dim ven As New ComboBox
        ven.Items.AddRange(New Object() {"Off", "On"})
        ven.SelectedIndex = f1.DumpP(PartNo)(off + 3)
        ven.DropDownStyle = ComboBoxStyle.DropDownList
        DrumKeyParamPanel.Controls.Add(ven, 6, 0)
        AddHandler ven.SelectedIndexChanged, AddressOf ReceiveNoteOff_SelectedIndexChanged


        'Level 
        Dim s4 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        s4.Value = f1.DumpP(PartNo)(off + 16)
        DrumKeyLPPanel.Controls.Add(s4, 0, 0)
        AddHandler s4.ValueChanged, AddressOf DrumKeyLevel_ValueChanged
        'Output 
        Dim s5 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        s5.Value = f1.DumpP(PartNo)(off + 11)
        DrumKeyLPPanel.Controls.Add(s5, 1, 0)
        AddHandler s5.ValueChanged, AddressOf DrumKeyRev_ValueChanged
        'variation
        Dim s9 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        s9.Value = f1.DumpP(PartNo)(off + 12)
        DrumKeyLPPanel.Controls.Add(s9, 2, 0)
        AddHandler s9.ValueChanged, AddressOf DrumKeyVar_ValueChanged
        'pan
        Dim s6 As New CustomKnob(100, 28, 1, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf V2Pan, Nothing)
        s6.Value = f1.DumpP(PartNo)(off + 8)
        DrumKeyLPPanel.Controls.Add(s6, 3, 0)
        AddHandler s6.ValueChanged, AddressOf DKPan_ValueChanged
        'randompan
        Dim s7 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        s7.Value = f1.DumpP(PartNo)(off + 9)
        DrumKeyLPPanel.Controls.Add(s7, 4, 0)
        AddHandler s7.ValueChanged, AddressOf DKRandomPan_ValueChanged
        'altpan
        Dim s8 As New CustomKnob(100, 28, 1, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf V2Pan, Nothing)
        s8.Value = f1.DumpP(PartNo)(off + 10)
        DrumKeyLPPanel.Controls.Add(s8, 5, 0)
        AddHandler s8.ValueChanged, AddressOf DKAltPan_ValueChanged


        'Amp EG
        'attack time 
        DAEGAttackTime = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
        DAEGAttackTime.Value = f1.DumpP(PartNo)(off + 19)
        DrumKeyEGPanel.Controls.Add(DAEGAttackTime, 1, 0)
        AddHandler DAEGAttackTime.ValueChanged, AddressOf DAEGAttackTime_ValueChanged
        'decay1 time
        DAEGDecay1Time = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
        DAEGDecay1Time.Value = f1.DumpP(PartNo)(off + 20)
        DrumKeyEGPanel.Controls.Add(DAEGDecay1Time, 2, 0)
        AddHandler DAEGDecay1Time.ValueChanged, AddressOf DAEGDecay1Time_ValueChanged
        'decay2 time
        DAEGDecay2Time = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
        DAEGDecay2Time.Value = f1.DumpP(PartNo)(off + 21)
        DrumKeyEGPanel.Controls.Add(DAEGDecay2Time, 3, 0)
        AddHandler DAEGDecay2Time.ValueChanged, AddressOf DAEGDecay2Time_ValueChanged

        'decay1 level
        DAEGDecay1Level = New CustomKnob(100, 28, 0, 127, Color.Blue, Color.White, Color.ForestGreen, Nothing, Nothing)
        DAEGDecay1Level.Value = f1.DumpP(PartNo)(off + 25)
        DrumKeyEGPanel.Controls.Add(DAEGDecay1Level, 2, 1)
        AddHandler DAEGDecay1Level.ValueChanged, AddressOf DAEGDecay1Level_ValueChanged


        DAEGGraph()

        'filter cutoff offset
        Dim v1 As New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        ' The cutoff offset spans bytes 32 and 33, with 33 holding the low 7 bits. Stored 1 and 0
        ' read as 128 on a 0..255 knob.
        v1.Value = f1.DumpP(PartNo)(off + 32) * 128 + f1.DumpP(PartNo)(off + 33)
        DrumKeyFPanel.Controls.Add(v1, 1, 0)
        AddHandler v1.ValueChanged, AddressOf DCutoff_ValueChanged
        'highpass cutoff
        Dim v2 As New CustomKnob(100, 28, 0, 255, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        v2.Value = f1.DumpP(PartNo)(off + 37) * 128 + f1.DumpP(PartNo)(off + 38)
        DrumKeyFPanel.Controls.Add(v2, 2, 0)
        AddHandler v2.ValueChanged, AddressOf DHPFCutoff_ValueChanged
        'resonance
        Dim v3 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        v3.Value = f1.DumpP(PartNo)(off + 35)
        DrumKeyFPanel.Controls.Add(v3, 3, 0)
        AddHandler v3.ValueChanged, AddressOf DResonance_ValueChanged
        'cutoffvsens
        Dim v4 As New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        v4.Value = f1.DumpP(PartNo)(off + 34)
        DrumKeyFPanel.Controls.Add(v4, 1, 1) ' not move
        AddHandler v4.ValueChanged, AddressOf DCutoffVSens_ValueChanged
        ' EQ
        'eqtype
        DKEQType = New ComboBox
        DKEQType.Items.AddRange(New Object() {"2-band", "P.EQ", "Boost6", "Boost12", "Boost18", "Thru"})
        ' The EQ type decides which knobs follow. Only 2-band (0) and P.EQ (1) get frequency and
        ' gain knobs; types 2 to 5 show the combo alone.
        DKEQType.SelectedIndex = f1.DumpP(PartNo)(off + 39)
        DKEQType.DropDownStyle = ComboBoxStyle.DropDownList
        DrumKeyEQPanel.Controls.Add(DKEQType, 0, 0)
        AddHandler DKEQType.SelectedIndexChanged, AddressOf DrumKeyEQType_SelectedIndexChanged

        '2-band eq 
        If DKEQType.SelectedIndex = 0 Then
            'low/high gain

            'low/high frequency

            '   eq1freq
            DKEQ1Freq = New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            DKEQ1Freq.Value = f1.DumpP(PartNo)(off + 41) * 128 + f1.DumpP(PartNo)(off + 42)
            DrumKeyEQPanel.Controls.Add(DKEQ1Freq, 1, 0)
            AddHandler DKEQ1Freq.ValueChanged, AddressOf DrumKeyEQ1Freq_ValueChanged
            '   eq1gain
            DKEQ1Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ1Gain.Value = f1.DumpP(PartNo)(off + 43)
            DrumKeyEQPanel.Controls.Add(DKEQ1Gain, 2, 0)
            AddHandler DKEQ1Gain.ValueChanged, AddressOf DrumKeyEQ1Gain_ValueChanged
            '   eq2freq
            DKEQ2Freq = New CustomKnob(100, 28, 131, 241, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            DKEQ2Freq.Value = f1.DumpP(PartNo)(off + 44) * 128 + f1.DumpP(PartNo)(off + 45)
            DrumKeyEQPanel.Controls.Add(DKEQ2Freq, 1, 1)
            AddHandler DKEQ2Freq.ValueChanged, AddressOf DrumKeyEQ2Freq_ValueChanged
            '   eq2gain
            DKEQ2Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ2Gain.Value = f1.DumpP(PartNo)(off + 46)
            DrumKeyEQPanel.Controls.Add(DKEQ2Gain, 2, 1)
            AddHandler DKEQ2Gain.ValueChanged, AddressOf DrumKeyEQ2Gain_ValueChanged
        ElseIf DKEQType.SelectedIndex = 1 Then
            ' Parametric EQ

            DKEQ1Freq = New CustomKnob(100, 28, 83, 251, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            DKEQ1Freq.Value = f1.DumpP(PartNo)(off + 41) * 128 + f1.DumpP(PartNo)(off + 42)
            DrumKeyEQPanel.Controls.Add(DKEQ1Freq, 1, 0)
            AddHandler DKEQ1Freq.ValueChanged, AddressOf DrumKeyEQ1Freq_ValueChanged
            '   eq1gain
            DKEQ1Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ1Gain.Value = f1.DumpP(PartNo)(off + 43)
            DrumKeyEQPanel.Controls.Add(DKEQ1Gain, 2, 0)
            AddHandler DKEQ1Gain.ValueChanged, AddressOf DrumKeyEQ1Gain_ValueChanged
            'eeeq1q
            Dim v11 As New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, AddressOf ElEQQStr, Nothing)
            v11.Value = f1.DumpP(PartNo)(off + 40)
            DrumKeyEQPanel.Controls.Add(v11, 0, 1)
            AddHandler v11.ValueChanged, AddressOf DrumKeyEQQ_ValueChanged

        End If

    End Sub

    ''' <summary>
    ''' Opens the waveform search modally, and if it reports a change, rebuilds the whole key view
    ''' from the dump. Dispose is called because a form shown with ShowDialog is not disposed on
    ''' close. Setting ActiveControl to Nothing takes focus off the form's controls.
    ''' </summary>
    Private Sub DrumKeyName_Click(sender As Button, e As EventArgs)
        Dim w As New WaveSearch
        w.ShowDialog(Me)
        If w.Changed Then
            DispDrumKey(DrumKey)
        End If
        w.Dispose()
        ActiveControl = Nothing
    End Sub

    Private Sub DrumKeySw_CheckedChanged(sender As Object, e As EventArgs)
        ' Only SysParam(0) is filled, and the count of 1 passes one byte. PutSysParam and
        ' PutSysParamMem get the same address, and PutSysParamMem also takes PartNo to pick the
        ' dump. Unlike the other handlers, this one checks PartType first.
        Dim SysParam(2) As Byte
        If PartType = "Drum" Then
            SysParam(0) = sender.CheckState
            f1.PutSysParam(80 + PartNo, DrumKey - 24, 0, SysParam, 1)
            f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 0, SysParam, 1)
        End If
    End Sub


    ''' <summary>
    ''' The selected index is stored as is at offset 4, the reverse of the load in DispDrumKey.
    ''' </summary>
    Private Sub DrumKeyMode_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim SysParam(2) As Byte
        SysParam(0) = sender.SelectedIndex
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 4, SysParam, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 4, SysParam, 1)

    End Sub

    ''' <summary>
    ''' The control limits the value to 0..127, so Convert.ToByte cannot overflow.
    ''' </summary>
    Private Sub DrumKeyAltGroup_ValueChanged(sender As NumericUpDown, e As EventArgs)
        Dim SysParam(2) As Byte
        SysParam(0) = Convert.ToByte(sender.Value)
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 5, SysParam, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 5, SysParam, 1)
    End Sub

    ''' <summary>
    ''' The index is written at offset 14: 0 for Thru, 1 for InsA, 2 for InsB.
    ''' </summary>
    Private Sub DrumKeyConnect_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim SysParam(2) As Byte
        SysParam(0) = sender.SelectedIndex
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 14, SysParam, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 14, SysParam, 1)
    End Sub


    ''' <summary>
    ''' The knob value is stored unchanged at offset 28, the byte DispDrumKey loads into the coarse
    ''' knob.
    ''' </summary>
    Private Sub DrumKeyCoarse_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim SysParam(2) As Byte
        SysParam(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 28, SysParam, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 28, SysParam, 1)
    End Sub

    ''' <summary>
    ''' Fine tune is written at offset 29, the byte after coarse.
    ''' </summary>
    Private Sub DrumKeyFine_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim SysParam(2) As Byte
        SysParam(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 29, SysParam, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 29, SysParam, 1)

    End Sub

End Class
