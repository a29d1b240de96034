' Handles the envelope and filter knobs of the element editor: each handler finds the first
' checked ElSelect box, packs the control value into one or two bytes, and passes it to
' PutSysParam and PutSysParamMem with an address built from the element index and PartNo. The
' envelope handlers then redraw their curve through AEGGraph, FEGGraph or PEGGraph. Each graph
' method searches the byte buffer f1.DumpP(PartNo) for an 11-byte header that carries the same
' first argument and address the handlers send, reads stage times and levels at fixed offsets
' after it, and paints a 400 by 200 bitmap into EGCanvas. The parameter numbers the handlers send
' equal the offsets the graph methods read, so the two must be changed together. All three graphs
' share EGCanvas, so the curve shown is the one whose knob was turned last.
Imports System.Drawing.Drawing2D

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the PEG hold time knob changes: stores the knob value as one byte as parameter 81,
    ''' with first argument 65, for the selected element, then redraws the PEG curve, whose first
    ''' time segment PEGGraph reads from offset 81.
    ''' </summary>
    Private Sub PEGHoldTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        ' Three bytes are allocated, but only d(0), or d(0) and d(1) for two-byte values, are
        ' filled; the last argument of each put call gives how many are passed.
        Dim d(2) As Byte
        ' Picks the first checked ElSelect box, so with several checked the lowest index wins; if
        ' none is checked the loop finishes and leaves c at 8.
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        ' The conversion to Byte throws OverflowException for a knob value outside 0 to 255.
        d(0) = e.Value
        ' The address steps the element index by 16 and adds PartNo, e.g. element 2 with PartNo 3
        ' gives 35; both calls get identical values, the second with PartNo in front.
        f1.PutSysParam(65, 16 * c + PartNo, 81, d, 1)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 81, d, 1)                         ' パラメータメモリ更新
        ' Redraws with the same element index c, so the picture follows the element that was just
        ' edited.
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 82 is the second time segment in PEGGraph; the steps are otherwise those of the
    ''' hold time handler.
    ''' </summary>
    Private Sub PEGAttackTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 82, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 82, d, 1)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 83, read by PEGGraph as the third time segment.
    ''' </summary>
    Private Sub PEGDecay1Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 83, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 83, d, 1)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 84, the fourth time segment, which leads into the fixed dotted stretch in
    ''' PEGGraph.
    ''' </summary>
    Private Sub PEGDecay2Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 84, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 84, d, 1)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 85 is the last segment PEGGraph draws, the one after the dotted stretch.
    ''' </summary>
    Private Sub PEGReleaseTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 85, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 85, d, 1)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Level handlers send two bytes, so their parameter numbers advance by 2: hold level uses 86
    ''' and 87, attack level 88 and 89, and so on up to 94 and 95.
    ''' </summary>
    Private Sub PEGHoldLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        ' Splits the value into two 7-bit data bytes, high first: 300 gives 2 and 44. Values from
        ' 0 to 16383 keep both bytes below 128, and a negative value makes the conversion to Byte throw.
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(65, 16 * c + PartNo, 86, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 86, d, 2)                         ' パラメータメモリ更新
        ' PEGGraph decodes the pair as high * 128 + low - 128, so knob value v is plotted as v -
        ' 128: 300 goes out as 2 and 44 and is drawn as level 172.
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 88, plotted by PEGGraph at the end of the second time segment.
    ''' </summary>
    Private Sub PEGAttackLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(65, 16 * c + PartNo, 88, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 88, d, 2)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 90, the level reached at the end of the third time segment.
    ''' </summary>
    Private Sub PEGDecay1Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(65, 16 * c + PartNo, 90, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 90, d, 2)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 92 sets the level at both ends of the dotted stretch in PEGGraph.
    ''' </summary>
    Private Sub PEGDecay2Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(65, 16 * c + PartNo, 92, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 92, d, 2)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 94 is the level the final segment ends at.
    ''' </summary>
    Private Sub PEGReleaseLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(65, 16 * c + PartNo, 94, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 94, d, 2)                         ' パラメータメモリ更新
        PEGGraph(c)
    End Sub

    ''' <summary>
    ''' Sends parameter 96 as one byte but does not redraw, since PEGGraph reads nothing past offset
    ''' 95.
    ''' </summary>
    Private Sub PEGDepth_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 96, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 96, d, 1)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' The FEG handlers follow the PEG pattern with first argument 66 and parameters 14 to 18 for
    ''' times, which FEGGraph reads at the same offsets after a header whose byte 8 is &amp;H42.
    ''' </summary>
    Private Sub FEGHoldTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 14, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 14, d, 1)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 15, drawn by FEGGraph as the segment from the hold level to the attack level.
    ''' </summary>
    Private Sub FEGAttackTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 15, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 15, d, 1)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 16, the segment ending at the level from parameter 23.
    ''' </summary>
    Private Sub FEGDecay1Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 16, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 16, d, 1)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 17, the segment ending at the level from parameter 25.
    ''' </summary>
    Private Sub FEGDecay2Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 17, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 17, d, 1)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 18, the closing segment after the dotted stretch.
    ''' </summary>
    Private Sub FEGReleaseTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 18, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 18, d, 1)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Two-byte levels at 19, 21, 23, 25 and 27 each occupy the parameter number and the next one,
    ''' which FEGGraph reads as high and low byte.
    ''' </summary>
    Private Sub FEGHoldLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 19, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 19, d, 2)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 21, the level at the end of the attack segment.
    ''' </summary>
    Private Sub FEGAttackLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 21, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 21, d, 2)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 23, decoded by FEGGraph into d1Level.
    ''' </summary>
    Private Sub FEGDecay1Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 23, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 23, d, 2)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 25 fixes the height of the dotted stretch in FEGGraph.
    ''' </summary>
    Private Sub FEGDecay2Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 25, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 25, d, 2)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 27 is the end level of the last segment; unlike AEGGraph, FEGGraph does not force
    ''' the curve back to its axis.
    ''' </summary>
    Private Sub FEGReleaseLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 27, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 27, d, 2)                         ' パラメータメモリ更新
        FEGGraph(c)
    End Sub

    ''' <summary>
    ''' Depth goes out as one byte at parameter 29, outside the offsets FEGGraph reads, so the
    ''' picture is left as it is.
    ''' </summary>
    Private Sub AWMEditFEGDepth_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 29, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 29, d, 1)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Sends the combo box index as parameter 0 with first argument 66; no curve is redrawn.
    ''' </summary>
    Private Sub FType_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        ' SelectedIndex is -1 when nothing is selected, and -1 does not convert to a Byte.
        d(0) = sender.SelectedIndex
        f1.PutSysParam(66, 16 * c + PartNo, 0, d, 1)
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 0, d, 1)
    End Sub

    ''' <summary>
    ''' Cutoff goes out as two bytes at parameter 1, split into high and low 7-bit parts like the
    ''' level knobs; no graph reads it.
    ''' </summary>
    Private Sub Cutoff_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 1, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 1, d, 2)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 7, two bytes, no redraw.
    ''' </summary>
    Private Sub HPFCutoff_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 7, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 7, d, 2)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 5, one byte, with no redraw.
    ''' </summary>
    Private Sub Resonance_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 5, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 5, d, 1)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 12, sent as two bytes.
    ''' </summary>
    Private Sub FGain_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 12, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 12, d, 2)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 3, one byte.
    ''' </summary>
    Private Sub CutoffVSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 3, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 3, d, 1)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 10 as a two-byte value.
    ''' </summary>
    Private Sub Distance_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = Int(e.Value / 128)
        d(1) = e.Value Mod 128
        f1.PutSysParam(66, 16 * c + PartNo, 10, d, 2)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 10, d, 2)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' Parameter 6, one byte.
    ''' </summary>
    Private Sub ResoVSens_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(66, 16 * c + PartNo, 6, d, 1)                                    ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 66, 16 * c + PartNo, 6, d, 1)                         ' パラメータメモリ更新
    End Sub

    ''' <summary>
    ''' AEG handlers send one byte each with first argument 65, the same number the PEG handlers
    ''' use; AEGGraph reads parameters 45 to 53 from the same header block PEGGraph searches for.
    ''' </summary>
    Private Sub AEGAttackTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 45, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 45, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 46, the second time segment in AEGGraph.
    ''' </summary>
    Private Sub AEGDecay1Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 46, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 46, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 47, the third time segment, which leads into the dotted stretch.
    ''' </summary>
    Private Sub AEGDecay2Time_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 47, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 47, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 49 is the release segment, which AEGGraph always ends at the baseline; AEGGraph
    ''' skips offset 48.
    ''' </summary>
    Private Sub AEGReleaseTime_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 49, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 49, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 50 is the starting height of the curve at the left axis.
    ''' </summary>
    Private Sub AEGInitialLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 50, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 50, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 51, reached at the end of the first time segment.
    ''' </summary>
    Private Sub AEGAttackLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 51, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 51, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 52, reached at the end of the second time segment.
    ''' </summary>
    Private Sub AEGDecay1Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 52, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 52, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Parameter 53 sets the height of the dotted stretch.
    ''' </summary>
    Private Sub AEGDecay2Level_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim c As Integer
        Dim d(2) As Byte
        For c = 0 To 7
            If ElSelect(c).Checked = True Then Exit For
        Next
        d(0) = e.Value
        f1.PutSysParam(65, 16 * c + PartNo, 53, d, 1)                                   ' パラメータメモリ更新
        f1.PutSysParamMem(PartNo, 65, 16 * c + PartNo, 53, d, 1)                         ' パラメータメモリ更新
        AEGGraph(c)
    End Sub

    ''' <summary>
    ''' Draws the AEG curve of element el: finds the element's block in f1.DumpP(PartNo), reads four
    ''' times and four one-byte levels, and paints them over a baseline where level 0 sits at the
    ''' bottom.
    ''' </summary>
    Private Sub AEGGraph(el As Integer)
        Dim MsgB(10) As Byte

        ' Search pattern of 11 bytes; only byte 7, taken from ProductId, and bytes 8 and 9 vary
        ' between calls.
        MsgB(0) = &HF0
        MsgB(1) = &H43
        MsgB(2) = &H0
        MsgB(3) = &H7F
        MsgB(4) = &H1C
        MsgB(5) = &HFF
        MsgB(6) = &HFF
        MsgB(7) = ProductId
        MsgB(8) = &H41
        MsgB(9) = &H0
        MsgB(10) = &H0

        ' Byte 8 repeats the handlers' first argument, &H41 being 65, and byte 9 the address 16 *
        ' el + PartNo, so the match is the block the AEG handlers write to.
        MsgB(8) = &H41
        MsgB(9) = 16 * el + PartNo

        ' The search is limited to RecvLenP bytes; adding the 11 header bytes makes Pos the base
        ' from which parameter numbers become offsets.
        Dim Pos As Integer = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, MsgB, 11, 0)
        Pos += 11
        ' Offsets 45, 46, 47 and 49 equal the parameter numbers of the attack, decay 1, decay 2
        ' and release time handlers.
        Dim Atime As Integer = f1.DumpP(PartNo)(Pos + 45)
        Dim d1Time As Integer = f1.DumpP(PartNo)(Pos + 46)
        Dim d2Time As Integer = f1.DumpP(PartNo)(Pos + 47)
        Dim Rtime As Integer = f1.DumpP(PartNo)(Pos + 49)

        ' Levels are single bytes used as they are, unlike the two-byte signed levels in FEGGraph
        ' and PEGGraph.
        Dim Level As Integer = f1.DumpP(PartNo)(Pos + 50)
        Dim ALevel As Integer = f1.DumpP(PartNo)(Pos + 51)
        Dim d1Level As Integer = f1.DumpP(PartNo)(Pos + 52)
        Dim d2Level As Integer = f1.DumpP(PartNo)(Pos + 53)

        Dim img1 As New Bitmap(400, 200)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img1)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

        Dim mainPen = New Pen(Color.Red, 4)
        Dim DashPen = New Pen(Color.Red, 4) With {.DashStyle = Drawing2D.DashStyle.Dot}
        Dim GridPen = New Pen(Color.Gray, 2)

        ' A new Bitmap starts transparent, so clearing fills the whole image with the dark red
        ' background.
        g.Clear(Color.FromArgb(255, 64, 0, 0))

        ' Vertical axis at x = 10 from y 10 to 190; the baseline at y = 190 is where level 0 is
        ' drawn.
        g.DrawLine(GridPen, 10, 10, 10, 190)
        g.DrawLine(GridPen, 10, 190, 390, 190)

        Dim p(3) As Point
        ' Half a pixel per time unit; odd sums give .5 positions that the implicit conversion to
        ' Integer rounds to even, e.g. time 45 gives 32.5 and x 32, time 47 gives 33.5 and x 34.
        Const TS As Single = 0.5

        ' Each level is subtracted from 190, so level 100 is drawn at y 90; the first point sits
        ' on the axis at the initial level.
        p(0) = New Point(10, 190 - Level)
        p(1) = New Point(10 + Atime * TS, 190 - ALevel)
        ' X coordinates are running sums of the times, so each stage starts where the previous one
        ' ended.
        p(2) = New Point(10 + (Atime + d1Time) * TS, 190 - d1Level)
        p(3) = New Point(10 + (Atime + d1Time + d2Time) * TS, 190 - d2Level)

        ' The dotted stretch has a fixed width of 5 * 16 = 80 time units, 40 pixels, and is not
        ' read from the buffer.
        Dim p1 As Point = New Point(10 + (Atime + d1Time + d2Time + 5 * 16) * TS, 190 - d2Level)
        ' Release always ends on the baseline, y 190, whatever the levels are.
        Dim p2 As Point = New Point(10 + (Atime + d1Time + d2Time + 5 * 16 + Rtime) * TS, 190)

        ' DrawLines joins the four points as three solid segments.
        g.DrawLines(mainPen, p)
        g.DrawLine(DashPen, p(3), p1)
        g.DrawLine(mainPen, p1, p2)

        ' Yellow 5 by 5 markers drawn from X - 3 and Y - 3 sit roughly centred on each point.
        For i = 0 To 3
            g.DrawEllipse(Pens.Yellow, p(i).X - 3, p(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, p1.X - 3, p1.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, p2.X - 3, p2.Y - 3, 5, 5)

        ' The previous canvas image is disposed before it is replaced; img1 stays with the canvas
        ' and is not disposed here, while the Graphics and pens are.
        EGCanvas.Image?.Dispose()
        EGCanvas.Image = img1
        g.Dispose()
        mainPen.Dispose()
        DashPen.Dispose()
        GridPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the FEG curve of element el on an axis through the middle of the bitmap, since its
    ''' levels are signed after decoding.
    ''' </summary>
    Private Sub FEGGraph(el As Integer)
        Dim MsgB(10) As Byte

        MsgB(0) = &HF0
        MsgB(1) = &H43
        MsgB(2) = &H0
        MsgB(3) = &H7F
        MsgB(4) = &H1C
        MsgB(5) = &HFF
        MsgB(6) = &HFF
        MsgB(7) = ProductId
        MsgB(8) = &H41
        MsgB(9) = &H0
        MsgB(10) = &H0

        ' Byte 8 becomes &H42, which is 66, the first argument the FEG handlers pass, so a
        ' different block is found than for AEG and PEG.
        MsgB(8) = &H42
        MsgB(9) = 16 * el + PartNo

        Dim Pos As Integer = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, MsgB, 11, 0)
        Pos += 11
        ' Offsets 14 to 18 are written in order by the hold, attack, decay 1, decay 2 and release
        ' time handlers, so Atime holds the hold time and each later name is one stage behind.
        Dim Atime As Integer = f1.DumpP(PartNo)(Pos + 14)
        Dim d1Time As Integer = f1.DumpP(PartNo)(Pos + 15)
        Dim d2Time As Integer = f1.DumpP(PartNo)(Pos + 16)
        Dim Rtime As Integer = f1.DumpP(PartNo)(Pos + 17)
        Dim etime As Integer = f1.DumpP(PartNo)(Pos + 18)

        ' Each level is two bytes read as high * 128 + low - 128; bytes 1 and 44 give 172 - 128 =
        ' 44.
        Dim Level As Integer = f1.DumpP(PartNo)(Pos + 19) * 128 + f1.DumpP(PartNo)(Pos + 20) - 128
        Dim ALevel As Integer = f1.DumpP(PartNo)(Pos + 21) * 128 + f1.DumpP(PartNo)(Pos + 22) - 128
        Dim d1Level As Integer = f1.DumpP(PartNo)(Pos + 23) * 128 + f1.DumpP(PartNo)(Pos + 24) - 128
        Dim d2Level As Integer = f1.DumpP(PartNo)(Pos + 25) * 128 + f1.DumpP(PartNo)(Pos + 26) - 128
        Dim rLevel As Integer = f1.DumpP(PartNo)(Pos + 27) * 128 + f1.DumpP(PartNo)(Pos + 28) - 128

        Dim img1 As New Bitmap(400, 200)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img1)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

        Dim mainPen = New Pen(Color.Cyan, 4)
        Dim DashPen = New Pen(Color.Cyan, 4) With {.DashStyle = Drawing2D.DashStyle.Dot}
        Dim GridPen = New Pen(Color.Gray, 2)

        g.Clear(Color.FromArgb(255, 64, 0, 0))

        g.DrawLine(GridPen, 10, 10, 10, 190)
        ' Horizontal axis at y = 100, so negative levels fall below it.
        g.DrawLine(GridPen, 10, 100, 390, 100)

        Dim p(4) As Point
        Const TS As Single = 0.5
        ' 0.7 pixel per level unit: level 128 lands at 100 - 89.6 = 10.4, rounded to 10, and -128
        ' at 189.6, rounded to 190, the two ends of the vertical axis; level 44 lands at 69.
        Const Ls As Single = 0.7

        ' p(0) and p(1) share the level from offset 19, so the first segment is flat for the time
        ' at offset 14.
        p(0) = New Point(10, 100 - Level * Ls)
        p(1) = New Point(10 + Atime * TS, 100 - Level * Ls)
        p(2) = New Point(10 + (Atime + d1Time) * TS, 100 - ALevel * Ls)
        p(3) = New Point(10 + (Atime + d1Time + d2Time) * TS, 100 - d1Level * Ls)
        ' p(4) closes the last timed stage at the level from offset 25, which the dotted stretch
        ' keeps.
        p(4) = New Point(10 + (Atime + d1Time + d2Time + Rtime) * TS, 100 - d2Level * Ls)

        Dim p1 As Point = New Point(10 + (Atime + d1Time + d2Time + Rtime + 5 * 16) * TS, 100 - d2Level * Ls)
        ' The last segment spans the time at offset 18 and ends at the level from offset 27.
        Dim p2 As Point = New Point(10 + (Atime + d1Time + d2Time + Rtime + 5 * 16 + etime) * TS, 100 - rLevel * Ls)

        ' Five points give four solid segments.
        g.DrawLines(mainPen, p)
        g.DrawLine(DashPen, p(4), p1)
        g.DrawLine(mainPen, p1, p2)

        For i = 0 To 4
            g.DrawEllipse(Pens.Yellow, p(i).X - 3, p(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, p1.X - 3, p1.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, p2.X - 3, p2.Y - 3, 5, 5)

        ' Same image handover as AEGGraph: the old image is disposed and the new bitmap stays with
        ' EGCanvas.
        EGCanvas.Image?.Dispose()
        EGCanvas.Image = img1

        g.Dispose()
        mainPen.Dispose()
        DashPen.Dispose()
        GridPen.Dispose()

    End Sub

    '---------------------------------------------------PEG---------------------------------------------------------

    Private Sub PEGGraph(ByVal el As Integer)
        '-----------------------------------------------------------------------------------------------------------------------エンベロープ表示
        Dim sd As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}
        ' The header equals the one AEGGraph builds, so both methods read the same block, AEG at
        ' offsets 45 to 53 and PEG at 81 to 95.
        sd(8) = &H41
        sd(9) = 16 * el + PartNo
        Dim adr As Integer
        adr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
        adr += 11

        ' Offsets 81 to 85 match the hold, attack, decay 1, decay 2 and release time handlers in
        ' that order.
        Dim rate1 As Integer = f1.DumpP(PartNo)(adr + 81)                       'Peg各数値の取得
        Dim rate2 As Integer = f1.DumpP(PartNo)(adr + 82)
        Dim rate3 As Integer = f1.DumpP(PartNo)(adr + 83)
        Dim rate4 As Integer = f1.DumpP(PartNo)(adr + 84)
        Dim rate5 As Integer = f1.DumpP(PartNo)(adr + 85)
        ' Levels use the same two-byte, minus-128 decoding as FEGGraph, at the pairs starting at
        ' 86, 88, 90, 92 and 94.
        Dim lev1 As Integer = f1.DumpP(PartNo)(adr + 86) * 128 + f1.DumpP(PartNo)(adr + 87) - 128
        Dim lev2 As Integer = f1.DumpP(PartNo)(adr + 88) * 128 + f1.DumpP(PartNo)(adr + 89) - 128
        Dim lev3 As Integer = f1.DumpP(PartNo)(adr + 90) * 128 + f1.DumpP(PartNo)(adr + 91) - 128
        Dim lev4 As Integer = f1.DumpP(PartNo)(adr + 92) * 128 + f1.DumpP(PartNo)(adr + 93) - 128
        Dim lev5 As Integer = f1.DumpP(PartNo)(adr + 94) * 128 + f1.DumpP(PartNo)(adr + 95) - 128
        Dim bmp As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.PixelOffsetMode = PixelOffsetMode.HighQuality
        Dim p As New Pen(Color.LightGreen, 4)
        Dim cp As New Pen(Color.LightGreen, 4)
        cp.DashStyle = Drawing2D.DashStyle.Dot
        Dim pa As New Pen(Color.Gray, 2)
        g.Clear(Color.FromArgb(255, 64, 0, 0))      '全体の背景色
        g.DrawLine(pa, 10, 10, 10, 190)             'y軸
        g.DrawLine(pa, 10, 100, 390, 100)            'x軸
        Dim pnt(4) As Point                         '通常表示
        ' These scale factors match TS and Ls in FEGGraph, so both curves share one layout on the
        ' same canvas.
        Dim rx As Single = 0.5
        Dim ry As Single = 0.7
        pnt(0) = New Point(10, 100 - lev1 * ry)
        ' The first segment is flat at lev1 for rate1 time units, e.g. rate1 60 ends at x 40.
        pnt(1) = New Point(10 + rate1 * rx, 100 - lev1 * ry)
        pnt(2) = New Point(10 + (rate1 + rate2) * rx, 100 - lev2 * ry)
        pnt(3) = New Point(10 + (rate1 + rate2 + rate3) * rx, 100 - lev3 * ry)
        pnt(4) = New Point(10 + (rate1 + rate2 + rate3 + rate4) * rx, 100 - lev4 * ry)
        ' 80 time units of dotted line at lev4, the same fixed stretch as in the other two graphs.
        Dim pnt1 As New Point(10 + (rate1 + rate2 + rate3 + rate4 + 80) * rx, 100 - lev4 * ry)
        ' The final segment runs rate5 units and ends at lev5.
        Dim pnt2 As New Point(10 + (rate1 + rate2 + rate3 + rate4 + 80 + rate5) * rx, 100 - lev5 * ry)
        g.DrawLines(p, pnt)
        g.DrawLine(cp, pnt(4), pnt1)
        g.DrawLine(p, pnt1, pnt2)
        ' Markers for the five solid-line points, followed by the two points after the dotted
        ' stretch.
        For i As Integer = 0 To 4
            g.DrawEllipse(Pens.Yellow, pnt(i).X - 3, pnt(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, pnt1.X - 3, pnt1.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, pnt2.X - 3, pnt2.Y - 3, 5, 5)
        ' Replaces and disposes the earlier image the same way as the other two graphs.
        EGCanvas.Image?.Dispose()
        EGCanvas.Image = bmp
        g.Dispose()
        p.Dispose()
        cp.Dispose()
        pa.Dispose()
    End Sub
End Class
