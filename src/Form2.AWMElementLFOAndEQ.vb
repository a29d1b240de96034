' Event handlers for the LFO and EQ controls of the selected AWM element of the part being edited.
' Each handler finds the element from the checked ElSelect radio button, packs the control's value
' into one or two bytes, and passes the same address and data to f1.PutSysParam and
' f1.PutSysParamMem. An address is a high byte (&H41 or &H42), a middle byte combining element and
' part, and a low byte naming the parameter. Changing the EQ type rebuilds the EQ panel from the
' part's dump, so only the knobs that type uses are shown.
Imports System.Drawing.Drawing2D

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------LFO---------------------------------------------------------

    Private Sub ElLFOWave_SelectedIndexchanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        ' The loop stops at the first checked ElSelect radio button, so el is the element whose
        ' LFO and EQ are on screen; every handler here repeats this lookup rather than keeping the
        ' element in a field.
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        ' sd has three bytes, but the length argument passed with it decides how many are sent;
        ' one here.
        Dim sd(2) As Byte
        sd(0) = sender.SelectedIndex
        ' The middle byte puts the element in the high nibble and the part in the low one: element
        ' 2 of part 3 gives 16 × 2 + 3 = 35 (&H23). Low byte 58 in the &H42 block takes the wave
        ' index.
        f1.PutSysParam(&H42, 16 * el + PartNo, 58, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 58, sd, 1)
    End Sub

    Private Sub ElLFOSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 61, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 61, sd, 1)
    End Sub

    Private Sub IsElLFOExOn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        ' CheckState converts to 0 for unchecked and 1 for checked, which is the byte stored at
        ' &H41 offset 31.
        sd(0) = sender.CheckState
        f1.PutSysParam(&H41, 16 * el + PartNo, 31, sd, 1)
        f1.PutSysParamMem(PartNo, &H41, 16 * el + PartNo, 31, sd, 1)
    End Sub

    Private Sub ElLFOExSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        ' Values above 127 are split into two 7-bit bytes, high first: a knob value of 300 sends
        ' Int(300 / 128) = 2 and 300 Mod 128 = 44, and 2 × 128 + 44 gives back 300. Offsets 32 and
        ' 33 receive them, hence length 2.
        sd(0) = Int(e.Value / 128)
        sd(1) = e.Value Mod 128
        f1.PutSysParam(&H41, 16 * el + PartNo, 32, sd, 2)
        f1.PutSysParamMem(PartNo, &H41, 16 * el + PartNo, 32, sd, 2)
    End Sub

    Private Sub ElLFODelayTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 60, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 60, sd, 1)
    End Sub

    Private Sub ElLFOFadeIn_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 65, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 65, sd, 1)
    End Sub

    Private Sub ElLFOKeyOnReset_SelectedIndexchanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = sender.SelectedIndex
        f1.PutSysParam(&H42, 16 * el + PartNo, 59, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 59, sd, 1)
    End Sub

    Private Sub ElLFOPMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 63, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 63, sd, 1)
    End Sub

    Private Sub ElLFOFMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 64, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 64, sd, 1)
    End Sub

    Private Sub ElLFOAMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 62, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 62, sd, 1)
    End Sub

    '---------------------------------------------------EQ---------------------------------------------------------

    Private Sub ElEQType_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = sender.SelectedIndex
        ' The type is written first; the rebuild below then reads the type back from f1.DumpP at
        ' offset 50, the same offset this write targets.
        f1.PutSysParam(&H42, 16 * el + PartNo, 50, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 50, sd, 1)

        ' Header pattern for ByteSearch; bytes 8 and 9 are overwritten with the &H42 block and
        ' this element's middle byte so the match is this element's block and not another's.
        Dim sd2 As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}
        sd2(8) = &H42
        sd2(9) = 16 * el + PartNo
        Dim adr As Integer = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd2, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
        ' adr now points just past the 11-byte header, and the offsets used below (50 to 57) equal
        ' the low address bytes the handlers write, so adr + n is parameter n.
        adr += 11

        ' Every EQ control is disposed and recreated, including the combo box that raised this
        ' event; sender is not used after this point.
        AWMEditPanel6.Controls.ClearAndDispose()
        ElEQType(el) = New ComboBox
        ElEQType(el).Items.AddRange(New Object() {"2-band", "P.EQ", "Boost6", "Boost12", "Boost18", "Thru"})
        ' The index is set before the handler is attached, so filling the new box does not
        ' re-enter this method.
        ElEQType(el).SelectedIndex = f1.DumpP(PartNo)(adr + 50)
        ElEQType(el).DropDownStyle = ComboBoxStyle.DropDownList
        AWMEditPanel6.Controls.Add(ElEQType(el), 0, 0)
        AddHandler ElEQType(el).SelectedIndexChanged, AddressOf ElEQType_SelectedIndexChanged

        ' Index 0 (2-band) shows two frequency and gain pairs; index 1 (P.EQ) shows one frequency,
        ' one gain and a Q knob; the remaining types leave only the type box.
        If ElEQType(el).SelectedIndex = 0 Then
            ElEQ1Freq(el) = New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ' The frequency is stored as two 7-bit bytes at offsets 52 and 53 and combined as high
            ' × 128 + low, the reverse of the split in ElEQ1Freq_ValueChanged.
            ElEQ1Freq(el).Value = f1.DumpP(PartNo)(adr + 52) * 128 + f1.DumpP(PartNo)(adr + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(el), 1, 0)
            AddHandler ElEQ1Freq(el).ValueChanged, AddressOf ElEQ1Freq_ValueChanged

            ElEQ1Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ1Gain(el).Value = f1.DumpP(PartNo)(adr + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(el), 2, 0)
            AddHandler ElEQ1Gain(el).ValueChanged, AddressOf ElEQ1Gain_ValueChanged

            ElEQ2Freq(el) = New CustomKnob(100, 28, 131, 241, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ElEQ2Freq(el).Value = f1.DumpP(PartNo)(adr + 55) * 128 + f1.DumpP(PartNo)(adr + 56)
            AWMEditPanel6.Controls.Add(ElEQ2Freq(el), 1, 1)
            AddHandler ElEQ2Freq(el).ValueChanged, AddressOf ElEQ2Freq_ValueChanged

            ElEQ2Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ2Gain(el).Value = f1.DumpP(PartNo)(adr + 57)
            AWMEditPanel6.Controls.Add(ElEQ2Gain(el), 2, 1)
            AddHandler ElEQ2Gain(el).ValueChanged, AddressOf ElEQ2Gain_ValueChanged
        ElseIf ElEQType(el).SelectedIndex = 1 Then
            ' P.EQ builds its frequency knob with other numeric arguments (83, 251) than 2-band
            ' does, but it reads and writes the same offsets 52 and 53.
            ElEQ1Freq(el) = New CustomKnob(100, 28, 83, 251, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ElEQ1Freq(el).Value = f1.DumpP(PartNo)(adr + 52) * 128 + f1.DumpP(PartNo)(adr + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(el), 1, 0)
            AddHandler ElEQ1Freq(el).ValueChanged, AddressOf ElEQ1Freq_ValueChanged

            ElEQ1Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ1Gain(el).Value = f1.DumpP(PartNo)(adr + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(el), 2, 0)
            AddHandler ElEQ1Gain(el).ValueChanged, AddressOf ElEQ1Gain_ValueChanged

            ' Q is a single byte at offset 51 and sits in row 1, column 0, under the type box.
            ElEQQ(el) = New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, AddressOf ElEQQStr, Nothing)
            ElEQQ(el).Value = f1.DumpP(PartNo)(adr + 51)
            AWMEditPanel6.Controls.Add(ElEQQ(el), 0, 1)
            AddHandler ElEQQ(el).ValueChanged, AddressOf ElEQQ_ValueChanged
        End If
    End Sub

    Private Sub ElEQQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 51, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 51, sd, 1)
    End Sub

    Private Sub ElEQ1Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        ' Same 7-bit split as the extended LFO speed: the high byte goes to offset 52 and the low
        ' byte to 53.
        sd(0) = Int(e.Value / 128)
        sd(1) = e.Value Mod 128
        f1.PutSysParam(&H42, 16 * el + PartNo, 52, sd, 2)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 52, sd, 2)
    End Sub

    Private Sub ElEQ1Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 54, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 54, sd, 1)
    End Sub

    Private Sub ElEQ2Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = Int(e.Value / 128)
        sd(1) = e.Value Mod 128
        ' Band 2 frequency occupies offsets 55 and 56, after band 1's gain at 54 and before band
        ' 2's gain at 57.
        f1.PutSysParam(&H42, 16 * el + PartNo, 55, sd, 2)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 55, sd, 2)
    End Sub

    Private Sub ElEQ2Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = e.Value
        f1.PutSysParam(&H42, 16 * el + PartNo, 57, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, 16 * el + PartNo, 57, sd, 1)
    End Sub

End Class
