' Builds and drives the master-effect editing panel on Form2 from the byte dump held by f1.
' DispMfx finds a fixed header in f1.DumpC, reads the category, type, preset, on flag and 24
' two-byte parameter values after it, and fills MfxPanel with a type combo, a preset combo and one
' knob per matching f1.EffectParam row. The event handlers send each edit with f1.PutSysParam and
' repeat it with f1.PutSysParamMem at the same address. Picking a preset writes the type and
' preset, reads the 24 parameters back and rebuilds the whole panel through DispMfx.
Imports System.Threading
Imports System.Math
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispMfx()
        Dim offset As Integer
        Dim cntrl1 As ComboBox
        Dim cntrl2 As ComboBox
        MfxPanel.Controls.ClearAndDispose()
        Dim IdMfx As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H46, 0}
        offset = f1.ByteSearch(f1.DumpC, RecvLenC, IdMfx, IdMfx.Length, 0)
        If offset < 0 Then
            MsgBox("Mfx Data Not found")
            Exit Sub
        End If
        ' Skips the 11 header bytes. The data offsets then match the write addresses the handlers
        ' use: type fields at 0 and 1, preset at 2, parameters at 3 + k*2, and the on flag at 71
        ' (&H47).
        offset = offset + 11
        Dim MfxTypeCat As Integer = f1.DumpC(offset)
        f1.MfxTypeCat = MfxTypeCat
        Dim MfxType As Integer = f1.DumpC(offset + 1)
        f1.MfxType = MfxType
        Dim MfxPreset As Integer = f1.DumpC(offset + 2)
        If f1.DumpC(offset + 71) = 1 Then
            IsMfxOn.Checked = True
        Else
            IsMfxOn.Checked = False
        End If
        MfxPanel.Controls.ClearAndDispose()
        Dim ctr As Integer
        cntrl1 = New ComboBox
        cntrl1.Width = 200
        cntrl2 = New ComboBox
        ' The type combo lists every Type row in table order, but the selected index comes from
        ' column 7. That only lines up if Type rows appear in the order of that column. If no row
        ' matches the current category and type, ctr stays 0.
        For Each row As Array In f1.EffectParam
            If (Integer.Parse(row(7)) >= 0) And (row(8) = "Type") Then
                cntrl1.Items.Add(row(10) & " " & row(11))
                If (Integer.Parse(row(0)) = MfxTypeCat And Integer.Parse(row(1)) = MfxType) Then
                    ctr = Integer.Parse(row(7))
                    f1.MfxTypeName = row(11)
                End If
            End If
            If (Integer.Parse(row(0)) = MfxTypeCat And Integer.Parse(row(1)) = MfxType) And (row(8) = "Preset") Then
                cntrl2.Items.Add(row(10))
            End If
        Next
        cntrl1.SelectedIndex = ctr
        cntrl1.DropDownStyle = ComboBoxStyle.DropDownList
        MfxPanel.Controls.Add(cntrl1, 1, 0)
        ' The handlers are attached only after the initial SelectedIndex is set, so filling the
        ' panel sends nothing back.
        AddHandler cntrl1.SelectedIndexChanged, AddressOf MfxType_SelectedIndexChanged
        ' The preset byte is used directly as a list index. It must be below the number of Preset
        ' rows, or the ComboBox throws.
        cntrl2.SelectedIndex = MfxPreset
        cntrl2.DropDownStyle = ComboBoxStyle.DropDownList
        MfxPanel.Controls.Add(cntrl2, 2, 0)
        AddHandler cntrl2.SelectedIndexChanged, AddressOf MfxPreset_SelectedIndexChanged
        'Params
        For k As Integer = 0 To &H17
            For Each row As Array In f1.EffectParam
                If (Integer.Parse(row(0)) = MfxTypeCat And Integer.Parse(row(1)) = MfxType) And (row(8) = "Param") And (Integer.Parse(row(9)) = k) Then
                    Dim lbl0 As New Label
                    lbl0.Text = (k + 1).ToString
                    MfxPanel.Controls.Add(lbl0, 0, k + 1)
                    Dim lbl As New Label
                    lbl.Width = 215
                    lbl.TextAlign = ContentAlignment.MiddleLeft
                    lbl.BorderStyle = BorderStyle.Fixed3D
                    If row.Length > 13 Then
                        If row(13) = "Linear" Then
                            lbl.Text = row(10) & " " & row(11) & "-" & row(12) & "([" & row(14) & "]-[" & row(15) & "])"
                        Else
                            lbl.Text = row(10) & " " & row(11) & "-" & row(12)
                        End If
                    Else
                        lbl.Text = row(10) & " " & row(11) & "-" & row(12)
                    End If
                    MfxPanel.Controls.Add(lbl, 1, k + 1)
                    f1.MfxParamName(k) = row(10)
                    Dim ctrv As CustomKnob.v2tDelegate
                    ' Knobs

                    If row.Length > 13 Then
                        ' Column 13 selects the value-to-text converter. An unknown tag gives
                        ' Nothing, and rows without that column get a differently coloured knob.
                        Select Case row(13)
                            Case "%"
                                ctrv = AddressOf V2TPercent
                            Case "T3"
                                ctrv = AddressOf V2TT3
                            Case "T4"
                                ctrv = AddressOf V2TT4
                            Case "T5"
                                ctrv = AddressOf V2TT5
                            Case "Enum"
                                ctrv = AddressOf V2TEnum
                            Case "Linear"
                                ctrv = AddressOf V2TLinear
                            Case "DW"
                                ctrv = AddressOf V2TDW
                            Case "Tone"
                                ctrv = AddressOf k2tone2
                            Case "Pan"
                                ctrv = AddressOf V2Pan
                            Case Else
                                ctrv = Nothing
                        End Select
                        MfxParamKnob(k) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Maroon, Color.White, Color.Pink, ctrv, row)
                    Else
                        ctrv = Nothing
                        MfxParamKnob(k) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Navy, Color.White, Color.ForestGreen, ctrv, row)
                    End If
                    ' Combines two 7-bit bytes into one value. For example, bytes 2 and 44 give
                    ' 2*128+44 = 300.
                    MfxParamKnob(k).Value = f1.DumpC(offset + 3 + k * 2) * 128 + f1.DumpC(offset + 4 + k * 2)
                    MfxPanel.Controls.Add(MfxParamKnob(k), 2, k + 1)
                    AddHandler MfxParamKnob(k).ValueChanged, AddressOf MfxParamKnob_ValueChanged
                End If
            Next
        Next
    End Sub

    Private Sub IsMfxOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsMfxOn.CheckedChanged
        Dim d(2) As Byte
        ' CheckState converts to 0 for unchecked and 1 for checked, the same values DispMfx
        ' compares at dump offset 71.
        d(0) = IsMfxOn.CheckState
        f1.PutSysParam(&H30, &H46, &H47, d, 1)
        f1.PutSysParamMem(-1, &H30, &H46, &H47, d, 1)
    End Sub

    Private Sub MfxType_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim ctrpr As ComboBox
        Dim Ind As Integer
        Dim tp, pr As Integer
        Ind = sender.SelectedIndex
        ctrpr = MfxPanel.GetControlFromPosition(2, 0)
        ctrpr.Items.Clear()
        For Each row As Array In f1.EffectParam
            ' If several Type rows match, the last one wins. If none match, tp and pr stay 0.
            If (Integer.Parse(row(7)) = Ind And row(8) = "Type") Then
                tp = Integer.Parse(row(0))
                pr = Integer.Parse(row(1))
            End If
        Next
        For Each row As Array In f1.EffectParam
            If (Integer.Parse(row(0)) = tp And Integer.Parse(row(1)) = pr) And (row(8) = "Preset") Then
                ctrpr.Items.Add(row(10))
            End If
        Next
        ' Moving from no selection to index 0 raises MfxPreset_SelectedIndexChanged. That sends
        ' this type with preset 0 and rebuilds the panel. An empty preset list makes this
        ' assignment throw.
        ctrpr.SelectedIndex = 0

    End Sub

    Private Sub MfxPreset_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim ctrtp As ComboBox
        Dim Ind As Integer
        Dim tp, pr As Integer
        Dim np As Byte()
        Ind = sender.SelectedIndex
        ctrtp = MfxPanel.GetControlFromPosition(1, 0)
        For Each rowt As Array In f1.EffectParam
            If (Integer.Parse(rowt(7)) = ctrtp.SelectedIndex And rowt(8) = "Type") Then
                tp = Integer.Parse(rowt(0))
                pr = Integer.Parse(rowt(1))
            End If
        Next
        ' Only the first two bytes are sent: category at address 0 and type at address 1.
        np = {tp, pr, 0}
        f1.PutSysParam(&H30, &H46, &H0, np, 2)
        f1.PutSysParamMem(-1, &H30, &H46, &H0, np, 2)
        np(0) = Ind
        f1.PutSysParam(&H30, &H46, &H2, np, 1)
        f1.PutSysParamMem(-1, &H30, &H46, &H2, np, 1)
        ' Pauses 50 ms between the preset write and the read-back loop.
        Thread.Sleep(50)
        For i As Integer = 0 To &H17
            ' Each parameter read back is copied into memory, so DispMfx shows the new preset's
            ' values.
            f1.GetSysParam(&H30, &H46, 3 + i * 2, np, 2)
            f1.PutSysParamMem(-1, &H30, &H46, 3 + i * 2, np, 2)
        Next
        ' DispMfx disposes and recreates every panel control, including the combo that raised this
        ' event.
        DispMfx()
    End Sub
    Private Sub MfxParamKnob_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim ctr As Integer = e.Value
        ' The knob's position in MfxParamKnob gives its slot number, which sets the address 3 +
        ' Ind*2.
        Dim Ind As Integer = Array.IndexOf(MfxParamKnob, sender)
        Dim cntrec(2) As Byte
        ' Splits the value back into two 7-bit bytes. For example, 300 becomes 2 and 44.
        cntrec(0) = Int(ctr / 128)
        cntrec(1) = ctr Mod 128
        f1.PutSysParam(&H30, &H46, 3 + Ind * 2, cntrec, 2)
        f1.PutSysParamMem(-1, &H30, &H46, 3 + Ind * 2, cntrec, 2)
    End Sub
End Class
