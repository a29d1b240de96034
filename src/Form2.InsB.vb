' Rebuilds InsBPanel to show one insert-effect block taken from a received dump. When PartNo is -1
' it uses f1.DumpC and stores results in the f1.ADInsB fields; otherwise it uses f1.DumpP(PartNo)
' and the per-part f1.InsB arrays. Each branch finds an 11-byte header and reads the type
' category, type and preset bytes that follow it. It then builds a type list, a preset list and up
' to 24 knob rows from the f1.EffectParam rows. Handlers are attached only after the initial
' values are set.
Imports System.Math


Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispInsB()

        ' Runs before the search, so when the header is not found the panel is left empty rather
        ' than showing the previous effect.
        InsBPanel.Controls.ClearAndDispose()   'Funcパネルをクリア

        ' PartNo -1 selects the common dump; any other value is used as an index into f1.DumpP and
        ' the per-part arrays.
        If PartNo = -1 Then         'スタータス
            Dim o As Integer
            Dim rv As Integer
            Dim type As Integer
            Dim preset As Integer
            Dim typecat As Integer
            Dim ComboBox1 As ComboBox
            Dim ComboBox2 As ComboBox

            Dim address() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H44, &H0}

            ' Searches the first RecvLenC bytes from offset 0 for the 11-byte pattern; a negative
            ' result counts as not found.
            o = f1.ByteSearch(f1.DumpC, RecvLenC, address, 11, 0)

            If o < 0 Then
                MsgBox("InsB Data Not found")
                Exit Sub
            End If

            ' After the skip, o is the type category byte, o+1 the type, o+2 the preset, and o+3
            ' onward holds two bytes per parameter slot.
            o = o + 11  'アドレスの場所まで移動

            typecat = f1.DumpC(o)
            f1.ADInsBTypeCat = typecat

            rv = f1.DumpC(o + 1)
            f1.ADInsBType = rv
            preset = f1.DumpC(o + 2)

            InsBPanel.Controls.ClearAndDispose()

            ComboBox1 = New ComboBox
            ComboBox1.Width = 200
            ComboBox2 = New ComboBox

            ' In each EffectParam row, column 8 is the row kind, columns 0 and 1 identify the
            ' effect, and column 6 is the position in the type list. Rows with a negative column 6
            ' are left out of the list.
            For Each COL As Array In f1.EffectParam
                If (Integer.Parse(COL(6)) >= 0) And (COL(8) = "Type") Then
                    ComboBox1.Items.Add(COL(10) + " " + COL(11))

                    ' If no Type row matches the dump, type stays 0 and the first list entry is
                    ' selected.
                    If (Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv) Then
                        type = Integer.Parse(COL(6))
                        f1.ADInsBTypeName = COL(11)
                    End If

                End If
                ' Preset rows for the current effect are added in table order, and the preset byte
                ' is used directly as their index.
                If ((Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv)) And (COL(8) = "Preset") Then
                    ComboBox2.Items.Add(COL(10))
                End If
            Next

            ' This works only if the listed Type rows appear in table order with column 6 counting
            ' 0, 1, 2 and so on. An index at or beyond the item count throws
            ' ArgumentOutOfRangeException.
            ComboBox1.SelectedIndex = type
            ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
            InsBPanel.Controls.Add(ComboBox1, 1, 0)
            ' The handler is added after SelectedIndex is set, so loading the dump does not
            ' trigger it.
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf InsBType_SelectedIndexChanged

            ComboBox2.SelectedIndex = preset
            ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
            InsBPanel.Controls.Add(ComboBox2, 2, 0)
            AddHandler ComboBox2.SelectedIndexChanged, AddressOf InsBPreset_SelectedIndexChanged

            ' Up to 24 parameter slots, 0 to 23; InsBParamKnob must have at least 24 entries.
            For i As Integer = 0 To 23
                Dim Label As Label


                ' Blanks the name first so a slot with no Param row ends up with an empty name.
                f1.ADInsBParamName(i) = ""
                For Each COL As Array In f1.EffectParam

                    ' Column 9 is the slot number, and every row is scanned again for each slot.
                    ' If several rows match one slot, each adds its own labels and the last one
                    ' owns InsBParamKnob(i).
                    If ((Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv) And (COL(8) = "Param") And (Integer.Parse(COL(9)) = i)) Then

                        Label = New Label
                        ' Row captions are 1-based: slot 0 is shown as 1.
                        Label.Text = (i + 1).ToString
                        InsBPanel.Controls.Add(Label, 0, i + 1)
                        Label = New Label
                        Label.Width = 215
                        Label.TextAlign = ContentAlignment.MiddleLeft
                        Label.BorderStyle = BorderStyle.Fixed3D
                        ' Column 10 is the name, and columns 11 and 12 are the minimum and
                        ' maximum. Column 13, when present, is the display kind, and "Linear" rows
                        ' also show columns 14 and 15. For example, name "Depth" with 0 and 127
                        ' gives "Depth 0-127".
                        If COL.Length > 13 Then
                            If COL(13) = "Linear" Then
                                Label.Text = COL(10) + " " + COL(11) + "-" + COL(12) + "([" + COL(14) + "]-[" + COL(15) + "])"
                            Else
                                Label.Text = COL(10) + " " + COL(11) + "-" + COL(12)
                            End If
                        Else
                            Label.Text = COL(10) + " " + COL(11) + "-" + COL(12)
                        End If

                        InsBPanel.Controls.Add(Label, 1, i + 1)   'パラメータの値がMain 0〜127 sub 128〜 255A
                        f1.ADInsBParamName(i) = COL(10)


                        Dim V2TDelegate As CustomKnob.v2tDelegate

                        ' Column 13 picks the value-to-text converter. An unknown kind gives
                        ' Nothing, as does a row with no column 13.
                        If COL.Length > 13 Then
                            Select Case COL(13)
                                Case "%"
                                    V2TDelegate = AddressOf V2TPercent
                                Case "T3"
                                    V2TDelegate = AddressOf V2TT3
                                Case "T4"
                                    V2TDelegate = AddressOf V2TT4
                                Case "T5"
                                    V2TDelegate = AddressOf V2TT5
                                Case "Enum"
                                    V2TDelegate = AddressOf V2TEnum
                                Case "Linear"
                                    V2TDelegate = AddressOf V2TLinear
                                Case "DW"
                                    V2TDelegate = AddressOf V2TDW
                                Case "Tone"
                                    V2TDelegate = AddressOf k2tone2
                                Case "Pan"
                                    V2TDelegate = AddressOf V2Pan
                                Case Else
                                    V2TDelegate = Nothing
                            End Select
                            ' Rows with a display kind get maroon and pink colours, while rows
                            ' without one get navy and forest green.
                            InsBParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(COL(11)), Integer.Parse(COL(12)), Color.Maroon, Color.White, Color.Pink, V2TDelegate, COL)
                        Else
                            V2TDelegate = Nothing
                            InsBParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(COL(11)), Integer.Parse(COL(12)), Color.Navy, Color.White, Color.ForestGreen, V2TDelegate, COL)
                        End If

                        ' The value combines two bytes as high*128+low. For example, bytes 1 and
                        ' 16 give 144. Slot i starts at o+3+2i, so slot 23 reads o+49 and o+50.
                        InsBParamKnob(i).Value = f1.DumpC(o + 3 + i * 2) * 128 + f1.DumpC(o + 4 + i * 2)

                        InsBPanel.Controls.Add(InsBParamKnob(i), 2, i + 1)

                        ' The handler is attached after Value is set, so loading the dump does not
                        ' trigger it.
                        AddHandler InsBParamKnob(i).ValueChanged, AddressOf InsBParamKnob_ValueChanged

                    End If
                Next
            Next

        Else
            ' The per-part header differs from the common one in its last two varying bytes. The
            ' second of these is &H30+PartNo, so PartNo 2 gives &H32.
            Dim address() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H31, &H30 + PartNo, &H0}

            Dim o As Integer
            Dim rv As Integer
            Dim type As Integer
            Dim preset As Integer
            Dim typecat As Integer

            ' Each part has its own dump array, which is searched over its first RecvLenP bytes.
            o = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, address, 11, 0)
            If o < 0 Then
                MsgBox("InsB Data Not found")
                Exit Sub
            End If

            ' As in the common branch, o+0, o+1 and o+2 are the category, type and preset, and the
            ' parameter pairs follow.
            o = o + 11  'アドレスの場所まで移動

            typecat = f1.DumpP(PartNo)(o)
            f1.InsBTypeCat(PartNo) = typecat

            rv = f1.DumpP(PartNo)(o + 1)
            f1.InsBType(PartNo) = rv
            preset = f1.DumpP(PartNo)(o + 2)

            InsBPanel.Controls.ClearAndDispose()

            Dim ComboBox1 As New ComboBox
            ComboBox1.Width = 200
            Dim ComboBox2 As New ComboBox

            For Each COL As Array In f1.EffectParam
                ' The per-part list uses column 5 as the list position, where the common list uses
                ' column 6. The two lists can therefore offer different effects.
                If (Integer.Parse(COL(5)) >= 0) And (COL(8) = "Type") Then
                    ComboBox1.Items.Add(COL(10) + " " + COL(11))

                    If (Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv) Then
                        type = Integer.Parse(COL(5))
                        ' Stores the type name per part, so each part keeps its own name.
                        f1.InsBTypeName(PartNo) = COL(11)
                    End If

                End If
                If ((Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv)) And (COL(8) = "Preset") Then
                    ComboBox2.Items.Add(COL(10))
                End If
            Next

            ' Carries the same ordering requirement as the common list, with column 5 in place of
            ' column 6.
            ComboBox1.SelectedIndex = type
            ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
            InsBPanel.Controls.Add(ComboBox1, 1, 0)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf InsBType_SelectedIndexChanged

            ' The preset byte is used as an index here too, so it must be below the number of
            ' matching Preset rows.
            ComboBox2.SelectedIndex = preset
            ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
            InsBPanel.Controls.Add(ComboBox2, 2, 0)
            AddHandler ComboBox2.SelectedIndexChanged, AddressOf InsBPreset_SelectedIndexChanged

            For i As Integer = 0 To 23
                Dim Label As Label


                ' The per-part name array for PartNo must already hold at least 24 entries.
                f1.InsBParamName(PartNo)(i) = ""
                For Each COL As Array In f1.EffectParam

                    ' Uses the same slot matching as the common branch. The knobs are stored in
                    ' the shared InsBParamKnob array, which is replaced on every call.
                    If ((Integer.Parse(COL(0)) = typecat) And (Integer.Parse(COL(1)) = rv) And (COL(8) = "Param") And (Integer.Parse(COL(9)) = i)) Then

                        Label = New Label
                        Label.Text = (i + 1).ToString
                        InsBPanel.Controls.Add(Label, 0, i + 1)
                        Label = New Label
                        Label.Width = 215
                        Label.TextAlign = ContentAlignment.MiddleLeft
                        Label.BorderStyle = BorderStyle.Fixed3D
                        If COL.Length > 13 Then
                            If COL(13) = "Linear" Then
                                Label.Text = COL(10) + " " + COL(11) + "-" + COL(12) + "([" + COL(14) + "]-[" + COL(15) + "])"
                            Else
                                Label.Text = COL(10) + " " + COL(11) + "-" + COL(12)
                            End If
                        Else
                            Label.Text = COL(10) + " " + COL(11) + "-" + COL(12)
                        End If

                        InsBPanel.Controls.Add(Label, 1, i + 1)   'パラメータの値がMain 0〜127 sub 128〜 255A
                        f1.InsBParamName(PartNo)(i) = COL(10)


                        Dim V2TDelegate As CustomKnob.v2tDelegate

                        If COL.Length > 13 Then
                            Select Case COL(13)
                                Case "%"
                                    V2TDelegate = AddressOf V2TPercent
                                Case "T3"
                                    V2TDelegate = AddressOf V2TT3
                                Case "T4"
                                    V2TDelegate = AddressOf V2TT4
                                Case "T5"
                                    V2TDelegate = AddressOf V2TT5
                                Case "Enum"
                                    V2TDelegate = AddressOf V2TEnum
                                Case "Linear"
                                    V2TDelegate = AddressOf V2TLinear
                                Case "DW"
                                    V2TDelegate = AddressOf V2TDW
                                Case "Tone"
                                    V2TDelegate = AddressOf k2tone2
                                Case "Pan"
                                    V2TDelegate = AddressOf V2Pan
                                Case Else
                                    V2TDelegate = Nothing
                            End Select
                            ' Uses the same colour rule as above: a display kind in column 13
                            ' gives maroon, otherwise navy.
                            InsBParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(COL(11)), Integer.Parse(COL(12)), Color.Maroon, Color.White, Color.Pink, V2TDelegate, COL)
                        Else
                            V2TDelegate = Nothing
                            InsBParamKnob(i) = New CustomKnob(150, 28, Integer.Parse(COL(11)), Integer.Parse(COL(12)), Color.Navy, Color.White, Color.ForestGreen, V2TDelegate, COL)
                        End If

                        ' Decodes the value with the same high*128+low pairing, read from this
                        ' part's dump.
                        InsBParamKnob(i).Value = f1.DumpP(PartNo)(o + 3 + i * 2) * 128 + f1.DumpP(PartNo)(o + 4 + i * 2)

                        InsBPanel.Controls.Add(InsBParamKnob(i), 2, i + 1)

                        ' The knob's handler is attached only after its value is loaded from the
                        ' dump.
                        AddHandler InsBParamKnob(i).ValueChanged, AddressOf InsBParamKnob_ValueChanged

                    End If
                Next
            Next
        End If

    End Sub

End Class
