' Builds and wires the LFO2 editor for the current part. DispFMLFO2 finds the part's parameter
' blocks in the dump held by f1, fills dropdowns and knobs from fixed byte offsets, and only then
' attaches the change handlers. Each handler turns a control change back into a write at the same
' block and offset, passing it to both f1.PutSysParam and f1.PutSysParamMem. The shared state is
' PartNo, the dump f1.DumpP(PartNo) and the control fields. So DispFMLFO2 must run before any
' handler can fire, and the offsets it reads must stay equal to the offsets the handlers write.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds both panels from the dump. Every control gets its value before AddHandler, so
    ''' loading it does not fire a write back.
    ''' </summary>
    Private Sub DispFMLFO2()
        Dim i As Integer
        Dim Offset As Integer
        ' Eleven-byte search pattern. Only indexes 8 and 9 are changed below, to pick the block
        ' group and the part or operator address; the other bytes stay fixed.
        Dim Dat() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, 255, 255, ProductId, &H48, &H0, &H0}

        ' Both panels are emptied first, so calling this again for another part replaces the
        ' controls rather than adding a second set.
        FMLFO2Panel1.Controls.ClearAndDispose()
        FMLFO2Panel2.Controls.ClearAndDispose()
        'search last position
        Dat(8) = &H48
        Dat(9) = PartNo
        Offset = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, Dat, 11, 0)

        ' Skips past the 11 matched bytes, so Offset + 71 and the others count from the first byte
        ' after the pattern. These offsets must match the ones the handlers write to.
        Offset += 11
        'LFO2 Wave
        LFO2Wave = New ComboBox
        LFO2Wave.Items.AddRange({"Triangle", "Saw Down", "Saw Up", "Square", "Sine", "S/H"})
        LFO2Wave.DropDownStyle = ComboBoxStyle.DropDownList
        ' The stored byte is used directly as the list index, so a byte past the sixth entry would
        ' make this assignment throw.
        LFO2Wave.SelectedIndex = f1.DumpP(PartNo)(Offset + 71)
        FMLFO2Panel1.Controls.Add(LFO2Wave, 0, 0)
        AddHandler LFO2Wave.SelectedIndexChanged, AddressOf LFO2Wave_SelectedIndexchanged

        'LFO2 Speed
        LFO2Speed = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        LFO2Speed.Value = f1.DumpP(PartNo)(Offset + 72)
        FMLFO2Panel1.Controls.Add(LFO2Speed, 1, 0)
        AddHandler LFO2Speed.ValueChanged, AddressOf LFO2Speed_ValueChanged

        'LFO2 Delay Time
        LFO2DelayTime = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        LFO2DelayTime.Value = f1.DumpP(PartNo)(Offset + 74)
        FMLFO2Panel1.Controls.Add(LFO2DelayTime, 2, 0)
        AddHandler LFO2DelayTime.ValueChanged, AddressOf LFO2DelayTime_ValueChanged

        'LFO2 Phase
        LFO2Phase = New ComboBox
        LFO2Phase.Items.AddRange({"0", "90", "180", "270"})
        LFO2Phase.DropDownStyle = ComboBoxStyle.DropDownList
        LFO2Phase.SelectedIndex = f1.DumpP(PartNo)(Offset + 73)
        FMLFO2Panel1.Controls.Add(LFO2Phase, 3, 0)
        AddHandler LFO2Phase.SelectedIndexChanged, AddressOf LFO2Phase_SelectedIndexchanged

        'LFO2 Ex On
        RemoveHandler IsExLFO2On.CheckedChanged, AddressOf IsExLFO2On_CheckedChanged
        ' The checkbox is reused rather than recreated, so its handler is removed while the stored
        ' state is loaded and added back afterwards. Without this, loading would send a write.
        IsExLFO2On.CheckState = f1.DumpP(PartNo)(Offset + 82)
        AddHandler IsExLFO2On.CheckedChanged, AddressOf IsExLFO2On_CheckedChanged

        'LFO2 Ex Speed
        LFO2ExSpeed = New CustomKnob(100, 28, 0, 415, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        ' The value is held in two 7-bit bytes read as high * 128 + low. For example, bytes 2 and
        ' 44 give 300; the knob range stops at 415.
        LFO2ExSpeed.Value = f1.DumpP(PartNo)(Offset + 83) * 128 + f1.DumpP(PartNo)(Offset + 84)
        FMLFO2Panel1.Controls.Add(LFO2ExSpeed, 4, 0)
        AddHandler LFO2ExSpeed.ValueChanged, AddressOf LFO2ExSpeed_ValueChanged

        'LFO2 OnReset
        LFO2KeyOnReset = New ComboBox
        LFO2KeyOnReset.Items.AddRange({"Off", "On"})
        LFO2KeyOnReset.DropDownStyle = ComboBoxStyle.DropDownList
        LFO2KeyOnReset.SelectedIndex = f1.DumpP(PartNo)(Offset + 75)
        FMLFO2Panel1.Controls.Add(LFO2KeyOnReset, 1, 1)
        AddHandler LFO2KeyOnReset.SelectedIndexChanged, AddressOf LFO2KeyOnReset_SelectedIndexchanged
        'LFO2 PMD
        LFO2PMD = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        LFO2PMD.Value = f1.DumpP(PartNo)(Offset + 76)
        FMLFO2Panel2.Controls.Add(LFO2PMD, 0, 0)
        AddHandler LFO2PMD.ValueChanged, AddressOf LFO2PMD_ValueChanged

        'LFO2 AMD
        LFO2AMD = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        LFO2AMD.Value = f1.DumpP(PartNo)(Offset + 77)
        FMLFO2Panel2.Controls.Add(LFO2AMD, 0, 1)
        AddHandler LFO2AMD.ValueChanged, AddressOf LFO2AMD_ValueChanged

        'LFO2 FMD
        LFO2FMD = New CustomKnob(100, 28, 0, 99, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
        LFO2FMD.Value = f1.DumpP(PartNo)(Offset + 78)
        FMLFO2Panel2.Controls.Add(LFO2FMD, 0, 2)
        AddHandler LFO2FMD.ValueChanged, AddressOf LFO2FMD_ValueChanged

        'PMD AMD
        For i = 0 To 7
            'search last position
            Dat(8) = &H49
            ' Each of the 8 operator blocks is found by its own address, 16 * i + PartNo. With
            ' PartNo 2, operator 3 gives 50.
            Dat(9) = 16 * i + PartNo
            Offset = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, Dat, 11, 0)

            ' Offset is reset by each search, so fields 33 and 34 are read from that operator's
            ' block.
            Offset += 11
            'LFO2 PMD
            OpLFO2PMD(i) = New CustomKnob(100, 28, 0, 7, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            OpLFO2PMD(i).Value = f1.DumpP(PartNo)(Offset + 33)
            ' Operator i sits in column 1 + i, because column 0 holds the part-level depth knobs.
            FMLFO2Panel2.Controls.Add(OpLFO2PMD(i), 1 + i, 0)
            AddHandler OpLFO2PMD(i).ValueChanged, AddressOf OpLFO2PMD_ValueChanged
            'LFO2 AMD
            OpLFO2AMD(i) = New CustomKnob(100, 28, 0, 7, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            OpLFO2AMD(i).Value = f1.DumpP(PartNo)(Offset + 34)
            FMLFO2Panel2.Controls.Add(OpLFO2AMD(i), 1 + i, 1)
            AddHandler OpLFO2AMD(i).ValueChanged, AddressOf OpLFO2AMD_ValueChanged
        Next

    End Sub

    Private Sub LFO2Wave_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte

        ' The selected list position is sent as the raw value, the reverse of how DispFMLFO2
        ' loaded it.
        PutData(0) = sender.SelectedIndex
        ' Block &H48 of this part, field 71, one byte. PutData holds three bytes, but the count
        ' limits how many are passed.
        f1.PutSysParam(&H48, PartNo, 71, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 71, PutData, 1)
    End Sub
    Private Sub LFO2Speed_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        PutData(0) = e.Value
        f1.PutSysParam(&H48, PartNo, 72, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 72, PutData, 1)
    End Sub
    Private Sub LFO2DelayTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        PutData(0) = e.Value
        f1.PutSysParam(&H48, PartNo, 74, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 74, PutData, 1)
    End Sub
    Private Sub LFO2Phase_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte

        PutData(0) = sender.SelectedIndex
        f1.PutSysParam(&H48, PartNo, 73, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 73, PutData, 1)
    End Sub
    Private Sub LFO2KeyOnReset_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim PutData(2) As Byte

        PutData(0) = sender.SelectedIndex
        f1.PutSysParam(&H48, PartNo, 75, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 75, PutData, 1)
    End Sub

    Private Sub LFO2PMD_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        PutData(0) = e.Value
        f1.PutSysParam(&H48, PartNo, 76, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 76, PutData, 1)
    End Sub
    Private Sub LFO2AMD_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        PutData(0) = e.Value
        f1.PutSysParam(&H48, PartNo, 77, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 77, PutData, 1)
    End Sub
    Private Sub LFO2FMD_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        PutData(0) = e.Value
        f1.PutSysParam(&H48, PartNo, 78, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 78, PutData, 1)
    End Sub

    Private Sub OpLFO2PMD_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Idx As Integer
        Dim PutData(2) As Byte

        ' The sender's position in OpLFO2PMD gives back the operator number, so the address is
        ' rebuilt exactly as DispFMLFO2 searched it.
        Idx = Array.IndexOf(OpLFO2PMD, sender)
        'For Montage
        PutData(0) = e.Value
        f1.PutSysParam(&H49, 16 * Idx + PartNo, 33, PutData, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * Idx + PartNo, 33, PutData, 1)
    End Sub
    Private Sub OpLFO2AMD_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Idx As Integer
        Dim PutData(2) As Byte

        ' Same lookup as the PMD handler, against the AMD knob array, writing field 34 instead of
        ' 33.
        Idx = Array.IndexOf(OpLFO2AMD, sender)
        'For Montage
        PutData(0) = e.Value
        f1.PutSysParam(&H49, 16 * Idx + PartNo, 34, PutData, 1)
        f1.PutSysParamMem(PartNo, &H49, 16 * Idx + PartNo, 34, PutData, 1)
    End Sub

    Private Sub IsExLFO2On_CheckedChanged(sender As Object, e As EventArgs)
        Dim PutData(2) As Byte

        ' sender is Object, so CheckState is read late-bound. Its enum value is stored as the
        ' byte, the same value DispFMLFO2 assigns back.
        PutData(0) = sender.CheckState
        f1.PutSysParam(&H48, PartNo, 82, PutData, 1)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 82, PutData, 1)
    End Sub
    Private Sub LFO2ExSpeed_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim PutData(2) As Byte

        ' Splits the knob value into high and low 7-bit bytes; for example, 415 gives 3 and 31.
        ' Both are sent as one two-byte write starting at field 83, which DispFMLFO2 reads back
        ' from fields 83 and 84.
        PutData(0) = Int(e.Value / 128)
        PutData(1) = e.Value Mod 128
        f1.PutSysParam(&H48, PartNo, 83, PutData, 2)
        f1.PutSysParamMem(PartNo, &H48, PartNo, 83, PutData, 2)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
