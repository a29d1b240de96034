Partial Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the arpeggio page from the dump buffers. It finds the common block in f1.DumpC and
    ''' the current part's block in f1.DumpP(PartNo), then creates each control and sets it from the
    ''' byte at a fixed offset in one of those blocks. Only after that does it attach the handler
    ''' that writes changes back at the same offset, so setting the initial values triggers no
    ''' writes.
    ''' </summary>
    Private Sub DispArpeggio()
        ' The panels are emptied before any early exit, so when PartNo is -1 or a block is not
        ' found the page stays blank rather than showing stale controls.
        ArpPanel1.Controls.ClearAndDispose()
        ArpPanel2.Controls.ClearAndDispose()
        ArpPanel3.Controls.ClearAndDispose()
        ArpPanel4.Controls.ClearAndDispose()

        Dim ArpCno As Integer
        Dim ArpPno As Integer
        Dim i As Integer
        ' Pattern searched for in the dumps; bytes 8 and 9 are overwritten below to pick which
        ' block is wanted, and byte 7 comes from ProductId.
        Dim mes() As Byte = {&HF0, &H43, 0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H47, 00}
        If PartNo = -1 Then Exit Sub

        ' Bytes 8 and 9 select the common block here; they are set explicitly because the same
        ' array is rewritten for the part block further down.
        mes(8) = &H30 : mes(9) = &H47
        ' A negative result is treated as not found; otherwise 11 is added to skip the matched
        ' pattern, so ArpCno is the origin for every DumpC offset below (a match at 40 gives
        ' ArpCno 51, and the master switch at byte 54).
        ArpCno = f1.ByteSearch(f1.DumpC, RecvLenC, mes, 11, 0)
        If ArpCno < 0 Then Exit Sub
        ArpCno = ArpCno + 11

        ' The part block's second address byte is &H60 plus the part number, so PartNo 2 gives
        ' &H62; every part handler below builds the same value when writing.
        mes(8) = &H31 : mes(9) = &H60 + PartNo
        ArpPno = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, mes, 11, 0)
        If ArpPno < 0 Then Exit Sub
        ArpPno = ArpPno + 11

        'Master Sw
        Dim swArpMaster As New CheckBox

        ' The stored byte is cast to CheckState, so 0 is unchecked, 1 checked and 2 indeterminate.
        swArpMaster.CheckState = f1.DumpC(ArpCno + 3)
        ArpPanel1.Controls.Add(swArpMaster, 0, 0)
        AddHandler swArpMaster.CheckedChanged, AddressOf ArpMasterSw_CheckedChanged


        'Part Sw
        Dim swArpPart As New CheckBox
        swArpPart.CheckState = f1.DumpP(PartNo)(ArpPno)
        ArpPanel1.Controls.Add(swArpPart, 1, 0)
        AddHandler swArpPart.CheckedChanged, AddressOf ArpPartSw_CheckedChanged

        'SyncQuantize
        Dim coSyncQuantize As New ComboBox
        coSyncQuantize.Items.AddRange(New Object() {"Off", "60", "80", "120", "160", "240", "320", "480"})
        coSyncQuantize.DropDownStyle = ComboBoxStyle.DropDownList
        ' The stored byte is used directly as the list index, so it must lie in 0–7 for these
        ' eight entries or assigning SelectedIndex throws.
        coSyncQuantize.SelectedIndex = f1.DumpC(ArpCno + 4)
        ArpPanel1.Controls.Add(coSyncQuantize, 2, 0)
        AddHandler coSyncQuantize.SelectedIndexChanged, AddressOf ArpSyncQuantize_SelectedIndexchanged

        'PlayOnly
        Dim swPlayOnly As New CheckBox
        swPlayOnly.CheckState = f1.DumpP(PartNo)(ArpPno + 3)
        ArpPanel1.Controls.Add(swPlayOnly, 3, 0)
        AddHandler swPlayOnly.CheckedChanged, AddressOf ArpPlayOnly_CheckedChanged

        'Loop
        Dim swLoop As New CheckBox
        swLoop.CheckState = f1.DumpP(PartNo)(ArpPno + 6)
        ArpPanel1.Controls.Add(swLoop, 4, 0)
        AddHandler swLoop.CheckedChanged, AddressOf ArpLoop_CheckedChanged

        'Hold
        Dim coHold As New ComboBox
        coHold.Items.AddRange(New Object() {"Sync-Off", "Off", "On"})
        coHold.DropDownStyle = ComboBoxStyle.DropDownList
        coHold.SelectedIndex = f1.DumpP(PartNo)(ArpPno + 7)
        ArpPanel2.Controls.Add(coHold, 0, 0)
        AddHandler coHold.SelectedIndexChanged, AddressOf ArpHold_SelectedIndexchanged

        'Key Mode
        Dim coKeyMode As New ComboBox
        coKeyMode.Items.AddRange(New Object() {"Sort", "Thru", "Direct", "Sort+Drct", "Thru+Drct"})
        coKeyMode.DropDownStyle = ComboBoxStyle.DropDownList
        coKeyMode.SelectedIndex = f1.DumpP(PartNo)(ArpPno + 13)
        ArpPanel2.Controls.Add(coKeyMode, 1, 0)
        AddHandler coKeyMode.SelectedIndexChanged, AddressOf ArpKeyMode_SelectedIndexchanged

        'VelocityRateOffset
        Dim kbVelocityRateOffset As New CustomKnob(100, 28, 28, 228, Color.Red, Color.White, Color.ForestGreen, AddressOf minus128, Nothing)
        ' Two-byte values are stored as high and low 7-bit bytes, high first: bytes 1 and 72 give
        ' 1*128+72 = 200, inside the knob's 28–228 range. The velocity offset sits at +9/+10, the
        ' gate time offset at +7/+8.
        kbVelocityRateOffset.Value = f1.DumpC(ArpCno + 9) * 128 + f1.DumpC(ArpCno + 10)
        ArpPanel2.Controls.Add(kbVelocityRateOffset, 2, 0)
        AddHandler kbVelocityRateOffset.ValueChanged, AddressOf ArpVelocityRateOffset_ValueChanged

        'GateTimeRateOffset
        Dim kbGateTimeRateOffset As New CustomKnob(100, 28, 28, 228, Color.Red, Color.White, Color.ForestGreen, AddressOf minus128, Nothing)
        kbGateTimeRateOffset.Value = f1.DumpC(ArpCno + 7) * 128 + f1.DumpC(ArpCno + 8)
        ArpPanel2.Controls.Add(kbGateTimeRateOffset, 3, 0)
        AddHandler kbGateTimeRateOffset.ValueChanged, AddressOf ArpGateTimeRateOffset_ValueChanged

        'Velocity Limit
        Dim rbVelocityLimit As New RangeBar(120, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), Nothing, Nothing)
        ' Velocity and note limits are single bytes, low end at +11 and +9, high end at +12 and
        ' +10 of the part block, each held to 0–127 by the bar.
        rbVelocityLimit.Value1 = f1.DumpP(PartNo)(ArpPno + 11)
        rbVelocityLimit.Value2 = f1.DumpP(PartNo)(ArpPno + 12)
        ArpPanel3.Controls.Add(rbVelocityLimit, 0, 0)
        AddHandler rbVelocityLimit.Value1Changed, AddressOf ArpVelocityLimit_ValueLowChanged
        AddHandler rbVelocityLimit.Value2Changed, AddressOf ArpVelocityLimit_ValueHighChanged

        'Note Limit
        Dim rbNoteLimit As New RangeBar(120, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), AddressOf k2tone2, Nothing)
        rbNoteLimit.Value1 = f1.DumpP(PartNo)(ArpPno + 9)
        rbNoteLimit.Value2 = f1.DumpP(PartNo)(ArpPno + 10)
        ArpPanel3.Controls.Add(rbNoteLimit, 1, 0)
        AddHandler rbNoteLimit.Value1Changed, AddressOf ArpNoteLimit_ValueLowChanged
        AddHandler rbNoteLimit.Value2Changed, AddressOf ArpNoteLimit_ValueHighChanged

        'OctaveShift
        Dim kbOctaveShift As New CustomKnob(100, 28, 54, 74, Color.Red, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        ' Octave shift and range are single bytes at part offsets 31 and 30; the knob ranges 54–74
        ' and 61–67 bound what a user can set.
        kbOctaveShift.Value = f1.DumpP(PartNo)(ArpPno + 31)
        ArpPanel3.Controls.Add(kbOctaveShift, 2, 0)
        AddHandler kbOctaveShift.ValueChanged, AddressOf ArpOctaveShift_ValueChanged

        'OctaveRange
        Dim kbOctaveRange As New CustomKnob(100, 28, 61, 67, Color.Red, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
        kbOctaveRange.Value = f1.DumpP(PartNo)(ArpPno + 30)
        ArpPanel3.Controls.Add(kbOctaveRange, 3, 0)
        AddHandler kbOctaveRange.ValueChanged, AddressOf ArpOctaveRange_ValueChanged

        ' One grid row per arpeggio slot: radio button, slot number 1–8, arpeggio number,
        ' category, subcategory, name button, then velocity and gate time rate knobs, in columns 0
        ' to 7.
        For i = 0 To 7
            Dim Nlabel As New Label
            Nlabel.TextAlign = ContentAlignment.MiddleCenter
            Nlabel.BorderStyle = BorderStyle.Fixed3D
            Nlabel.Text = (i + 1).ToString
            ArpPanel4.Controls.Add(Nlabel, 1, i)

            ' The radio whose index equals the common block's first byte starts checked; its
            ' handler is attached afterwards, so this does not cause a write.
            ArpSelect(i) = New RadioButton
            If f1.DumpC(ArpCno) = i Then
                ArpSelect(i).Checked = True
            Else
                ArpSelect(i).Checked = False
            End If
            ArpPanel4.Controls.Add(ArpSelect(i), 0, i)
            ' Click fires only for the button the user pressed, whereas CheckedChanged would also
            ' fire for the button being unchecked, so one selection gives one write.
            AddHandler ArpSelect(i).Click, AddressOf ArpSelect_Click

            ArpN(i) = New Label
            ArpN(i).TextAlign = ContentAlignment.MiddleCenter
            ArpN(i).BorderStyle = BorderStyle.Fixed3D
            ' Slot entries are 3 bytes apart from +69, and the first two bytes of each form the
            ' arpeggio number; slot index 2 reads +75 and +76.
            ArpNo(i) = f1.DumpP(PartNo)(ArpPno + 69 + i * 3) * 128 + f1.DumpP(PartNo)(ArpPno + 70 + i * 3)
            ' Number 0 means no arpeggio: the row shows "Off" with blank labels, but the name
            ' button is still wired so one can be chosen.
            If (ArpNo(i) = 0) Then
                ArpN(i).Text = "Off"
                ArpPanel4.Controls.Add(ArpN(i), 2, i)
                'ArpCat
                ArpCat(i) = New Label
                ArpCat(i).TextAlign = ContentAlignment.MiddleCenter
                ArpCat(i).BorderStyle = BorderStyle.Fixed3D
                ArpCat(i).Text = ""
                ArpPanel4.Controls.Add(ArpCat(i), 3, i)

                'ArpSubCat
                ArpSubCat(i) = New Label
                ArpSubCat(i).TextAlign = ContentAlignment.MiddleCenter
                ArpSubCat(i).BorderStyle = BorderStyle.Fixed3D
                ArpSubCat(i).Text = ""
                ArpPanel4.Controls.Add(ArpSubCat(i), 4, i)

                'ArpName
                ArpName(i) = New Button
                ArpName(i).ForeColor = Color.White
                ArpName(i).BackColor = Color.FromArgb(82, 144, 139)
                ArpName(i).Width = 150
                ArpName(i).Text = ""
                ArpPanel4.Controls.Add(ArpName(i), 5, i)
                AddHandler ArpName(i).Click, AddressOf ArpName_Click
            Else
                ArpN(i).Text = ArpNo(i).ToString
                ArpPanel4.Controls.Add(ArpN(i), 2, i)

                'ArpCat
                ArpCat(i) = New Label
                ArpCat(i).TextAlign = ContentAlignment.MiddleCenter
                ArpCat(i).BorderStyle = BorderStyle.Fixed3D
                ' ArpList is zero-based while numbers start at 1, so number 5 reads ArpList(4);
                ' fields 0, 1 and 3 of that entry give category, subcategory and name.
                ArpCat(i).Text = f1.ArpList(ArpNo(i) - 1)(0)
                ArpPanel4.Controls.Add(ArpCat(i), 3, i)

                'ArpSubCat
                ArpSubCat(i) = New Label
                ArpSubCat(i).TextAlign = ContentAlignment.MiddleCenter
                ArpSubCat(i).BorderStyle = BorderStyle.Fixed3D
                ArpSubCat(i).Text = f1.ArpList(ArpNo(i) - 1)(1)
                ArpPanel4.Controls.Add(ArpSubCat(i), 4, i)

                'ArpName
                ArpName(i) = New Button
                ArpName(i).ForeColor = Color.White
                ArpName(i).BackColor = Color.FromArgb(82, 144, 139)
                ArpName(i).Width = 150
                ArpName(i).Text = f1.ArpList(ArpNo(i) - 1)(3)
                ArpPanel4.Controls.Add(ArpName(i), 5, i)
                AddHandler ArpName(i).Click, AddressOf ArpName_Click
            End If
            ArpVelocityRate(i) = New CustomKnob(100, 28, 28, 228, Color.Red, Color.White, Color.ForestGreen, AddressOf minus128, Nothing)
            ' Slot i's velocity rate is at +36+4i and its gate time rate at +38+4i, two bytes
            ' each, so the eight slots interleave over offsets 36–67; slot index 1 uses 40/41 and
            ' 42/43.
            ArpVelocityRate(i).Value = f1.DumpP(PartNo)(ArpPno + 36 + 4 * i) * 128 + f1.DumpP(PartNo)(ArpPno + 37 + 4 * i)
            ArpPanel4.Controls.Add(ArpVelocityRate(i), 6, i)
            AddHandler ArpVelocityRate(i).ValueChanged, AddressOf ArpVelocityRate_ValueChanged

            ArpGateTimeRate(i) = New CustomKnob(100, 28, 28, 228, Color.Red, Color.White, Color.ForestGreen, AddressOf minus128, Nothing)
            ArpGateTimeRate(i).Value = f1.DumpP(PartNo)(ArpPno + 38 + 4 * i) * 128 + f1.DumpP(PartNo)(ArpPno + 39 + 4 * i)
            ArpPanel4.Controls.Add(ArpGateTimeRate(i), 7, i)
            AddHandler ArpGateTimeRate(i).ValueChanged, AddressOf ArpGateTimeRate_ValueChanged
        Next
    End Sub

    Private Sub ArpSyncQuantize_SelectedIndexchanged(sender As ComboBox, e As System.EventArgs)
        ' b has three elements, but only the first one or two are filled; the last argument of
        ' both f1 calls gives how many are used.
        Dim b(2) As Byte
        b(0) = sender.SelectedIndex

        ' Every handler makes the same pair of calls with the same address bytes, offset, data and
        ' length; the memory call also gets -1 for the common block or PartNo for a part block,
        ' matching the DumpC and DumpP buffers that DispArpeggio reads.
        f1.PutSysParam(&H30, &H47, 4, b, 1)
        f1.PutSysParamMem(-1, &H30, &H47, 4, b, 1)
    End Sub

    Private Sub ArpHold_SelectedIndexchanged(sender As ComboBox, e As System.EventArgs)
        Dim b(2) As Byte
        b(0) = sender.SelectedIndex

        ' The hold index 0–2 matches the three list entries and goes to offset 7 of the part
        ' block.
        f1.PutSysParam(&H31, &H60 + PartNo, 7, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 7, b, 1)
    End Sub

    Private Sub ArpKeyMode_SelectedIndexchanged(sender As ComboBox, e As System.EventArgs)
        Dim b(2) As Byte
        b(0) = sender.SelectedIndex

        f1.PutSysParam(&H31, &H60 + PartNo, 13, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 13, b, 1)
    End Sub

    Private Sub ArpMasterSw_CheckedChanged(sender As CheckBox, e As System.EventArgs)
        Dim b(2) As Byte
        ' CheckState converts to 0 or 1 here, the same encoding DispArpeggio reads back at offset
        ' 3.
        b(0) = sender.CheckState

        f1.PutSysParam(&H30, &H47, 3, b, 1)
        f1.PutSysParamMem(-1, &H30, &H47, 3, b, 1)
    End Sub

    Private Sub ArpPlayOnly_CheckedChanged(sender As CheckBox, e As System.EventArgs)
        Dim b(2) As Byte
        b(0) = sender.CheckState

        f1.PutSysParam(&H31, &H60 + PartNo, 3, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 3, b, 1)
    End Sub

    Private Sub ArpLoop_CheckedChanged(sender As CheckBox, e As System.EventArgs)
        Dim b(2) As Byte
        b(0) = sender.CheckState

        f1.PutSysParam(&H31, &H60 + PartNo, 6, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 6, b, 1)
    End Sub

    Private Sub ArpPartSw_CheckedChanged(sender As CheckBox, e As System.EventArgs)
        Dim b(2) As Byte
        b(0) = sender.CheckState

        ' The part switch is offset 0 of the part block, separate from the master switch at offset
        ' 3 of the common block.
        f1.PutSysParam(&H31, &H60 + PartNo, 0, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 0, b, 1)
    End Sub

    Private Sub ArpName_Click(sender As Button, e As System.EventArgs)
        ' The button switches to a loading state, and Refresh repaints it at once, before the
        ' search form is constructed and shown.
        sender.BackColor = Color.Navy
        sender.Text = "loading..."
        sender.Refresh()

        ' Stores the pressed slot's index (0–7) in the form-level ArpSelNo before the search form
        ' opens.
        ArpSelNo = Array.IndexOf(ArpName, sender)
        Dim ArpSearchForm As New ArpSearch
        ArpSearchForm.ShowDialog(Me)
        sender.BackColor = Color.FromArgb(82, 144, 139)

        ' The page is rebuilt from the dump buffers after the dialog closes, which disposes sender
        ' and every other control in the panels; the colour reset just above only lasts until this
        ' rebuild.
        DispArpeggio()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly once the page has been rebuilt.
        ArpSearchForm.Dispose()

        ' Clears focus, so no control in the rebuilt panels starts out focused.
        ActiveControl = Nothing
    End Sub

    Private Sub ArpSelect_Click(sender As RadioButton, e As System.EventArgs)
        Dim index As Integer = Array.IndexOf(ArpSelect, sender)
        Dim b(2) As Byte
        b(0) = index

        ' Writes the clicked slot index to offset 0 of the common block, the byte DispArpeggio
        ' uses to decide which radio starts checked.
        f1.PutSysParam(&H30, &H47, 0, b, 1)
        f1.PutSysParamMem(-1, &H30, &H47, 0, b, 1)
    End Sub

    Private Sub ArpOctaveShift_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value

        f1.PutSysParam(&H31, &H60 + PartNo, 31, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 31, b, 1)
    End Sub

    Private Sub ArpOctaveRange_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value

        f1.PutSysParam(&H31, &H60 + PartNo, 30, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 30, b, 1)
    End Sub

    Private Sub ArpVelocityRateOffset_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim b(2) As Byte
        ' Splits the knob value back into high and low 7-bit bytes, the reverse of the read in
        ' DispArpeggio: 200 becomes 1 and 72, with Int flooring the floating-point quotient.
        b(0) = Int(e.Value / 128)
        b(1) = e.Value Mod 128

        f1.PutSysParam(&H30, &H47, 9, b, 2)
        f1.PutSysParamMem(-1, &H30, &H47, 9, b, 2)
    End Sub

    Private Sub ArpGateTimeRateOffset_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim b(2) As Byte
        b(0) = Int(e.Value / 128)
        b(1) = e.Value Mod 128

        f1.PutSysParam(&H30, &H47, 7, b, 2)
        f1.PutSysParamMem(-1, &H30, &H47, 7, b, 2)
    End Sub

    Private Sub ArpVelocityLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value1

        f1.PutSysParam(&H31, &H60 + PartNo, 11, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 11, b, 1)
    End Sub

    Private Sub ArpVelocityLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value2

        f1.PutSysParam(&H31, &H60 + PartNo, 12, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 12, b, 1)
    End Sub

    Private Sub ArpNoteLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value1

        f1.PutSysParam(&H31, &H60 + PartNo, 9, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 9, b, 1)
    End Sub

    Private Sub ArpNoteLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim b(2) As Byte
        b(0) = e.Value2

        f1.PutSysParam(&H31, &H60 + PartNo, 10, b, 1)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 10, b, 1)
    End Sub

    Private Sub ArpVelocityRate_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        ' The write offset comes from the knob's position in ArpVelocityRate, so slot index 2
        ' writes at 44 and 45.
        Dim index As Integer = Array.IndexOf(ArpVelocityRate, sender)
        Dim b(2) As Byte
        b(0) = Int(e.Value / 128)
        b(1) = e.Value Mod 128

        f1.PutSysParam(&H31, &H60 + PartNo, 36 + 4 * index, b, 2)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 36 + 4 * index, b, 2)
    End Sub

    Private Sub ArpGateTimeRate_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ArpGateTimeRate, sender)
        Dim b(2) As Byte
        ' The value goes out as two 7-bit data bytes, high part first. For example, 300 is sent as
        ' 2 and 44 (2*128+44).
        b(0) = Int(e.Value / &H80)
        b(1) = e.Value Mod &H80
        ' Successive knobs sit 4 bytes apart starting at offset 38, so the sender has to be an
        ' element of ArpGateTimeRate.
        f1.PutSysParam(&H31, &H60 + PartNo, 38 + 4 * i, b, 2)
        f1.PutSysParamMem(PartNo, &H31, &H60 + PartNo, 38 + 4 * i, b, 2)
    End Sub
End Class
