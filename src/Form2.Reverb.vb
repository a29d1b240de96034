' Builds and drives the reverb editing panel from the dump and parameter table held by f1. DispRev
' finds the reverb block in f1.DumpC and reads the type pair, preset, on/off flag and 24 two-byte
' parameter values. It lays out combo boxes, labels and knobs from matching rows of
' f1.EffectParam. Each handler sends an edit with PutSysParam and mirrors it into the dump with
' PutSysParamMem under the address bytes &H30,&H41. A preset change writes the type and preset,
' reads the 24 parameters back and calls DispRev, so the panel is rebuilt from the updated dump.
Imports System.IO.Ports


Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispRev()
        RevPanel.Controls.ClearAndDispose()
        Dim idx2 As Integer
        Dim addr() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H41, &H0}
        ' ByteSearch returns the position where the 11-byte header starts in the first RecvLenC
        ' bytes, or a negative value when the header is absent.
        Dim Ite As Integer = f1.ByteSearch(f1.DumpC, RecvLenC, addr, 11, 0)
        If Ite < 0 Then
            MsgBox("Rev Data Not found")
            Exit Sub
        End If
        ' Ite now points just past the header. The offsets below are relative to it: +0 and +1
        ' hold the type pair, +2 the preset, +3+idx*2 and +4+idx*2 each parameter, and +70 the on
        ' flag.
        Ite += 11
        Dim msb As Integer = f1.DumpC(Ite)
        f1.RevTypeCat = msb
        Dim lsb As Integer = f1.DumpC(Ite + 1)
        f1.RevType = lsb
        Dim prs As Integer = f1.DumpC(Ite + 2)
        If f1.DumpC(Ite + 70) = 1 Then
            IsRevOn.Checked = True
        Else
            IsRevOn.Checked = False
        End If

        RevPanel.Controls.ClearAndDispose()
        Dim tmp As Integer

        Dim sync As New ComboBox
        sync.Width = 200
        Dim preset As New ComboBox
        For Each arr As Array In f1.EffectParam
            ' Rows of kind "Type" whose column 2 is non-negative fill the type list in table
            ' order, and column 2 of the row matching msb/lsb becomes the selected index. If no
            ' row matches, tmp stays 0.
            If Integer.Parse(arr(2)) >= 0 And arr(8) = "Type" Then
                sync.Items.Add(arr(10) + " " + arr(11))
                If Integer.Parse(arr(0)) = msb And Integer.Parse(arr(1)) = lsb Then
                    tmp = Integer.Parse(arr(2))
                    f1.RevTypeName = arr(11)
                End If
            End If

            If Integer.Parse(arr(0)) = msb And Integer.Parse(arr(1)) = lsb And arr(8) = "Preset" Then
                preset.Items.Add(arr(10))
            End If
        Next

        ' Both selections are set before AddHandler, so building the panel does not fire the
        ' change handlers. prs must be less than the number of preset rows found.
        sync.SelectedIndex = tmp
        sync.DropDownStyle = ComboBoxStyle.DropDownList
        RevPanel.Controls.Add(sync, 1, 0)
        AddHandler sync.SelectedIndexChanged, AddressOf RevType_SelectedIndexChanged
        preset.SelectedIndex = prs
        preset.DropDownStyle = ComboBoxStyle.DropDownList
        RevPanel.Controls.Add(preset, 2, 0)
        AddHandler preset.SelectedIndexChanged, AddressOf RevPreset_SelectedIndexChanged

        ' For each of the 24 slots the whole table is scanned, and only a "Param" row whose column
        ' 9 equals the slot fills it.
        For idx2 = 0 To 23
            For Each arr As Array In f1.EffectParam
                If Integer.Parse(arr(0)) = msb And Integer.Parse(arr(1)) = lsb And arr(8) = "Param" And Integer.Parse(arr(9)) = idx2 Then
                    Dim l1 As New Label
                    l1.Text = (idx2 + 1).ToString
                    RevPanel.Controls.Add(l1, 0, idx2 + 1)

                    Dim revType As New Label
                    revType.Width = 215
                    revType.TextAlign = ContentAlignment.MiddleLeft
                    revType.BorderStyle = BorderStyle.Fixed3D
                    ' Column 13, when present, names the display format, and a "Linear" row also
                    ' shows the range in columns 14 and 15.
                    If arr.Length > 13 Then
                        If arr(13) = "Linear" Then
                            revType.Text = arr(10) + " " + arr(11) + "-" + arr(12) + "([" + arr(14) + "]-[" + arr(15) + "])"
                        Else
                            revType.Text = arr(10) + " " + arr(11) + "-" + arr(12)
                        End If

                    Else
                        revType.Text = arr(10) + " " + arr(11) + "-" + arr(12)
                    End If
                    RevPanel.Controls.Add(revType, 1, idx2 + 1)
                    f1.RevParamName(idx2) = arr(10)
                    ' Dry/Wet parameters get a label instead of a knob. Their RevParamKnob slot is
                    ' left unassigned.
                    If arr(10).IndexOf("Dry/Wet", StringComparison.OrdinalIgnoreCase) < 0 Then
                        Dim v2t As CustomKnob.v2tDelegate
                        If arr.Length > 13 Then

                            Select Case arr(13)
                                Case "%"
                                    v2t = AddressOf V2TPercent
                                Case "T3"
                                    v2t = AddressOf V2TT3
                                Case "T4"
                                    v2t = AddressOf V2TT4
                                Case "T5"
                                    v2t = AddressOf V2TT5
                                Case "Enum"
                                    v2t = AddressOf V2TEnum
                                Case "Linear"
                                    v2t = AddressOf V2TLinear
                                Case "DW"
                                    v2t = AddressOf V2TDW
                                Case "Tone"
                                    v2t = AddressOf k2tone2
                                Case "Pan"
                                    v2t = AddressOf V2Pan
                                Case Else
                                    v2t = Nothing
                            End Select
                            ' Columns 11 and 12 are parsed as the knob's two numeric limits. Rows
                            ' without a format column get a knob with no text converter and
                            ' different colors.
                            RevParamKnob(idx2) = New CustomKnob(150, 28, Integer.Parse(arr(11)), Integer.Parse(arr(12)), Color.Maroon, Color.White, Color.Pink, v2t, arr)
                        Else
                            v2t = Nothing
                            RevParamKnob(idx2) = New CustomKnob(150, 28, Integer.Parse(arr(11)), Integer.Parse(arr(12)), Color.Navy, Color.White, Color.ForestGreen, v2t, arr)
                        End If

                        ' Two 7-bit bytes form the value: bytes 3 and 5 give 3*128+5 = 389.
                        RevParamKnob(idx2).Value = f1.DumpC(Ite + 3 + idx2 * 2) * 128 + f1.DumpC(Ite + 4 + idx2 * 2)
                        RevPanel.Controls.Add(RevParamKnob(idx2), 2, idx2 + 1)
                        AddHandler RevParamKnob(idx2).ValueChanged, AddressOf RevParamKnob_ValueChanged
                    Else
                        Dim nola As New Label
                        nola.Text = "Not Available"
                        RevPanel.Controls.Add(nola, 2, idx2 + 1)
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub IsRevOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsRevOn.CheckedChanged
        Dim sdata(2) As Byte
        ' CheckState is 1 when checked and 0 when unchecked, matching the test against 1 in
        ' DispRev. Address &H46 is 70, the same offset DispRev reads.
        sdata(0) = IsRevOn.CheckState
        f1.PutSysParam(&H30, &H41, &H46, sdata, 1)
        f1.PutSysParamMem(-1, &H30, &H41, &H46, sdata, 1)
    End Sub

    Private Sub RevType_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' The type list position is mapped back to its table row to find the pair whose presets
        ' should be listed. The last matching row wins, and with no match the pair stays 0,0.
        Dim tselected As Integer = sender.SelectedIndex

        Dim RevPreset As ComboBox = RevPanel.GetControlFromPosition(2, 0)
        RevPreset.Items.Clear()
        Dim tidx, tmsb As Integer
        For Each arr As Array In f1.EffectParam
            If Integer.Parse(arr(2)) = tselected And arr(8) = "Type" Then
                tidx = Integer.Parse(arr(0))
                tmsb = Integer.Parse(arr(1))
            End If
        Next
        For Each arr As Array In f1.EffectParam
            If Integer.Parse(arr(0)) = tidx And Integer.Parse(arr(1)) = tmsb And arr(8) = "Preset" Then
                RevPreset.Items.Add(arr(10))
            End If
        Next
        ' Items.Clear leaves SelectedIndex at -1, so selecting entry 0 changes it and fires
        ' RevPreset_SelectedIndexChanged, which writes the new type. This step needs at least one
        ' preset row for the type.
        RevPreset.SelectedIndex = 0
    End Sub

    Private Sub RevPreset_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim tselected As Integer = sender.SelectedIndex
        Dim pmsb As Integer
        Dim plsb As Integer

        Dim RevType As ComboBox = RevPanel.GetControlFromPosition(1, 0)
        Dim tmp As Integer = RevType.SelectedIndex

        For Each arr As Array In f1.EffectParam

            ' The type pair is resolved from the type combo's position in the same way as in
            ' RevType_SelectedIndexChanged.
            If Integer.Parse(arr(2)) = tmp And arr(8) = "Type" Then
                pmsb = Integer.Parse(arr(0))
                plsb = Integer.Parse(arr(1))
            End If

        Next
        Dim sdata(2) As Byte
        sdata(0) = pmsb
        sdata(1) = plsb
        ' Address 0 takes the two type bytes, and address 2 takes the preset index on its own.
        f1.PutSysParam(&H30, &H41, &H0, sdata, 2)
        f1.PutSysParamMem(-1, &H30, &H41, &H0, sdata, 2)
        sdata(0) = tselected
        f1.PutSysParam(&H30, &H41, &H2, sdata, 1)
        f1.PutSysParamMem(-1, &H30, &H41, &H2, sdata, 1)
        ' Waits 50 ms between the writes and the readback of the parameters.
        System.Threading.Thread.Sleep(50)
        For column As Integer = 0 To 23
            ' Each parameter pair is read from address 3+column*2 into sdata and copied into the
            ' dump, so the DispRev call below shows the values that come with the new preset.
            f1.GetSysParam(&H30, &H41, 3 + column * 2, sdata, 2)
            f1.PutSysParamMem(-1, &H30, &H41, 3 + column * 2, sdata, 2)
        Next
        DispRev()
    End Sub

    Private Sub RevParamKnob_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)

        Dim index As Integer
        Dim tvalue As Integer = e.Value
        ' The position in RevParamKnob gives the address 3+index*2.
        index = Array.IndexOf(RevParamKnob, sender)
        Dim sdata(2) As Byte
        ' The value is split back into two 7-bit bytes: 389 gives 3 and 5.
        sdata(0) = Int(tvalue / 128)
        sdata(1) = tvalue Mod 128
        f1.PutSysParam(&H30, &H41, 3 + index * 2, sdata, 2)
        f1.PutSysParamMem(-1, &H30, &H41, 3 + index * 2, sdata, 2)
    End Sub

End Class
