' Turns edits on the form's knobs, range bars, combo boxes and check box into one- or two-byte
' parameter writes. Every handler copies the control's value into the small Byte buffer g. It then
' calls f1.PutSysParam and then f1.PutSysParamMem with the same address, offset, buffer and byte
' count; the second call also takes a part index first. The form-level PartNo picks the target.
' With -1 a handler uses the &H30 block, at address 78 or at &H40 for the envelope and filter
' knobs; any other value selects the &H31 block addressed by PartNo itself. Handlers with no -1
' branch always write to the &H31 block.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "control events"

    ''' <summary>
    ''' The first of the knob handlers that write either the system block or the current part. With
    ''' PartNo -1 the value goes to offset 1 under address 78 and the Mem call gets -1 as its part
    ''' index. Otherwise it goes to offset 36 under PartNo, which is also the Mem call's part index.
    ''' </summary>
    Private Sub Volume_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        ' g(2) gives indices 0 to 2. Handlers fill g(0), and also g(1) for two-byte values, and
        ' pass the number of filled bytes as the last argument.
        Dim g(2) As Byte

        ' Assigning the knob value to a Byte is a narrowing conversion, so it must lie in 0 to 255
        ' or VB raises an OverflowException.
        g(0) = e.Value
        If PartNo = -1 Then
            ' system parameter
            f1.PutSysParam(&H30, 78, 1, g, 1)
            ' In every handler PutSysParam comes before PutSysParamMem, and the Mem call repeats
            ' the same arguments behind a leading part index.
            f1.PutSysParamMem(-1, &H30, 78, 1, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 36, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 36, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' Same shape as volume. The offsets pair up per knob: volume 1 and 36, pan 2 and 37, reverb
    ''' send 3 and 41, variation send 4 and 42, dry level 7 and 44.
    ''' </summary>
    Private Sub Pan_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            ' system parameter
            f1.PutSysParam(&H30, 78, 2, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 2, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 37, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 37, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' System offset 7 and part offset 44; the part offset is not a fixed distance from the system
    ''' one across these mix knobs.
    ''' </summary>
    Private Sub DryLevel_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            ' system parameter
            f1.PutSysParam(&H30, 78, 7, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 7, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 44, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 44, g, 1)
        End If
    End Sub

    Private Sub VarSend_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            ' system parameter
            f1.PutSysParam(&H30, 78, 4, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 4, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 42, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 42, g, 1)
        End If
    End Sub

    Private Sub RevSend_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            ' system parameter
            f1.PutSysParam(&H30, 78, 3, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 3, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 41, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 41, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' Only the low end, Value1, is written, at part offset 28. The high end has its own handler at
    ''' offset 29, so moving one thumb sends one byte. With no system branch, PartNo must hold a
    ''' part index whenever this fires.
    ''' </summary>
    Private Sub VeloLimit_ValueLowChanged(ByVal sender As RangeBar, ByVal e As RangeBarEventArgs)
        Dim g(2) As Byte
        g(0) = e.Value1
        f1.PutSysParam(&H31, PartNo, 28, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 28, g, 1)
    End Sub

    Private Sub VeloLimit_ValueHighChanged(ByVal sender As RangeBar, ByVal e As RangeBarEventArgs)
        Dim g(2) As Byte
        g(0) = e.Value2
        f1.PutSysParam(&H31, PartNo, 29, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 29, g, 1)
    End Sub

    ''' <summary>
    ''' Note range follows the velocity pattern: low end Value1 at offset 30, high end Value2 at
    ''' offset 31.
    ''' </summary>
    Private Sub NoteLimit_ValueLowChanged(ByVal sender As RangeBar, ByVal e As RangeBarEventArgs)
        Dim g(2) As Byte
        g(0) = e.Value1
        f1.PutSysParam(&H31, PartNo, 30, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 30, g, 1)
    End Sub

    Private Sub NoteLimit_ValueHighChanged(ByVal sender As RangeBar, ByVal e As RangeBarEventArgs)
        Dim g(2) As Byte
        g(0) = e.Value2
        f1.PutSysParam(&H31, PartNo, 31, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 31, g, 1)
    End Sub

    ''' <summary>
    ''' The frequency is sent as two 7-bit pieces with a byte count of 2 at part offset 83; the
    ''' matching gain handler uses 85, two places on.
    ''' </summary>
    Private Sub LowFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        ' Int floors the quotient to give the upper part. For 1000, 1000 / 128 is 7.8125, so g(0)
        ' = 7 and 1000 Mod 128 gives g(1) = 104; 7 * 128 + 104 rebuilds 1000. g(0) must still fit
        ' a Byte, so the value must stay below 32768.
        g(0) = Int(e.Value / 128)
        ' For a non-negative value the remainder is always 0 to 127.
        g(1) = e.Value Mod 128
        f1.PutSysParam(&H31, PartNo, 83, g, 2)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 83, g, 2)
    End Sub

    Private Sub LowGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        f1.PutSysParam(&H31, PartNo, 85, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 85, g, 1)
    End Sub

    ''' <summary>
    ''' Mid band uses the same two-byte split at offset 87, with gain at 89 and Q at 90.
    ''' </summary>
    Private Sub MidFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = Int(e.Value / 128)
        g(1) = e.Value Mod 128
        f1.PutSysParam(&H31, PartNo, 87, g, 2)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 87, g, 2)
    End Sub

    Private Sub MidGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        f1.PutSysParam(&H31, PartNo, 89, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 89, g, 1)
    End Sub

    Private Sub MidQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        f1.PutSysParam(&H31, PartNo, 90, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 90, g, 1)
    End Sub

    ''' <summary>
    ''' High band: frequency at 91 as two bytes, gain at 93.
    ''' </summary>
    Private Sub HighFreq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = Int(e.Value / 128)
        g(1) = e.Value Mod 128
        f1.PutSysParam(&H31, PartNo, 91, g, 2)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 91, g, 2)
    End Sub

    Private Sub HighGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        f1.PutSysParam(&H31, PartNo, 93, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 93, g, 1)
    End Sub

    ''' <summary>
    ''' The list position is sent unchanged as the type code, so the combo box item order must match
    ''' the codes for offset 11 (system) or 95 (part). SelectedIndex is -1 when nothing is selected,
    ''' which a Byte cannot hold, so an item must be selected when this fires.
    ''' </summary>
    Private Sub EQ1Type_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        If PartNo = -1 Then
            f1.PutSysParam(&H30, 78, 11, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 11, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 95, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 95, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' Combines the two-byte split with the system/part branch: system offset 12, part offset 96. A
    ''' value of 300 is sent as g(0) = 2 and g(1) = 44.
    ''' </summary>
    Private Sub EQ1Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte
        g(0) = Int(e.Value / 128)
        g(1) = e.Value Mod 128
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 12, g, 2)
            f1.PutSysParamMem(-1, &H30, 78, 12, g, 2)
        Else
            f1.PutSysParam(&H31, PartNo, 96, g, 2)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 96, g, 2)
        End If
    End Sub

    ''' <summary>
    ''' System 14 and part 98. Across both EQ sections each part offset is the system offset plus 84
    ''' (11 and 95, 16 and 100, 21 and 105).
    ''' </summary>
    Private Sub EQ1Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte
        g(0) = e.Value
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 14, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 14, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 98, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 98, g, 1)
        End If
    End Sub

    Private Sub EQ1Q_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 15, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 15, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 99, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 99, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' The second EQ section starts here: type at system 16 or part 100, under the same
    ''' selected-item precondition as the first section's type.
    ''' </summary>
    Private Sub EQ2Type_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 16, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 16, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 100, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 100, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' Two-byte frequency like EQ1: system offset 17, part offset 101, byte count 2.
    ''' </summary>
    Private Sub EQ2Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = Int(e.Value / 128)
        g(1) = e.Value Mod 128
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 17, g, 2)
            f1.PutSysParamMem(-1, &H30, 78, 17, g, 2)
        Else
            f1.PutSysParam(&H31, PartNo, 101, g, 2)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 101, g, 2)
        End If
    End Sub

    Private Sub EQ2Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 19, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 19, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 103, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 103, g, 1)
        End If
    End Sub

    Private Sub EQ2Q_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 20, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 20, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 104, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 104, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' Output gain ends the second section at system 21 or part 105.
    ''' </summary>
    Private Sub EQ2OutGain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            'system
            f1.PutSysParam(&H30, 78, 21, g, 1)
            f1.PutSysParamMem(-1, &H30, 78, 21, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 105, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 105, g, 1)
        End If
    End Sub

    ''' <summary>
    ''' sender is typed Object, so SelectedIndex is resolved by late binding at run time. A sender
    ''' without that member raises a MissingMemberException, and -1 from an empty selection cannot
    ''' become a Byte.
    ''' </summary>
    Private Sub poly_textChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        f1.PutSysParam(&H31, PartNo, 54, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 54, g, 1)
    End Sub
    ''' <summary>
    ''' Key assign mode writes its list position at part offset 53, one below the handler above at
    ''' 54.
    ''' </summary>
    Private Sub KeyAssignMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        f1.PutSysParam(&H31, PartNo, 53, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 53, g, 1)
    End Sub
    ''' <summary>
    ''' Adds &amp;H40 (64) before sending, so a control value of 0 goes out as 64 and -12 as 52. The
    ''' sum must land in 0 to 255 for the Byte assignment.
    ''' </summary>
    Private Sub pblower_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.value + &H40
        f1.PutSysParam(&H31, PartNo, 33, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 33, g, 1)
    End Sub
    ''' <summary>
    ''' Same 64 offset as the lower value, but the upper value sits at offset 32, one below the
    ''' lower one at 33.
    ''' </summary>
    Private Sub pbupper_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.value + &H40
        f1.PutSysParam(&H31, PartNo, 32, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 32, g, 1)
    End Sub
    ''' <summary>
    ''' CheckState is sent as a number: Unchecked 0, Checked 1, Indeterminate 2. The switch is at
    ''' part offset 49, and the portamento handlers below use 50 to 52.
    ''' </summary>
    Private Sub portasw_checkedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.checkstate
        f1.PutSysParam(&H31, PartNo, 49, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 49, g, 1)
    End Sub
    ''' <summary>
    ''' Late-bound list position at part offset 52; the mode handler that follows uses 51.
    ''' </summary>
    Private Sub portaTimeMode_textChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        f1.PutSysParam(&H31, PartNo, 52, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 52, g, 1)
    End Sub
    Private Sub portaMode_textChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g(2) As Byte

        g(0) = sender.SelectedIndex
        f1.PutSysParam(&H31, PartNo, 51, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 51, g, 1)
    End Sub
    ''' <summary>
    ''' Portamento time is a plain one-byte knob value at part offset 50, with no system branch.
    ''' </summary>
    Private Sub portaTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        f1.PutSysParam(&H31, PartNo, 50, g, 1)
        f1.PutSysParamMem(PartNo, &H31, PartNo, 50, g, 1)
    End Sub

    ''' <summary>
    ''' The envelope and filter knobs use address &amp;H40 rather than 78 in the system branch. They
    ''' pass PartNo itself, which is -1 there, as the Mem call's part index.
    ''' </summary>
    Private Sub FEGAttack_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 37, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 37, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 74, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 74, g, 1)
        End If
    End Sub
    Private Sub FEGDecay_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 38, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 38, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 75, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 75, g, 1)
        End If
    End Sub
    Private Sub FEGSustain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 39, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 39, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 76, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 76, g, 1)
        End If
    End Sub
    Private Sub FEGRelease_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 40, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 40, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 77, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 77, g, 1)
        End If
    End Sub
    ''' <summary>
    ''' The envelope and depth handlers map a system offset to a part offset 37 higher: 33 to 70, 37
    ''' to 74, 41 to 78.
    ''' </summary>
    Private Sub G_FEGDepth_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 41, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 41, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 78, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 78, g, 1)
        End If
    End Sub
    ''' <summary>
    ''' Cutoff and resonance break the 37 step: 42 maps to 80 and 43 to 81, so part offset 79 is not
    ''' written by any handler in this class.
    ''' </summary>
    Private Sub G_Cutoff_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 42, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 42, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 80, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 80, g, 1)
        End If
    End Sub
    Private Sub G_Resonance_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 43, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 43, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 81, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 81, g, 1)
        End If
    End Sub
    ''' <summary>
    ''' Amplitude envelope: attack, decay, sustain and release use system offsets 33 to 36 and part
    ''' offsets 70 to 73. They sit just below the filter envelope's 37 to 40 and 74 to 77.
    ''' </summary>
    Private Sub AEGAttack_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 33, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 33, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 70, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 70, g, 1)
        End If
    End Sub
    Private Sub AEGDecay_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 34, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 34, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 71, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 71, g, 1)
        End If
    End Sub
    Private Sub AEGSustain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 35, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 35, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 72, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 72, g, 1)
        End If
    End Sub
    ''' <summary>
    ''' Release closes the amplitude envelope at system 36 or part 73, next to the filter envelope's
    ''' attack at 37 and 74.
    ''' </summary>
    Private Sub AEGRelease_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim g(2) As Byte

        g(0) = e.Value
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H40, 36, g, 1)
            f1.PutSysParamMem(PartNo, &H30, &H40, 36, g, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 73, g, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 73, g, 1)
        End If
    End Sub
#End Region

End Class
