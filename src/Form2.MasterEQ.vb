' Builds and wires the master EQ page from the Common dump f1.DumpC. DispMEQ finds the EQ block by
' a byte pattern, then fills a grid with one column per band and rows for gain, frequency, Q and,
' for the outer bands, shape. Each control's handler writes its single byte back to the offset it
' was read from. PutSysParam sends the byte and PutSysParamMem with part -1 updates the cached
' Common dump. The controls only reflect the dump as of the last DispMEQ call.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispMEQ()
        ' Old controls are removed and disposed first, so each call rebuilds the grid instead of
        ' stacking a second set of controls onto it.
        MEQPanel.Controls.ClearAndDispose()
        Dim ad As Integer
        ' The 11-byte pattern includes ProductId. It ends with &H30, &H45 and &H00, and &H30, &H45
        ' is the block pair every handler below writes to.
        Dim fnd As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId,
            &H30, &H45, &H0}
        ' ByteSearch returns where the pattern starts in DumpC. A negative result means it is
        ' absent, which the check below relies on.
        ad = f1.ByteSearch(f1.DumpC, RecvLenC, fnd, 11, 0)
        If ad < 0 Then
            MsgBox("Mfx Data Not found")
            ' Returning here leaves the panel empty, because the grid was cleared above, and
            ' leaves the switch as it was.
            Exit Sub
        End If
        ' Skipping the 11 header bytes makes DumpC(ad + k) the byte at offset k of the block. A
        ' pattern found at 100 gives ad = 111 and puts the switch byte at DumpC(131).
        ad = ad + 11
        ' Only a byte of exactly 1 turns the switch on; any other value shows it off.
        If f1.DumpC(ad + 20) = &H1 Then
            IsMEQOn.Checked = True
        Else
            IsMEQOn.Checked = False
        End If

        ' Each knob's Value is set before its ValueChanged handler is attached, so filling the
        ' page from the dump sends no writes. All gain knobs share &H34 to &H4C with minus64, and
        ' all Q knobs share &H1 to &H78 with D10.
        Dim MEQLowGain As New CustomKnob(100, 28, &H34, &H4C, Color.Maroon, Color.White, Color.Pink, AddressOf minus64, Nothing)
        MEQLowGain.Value = f1.DumpC(ad)
        ' Grid positions are (column, row): the column picks the band and the row the kind of
        ' setting.
        MEQPanel.Controls.Add(MEQLowGain, 0, 0)
        AddHandler MEQLowGain.ValueChanged, AddressOf MEQLowGain_ValueChanged

        ' This frequency knob uses &H4 to &H28. The two middle bands use &HE to &H36 and the high
        ' band &H1C to &H3A.
        Dim MEQLowFreq As New CustomKnob(100, 28, &H4, &H28, Color.Maroon, Color.White, Color.Pink, AddressOf V2TT3, Nothing)
        MEQLowFreq.Value = f1.DumpC(ad + 1)
        MEQPanel.Controls.Add(MEQLowFreq, 0, 1)
        AddHandler MEQLowFreq.ValueChanged, AddressOf MEQLowFreq_ValueChanged

        Dim MEQLowQ As New CustomKnob(100, 28, &H1, &H78, Color.Maroon, Color.White, Color.Pink, AddressOf D10, Nothing)
        MEQLowQ.Value = f1.DumpC(ad + 2)
        MEQPanel.Controls.Add(MEQLowQ, 0, 2)
        AddHandler MEQLowQ.ValueChanged, AddressOf MEQLowQ_ValueChanged

        Dim MEQLowShape As New ComboBox
        MEQLowShape.Items.AddRange(New String() {"Shelf", "Peak"})
        MEQLowShape.DropDownStyle = ComboBoxStyle.DropDownList
        ' The stored byte must be 0 or 1, matching the two entries just added. ComboBox throws for
        ' any other index.
        MEQLowShape.SelectedIndex = f1.DumpC(ad + 3)
        MEQPanel.Controls.Add(MEQLowShape, 0, 3)
        AddHandler MEQLowShape.SelectedIndexChanged, AddressOf MEQLowShape_SelectedIndexChanged


        ' Band offsets start at 0, 4, 8, 12 and 16. This page never reads offsets 7, 11 and 15,
        ' and only the outer bands have a fourth, shape byte.
        Dim MEQLowMidGain As New CustomKnob(100, 28, &H34, &H4C, Color.Maroon, Color.White, Color.Pink, AddressOf minus64, Nothing)
        MEQLowMidGain.Value = f1.DumpC(ad + 4)
        MEQPanel.Controls.Add(MEQLowMidGain, 1, 0)
        AddHandler MEQLowMidGain.ValueChanged, AddressOf MEQLowMidGain_ValueChanged

        Dim MEQLowMidFreq As New CustomKnob(100, 28, &HE, &H36, Color.Maroon, Color.White, Color.Pink, AddressOf V2TT3, Nothing)
        MEQLowMidFreq.Value = f1.DumpC(ad + 5)
        MEQPanel.Controls.Add(MEQLowMidFreq, 1, 1)
        AddHandler MEQLowMidFreq.ValueChanged, AddressOf MEQLowMidFreq_ValueChanged

        Dim MEQLowMidQ As New CustomKnob(100, 28, &H1, &H78, Color.Maroon, Color.White, Color.Pink, AddressOf D10, Nothing)
        MEQLowMidQ.Value = f1.DumpC(ad + 6)
        MEQPanel.Controls.Add(MEQLowMidQ, 1, 2)
        AddHandler MEQLowMidQ.ValueChanged, AddressOf MEQLowMidQ_ValueChanged

        Dim MEQMidGain As New CustomKnob(100, 28, &H34, &H4C, Color.Maroon, Color.White, Color.Pink, AddressOf minus64, Nothing)
        ' The mid band starts at offset 8, so offset 7 is skipped.
        MEQMidGain.Value = f1.DumpC(ad + 8)
        MEQPanel.Controls.Add(MEQMidGain, 2, 0)
        AddHandler MEQMidGain.ValueChanged, AddressOf MEQMidGain_ValueChanged

        Dim MEQMidFreq As New CustomKnob(100, 28, &HE, &H36, Color.Maroon, Color.White, Color.Pink, AddressOf V2TT3, Nothing)
        MEQMidFreq.Value = f1.DumpC(ad + 9)
        MEQPanel.Controls.Add(MEQMidFreq, 2, 1)
        AddHandler MEQMidFreq.ValueChanged, AddressOf MEQMidFreq_ValueChanged

        Dim MEQMidQ As New CustomKnob(100, 28, &H1, &H78, Color.Maroon, Color.White, Color.Pink, AddressOf D10, Nothing)
        MEQMidQ.Value = f1.DumpC(ad + 10)
        MEQPanel.Controls.Add(MEQMidQ, 2, 2)
        AddHandler MEQMidQ.ValueChanged, AddressOf MEQMidQ_ValueChanged


        Dim MEQHighMidGain As New CustomKnob(100, 28, &H34, &H4C, Color.Maroon, Color.White, Color.Pink, AddressOf minus64, Nothing)
        MEQHighMidGain.Value = f1.DumpC(ad + 12)
        MEQPanel.Controls.Add(MEQHighMidGain, 3, 0)
        AddHandler MEQHighMidGain.ValueChanged, AddressOf MEQHighMidGain_ValueChanged

        Dim MEQHighMidFreq As New CustomKnob(100, 28, &HE, &H36, Color.Maroon, Color.White, Color.Pink, AddressOf V2TT3, Nothing)
        MEQHighMidFreq.Value = f1.DumpC(ad + 13)
        MEQPanel.Controls.Add(MEQHighMidFreq, 3, 1)
        AddHandler MEQHighMidFreq.ValueChanged, AddressOf MEQHighMidFreq_ValueChanged

        Dim MEQHighMidQ As New CustomKnob(100, 28, &H1, &H78, Color.Maroon, Color.White, Color.Pink, AddressOf D10, Nothing)
        MEQHighMidQ.Value = f1.DumpC(ad + 14)
        MEQPanel.Controls.Add(MEQHighMidQ, 3, 2)
        AddHandler MEQHighMidQ.ValueChanged, AddressOf MEQHighMidQ_ValueChanged


        Dim MEQHighGain As New CustomKnob(100, 28, &H34, &H4C, Color.Maroon, Color.White, Color.Pink, AddressOf minus64, Nothing)
        MEQHighGain.Value = f1.DumpC(ad + 16)
        MEQPanel.Controls.Add(MEQHighGain, 4, 0)
        AddHandler MEQHighGain.ValueChanged, AddressOf MEQHighGain_ValueChanged

        Dim MEQHighFreq As New CustomKnob(100, 28, &H1C, &H3A, Color.Maroon, Color.White, Color.Pink, AddressOf V2TT3, Nothing)
        MEQHighFreq.Value = f1.DumpC(ad + 17)
        MEQPanel.Controls.Add(MEQHighFreq, 4, 1)
        AddHandler MEQHighFreq.ValueChanged, AddressOf MEQHighFreq_ValueChanged

        Dim MEQHighQ As New CustomKnob(100, 28, &H1, &H78, Color.Maroon, Color.White, Color.Pink, AddressOf D10, Nothing)
        MEQHighQ.Value = f1.DumpC(ad + 18)
        MEQPanel.Controls.Add(MEQHighQ, 4, 2)
        AddHandler MEQHighQ.ValueChanged, AddressOf MEQHighQ_ValueChanged


        ' The high band's shape byte at offset 19 sits just before the switch byte at offset 20.
        Dim MEQHighShape As New ComboBox
        MEQHighShape.Items.AddRange(New String() {"Shelf", "Peak"})
        MEQHighShape.DropDownStyle = ComboBoxStyle.DropDownList
        MEQHighShape.SelectedIndex = f1.DumpC(ad + 19)
        MEQPanel.Controls.Add(MEQHighShape, 4, 3)
        AddHandler MEQHighShape.SelectedIndexChanged, AddressOf MEQHighShape_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' CheckState is 1 when checked and 0 when unchecked, matching the byte DispMEQ treats as on.
    ''' </summary>
    Private Sub IsMEQOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsMEQOn.CheckedChanged
        Dim data(2) As Byte
        data(0) = IsMEQOn.CheckState
        ' Offset 20 is the same switch byte DispMEQ reads at ad + 20.
        f1.PutSysParam(&H30, &H45, 20, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 20, data, 1)
    End Sub

    ''' <summary>
    ''' Each knob handler writes e.Value to its band's offset, the same offset DispMEQ read for that
    ''' knob. It sends the byte with PutSysParam and mirrors it with part -1, because this block
    ''' lives in the Common dump DumpC. That keeps the cached dump and the instrument in step.
    ''' </summary>
    Private Sub MEQLowGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 0, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 0, data, 1)
    End Sub

    Private Sub MEQLowFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        ' Offset 1 pairs with the low frequency knob that DispMEQ filled from ad + 1.
        f1.PutSysParam(&H30, &H45, 1, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 1, data, 1)
    End Sub
    Private Sub MEQLowQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 2, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 2, data, 1)
    End Sub
    ''' <summary>
    ''' Index 0 is Shelf and 1 is Peak, the order in which DispMEQ filled the list, so the index is
    ''' the stored byte.
    ''' </summary>
    Private Sub MEQLowShape_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim data(2) As Byte
        data(0) = sender.SelectedIndex
        f1.PutSysParam(&H30, &H45, 3, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 3, data, 1)
    End Sub

    Private Sub MEQLowMidGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        ' The low-mid band's gain, frequency and Q sit at offsets 4, 5 and 6.
        f1.PutSysParam(&H30, &H45, 4, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 4, data, 1)
    End Sub
    Private Sub MEQLowMidFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 5, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 5, data, 1)
    End Sub
    Private Sub MEQLowMidQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 6, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 6, data, 1)
    End Sub
    Private Sub MEQMidGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        ' Offset 8 matches ad + 8 in DispMEQ; offset 7 is never written from this page.
        f1.PutSysParam(&H30, &H45, 8, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 8, data, 1)
    End Sub
    Private Sub MEQMidFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 9, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 9, data, 1)
    End Sub
    Private Sub MEQMidQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 10, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 10, data, 1)
    End Sub

    Private Sub MEQHighMidGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        ' The high-mid band's gain, frequency and Q sit at offsets 12, 13 and 14, matching ad + 12
        ' to ad + 14.
        f1.PutSysParam(&H30, &H45, 12, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 12, data, 1)
    End Sub
    Private Sub MEQHighMidFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 13, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 13, data, 1)
    End Sub
    Private Sub MEQHighMidQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 14, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 14, data, 1)
    End Sub
    Private Sub MEQHighGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        ' The high band's gain, frequency and Q sit at offsets 16, 17 and 18.
        f1.PutSysParam(&H30, &H45, 16, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 16, data, 1)
    End Sub
    Private Sub MEQHighFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 17, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 17, data, 1)
    End Sub
    Private Sub MEQHighQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim data(2) As Byte
        data(0) = e.Value
        f1.PutSysParam(&H30, &H45, 18, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 18, data, 1)
    End Sub
    Private Sub MEQHighShape_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim data(2) As Byte
        ' The high shape list uses the same Shelf/Peak order as the low one, stored at offset 19.
        data(0) = sender.SelectedIndex
        f1.PutSysParam(&H30, &H45, 19, data, 1)
        f1.PutSysParamMem(-1, &H30, &H45, 19, data, 1)
    End Sub

End Class
