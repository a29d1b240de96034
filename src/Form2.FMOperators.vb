' Builds the FM operator editing grid for the selected part and writes edits back. DispFMAll finds
' the part's common block and each of the eight operator blocks in the part's dump buffer by
' searching for an 11-byte header. It then creates knobs and combo boxes filled from fixed byte
' offsets after that header. Each change handler finds its operator index with Array.IndexOf over
' the matching control array and passes the new value to PutSysParam and PutSysParamMem, using the
' same offset the display read it from. Coarse and fine edits also recompute the frequency label,
' and a frequency-mode change rebuilds both knobs with that mode's ranges. DispFMEdit must run
' after DispFMAll, because it checks and clicks an operator radio button that DispFMAll creates.
Imports System.Resources

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tears down and rebuilds the whole operator grid from the dump buffer. When PartNo is -1 or
    ''' the part type is not FM, the panels and the envelope canvas are simply left empty.
    ''' </summary>
    Private Sub DispFMAll()
        Dim i As Integer
        Dim BufAddr As Integer
        Dim Message(10) As Byte
        FMEditPanel1.Controls.ClearAndDispose()
        FMEditPanel2.Controls.ClearAndDispose()
        ' The previous envelope image is disposed before the reference is dropped, so its GDI
        ' resources are released now rather than at collection.
        FMEGCanvas.Image?.Dispose()
        FMEGCanvas.Image = Nothing
        ' Search pattern for a block header. Bytes 8 and 9 are overwritten below to pick either
        ' the common block (&H48 with the part number) or an operator block (&H49 with 16 *
        ' operator + part).
        Message = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H48, &H0, &H0}
        If PartNo <> -1 AndAlso PartType = "FM" Then
            Message(8) = &H48
            Message(9) = PartNo
            ' Adding 11 skips the matched header, so later offsets count from the first data byte:
            ' the algorithm is at +79 and feedback at +80.
            BufAddr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, Message, 11, 0)
            BufAddr = BufAddr + 11
            Algorithm = New Label()
            Algorithm.TextAlign = ContentAlignment.MiddleCenter
            Algorithm.BorderStyle = BorderStyle.Fixed3D
            Dim Buf As Byte = f1.DumpP(PartNo)(BufAddr + 79)
            ' The algorithm is stored 0-based and shown 1-based. A stored 4 displays as 5 and
            ' loads the resource named al05 below.
            Algorithm.Text = (Buf + 1).ToString
            FMEditPanel2.Controls.Add(Algorithm, 0, 0)
            AddHandler Algorithm.Click, AddressOf AlgorithmPicture_Click

            Dim resources As ResourceManager = My.Resources.ResourceManager
            AlgorithmPicture.Padding = New Padding(1, 1, 1, 1)
            AlgorithmPicture.Dock = DockStyle.Fill
            AlgorithmPicture.SizeMode = PictureBoxSizeMode.StretchImage
            ' AlgorithmPicture is reused across rebuilds rather than recreated, so only its image
            ' is swapped, after the old one is disposed.
            AlgorithmPicture.Image?.Dispose()
            AlgorithmPicture.Image = resources.GetObject("al" + (Buf + 1).ToString("D2"))
            Feedback = New CustomKnob(100, 28, 0, 7, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            ' Value is set before the handler is attached, so loading does not raise ValueChanged
            ' and send the same value back. Every control in the loop follows this order.
            Feedback.Value = f1.DumpP(PartNo)(BufAddr + 80)
            FMEditPanel2.Controls.Add(Feedback, 0, 1)
            AddHandler Feedback.ValueChanged, AddressOf Feedback_ValueChanged

            For i = 0 To 7
                Message(8) = &H49
                ' Operator blocks are addressed by 16 * operator + part; operator index 2 of part
                ' 3 gives 35. The sum must fit in a byte.
                Message(9) = 16 * i + PartNo
                BufAddr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, Message, 11, 0)
                BufAddr = BufAddr + 11
                FMOpSelect(i) = New RadioButton()
                FMEditPanel1.Controls.Add(FMOpSelect(i), 0, i)
                ' Operator and envelope radio buttons share FMOpEGSelect_Click.
                AddHandler FMOpSelect(i).Click, AddressOf FMOpEGSelect_Click
                Dim Label1 As Label = New Label()
                Label1.TextAlign = ContentAlignment.MiddleCenter
                Label1.BorderStyle = BorderStyle.Fixed3D
                Label1.Text = (i + 1).ToString()
                FMEditPanel1.Controls.Add(Label1, 1, i)

                '3 Freq Mode
                FMFreqMode(i) = New ComboBox
                FMFreqMode(i).Items.AddRange({"Ratio", "Fixed"})
                FMFreqMode(i).DropDownStyle = ComboBoxStyle.DropDownList
                ' Index 0 is Ratio and 1 is Fixed, taken directly from offset 3, which
                ' FMFreqMode_SelectedIndexchanged writes back.
                FMFreqMode(i).SelectedIndex = f1.DumpP(PartNo)(BufAddr + 3)
                FMEditPanel1.Controls.Add(FMFreqMode(i), 2, i)
                AddHandler FMFreqMode(i).SelectedIndexChanged, AddressOf FMFreqMode_SelectedIndexchanged

                '4 Freq Coarse

                '5 Freq Fine
                If FMFreqMode(i).SelectedIndex = 1 Then
                    ' Fixed mode uses coarse 0-21 and fine 0-127. FMFreqMode_SelectedIndexchanged
                    ' repeats these ranges and must stay in step with them.
                    FMCoarse(i) = New CustomKnob(100, 28, 0, 21, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                    FMCoarse(i).Value = f1.DumpP(PartNo)(BufAddr + 4)
                    FMEditPanel1.Controls.Add(FMCoarse(i), 3, i)
                    AddHandler FMCoarse(i).ValueChanged, AddressOf FMCoarse_ValueChanged

                    FMFine(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                    FMFine(i).Value = f1.DumpP(PartNo)(BufAddr + 5)
                    FMEditPanel1.Controls.Add(FMFine(i), 4, i)
                    AddHandler FMFine(i).ValueChanged, AddressOf FMFine_ValueChanged
                Else
                    ' Ratio mode uses coarse 0-31 and fine 0-99.
                    FMCoarse(i) = New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                    FMCoarse(i).Value = f1.DumpP(PartNo)(BufAddr + 4)
                    FMEditPanel1.Controls.Add(FMCoarse(i), 3, i)
                    AddHandler FMCoarse(i).ValueChanged, AddressOf FMCoarse_ValueChanged

                    FMFine(i) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                    FMFine(i).Value = f1.DumpP(PartNo)(BufAddr + 5)
                    FMEditPanel1.Controls.Add(FMFine(i), 4, i)
                    AddHandler FMFine(i).ValueChanged, AddressOf FMFine_ValueChanged
                End If
                '6 Frequency
                FMFreq(i) = New Label()
                FMFreq(i).TextAlign = ContentAlignment.MiddleCenter
                FMFreq(i).BorderStyle = BorderStyle.Fixed3D
                ' The label reads both knobs, so it is built only after they exist. Fixed:
                ' 0.0067169 * 2 ^ (coarse + fine / 128), so coarse 10 and fine 0 gives 0.0067169 *
                ' 1024 = 6.878. Ratio: R followed by coarse + fine / 100, so coarse 1 and fine 50
                ' shows R1.5.
                If FMFreqMode(i).SelectedIndex = 1 Then   'Fixed
                    FMFreq(i).Text = (0.0067169 * 2.0 ^ (FMCoarse(i).Value + FMFine(i).Value / 128)).ToString("F3")
                Else
                    FMFreq(i).Text = "R" + (FMCoarse(i).Value + FMFine(i).Value / 100).ToString()
                End If
                FMEditPanel1.Controls.Add(FMFreq(i), 5, i)

                '7 Detune
                FMDetune(i) = New CustomKnob(100, 28, 0, 30, Color.Navy, Color.White, Color.ForestGreen, AddressOf Minus15, Nothing)
                ' Detune spans 0-30, and its knob is given the Minus15 delegate. The knob is
                ' loaded with the raw byte at offset 6.
                FMDetune(i).Value = f1.DumpP(PartNo)(BufAddr + 6)
                FMEditPanel1.Controls.Add(FMDetune(i), 6, i)
                AddHandler FMDetune(i).ValueChanged, AddressOf FMDetune_ValueChanged

                '10 Spectral
                FMSpectral(i) = New ComboBox
                FMSpectral(i).Items.AddRange({"Sine", "All 1", "All 2", "Odd 1", "Odd 2", "Res 1", "Res 2"})
                FMSpectral(i).DropDownStyle = ComboBoxStyle.DropDownList
                ' The seven names map to indices 0-6 of the byte at offset 9, so a stored value
                ' above 6 has no matching entry.
                FMSpectral(i).SelectedIndex = f1.DumpP(PartNo)(BufAddr + 9)
                FMEditPanel1.Controls.Add(FMSpectral(i), 7, i)
                AddHandler FMSpectral(i).SelectedIndexChanged, AddressOf FMSpectral_SelectedIndexchanged

                '11 Skirt
                FMSkirt(i) = New CustomKnob(100, 28, 0, 7, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMSkirt(i).Value = f1.DumpP(PartNo)(BufAddr + 10)
                FMEditPanel1.Controls.Add(FMSkirt(i), 8, i)
                AddHandler FMSkirt(i).ValueChanged, AddressOf FMSkirt_ValueChanged

                '12 Res
                FMOscResonance(i) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMOscResonance(i).Value = f1.DumpP(PartNo)(BufAddr + 11)
                FMEditPanel1.Controls.Add(FMOscResonance(i), 9, i)
                AddHandler FMOscResonance(i).ValueChanged, AddressOf FMOscResonance_ValueChanged

                '13 Key On Reset
                FMOscKeyOnReset(i) = New ComboBox
                FMOscKeyOnReset(i).Items.AddRange({"Off", "On"})
                FMOscKeyOnReset(i).DropDownStyle = ComboBoxStyle.DropDownList
                ' Columns do not follow byte order: this one reads offset 1, the next two read 7
                ' and 8, and the level reads 26.
                FMOscKeyOnReset(i).SelectedIndex = f1.DumpP(PartNo)(BufAddr + 1)
                FMEditPanel1.Controls.Add(FMOscKeyOnReset(i), 10, i)
                AddHandler FMOscKeyOnReset(i).SelectedIndexChanged, AddressOf FMOscKeyOnReset_SelectedIndexchanged

                '14
                FMPKFSens(i) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                FMPKFSens(i).Value = f1.DumpP(PartNo)(BufAddr + 7)
                FMEditPanel1.Controls.Add(FMPKFSens(i), 11, i)
                AddHandler FMPKFSens(i).ValueChanged, AddressOf FMPKFSens_ValueChanged
                '15
                FMPVSens(i) = New CustomKnob(100, 28, 0, 14, Color.Navy, Color.White, Color.ForestGreen, AddressOf Minus7, Nothing)
                ' Range 0-14, paired with the Minus7 delegate just as Detune is paired with
                ' Minus15.
                FMPVSens(i).Value = f1.DumpP(PartNo)(BufAddr + 8)
                FMEditPanel1.Controls.Add(FMPVSens(i), 12, i)
                AddHandler FMPVSens(i).ValueChanged, AddressOf FMPVSens_ValueChanged

                '16 Op. Level
                FMOpLevel(i) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
                ' Offset 26 lies well past the other operator fields, which sit between 1 and 11.
                FMOpLevel(i).Value = f1.DumpP(PartNo)(BufAddr + 26)
                FMEditPanel1.Controls.Add(FMOpLevel(i), 13, i)
                AddHandler FMOpLevel(i).ValueChanged, AddressOf FMOpLevel_ValueChanged
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the algorithm chooser modally and rebuilds the grid only if it reports AlChanged.
    ''' DispFMAll must come before DispFMEdit. The form is disposed explicitly because a form shown
    ''' with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub AlgorithmPicture_Click(sender As Object, e As EventArgs)
        Dim AlgorithmSelect = New AlgorithmSelect()
        AlgorithmSelect.ShowDialog(Me)
        If AlgorithmSelect.AlChanged Then
            DispFMAll()
            DispFMEdit()
        End If
        AlgorithmSelect.Dispose()
    End Sub

    Private Sub Feedback_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        ' Only b(0) is sent, with a length of 1. The handlers below use the same three-byte buffer
        ' pattern.
        Dim b(2) As Byte
        b(0) = e.Value
        ' Feedback lives in the common block, so it is addressed with &H48 and the bare part
        ' number. Offset 80 is where DispFMAll read it.
        f1.PutSysParam(&H48, PartNo, 80, b, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 80, b, 1)
    End Sub

    ''' <summary>
    ''' Writes the new mode, then replaces the coarse and fine knobs, because this code gives knob
    ''' ranges only through the constructor.
    ''' </summary>
    Private Sub FMFreqMode_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(FMFreqMode, sender)
        Dim b(2) As Byte
        Dim BufAddr As Integer
        b(0) = sender.SelectedIndex
        f1.PutSysParam(&H49, 16 * i + PartNo, 3, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 3, b, 1)
        Dim Message(10) As Byte
        Message = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H49, &H0, &H0}
        Message(8) = &H49
        Message(9) = 16 * i + PartNo
        ' The operator block is located again, so the new knobs reload offsets 4 and 5 from the
        ' dump buffer.
        BufAddr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, Message, 11, 0)
        BufAddr = BufAddr + 11
        If FMFreqMode(i).SelectedIndex = 1 Then   'Fixed
            ' Disposing a WinForms control removes it from its parent's Controls, which frees cell
            ' (3, i) for the replacement.
            FMCoarse(i).Dispose()
            FMCoarse(i) = New CustomKnob(100, 28, 0, 21, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMCoarse(i).Value = f1.DumpP(PartNo)(BufAddr + 4)
            FMEditPanel1.Controls.Add(FMCoarse(i), 3, i)
            AddHandler FMCoarse(i).ValueChanged, AddressOf FMCoarse_ValueChanged

            FMFine(i).Dispose()
            FMFine(i) = New CustomKnob(100, 28, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMFine(i).Value = f1.DumpP(PartNo)(BufAddr + 5)
            FMEditPanel1.Controls.Add(FMFine(i), 4, i)
            AddHandler FMFine(i).ValueChanged, AddressOf FMFine_ValueChanged
            ' The mode alone changes the reading. Coarse 1 and fine 50 shows R1.5 in Ratio mode
            ' but 0.0067169 * 2 ^ 1.390625 = 0.018 in Fixed mode.
            FMFreq(i).Text = (0.0067169 * 2.0 ^ (FMCoarse(i).Value + FMFine(i).Value / 128)).ToString("F3")
        Else
            FMCoarse(i).Dispose()
            FMCoarse(i) = New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMCoarse(i).Value = f1.DumpP(PartNo)(BufAddr + 4)
            FMEditPanel1.Controls.Add(FMCoarse(i), 3, i)
            AddHandler FMCoarse(i).ValueChanged, AddressOf FMCoarse_ValueChanged

            FMFine(i).Dispose()
            FMFine(i) = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            FMFine(i).Value = f1.DumpP(PartNo)(BufAddr + 5)
            FMEditPanel1.Controls.Add(FMFine(i), 4, i)
            AddHandler FMFine(i).ValueChanged, AddressOf FMFine_ValueChanged
            FMFreq(i).Text = "R" + (FMCoarse(i).Value + FMFine(i).Value / 100).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Writes offset 4, then recomputes the label with the current mode's formula, using the fine
    ''' knob's present value. The formulas must match DispFMAll's, or the label would jump on the
    ''' next rebuild.
    ''' </summary>
    Private Sub FMCoarse_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMCoarse, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 4, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 4, b, 1)
        If FMFreqMode(i).SelectedIndex = 1 Then   'Fixed
            FMFreq(i).Text = (0.0067169 * 2.0 ^ (FMCoarse(i).Value + FMFine(i).Value / 128)).ToString("F3")
        Else
            FMFreq(i).Text = "R" + (FMCoarse(i).Value + FMFine(i).Value / 100).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the coarse handler for offset 5, reading the coarse knob's present value.
    ''' </summary>
    Private Sub FMFine_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMFine, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 5, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 5, b, 1)
        If FMFreqMode(i).SelectedIndex = 1 Then   'Fixed
            FMFreq(i).Text = (0.0067169 * 2.0 ^ (FMCoarse(i).Value + FMFine(i).Value / 128)).ToString("F3")
        Else
            FMFreq(i).Text = "R" + (FMCoarse(i).Value + FMFine(i).Value / 100).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Each handler from here on writes one byte at the offset DispFMAll loaded that column from;
    ''' detune uses offset 6.
    ''' </summary>
    Private Sub FMDetune_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMDetune, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 6, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 6, b, 1)
    End Sub

    ''' <summary>
    ''' Offset 7, matching the load in DispFMAll.
    ''' </summary>
    Private Sub FMPKFSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMPKFSens, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 7, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 7, b, 1)
    End Sub


    ''' <summary>
    ''' Offset 26 matches the level read; the knob limits the value to 0-99.
    ''' </summary>
    Private Sub FMOpLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMOpLevel, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 26, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 26, b, 1)
    End Sub

    ''' <summary>
    ''' Sends the selected index, 0-6, to offset 9.
    ''' </summary>
    Private Sub FMSpectral_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(FMSpectral, sender)
        Dim b(2) As Byte
        b(0) = sender.SelectedIndex
        f1.PutSysParam(&H49, 16 * i + PartNo, 9, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 9, b, 1)
    End Sub

    ''' <summary>
    ''' &amp;HA is offset 10, the same byte the skirt knob was loaded from.
    ''' </summary>
    Private Sub FMSkirt_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMSkirt, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, &HA, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, &HA, b, 1)
    End Sub

    ''' <summary>
    ''' &amp;HB is offset 11, the resonance byte.
    ''' </summary>
    Private Sub FMOscResonance_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMOscResonance, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, &HB, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, &HB, b, 1)
    End Sub

    ''' <summary>
    ''' Sends 0 for Off or 1 for On to offset 1.
    ''' </summary>
    Private Sub FMOscKeyOnReset_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(FMOscKeyOnReset, sender)
        Dim b(2) As Byte
        b(0) = sender.SelectedIndex
        f1.PutSysParam(&H49, 16 * i + PartNo, 1, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 1, b, 1)
    End Sub

    ''' <summary>
    ''' Offset 8. The knob value 0-14 is sent as is, without the Minus7 delegate applied.
    ''' </summary>
    Private Sub FMPVSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(FMPVSens, sender)
        Dim b(2) As Byte
        b(0) = e.Value
        f1.PutSysParam(&H49, 16 * i + PartNo, 8, b, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * i + PartNo, 8, b, 1)
    End Sub

    ''' <summary>
    ''' Rebuilds the envelope selector with four radio buttons, leaving it empty under the same part
    ''' guard as DispFMAll.
    ''' </summary>
    Private Sub DispFMEdit()
        Dim i As Integer
        FMEditPanel4.Controls.ClearAndDispose()
        FMEditPanel3.Controls.ClearAndDispose()
        FMEditPanel5.Controls.ClearAndDispose()
        If PartNo <> -1 AndAlso PartType = "FM" Then
            For i = 0 To 3
                FMEGSelect(i) = New RadioButton()
                FMEditPanel4.Controls.Add(FMEGSelect(i), 0, i)
                AddHandler FMEGSelect(i).Click, AddressOf FMOpEGSelect_Click
            Next
            ' The last envelope button starts checked.
            FMEGSelect(3).Checked = True
            FMOpSelect(0).Checked = True
            ' PerformClick raises Click on operator 1, so FMOpEGSelect_Click fills the envelope
            ' panels for it. This relies on FMOpSelect(0) having been created by a prior DispFMAll
            ' call under the same guard.
            FMOpSelect(0).PerformClick()
        End If
    End Sub

End Class
