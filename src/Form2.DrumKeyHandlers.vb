' Event handlers in this part of the form send each drum-key parameter edit to f1, and the EQ type
' handler also rebuilds the EQ controls. Each handler puts the new value into a small byte array
' and passes the same address and data to f1.PutSysParam and then to f1.PutSysParamMem. The
' address is 80 + PartNo, then DrumKey - 24, then a parameter offset, so PartNo and DrumKey must
' already hold the part and key being edited. The EQ rebuild and DAEGGraph read the byte dump
' f1.DumpP(PartNo) and the envelope knobs to show the current values.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets parameter offset 30 for the current part and key; the same handler pattern repeats
    ''' below with a different offset per control.
    ''' </summary>
    Private Sub DrumKeyPVSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        ' The array has three elements, but only as many bytes as the final length argument (here
        ' 1) are passed on.
        Dim PVSensData(2) As Byte

        PVSensData(0) = e.Value
        ' Both calls get the same address triple and data, and PutSysParamMem also takes PartNo to
        ' know which part's data to use.
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 30, PVSensData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 30, PVSensData, 1)
    End Sub

    ''' <summary>
    ''' The combo's SelectedIndex is the value written, so the order of its items must match the
    ''' parameter's value order.
    ''' </summary>
    Private Sub ReceiveNoteOff_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim RNOData(2) As Byte

        RNOData(0) = sender.SelectedIndex
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 3, RNOData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 3, RNOData, 1)
    End Sub

    Private Sub DrumKeyLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim KLevData(2) As Byte

        KLevData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 16, KLevData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 16, KLevData, 1)
    End Sub

    Private Sub DrumKeyRev_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKRevData(2) As Byte

        DKRevData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 11, DKRevData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 11, DKRevData, 1)
    End Sub

    Private Sub DrumKeyVar_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKVarData(2) As Byte

        DKVarData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 12, DKVarData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 12, DKVarData, 1)
    End Sub

    Private Sub DKPan_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PanData(2) As Byte

        PanData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 8, PanData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 8, PanData, 1)
    End Sub

    Private Sub DKRandomPan_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim RPData(2) As Byte

        RPData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 9, RPData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 9, RPData, 1)
    End Sub

    Private Sub DKAltPan_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim APData(2) As Byte

        APData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 10, APData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 10, APData, 1)
    End Sub

    ''' <summary>
    ''' The envelope handlers (offsets 19, 20, 21 and 25) also call DAEGGraph after writing, so the
    ''' picture follows every knob change.
    ''' </summary>
    Private Sub DAEGAttackTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DAEGAttackData(2) As Byte

        DAEGAttackData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 19, DAEGAttackData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 19, DAEGAttackData, 1)
        DAEGGraph()
    End Sub

    Private Sub DAEGDecay1Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DAEGDecay1Data(2) As Byte

        DAEGDecay1Data(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 20, DAEGDecay1Data, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 20, DAEGDecay1Data, 1)
        DAEGGraph()
    End Sub

    Private Sub DAEGDecay2Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DAEGDecay2Data(2) As Byte

        DAEGDecay2Data(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 21, DAEGDecay2Data, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 21, DAEGDecay2Data, 1)
        DAEGGraph()
    End Sub

    Private Sub DAEGDecay1Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DAEGDecay1LData(2) As Byte

        DAEGDecay1LData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 25, DAEGDecay1LData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 25, DAEGDecay1LData, 1)
        DAEGGraph()
    End Sub

    ''' <summary>
    ''' Two-byte values are split into a high and a low 7-bit part, e.g. 300 gives Int(300/128) = 2
    ''' and 300 Mod 128 = 44, and 2*128 + 44 rebuilds 300; the length argument becomes 2.
    ''' </summary>
    Private Sub DCutoff_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DCutoffData(2) As Byte

        DCutoffData(0) = Int(e.Value / 128)
        DCutoffData(1) = e.Value Mod 128
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 32, DCutoffData, 2)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 32, DCutoffData, 2)
    End Sub

    Private Sub DHPFCutoff_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DHPFCutoffData(2) As Byte

        DHPFCutoffData(0) = Int(e.Value / 128)
        DHPFCutoffData(1) = e.Value Mod 128
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 37, DHPFCutoffData, 2)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 37, DHPFCutoffData, 2)
    End Sub

    Private Sub DResonance_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DLPFResoData(2) As Byte

        DLPFResoData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 35, DLPFResoData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 35, DLPFResoData, 1)
    End Sub

    Private Sub DCutoffVSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DCofVSensData(2) As Byte

        DCofVSensData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 34, DCofVSensData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 34, DCofVSensData, 1)
    End Sub


    ''' <summary>
    ''' Writes the new EQ type, then replaces every control in DrumKeyEQPanel with a fresh set that
    ''' suits that type, filled from the part's dump.
    ''' </summary>
    Private Sub DrumKeyEQType_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim DKEQData(2) As Byte
        Dim i As Integer
        Dim SearchSeq() As Byte

        DKEQData(0) = sender.SelectedIndex
        i = f1.PutSysParam(80 + PartNo, DrumKey - 24, 39, DKEQData, 1)
        i = f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 39, DKEQData, 1)

        ' The panel is emptied first so that the controls for the previous EQ type do not stay
        ' next to the new ones.
        DrumKeyEQPanel.Controls.ClearAndDispose()

        ' The header pattern is built from constant bytes plus ProductId, and elements 8 and 9 are
        ' then replaced with the same part and key address bytes that the writes above use.
        SearchSeq = {&HF0, &H43, &H0, &H7F, &H1C, 255, 255, ProductId, &H50, &H0, &H0}
        SearchSeq(8) = 80 + PartNo
        SearchSeq(9) = DrumKey - 24

        ' Finds where this key's 11-byte header starts within the first RecvLenP bytes of the
        ' part's dump.
        i = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchSeq, 11, 0)
        ' Skipping the 11 header bytes makes i + n the byte for parameter offset n, so i + 39 is
        ' the EQ type that was just written at offset 39.
        i = i + 11

        ' A new combo replaces the one that was disposed with the panel; it offers six types, and
        ' only indexes 0 and 1 get extra knobs below.
        DKEQType = New ComboBox
        DKEQType.Items.AddRange(New Object() {"2-band", "P.EQ", "Boost6", "Boost12", "Boost18", "Thru"})
        ' SelectedIndex is set before AddHandler, so filling in the new combo does not run this
        ' handler again.
        DKEQType.SelectedIndex = f1.DumpP(PartNo)(i + 39)
        DKEQType.DropDownStyle = ComboBoxStyle.DropDownList
        DrumKeyEQPanel.Controls.Add(DKEQType, 0, 0)
        AddHandler DKEQType.SelectedIndexChanged, AddressOf DrumKeyEQType_SelectedIndexChanged

        ' Index 0 shows two frequency and gain pairs, read from offsets 41 to 43 and 44 to 46; the
        ' two frequency knobs are built with different constructor numbers.
        If DKEQType.SelectedIndex = 0 Then
            DKEQ1Freq = New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ' Frequencies are stored as two 7-bit bytes, so high*128 + low gives the knob value,
            ' which reverses the split done in DrumKeyEQ1Freq_ValueChanged.
            DKEQ1Freq.Value = f1.DumpP(PartNo)(i + 41) * 128 + f1.DumpP(PartNo)(i + 42)
            DrumKeyEQPanel.Controls.Add(DKEQ1Freq, 1, 0)
            AddHandler DKEQ1Freq.ValueChanged, AddressOf DrumKeyEQ1Freq_ValueChanged

            DKEQ1Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ1Gain.Value = f1.DumpP(PartNo)(i + 43)
            DrumKeyEQPanel.Controls.Add(DKEQ1Gain, 2, 0)
            AddHandler DKEQ1Gain.ValueChanged, AddressOf DrumKeyEQ1Gain_ValueChanged

            DKEQ2Freq = New CustomKnob(100, 28, 131, 241, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            DKEQ2Freq.Value = f1.DumpP(PartNo)(i + 44) * 128 + f1.DumpP(PartNo)(i + 45)
            DrumKeyEQPanel.Controls.Add(DKEQ2Freq, 1, 1)
            AddHandler DKEQ2Freq.ValueChanged, AddressOf DrumKeyEQ2Freq_ValueChanged

            DKEQ2Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ2Gain.Value = f1.DumpP(PartNo)(i + 46)
            DrumKeyEQPanel.Controls.Add(DKEQ2Gain, 2, 1)
            AddHandler DKEQ2Gain.ValueChanged, AddressOf DrumKeyEQ2Gain_ValueChanged

        ElseIf DKEQType.SelectedIndex = 1 Then
            ' Index 1 shows one frequency and gain pair plus a Q knob; for the other types only
            ' the combo is added.
            DKEQ1Freq = New CustomKnob(100, 28, 83, 251, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            DKEQ1Freq.Value = f1.DumpP(PartNo)(i + 41) * 128 + f1.DumpP(PartNo)(i + 42)
            DrumKeyEQPanel.Controls.Add(DKEQ1Freq, 1, 0)
            AddHandler DKEQ1Freq.ValueChanged, AddressOf DrumKeyEQ1Freq_ValueChanged

            DKEQ1Gain = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            DKEQ1Gain.Value = f1.DumpP(PartNo)(i + 43)
            DrumKeyEQPanel.Controls.Add(DKEQ1Gain, 2, 0)
            AddHandler DKEQ1Gain.ValueChanged, AddressOf DrumKeyEQ1Gain_ValueChanged

            ' DKEQQ is a local variable rather than a field, so the panel is its only owner after
            ' it is added.
            Dim DKEQQ As New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, AddressOf ElEQQStr, Nothing)
            DKEQQ.Value = f1.DumpP(PartNo)(i + 40)
            DrumKeyEQPanel.Controls.Add(DKEQQ, 0, 1)
            AddHandler DKEQQ.ValueChanged, AddressOf DrumKeyEQQ_ValueChanged
        End If

    End Sub

    ''' <summary>
    ''' Writes the Q at offset 40, the same byte the EQ rebuild reads at i + 40.
    ''' </summary>
    Private Sub DrumKeyEQQ_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKEQQData(2) As Byte

        DKEQQData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 40, DKEQQData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 40, DKEQQData, 1)
    End Sub

    ''' <summary>
    ''' Band 1 frequency goes to offset 41 as two bytes, high part first, matching the i + 41 and i
    ''' + 42 reads in the rebuild.
    ''' </summary>
    Private Sub DrumKeyEQ1Freq_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKEQData(2) As Byte

        DKEQData(0) = Int(e.Value / 128)
        DKEQData(1) = e.Value Mod 128
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 41, DKEQData, 2)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 41, DKEQData, 2)
    End Sub

    Private Sub DrumKeyEQ1Gain_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKEQData(2) As Byte

        DKEQData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 43, DKEQData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 43, DKEQData, 1)
    End Sub

    ''' <summary>
    ''' Band 2 frequency goes to offsets 44 and 45, with the same split as band 1.
    ''' </summary>
    Private Sub DrumKeyEQ2Freq_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKEQData(2) As Byte

        DKEQData(0) = Int(e.Value / 128)
        DKEQData(1) = e.Value Mod 128
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 44, DKEQData, 2)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 44, DKEQData, 2)
    End Sub

    Private Sub DrumKeyEQ2Gain_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim DKEQData(2) As Byte

        DKEQData(0) = e.Value
        f1.PutSysParam(80 + PartNo, DrumKey - 24, 46, DKEQData, 1)
        f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 46, DKEQData, 1)
    End Sub


    ''' <summary>
    ''' Draws the drum key's amplitude envelope from the four envelope knobs onto a 400 by 200
    ''' bitmap and shows it in DrumKeyEGCanvas.
    ''' </summary>
    Private Sub DAEGGraph()
        Dim AT As Integer = DAEGAttackTime.Value
        Dim D1T As Integer = DAEGDecay1Time.Value
        Dim D2T As Integer = DAEGDecay2Time.Value
        Dim D1L As Integer = DAEGDecay1Level.Value
        Dim bm As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bm)

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

        Dim curvePen As New Pen(Color.Red, 4)
        Dim gridPen As New Pen(Color.Gray, 2)
        g.Clear(Color.FromArgb(255, 64, 0, 0))
        g.DrawLine(gridPen, 10, 10, 10, 190)
        g.DrawLine(gridPen, 10, 190, 390, 190)

        ' Time values add up along x at half a pixel per step from the axis at x = 10, and levels
        ' rise from the baseline at y = 190.
        Dim points(3) As Point
        Dim GraphRatio As Single = 0.5
        points(0) = New Point(10, 190)
        ' The attack peak is drawn at y = 63, which is 190 - 127, the same height that a decay 1
        ' level of 127 would reach.
        points(1) = New Point(10 + AT * GraphRatio, 63)
        ' Example: AT = 40, D1T = 60, D1L = 100 gives the peak at (30, 63) and the decay 1 point
        ' at (60, 90).
        points(2) = New Point(10 + (AT + D1T) * GraphRatio, 190 - D1L)
        ' With decay 2 time at 127 the last segment stays at the decay 1 level; any other value
        ' makes the line fall back to the baseline.
        If D2T = 127 Then
            points(3) = New Point(10 + (AT + D1T + D2T) * GraphRatio, 190 - D1L)
        Else
            points(3) = New Point(10 + (AT + D1T + D2T) * GraphRatio, 190)
        End If
        g.DrawLines(curvePen, points)
        For i As Integer = 0 To 3
            g.DrawEllipse(Pens.Yellow, points(i).X - 3, points(i).Y - 3, 5, 5)
        Next
        ' The old bitmap is disposed before it is replaced, so redrawing on each knob change does
        ' not keep old images.
        DrumKeyEGCanvas.Image?.Dispose()
        DrumKeyEGCanvas.Image = bm
        g.Dispose()
        curvePen.Dispose()
        gridPen.Dispose()
    End Sub

End Class
