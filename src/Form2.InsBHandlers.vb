' Handlers for insertion effect B: choosing a type fills the preset list from f1.EffectParam,
' choosing a preset writes type and preset and copies the resulting parameters into memory, and
' each parameter knob writes its own two-byte value. PartNo −1 addresses &H30/&H44 and matches
' EffectParam column 6; any other part addresses &H31/&H30 + PartNo and matches column 5.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub InsBType_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tselected As Integer = sender.SelectedIndex

        Dim InsBPreset As ComboBox = InsBPanel.GetControlFromPosition(2, 0)
        InsBPreset.Items.Clear()
        Dim column As Integer
        If PartNo = -1 Then
            column = 6
        Else
            column = 5
        End If

        Dim tidx, tmsb As Integer
        ' Rows marked "Type" whose column equals the index supply the two type bytes; the loop has
        ' no exit, so the last matching row wins, and with no match both stay 0.
        For Each arr As Array In f1.EffectParam

            If Integer.Parse(arr(column)) = tselected And arr(8) = "Type" Then
                tidx = Integer.Parse(arr(0))
                tmsb = Integer.Parse(arr(1))
            End If
        Next
        For Each arr As Array In f1.EffectParam
            If Integer.Parse(arr(0)) = tidx And Integer.Parse(arr(1)) = tmsb And arr(8) = "Preset" Then
                InsBPreset.Items.Add(arr(10))
            End If

        Next

        ' Setting index 0 raises the preset box's SelectedIndexChanged; with no Preset rows the
        ' list is empty and this throws ArgumentOutOfRangeException.
        InsBPreset.SelectedIndex = 0

    End Sub

    Private Sub InsBPreset_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tselected As Integer = sender.SelectedIndex
        Dim pmsb As Integer
        Dim plsb As Integer

        Dim InsBPartType As ComboBox = InsBPanel.GetControlFromPosition(1, 0)
        Dim tmp As Integer = InsBPartType.SelectedIndex

        Dim column As Integer
        If PartNo = -1 Then
            column = 6
        Else
            column = 5
        End If

        For Each arr As Array In f1.EffectParam

            If Integer.Parse(arr(column)) = tmp And arr(8) = "Type" Then
                pmsb = Integer.Parse(arr(0))
                plsb = Integer.Parse(arr(1))
            End If

        Next
        Dim sdata(2) As Byte
        sdata(0) = pmsb
        sdata(1) = plsb
        If PartNo = -1 Then
            ' Offsets 0 and 1 take the type bytes, then offset 2 takes the preset index.
            f1.PutSysParam(&H30, &H44, &H0, sdata, 2)
            f1.PutSysParamMem(-1, &H30, &H44, &H0, sdata, 2)
            sdata(0) = tselected
            f1.PutSysParam(&H30, &H44, &H2, sdata, 1)
            f1.PutSysParamMem(-1, &H30, &H44, &H2, sdata, 1)
            System.Threading.Thread.Sleep(50)
            ' Reads the 24 two-byte parameters at offsets 3, 5 … 49 (3 + 23 × 2) and stores each
            ' in memory; column is reused as the counter.
            For column = 0 To 23
                f1.GetSysParam(&H30, &H44, 3 + column * 2, sdata, 2)
                f1.PutSysParamMem(-1, &H30, &H44, 3 + column * 2, sdata, 2)
            Next
        Else
            f1.PutSysParam(&H31, &H30 + PartNo, &H0, sdata, 2)
            f1.PutSysParamMem(PartNo, &H31, &H30 + PartNo, &H0, sdata, 2)
            sdata(0) = tselected
            f1.PutSysParam(&H31, &H30 + PartNo, &H2, sdata, 1)
            f1.PutSysParamMem(PartNo, &H31, &H30 + PartNo, &H2, sdata, 1)
            System.Threading.Thread.Sleep(50)
            For column = 0 To 23
                f1.GetSysParam(&H31, &H30 + PartNo, 3 + column * 2, sdata, 2)
                f1.PutSysParamMem(PartNo, &H31, &H30 + PartNo, 3 + column * 2, sdata, 2)
            Next
        End If
        DispInsB()
    End Sub

    Private Sub InsBParamKnob_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)

        Dim index As Integer
        Dim tvalue As Integer = e.Value
        index = Array.IndexOf(InsBParamKnob, sender)
        Dim sdata(2) As Byte
        ' Same 7-bit split as the read loop's layout: index 2 with value 200 writes offset 7 with
        ' bytes 1 and 72.
        sdata(0) = Int(tvalue / 128)
        sdata(1) = tvalue Mod 128
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H44, 3 + index * 2, sdata, 2)
            f1.PutSysParamMem(-1, &H30, &H44, 3 + index * 2, sdata, 2)
        Else
            f1.PutSysParam(&H31, &H30 + PartNo, 3 + index * 2, sdata, 2)
            f1.PutSysParamMem(PartNo, &H31, &H30 + PartNo, 3 + index * 2, sdata, 2)
        End If
    End Sub
End Class
