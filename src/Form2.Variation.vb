' Builds and drives the variation-effect panel of Form2. DispVar finds a fixed 11-byte header in
' f1.DumpC and reads what follows it: the effect type, the preset, the preset index, an on flag
' and 24 two-byte parameter values. It then fills VarPanel with combo boxes, labels and knobs, as
' described by the rows of f1.EffectParam. The handlers write user changes back through
' f1.PutSysParam and f1.PutSysParamMem, at offsets that mirror the dump layout. Changing the
' preset resends the type and preset, reads all 24 parameters again and calls DispVar to rebuild
' the panel.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispVar()
        VarPanel.Controls.ClearAndDispose()
        Dim i, j As Integer

        Dim Filter() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H42, &H0}
        j = f1.ByteSearch(f1.DumpC, RecvLenC, Filter, 11, 0)
        If j < 0 Then
            MsgBox("Var Data Not found")
            Exit Sub
        End If
        ' Moves j past the header to the first data byte. Type, preset and preset index sit at j
        ' to j+2, parameter n's high and low bytes at j+3+2n and j+4+2n, and the on flag at j+71.
        j += 11
        Dim VarType As Integer = f1.DumpC(j)
        f1.VarTypeCat = VarType
        Dim VarPreset As Integer = f1.DumpC(j + 1)
        f1.VarType = VarPreset
        Dim VarParam As Integer = f1.DumpC(j + 2)
        'varOn
        If f1.DumpC(j + 71) = 1 Then
            ' Setting Checked raises IsVarOn_CheckedChanged when the state actually changes, which
            ' writes the flag straight back.
            IsVarOn.Checked = True
        Else
            IsVarOn.Checked = False
        End If
        VarPanel.Controls.ClearAndDispose()
        ' Stays 0 if no Type row matches the dump's type and preset, so the first entry is then
        ' selected.
        Dim VarTypeSelectedindex As Integer

        Dim VarTypeList As New ComboBox
        VarTypeList.Width = 200
        Dim VarPresetList As New ComboBox

        For Each Param As Array In f1.EffectParam

            ' Field 8 marks a row as Type, Preset or Param. For Type rows, field 3 is the position
            ' in the type list, and a negative value keeps the row out of the combo.
            If Int32.Parse(Param(3)) >= 0 And Param(8) = "Type" Then
                VarTypeList.Items.Add(Param(10) + " " + Param(11))
                ' Field 3 is used directly as the combo index, so it must match the order in which
                ' the qualifying Type rows are added above.
                If Int32.Parse(Param(0)) = VarType And Int32.Parse(Param(1)) = VarPreset Then
                    VarTypeSelectedindex = Int32.Parse(Param(3))
                    f1.VarTypeName = Param(11)

                End If
            End If
            If Int32.Parse(Param(0)) = VarType And Int32.Parse(Param(1)) = VarPreset And Param(8) = "Preset" Then
                VarPresetList.Items.Add(Param(10))
            End If
        Next
        ' Indexes are set before AddHandler, so building the panel does not trigger the write-back
        ' handlers.
        VarTypeList.SelectedIndex = VarTypeSelectedindex
        VarTypeList.DropDownStyle = ComboBoxStyle.DropDownList
        VarPanel.Controls.Add(VarTypeList, 1, 0)
        AddHandler VarTypeList.SelectedIndexChanged, AddressOf VarType_SelectedIndexChanged

        ' The dump's preset-index byte picks among the Preset rows in the order they appear in
        ' f1.EffectParam.
        VarPresetList.SelectedIndex = VarParam
        VarPresetList.DropDownStyle = ComboBoxStyle.DropDownList
        VarPanel.Controls.Add(VarPresetList, 2, 0)
        AddHandler VarPresetList.SelectedIndexChanged, AddressOf VarPreset_SelectedIndexChanged



        ' Each slot 0 to 23 goes in table row i+1. Field 9 is the slot, fields 11 and 12 give the
        ' knob's range, and field 13, when present, chooses how values are shown.
        For i = 0 To 23
            For Each Param As Array In f1.EffectParam
                If Int32.Parse(Param(0)) = VarType And Int32.Parse(Param(1)) = VarPreset And Param(8) = "Param" And Int32.Parse(Param(9)) = i Then
                    Dim i1 As New Label
                    i1.Text = (i + 1).ToString
                    VarPanel.Controls.Add(i1, 0, i + 1)
                    Dim lb As New Label
                    lb.Width = 215
                    lb.TextAlign = ContentAlignment.MiddleLeft
                    lb.BorderStyle = BorderStyle.Fixed3D
                    If Param.Length > 13 Then
                        If Param(13) = "Linear" Then
                            lb.Text = Param(10) + " " + Param(11) + "-" + Param(12) + "([" + Param(14) + "]-[" + Param(15) + "])"
                        Else
                            lb.Text = Param(10) + " " + Param(11) + "-" + Param(12)
                        End If
                    Else
                        lb.Text = Param(10) + " " + Param(11) + "-" + Param(12)
                    End If

                    VarPanel.Controls.Add(lb, 1, i + 1)
                    f1.VarParamName(i) = Param(10)
                    ' Dry/Wet parameters get a label instead of a knob, so their VarParamKnob slot
                    ' is not set here.
                    If Param(10).IndexOf("Dry/Wet", StringComparison.OrdinalIgnoreCase) < 0 Then
                        Dim v2t As CustomKnob.v2tDelegate
                        If Param.Length > 13 Then
                            Select Case Param(13)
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
                            VarParamKnob(i) = New CustomKnob(150, 28, Int32.Parse(Param(11)), Int32.Parse(Param(12)), Color.Maroon, Color.White, Color.Pink, v2t, Param)
                        Else
                            v2t = Nothing
                            VarParamKnob(i) = New CustomKnob(150, 28, Int32.Parse(Param(11)), Int32.Parse(Param(12)), Color.Navy, Color.White, Color.ForestGreen, v2t, Param)
                        End If
                        ' Combines two 7-bit bytes: high 2 and low 44 give 2*128+44 = 300.
                        VarParamKnob(i).Value = f1.DumpC(j + 3 + i * 2) * 128 + f1.DumpC(j + 4 + i * 2)
                        VarPanel.Controls.Add(VarParamKnob(i), 2, i + 1)
                        AddHandler VarParamKnob(i).ValueChanged, AddressOf VarParamKnob_ValueChanged
                    Else
                        lb = New Label
                        lb.Text = "Not Available"
                        VarPanel.Controls.Add(lb, 2, i + 1)
                    End If
                End If
            Next

        Next
    End Sub
    Private Sub IsVarOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsVarOn.CheckedChanged
        Dim b(2) As Byte
        ' CheckState Unchecked is 0 and Checked is 1, which matches the test on the flag byte in
        ' DispVar.
        b(0) = IsVarOn.CheckState
        f1.PutSysParam(&H30, &H42, &H47, b, 1)
        f1.PutSysParamMem(-1, &H30, &H42, &H47, b, 1)
    End Sub


    Private Sub VarType_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' The last Type row whose field 3 equals this index supplies the type and preset. Both
        ' stay 0 if none matches.
        Dim varTypeIndex As Integer = sender.SelectedIndex
        ' Cell (2,0) holds the preset combo, which is refilled with the chosen type's Preset rows.
        Dim varTypeList As ComboBox = VarPanel.GetControlFromPosition(2, 0)
        varTypeList.Items.Clear()
        Dim VarType As Integer
        Dim VarPreset As Integer
        For Each Param As Array In f1.EffectParam
            If Int32.Parse(Param(3)) = varTypeIndex And Param(8) = "Type" Then
                VarType = Int32.Parse(Param(0))
                VarPreset = Int32.Parse(Param(1))
            End If
        Next
        For Each Param As Array In f1.EffectParam
            If Int32.Parse(Param(0)) = VarType And Int32.Parse(Param(1)) = VarPreset And Param(8) = "Preset" Then
                varTypeList.Items.Add(Param(10))
            End If
        Next
        ' Selecting the first preset raises VarPreset_SelectedIndexChanged, which sends the new
        ' type and preset onward.
        varTypeList.SelectedIndex = 0
    End Sub
    Private Sub VarPreset_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim varPresetIndex As Integer = sender.SelectedIndex
        ' The type combo in cell (1,0) decides the type and preset, while the sender's index is
        ' sent as the preset index.
        Dim varTypeIndex As Integer = DirectCast(VarPanel.GetControlFromPosition(1, 0), ComboBox).SelectedIndex
        Dim VarType As Integer
        Dim VarPreset As Integer

        For Each Param As Array In f1.EffectParam
            If Int32.Parse(Param(3)) = varTypeIndex And Param(8) = "Type" Then
                VarType = Int32.Parse(Param(0))
                VarPreset = Int32.Parse(Param(1))
            End If
        Next
        Dim b(2) As Byte
        b(0) = VarType
        b(1) = VarPreset
        f1.PutSysParam(&H30, &H42, &H0, b, 2)
        f1.PutSysParamMem(-1, &H30, &H42, &H0, b, 2)
        b(0) = varPresetIndex
        f1.PutSysParam(&H30, &H42, &H2, b, 1)
        f1.PutSysParamMem(-1, &H30, &H42, &H2, b, 1)
        ' The pause comes before the 24 reads at offsets 3+2i. These copy each parameter's two
        ' bytes from GetSysParam into PutSysParamMem before DispVar rebuilds the whole panel.
        Threading.Thread.Sleep(50)
        For i = 0 To 23
            f1.GetSysParam(&H30, &H42, 3 + i * 2, b, 2)
            f1.PutSysParamMem(-1, &H30, &H42, 3 + i * 2, b, 2)
        Next
        DispVar()
    End Sub
    Private Sub VarParamKnob_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim v = e.Value
        ' The knob's position in VarParamKnob is its parameter slot, so offset 3+n*2 matches the
        ' layout DispVar reads.
        Dim n = Array.IndexOf(VarParamKnob, sender)
        Dim b(2) As Byte
        ' Splits the value into 7-bit bytes: 300 gives Int(2.34) = 2 and 300 Mod 128 = 44.
        b(0) = Int(v / 128)
        b(1) = v Mod 128

        f1.PutSysParam(&H30, &H42, 3 + n * 2, b, 2)
        f1.PutSysParamMem(-1, &H30, &H42, 3 + n * 2, b, 2)

    End Sub


End Class
