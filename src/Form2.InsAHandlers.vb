' Handlers for an insertion-effect panel with a type combo box, a preset combo box and parameter
' knobs. Choosing a type refills the preset list from f1.EffectParam. Choosing a preset sends the
' type pair and preset index through f1.PutSysParam, mirrors them with PutSysParamMem, reads back
' 24 two-byte parameters and redraws through DispInsA. A knob change writes one parameter. PartNo
' -1 addresses 48/67 with memory slot -1; any other PartNo addresses 49/32+PartNo.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub InsAType_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim Type As Integer
        Type = sender.SelectedIndex
        Dim c As ComboBox
        c = InsAPanel.GetControlFromPosition(2, 0)
        c.Items.Clear()

        Dim par As Integer
        ' The type index is matched against column 6 when PartNo is -1, or column 4 otherwise.
        If PartNo = -1 Then
            par = 6
        Else
            par = 4
        End If
        Dim t1, p1 As Integer
        ' The last matching "Type" row wins; if none matches, t1 and p1 stay 0.
        For Each row As Array In f1.EffectParam
            If (Integer.Parse(row(par)) = Type) And (row(8) = "Type") Then
                t1 = Integer.Parse(row(0))
                p1 = Integer.Parse(row(1))
            End If
        Next
        ' Presets are added in table order, so a preset's list position is the index later sent as
        ' pr.
        For Each row As Array In f1.EffectParam
            If (Integer.Parse(row(0)) = t1 And Integer.Parse(row(1)) = p1) And (row(8) = "Preset") Then
                c.Items.Add(row(10))
            End If
        Next

        ' This throws if no "Preset" rows matched, because the list is empty.
        c.SelectedIndex = 0
    End Sub

    Private Sub InsAPreset_SelectedIndexChanged(sender As Object, e As EventArgs)


        Dim pr As Integer = sender.SelectedIndex
        Dim c As ComboBox
        c = InsAPanel.GetControlFromPosition(1, 0)
        Dim tp As Integer = c.SelectedIndex
        Dim par As Integer
        If PartNo = -1 Then
            par = 6
        Else
            par = 4
        End If
        Dim t1 As Integer
        Dim p1 As Integer
        For Each row As Array In f1.EffectParam
            If (Integer.Parse(row(par)) = tp) And (row(8) = "Type") Then
                t1 = Integer.Parse(row(0))
                p1 = Integer.Parse(row(1))
            End If
        Next

        ' The array holds three bytes, but the length argument sends only the first one or two.
        Dim dat(2) As Byte
        dat(0) = t1
        dat(1) = p1
        If PartNo = -1 Then
            f1.PutSysParam(48, 67, 0, dat, 2)
            f1.PutSysParamMem(-1, 48, 67, 0, dat, 2)
            dat(0) = pr
            f1.PutSysParam(48, 67, 2, dat, 1)
            f1.PutSysParamMem(-1, 48, 67, 2, dat, 1)
            Threading.Thread.Sleep(50)
            ' This reads the 24 parameters at offsets 3, 5 … 49 and copies each into memory
            ' storage.
            For i = 0 To 23
                f1.GetSysParam(48, 67, 3 + i * 2, dat, 2)
                f1.PutSysParamMem(-1, 48, 67, 3 + i * 2, dat, 2)
            Next
        Else
            f1.PutSysParam(49, 32 + PartNo, 0, dat, 2)
            f1.PutSysParamMem(PartNo, 49, 32 + PartNo, 0, dat, 2)
            dat(0) = pr
            f1.PutSysParam(49, 32 + PartNo, 2, dat, 1)
            f1.PutSysParamMem(PartNo, 49, 32 + PartNo, 2, dat, 1)
            Threading.Thread.Sleep(50)
            For i = 0 To 23
                f1.GetSysParam(49, 32 + PartNo, 3 + i * 2, dat, 2)
                f1.PutSysParamMem(PartNo, 49, 32 + PartNo, 3 + i * 2, dat, 2)
            Next
        End If

        DispInsA()
    End Sub
    Private Sub InsAParamKnob_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim val As Integer
        val = e.Value
        Dim Index As Integer
        ' The knob's array position gives offset 3+Index*2, the same layout as the readback.
        Index = Array.IndexOf(InsAParamKnob, sender)
        Dim dat(2) As Byte
        ' The value is split into 7-bit halves, so 300 becomes 2 and 44.
        dat(0) = Int(val / 128)
        dat(1) = val Mod 128
        If PartNo = -1 Then
            f1.PutSysParam(48, 67, 3 + Index * 2, dat, 2)
            f1.PutSysParamMem(-1, 48, 67, 3 + Index * 2, dat, 2)
        Else
            f1.PutSysParam(49, 32 + PartNo, 3 + Index * 2, dat, 2)
            f1.PutSysParamMem(PartNo, 49, 32 + PartNo, 3 + Index * 2, dat, 2)
        End If
    End Sub
End Class
