' Builds the insertion-A editing panel from a received byte dump, for either the PartNo = -1 case
' or for a single part. DispInsA finds a fixed header in the chosen dump and reads a type
' category, a type and a preset from the three bytes that follow it. It matches these against rows
' of f1.EffectParam to fill a type combo, a preset combo and up to 24 parameter rows, each with a
' number label, a name label and a CustomKnob. The type, type name and parameter names are stored
' back into f1 fields. Event handlers are attached only after each control has its starting value.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "InsertionA"
#End Region

    ''' <summary>
    ''' Both branches follow the same steps and differ only in which dump and length they search,
    ''' which header bytes they patch and which f1 fields they write.
    ''' </summary>
    Private Sub DispInsA()
        Dim i, pos As Integer
        ' This is the 11-byte pattern to search for. Bytes 8 and 9 are overwritten below before
        ' each search, so their starting values here are never searched for.
        Dim MsgGetInserationALen As Byte() = {&HF0, &H43, 0, &H7F, &H1C, &HFF, &HFF, ProductId, 49, &H20, 0} ' TX6 specify as FF
        Dim insAtypecat, insAtype, insApreset As Integer
        InsAPanel.Controls.ClearAndDispose()
        ' PartNo = -1 reads DumpC and fills the AD* fields. Any other PartNo indexes DumpP and the
        ' per-part arrays.
        If PartNo = -1 Then
            MsgGetInserationALen(8) = &H30
            MsgGetInserationALen(9) = &H43
            ' &HB is the 11-byte length of the pattern. A negative result means the header was not
            ' found, so the panel stays empty after the earlier clear.
            pos = f1.ByteSearch(f1.DumpC, RecvLenC, MsgGetInserationALen, &HB, 0)
            If pos < 0 Then
                MsgBox("InsA Data Not found")
                Exit Sub
            End If
            ' This moves pos past the header so it points at the first data byte. The layout from
            ' there is type category, type, preset, then two bytes per parameter.
            pos += &HB
            insAtypecat = f1.DumpC(pos)
            f1.ADInsATypeCat = insAtypecat
            insAtype = f1.DumpC(pos + 1)
            f1.ADInsAType = insAtype
            insApreset = f1.DumpC(pos + 2)

            Dim c1 As ComboBox
            Dim c2 As ComboBox
            Dim selectindex As Integer
            InsAPanel.Controls.ClearAndDispose()
            c1 = New ComboBox
            c1.Width = 200
            c2 = New ComboBox
            ' One pass over the table does two jobs. It lists every row of kind "Type" in the type
            ' combo, and it collects the preset names that belong to the current category and
            ' type.
            For Each row As Array In f1.EffectParam
                ' Only "Type" rows with a non-negative column 6 are listed. The matching row's
                ' column 6 value is then used as the combo index, so that value has to equal the
                ' row's position among the listed items. If no row matches, selectindex stays 0.
                If (Integer.Parse(row(6)) >= 0) And row(8) = "Type" Then
                    c1.Items.Add(row(10) + " " + row(11))
                    If (Int32.Parse(row(0)) = insAtypecat And Int32.Parse(row(1)) = insAtype) Then
                        selectindex = Integer.Parse(row(6))
                        f1.ADInsATypeName = row(11)
                    End If
                End If
                ' Preset rows are added in table order, so the preset byte read at pos+2 is
                ' treated as a position in that list.
                If ((Int32.Parse(row(0)) = insAtypecat) And Int32.Parse(row(1)) = insAtype) And row(8) = "Preset" Then
                    c2.Items.Add(row(10))
                End If
            Next
            ' The selection is set before AddHandler runs, so this starting value does not trigger
            ' InsAType_SelectedIndexChanged.
            c1.SelectedIndex = selectindex
            c1.DropDownStyle = ComboBoxStyle.DropDownList
            InsAPanel.Controls.Add(c1, 1, 0)
            AddHandler c1.SelectedIndexChanged, AddressOf InsAType_SelectedIndexChanged
            ' As with the type combo, this is set before the preset handler is attached, so it
            ' does not fire the handler.
            c2.SelectedIndex = insApreset
            c2.DropDownStyle = ComboBoxStyle.DropDownList
            InsAPanel.Controls.Add(c2, 2, 0)
            AddHandler c2.SelectedIndexChanged, AddressOf InsAPreset_SelectedIndexChanged

            ' There are 24 parameter slots. Panel row i+1 is used because row 0 holds the two
            ' combos. Columns 0, 1 and 2 hold the number, the name and the knob.
            For i = 0 To 23 'row
                ' The name is cleared first, so a slot with no matching "Param" row is left with
                ' an empty name and no new knob.
                f1.ADInsAParamName(i) = ""
                For Each row As Array In f1.EffectParam
                    ' A parameter row must match the current category and type, and its column 9
                    ' must equal the slot index.
                    If (Integer.Parse(row(0)) = insAtypecat And Integer.Parse(row(1)) = insAtype) And row(8) = "Param" And Integer.Parse(row(9)) = i Then
                        Dim l As New Label
                        l.Text = (i + 1).ToString
                        InsAPanel.Controls.Add(l, 0, i + 1)
                        Dim k As New Label ' parameter name
                        k.Width = 215
                        k.TextAlign = ContentAlignment.MiddleLeft
                        k.BorderStyle = BorderStyle.Fixed3D
                        ' Rows longer than 13 columns carry a format tag in column 13. A "Linear"
                        ' tag also shows columns 14 and 15 in brackets.
                        If row.Length > 13 Then
                            If row(13) = "Linear" Then
                                k.Text = row(10) + " " + row(11) + "-" + row(12) + "([" + row(14) + "]-[" + row(15) + "])"
                            Else
                                k.Text = row(10) + " " + row(11) + "-" + row(12)
                            End If
                        Else
                            k.Text = row(10) + " " + row(11) + "-" + row(12)
                        End If
                        InsAPanel.Controls.Add(k, 1, i + 1)  ' parameter name
                        f1.ADInsAParamName(i) = row(10)

                        ' The format tag picks the value-to-text delegate handed to the knob. An
                        ' unknown tag, or a short row, gives Nothing.
                        Dim v2t As CustomKnob.v2tDelegate
                        If row.Length > 13 Then
                            Select Case row.GetValue(13) 'enum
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
                            ' Rows that have a format tag get maroon/pink knobs. Rows without one
                            ' get navy/green knobs.
                            InsAParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Maroon, Color.White, Color.Pink, v2t, row)
                        Else
                            v2t = Nothing
                            InsAParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Navy, Color.White, Color.ForestGreen, v2t, row)
                        End If
                        ' Each parameter takes two dump bytes, and the first counts as the high
                        ' part times &H80. For example, bytes 1 and 5 at slot 0 (pos+3 and pos+4)
                        ' give 1*128+5 = 133. Slot 23 reads pos+49 and pos+50.
                        InsAParamKnob(i).Value = f1.DumpC(pos + 3 + (i * 2)) * &H80 + f1.DumpC(pos + 3 + (i * 2) + 1)
                        InsAPanel.Controls.Add(InsAParamKnob(i), 2, i + 1)

                        ' The handler is attached after Value is set, so loading the dump value
                        ' does not raise InsAParamKnob_ValueChanged.
                        AddHandler InsAParamKnob(i).ValueChanged, AddressOf InsAParamKnob_ValueChanged

                    End If
                Next 'row
            Next 'i
        Else

            ' The per-part branch patches header byte 8 differently from the branch above.
            MsgGetInserationALen(8) = &H31
            ' Byte 9 includes the part number. For example, PartNo 2 gives &H22, so each part's
            ' dump is searched for its own header.
            MsgGetInserationALen(9) = &H20 + PartNo
            pos = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, MsgGetInserationALen, &HB, 0)
            If pos < 0 Then
                MsgBox("InsA Data Not found")
                Exit Sub
            End If
            pos += &HB
            ' This reads the same three bytes as the branch above, but from this part's dump and
            ' into this part's array slots.
            Dim insAtypecatP As Integer = f1.DumpP(PartNo)(pos)
            f1.InsATypeCat(PartNo) = insAtypecatP
            Dim insAtypeP As Integer = f1.DumpP(PartNo)(pos + 1)
            f1.InsAType(PartNo) = insAtypeP
            Dim insApresetP As Integer = f1.DumpP(PartNo)(pos + 2)

            Dim c1 As ComboBox
            Dim c2 As ComboBox
            Dim selectindex As Integer
            InsAPanel.Controls.ClearAndDispose()
            c1 = New ComboBox
            c1.Width = 200
            c2 = New ComboBox
            For Each row As Array In f1.EffectParam
                ' Here the combo index comes from column 4 instead of column 6. The same rule
                ' applies: the value must equal the row's position among the listed "Type" rows.
                If (Integer.Parse(row(4)) >= 0) And row(8) = "Type" Then
                    c1.Items.Add(row(10) + " " + row(11))
                    If (Int32.Parse(row(0)) = insAtypecatP And Int32.Parse(row(1)) = insAtypeP) Then
                        selectindex = Integer.Parse(row(4))
                        f1.InsATypeName(PartNo) = row(11)
                    End If
                End If
                If ((Int32.Parse(row(0)) = insAtypecatP) And Int32.Parse(row(1)) = insAtypeP) And row(8) = "Preset" Then
                    c2.Items.Add(row(10))
                End If
            Next
            c1.SelectedIndex = selectindex
            c1.DropDownStyle = ComboBoxStyle.DropDownList
            InsAPanel.Controls.Add(c1, 1, 0)
            AddHandler c1.SelectedIndexChanged, AddressOf InsAType_SelectedIndexChanged
            ' This uses the preset byte from the part dump as the index into the collected preset
            ' list, set before the handler is attached.
            c2.SelectedIndex = insApresetP
            c2.DropDownStyle = ComboBoxStyle.DropDownList
            InsAPanel.Controls.Add(c2, 2, 0)
            AddHandler c2.SelectedIndexChanged, AddressOf InsAPreset_SelectedIndexChanged

            For i = 0 To 23 'row
                ' Each part keeps its own 24 parameter names, cleared here so that unmatched slots
                ' stay empty.
                f1.InsAParamName(PartNo)(i) = ""
                For Each row As Array In f1.EffectParam
                    If (Integer.Parse(row(0)) = insAtypecatP And Integer.Parse(row(1)) = insAtypeP) And row(8) = "Param" And Integer.Parse(row(9)) = i Then
                        Dim l As New Label
                        l.Text = (i + 1).ToString
                        InsAPanel.Controls.Add(l, 0, i + 1)
                        Dim k As New Label ' parameter name
                        k.Width = 215
                        k.TextAlign = ContentAlignment.MiddleLeft
                        k.BorderStyle = BorderStyle.Fixed3D
                        If row.Length > 13 Then
                            If row(13) = "Linear" Then
                                k.Text = row(10) + " " + row(11) + "-" + row(12) + "([" + row(14) + "]-[" + row(15) + "])"
                            Else
                                k.Text = row(10) + " " + row(11) + "-" + row(12)
                            End If
                        Else
                            k.Text = row(10) + " " + row(11) + "-" + row(12)
                        End If
                        InsAPanel.Controls.Add(k, 1, i + 1)  ' parameter name
                        f1.InsAParamName(PartNo)(i) = row(10)

                        Dim v2t As CustomKnob.v2tDelegate
                        If row.Length > 13 Then
                            Select Case row.GetValue(13) 'enum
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
                            InsAParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Maroon, Color.White, Color.Pink, v2t, row)
                        Else
                            v2t = Nothing
                            InsAParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(row(11)), Integer.Parse(row(12)), Color.Navy, Color.White, Color.ForestGreen, v2t, row)
                        End If
                        ' This uses the same two-byte, times-&H80 decoding as the branch above,
                        ' read from DumpP(PartNo) at pos+3+i*2.
                        InsAParamKnob(i).Value = f1.DumpP(PartNo)(pos + 3 + (i * 2)) * &H80 + f1.DumpP(PartNo)(pos + 3 + (i * 2) + 1)
                        InsAPanel.Controls.Add(InsAParamKnob(i), 2, i + 1)

                        ' Both branches share the same handlers, so those handlers have to check
                        ' PartNo themselves to know which dump and fields apply.
                        AddHandler InsAParamKnob(i).ValueChanged, AddressOf InsAParamKnob_ValueChanged
                    End If
                Next 'row
            Next 'i
        End If

    End Sub

End Class
