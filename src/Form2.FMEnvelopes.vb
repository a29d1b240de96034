' Event handlers for Form2's FM editing controls turn each knob or combo-box change into one or
' two bytes. They pass those bytes, with a three-byte address, first to f1.PutSysParam and then to
' f1.PutSysParamMem for the current PartNo. Whole-part settings use the high byte &H48 with PartNo
' as the middle byte. Per-operator settings use &H49 with 16 * op + PartNo, where op is the first
' checked FMOpSelect button. FMAEGGraph, FMFEGGraph and FMOpPEGGraph find the matching block in
' f1.DumpP(PartNo) with f1.ByteSearch, read the envelope fields there and draw them into
' FMEGCanvas. Filter and depth handlers write their values without redrawing.
Option Strict On
Imports System.IO.Ports
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    'FM音源のペグ個別編集イベントハンドラの定義
    Private Sub FMPEGAttackTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        ' dt has three elements, but the count argument passes on only the first one, or the first
        ' two for split values. CByte throws OverflowException if the knob value lies outside 0 to
        ' 255, so knobs feeding one-byte parameters must stay in that range.
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' Both calls get the same address, bytes and count, and PutSysParamMem also takes PartNo
        ' first. The redraw comes after both calls, so it reads the dump buffer only once they
        ' have run.
        f1.PutSysParam(&H48, CByte(PartNo), &H40, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H40, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGDecay1Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H41, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H41, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGDecay2Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H42, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H42, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGReleaseTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H43, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H43, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGInitialLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' The level knobs of this group use low bytes &H3B to &H3F and the time knobs use &H40 to
        ' &H43, so the low byte alone tells which field a handler sets.
        f1.PutSysParam(&H48, CByte(PartNo), &H3B, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H3B, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGAttackLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H3C, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H3C, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGDecay1Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H3D, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H3D, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGDecay2Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H3E, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H3E, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGReleaseLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H3F, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H3F, dt, 1)
        FMPEGGraph()
    End Sub
    Private Sub FMPEGDepth_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim dt(2) As Byte
        ' The item's position in the list becomes the stored value, so reordering the list changes
        ' what is written. With nothing selected, SelectedIndex is -1 and CByte throws
        ' OverflowException.
        dt(0) = CByte(sender.SelectedIndex)
        f1.PutSysParam(&H48, CByte(PartNo), &H45, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H45, dt, 1)
    End Sub

    'FM音源のOP PEG編集イベントハンドラの定義
    Private Sub FMOpPEGAttackTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        ' The first checked FMOpSelect button picks the operator. If none is checked, the loop
        ' ends with op = 8, and that value is used in the address and in the redraw.
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' The middle address byte puts the operator in the high nibble and the part in the low
        ' one: op 2 with PartNo 3 gives 16*2+3 = 35 (&H23). CByte throws if the sum exceeds 255.
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &HE, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &HE, dt, 1)
        FMOpPEGGraph(op)
    End Sub
    Private Sub FMOpPEGDecayTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' Low byte &HF is read back by FMOpPEGGraph at offset 15 as dtime, so the address and the
        ' graph offset must change together.
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &HF, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &HF, dt, 1)
        FMOpPEGGraph(op)
    End Sub
    Private Sub FMOpPEGInitialLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' &HC and &HD are read back at offsets 12 and 13 as the initial and attack levels, each
        ' shifted by 50 before plotting.
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &HC, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &HC, dt, 1)
        FMOpPEGGraph(op)
    End Sub
    Private Sub FMOpPEGAttackLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &HD, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &HD, dt, 1)
        FMOpPEGGraph(op)
    End Sub

    'FM音源のFEGイベントハンドラの定義
    Private Sub FMFEGHoldTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' FEG times are one byte each at &H17 to &H1B, and FMFEGGraph reads them at offsets 23 to
        ' 27.
        f1.PutSysParam(&H48, CByte(PartNo), &H17, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H17, dt, 1)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGAttackTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H18, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H18, dt, 1)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGDecay1Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H19, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H19, dt, 1)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGDecay2Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H1A, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H1A, dt, 1)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGReleaseTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H1B, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H1B, dt, 1)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGHoldLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        ' Levels are split into two 7-bit bytes, high first: 300 gives dt(0) = Int(300/128) = 2
        ' and dt(1) = 300 Mod 128 = 44. A negative value makes CByte throw, and so does any value
        ' of 32768 or more.
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        ' Each two-byte level takes two addresses, which is why these low bytes step by two: &H1C,
        ' &H1E, &H20, &H22, &H24. FMFEGGraph rebuilds hi*128+lo-128, so a knob value of 128 sits
        ' on its centre line.
        f1.PutSysParam(&H48, CByte(PartNo), &H1C, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H1C, dt, 2)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGAttackLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H1E, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H1E, dt, 2)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGDecay1Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H20, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H20, dt, 2)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGDecay2Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H22, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H22, dt, 2)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGReleaseLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H24, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H24, dt, 2)
        FMFEGGraph()
    End Sub
    Private Sub FMFEGDepth_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        ' Depth is not drawn by FMFEGGraph, so this handler does not redraw.
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H26, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H26, dt, 1)
    End Sub

    'FM音源のフィルタイベントハンドラの定義
    Private Sub FMFType_SelectedIndexchanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim dt(2) As Byte
        ' The list position is written at &HB, with the same -1 rule as the other combo box.
        dt(0) = CByte(sender.SelectedIndex)
        f1.PutSysParam(&H48, CByte(PartNo), &HB, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &HB, dt, 1)
    End Sub
    Private Sub FMCutoff_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        ' Cutoff uses the same high/low 7-bit split as the FEG levels, written across &HC and &HD.
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &HC, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &HC, dt, 2)
    End Sub
    Private Sub FMHPFCutoff_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H11, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H11, dt, 2)
    End Sub
    Private Sub FMResonance_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        ' Resonance fits in one byte, unlike the cutoff and gain values that use the split.
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &HF, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &HF, dt, 1)
    End Sub
    Private Sub FMFGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        ' Gain at &H15 and distance at &H13 take two bytes each, so the one-byte fields sit at the
        ' odd gaps &HE, &HF and &H10.
        f1.PutSysParam(&H48, CByte(PartNo), &H15, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H15, dt, 2)
    End Sub
    Private Sub FMCutoffVSens_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &HE, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &HE, dt, 1)
    End Sub
    Private Sub FMDistance_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(Int(e.Value / 128))
        dt(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H48, CByte(PartNo), &H13, dt, 2)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H13, dt, 2)
    End Sub
    Private Sub FMResoVSens_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H48, CByte(PartNo), &H10, dt, 1)
        f1.PutSysParamMem(PartNo, &H48, CByte(PartNo), &H10, dt, 1)
    End Sub

    'FM音源のAEGイベントハンドラの定義
    Private Sub FMAEGHoldTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' Hold uses &H18, which FMAEGGraph reads at offset 24 as ctime, the flat lead-in before
        ' the attack.
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H18, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H18, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGAttackTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H14, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H14, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGDecay1Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H15, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H15, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGDecay2Time_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H16, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H16, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGReleaseTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H17, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H17, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGAttackLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        ' The AEG levels use &H10 to &H13 and are read at offsets 16 to 19. They are one byte each
        ' and are plotted unshifted.
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H10, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H10, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGDecay1Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H11, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H11, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGDecay2Level_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H12, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H12, dt, 1)
        FMAEGGraph(op)
    End Sub
    Private Sub FMAEGReleaseLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim op As Integer
        For op = 0 To 7
            If FMOpSelect(op).Checked = True Then Exit For
        Next
        Dim dt(2) As Byte
        dt(0) = CByte(e.Value)
        f1.PutSysParam(&H49, CByte(16 * op + PartNo), &H13, dt, 1)
        f1.PutSysParamMem(PartNo, &H49, CByte(16 * op + PartNo), &H13, dt, 1)
        FMAEGGraph(op)
    End Sub

    'FM音源のAEG編集個別ウィンドウのグラフ更新
    Private Sub FMAEGGraph(ByVal op As Integer)
        ' The 11-byte pattern locates this operator's block in the dump. Bytes 8 and 9 are the
        ' same high and middle address bytes that the handlers write with, and byte 7 is
        ' ProductId.
        Dim SearchCode(10) As Byte
        SearchCode(0) = &HF0
        SearchCode(1) = &H43
        SearchCode(2) = 0
        SearchCode(3) = &H7F
        SearchCode(4) = &H1C
        SearchCode(5) = &HFF
        SearchCode(6) = &HFF
        SearchCode(7) = ProductId
        SearchCode(8) = &H49
        SearchCode(9) = CByte(16 * op + PartNo)
        SearchCode(10) = 0
        Dim ofst As Integer
        ' The result is used as the start of the match. Adding 11 skips the header, so each field
        ' then lies at ofst plus its low address byte: hold &H18 at +24 and attack level &H10 at
        ' +16.
        ofst = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchCode, 11, 0)
        ofst += 11
        Dim ctime, a1time, d1time, d2time, rtime As Integer
        ctime = f1.DumpP(PartNo)(ofst + 24)
        a1time = f1.DumpP(PartNo)(ofst + 20)
        d1time = f1.DumpP(PartNo)(ofst + 21)
        d2time = f1.DumpP(PartNo)(ofst + 22)
        rtime = f1.DumpP(PartNo)(ofst + 23)
        Dim alev, dlev, slev, rlev As Integer
        alev = f1.DumpP(PartNo)(ofst + 16)
        dlev = f1.DumpP(PartNo)(ofst + 17)
        slev = f1.DumpP(PartNo)(ofst + 18)
        rlev = f1.DumpP(PartNo)(ofst + 19)
        'グラフ描画
        Dim bmp As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        ' Dim with two names and As New gives each name its own Pen, so the dot style set on penc
        ' leaves pen1 solid.
        Dim pen1, penc As New Pen(Color.Red, 4)
        penc.DashStyle = Drawing2D.DashStyle.Dot
        Dim pen2 As New Pen(Color.Gray, 2)
        g.Clear(Color.FromArgb(255, 64, 0, 0))
        g.DrawLine(pen2, 10, 10, 10, 190)
        ' The baseline sits at y = 190 because these levels are unsigned. They are drawn one pixel
        ' per unit, so a level above 180 rises past the axis top and one above 190 leaves the
        ' bitmap.
        g.DrawLine(pen2, 10, 190, 390, 190)
        Dim pp(4) As Point
        ' Each time unit is half a pixel: with ctime 20 and a1time 40, pp(1).X = 10 + 20*0.5 = 20
        ' and pp(2).X = 10 + 60*0.5 = 40. Large sums push points past x = 400, where they are
        ' clipped.
        Dim xs As Single = 0.5
        ' The curve starts at the release level, stays flat for the hold time, then climbs to the
        ' attack level.
        pp(0) = New Point(10, 190 - rlev)
        pp(1) = New Point(CInt(10 + ctime * xs), 190 - rlev)
        pp(2) = New Point(CInt(10 + (ctime + a1time) * xs), 190 - alev)
        pp(3) = New Point(CInt(10 + (ctime + a1time + d1time) * xs), 190 - dlev)
        pp(4) = New Point(CInt(10 + (ctime + a1time + d1time + d2time) * xs), 190 - slev)
        ' p4 adds a fixed 80 units (40 pixels) that no parameter sets. This segment is drawn
        ' dotted, and the release then runs from p4 back to the release level.
        Dim p4 As New Point(CInt(10 + (ctime + a1time + d1time + d2time + 80) * xs), 190 - slev)
        Dim p5 As New Point(CInt(10 + (ctime + a1time + d1time + d2time + 80 + rtime) * xs), 190 - rlev)
        g.DrawLines(pen1, pp)
        g.DrawLine(penc, pp(4), p4)
        g.DrawLine(pen1, p4, p5)
        Dim i As Integer
        ' Each vertex gets a small yellow circle, offset by 3 so that it roughly centres on the
        ' point.
        For i = 0 To 4
            g.DrawEllipse(Pens.Yellow, pp(i).X - 3, pp(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, p4.X - 3, p4.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, p5.X - 3, p5.Y - 3, 5, 5)
        ' The previous image is disposed before it is replaced. The new bmp is now held by the
        ' canvas and is not disposed here. All three graphs share FMEGCanvas, so the latest call's
        ' picture replaces the others.
        FMEGCanvas.Image?.Dispose()
        FMEGCanvas.Image = bmp
        ' Graphics and pens are released on every call, since a new set is made for each redraw.
        g.Dispose()
        pen1.Dispose()
        penc.Dispose()
        pen2.Dispose()
    End Sub
    'FM音源のFEGグラフ更新
    Private Sub FMFEGGraph()
        Dim SearchCode(10) As Byte
        SearchCode(0) = &HF0
        SearchCode(1) = &H43
        SearchCode(2) = 0
        SearchCode(3) = &H7F
        SearchCode(4) = &H1C
        SearchCode(5) = &HFF
        SearchCode(6) = &HFF
        SearchCode(7) = ProductId
        SearchCode(8) = &H48
        ' The whole-part block is matched on &H48 and PartNo, the same address the FEG handlers
        ' write to.
        SearchCode(9) = CByte(PartNo)
        SearchCode(10) = 0
        Dim ofst As Integer
        ofst = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchCode, 11, 0)
        ofst += 11
        Dim ctime, a1time, d1time, d2time, rtime As Integer
        ' Times come from offsets 23 to 27, matching low bytes &H17 to &H1B, and ctime is the hold
        ' time.
        ctime = f1.DumpP(PartNo)(ofst + 23)
        a1time = f1.DumpP(PartNo)(ofst + 24)
        d1time = f1.DumpP(PartNo)(ofst + 25)
        d2time = f1.DumpP(PartNo)(ofst + 26)
        rtime = f1.DumpP(PartNo)(ofst + 27)
        Dim clev, alev, dlev, slev, rlev As Integer
        ' Two bytes are rejoined and centred: bytes 2 and 44 give 2*128+44-128 = 172, and bytes 1
        ' and 0 give 0. The result can therefore be negative.
        clev = f1.DumpP(PartNo)(ofst + 28) * 128 + f1.DumpP(PartNo)(ofst + 29) - 128
        alev = f1.DumpP(PartNo)(ofst + 30) * 128 + f1.DumpP(PartNo)(ofst + 31) - 128
        dlev = f1.DumpP(PartNo)(ofst + 32) * 128 + f1.DumpP(PartNo)(ofst + 33) - 128
        slev = f1.DumpP(PartNo)(ofst + 34) * 128 + f1.DumpP(PartNo)(ofst + 35) - 128
        rlev = f1.DumpP(PartNo)(ofst + 36) * 128 + f1.DumpP(PartNo)(ofst + 37) - 128
        'グラフ描画
        Dim bmp As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        Dim pen1, penc As New Pen(Color.Cyan, 4)
        penc.DashStyle = Drawing2D.DashStyle.Dot
        Dim pen2 As New Pen(Color.Gray, 2)
        g.Clear(Color.FromArgb(255, 64, 0, 0))
        g.DrawLine(pen2, 10, 10, 10, 190)
        ' The baseline sits at y = 100, halfway up, so that negative levels plot below it.
        g.DrawLine(pen2, 10, 100, 390, 100)
        Dim pp(4) As Point
        Dim xs As Single = 0.5
        ' Levels are scaled by 0.7: a level of 100 plots at y = 30, and -100 plots at y = 170.
        Dim ys As Single = 0.7
        ' Unlike the AEG curve, this curve starts at the hold level clev rather than the release
        ' level.
        pp(0) = New Point(10, CInt(100 - clev * ys))
        pp(1) = New Point(CInt(10 + ctime * xs), CInt(100 - clev * ys))
        pp(2) = New Point(CInt(10 + (ctime + a1time) * xs), CInt(100 - alev * ys))
        pp(3) = New Point(CInt(10 + (ctime + a1time + d1time) * xs), CInt(100 - dlev * ys))
        pp(4) = New Point(CInt(10 + (ctime + a1time + d1time + d2time) * xs), CInt(100 - slev * ys))
        Dim p4 As New Point(CInt(10 + (ctime + a1time + d1time + d2time + 80) * xs), CInt(100 - slev * ys))
        Dim p5 As New Point(CInt(10 + (ctime + a1time + d1time + d2time + 80 + rtime) * xs), CInt(100 - rlev * ys))
        g.DrawLines(pen1, pp)
        g.DrawLine(penc, pp(4), p4)
        g.DrawLine(pen1, p4, p5)
        Dim i As Integer
        For i = 0 To 4
            g.DrawEllipse(Pens.Yellow, pp(i).X - 3, pp(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, p4.X - 3, p4.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, p5.X - 3, p5.Y - 3, 5, 5)
        FMEGCanvas.Image?.Dispose()
        FMEGCanvas.Image = bmp
        g.Dispose()
        pen1.Dispose()
        penc.Dispose()
        pen2.Dispose()
    End Sub
    'FM音源のOP PEGグラフ更新
    Private Sub FMOpPEGGraph(ByVal op As Integer)
        Dim SearchCode(10) As Byte
        SearchCode(0) = &HF0
        SearchCode(1) = &H43
        SearchCode(2) = 0
        SearchCode(3) = &H7F
        SearchCode(4) = &H1C
        SearchCode(5) = &HFF
        SearchCode(6) = &HFF
        SearchCode(7) = ProductId
        SearchCode(8) = &H49
        SearchCode(9) = CByte(16 * op + PartNo)
        SearchCode(10) = 0
        Dim ofst As Integer
        ofst = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchCode, 11, 0)
        ofst += 11
        Dim ctime, dtime As Integer
        ' Offsets 14 and 15 are low bytes &HE and &HF. ctime is the attack time and dtime is the
        ' decay time.
        ctime = f1.DumpP(PartNo)(ofst + 14)
        dtime = f1.DumpP(PartNo)(ofst + 15)
        Dim clev, dlev As Integer
        ' Raw bytes are shifted so that 50 lies on the centre line: raw 0 becomes -50 and plots at
        ' y = 100 + 35 = 135, and raw 100 plots at y = 65.
        clev = f1.DumpP(PartNo)(ofst + 12) - 50
        dlev = f1.DumpP(PartNo)(ofst + 13) - 50
        'グラフ描画
        Dim bmp As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        Dim pen1, penc As New Pen(Color.LightGreen, 4)
        penc.DashStyle = Drawing2D.DashStyle.Dot
        Dim pen2 As New Pen(Color.Gray, 2)
        g.Clear(Color.FromArgb(255, 64, 0, 0))
        g.DrawLine(pen2, 10, 10, 10, 190)
        g.DrawLine(pen2, 10, 100, 390, 100)
        ' This graph has only three points: the initial level at x = 10, the attack level after
        ' ctime, and a return to the centre line after dtime.
        Dim pp(2) As Point
        Dim xs As Single = 0.5
        Dim ys As Single = 0.7
        pp(0) = New Point(10, CInt(100 - clev * ys))
        pp(1) = New Point(CInt(10 + ctime * xs), CInt(100 - dlev * ys))
        ' The last point is pinned to y = 100 rather than to a stored level.
        pp(2) = New Point(CInt(10 + (ctime + dtime) * xs), 100)
        g.DrawLines(pen1, pp)
        Dim i As Integer
        For i = 0 To 2
            g.DrawEllipse(Pens.Yellow, pp(i).X - 3, pp(i).Y - 3, 5, 5)
        Next
        ' The image is replaced the same way as in the other graphs, with the old bitmap disposed
        ' first.
        FMEGCanvas.Image?.Dispose()
        FMEGCanvas.Image = bmp
        g.Dispose()
        pen1.Dispose()
        penc.Dispose()
        pen2.Dispose()
    End Sub

End Class
