' Builds and services the element table of an AWM part. DispAWMAll locates each of the eight
' element blocks in the part's dump f1.DumpP and creates one table row of controls per element,
' filled from that block. Each row handler finds its element with Array.IndexOf on the control
' arrays DispAWMAll filled, then sends the new value with the same address to f1.PutSysParam and
' f1.PutSysParamMem. ElSelect, filled here, is also what the LFO and EQ handlers use to find the
' selected element. A rebuild replaces every array entry, so handlers look the element up on each
' event rather than keeping references.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------AWMedit-----------------------------------------------------------------

    Private Sub DispAWMAll()
        ' Old rows are disposed before the PartNo and PartType check, so a part that is not AWM
        ' leaves the table empty.
        AWMEditPanel1.Controls.ClearAndDispose()

        EGCanvas.Image?.Dispose()
        EGCanvas.Image = Nothing

        Dim adr As Integer
        ' Header pattern searched for in the dump; bytes 8 and 9 are overwritten for each element.
        Dim sd As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}


        If Me.PartNo = -1 OrElse PartType <> "AWM" Then Exit Sub

        For el As Integer = 0 To 7
            '-----------------------------------------------エレメント番号の取得-------------------------------------------------------
            sd(8) = &H41
            ' Middle address byte: element in the high nibble, part in the low one, so element 1
            ' of part 4 is 16 + 4 = 20.
            sd(9) = 16 * el + PartNo
            adr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
            ' adr skips the 11-byte header, so adr + n reads the parameter whose low address byte
            ' is n; the handlers below write the same n (0, 2, 12, 13 to 16, 23, 40, 73, 74).
            adr += 11

            '-----------------------------------------------Element番号の表示------------------------------------------------------
            Dim lbNo As New Label
            lbNo.TextAlign = ContentAlignment.MiddleCenter
            lbNo.BorderStyle = BorderStyle.Fixed3D
            lbNo.Text = (el + 1).ToString()
            ' Columns are fixed per row: 0 select button, 1 number, 2 switch, then key assign,
            ' group, waveform number, category, subcategory, name, velocity range, key range,
            ' insertion, coarse, fine and level in columns 3 to 14.
            AWMEditPanel1.Controls.Add(lbNo, 1, el)

            '-----------------------------------------------Elスイッチの取得・表示---------------------------------------------------
            ElSw(el) = New CheckBox
            ' The stored byte becomes a CheckState, 0 unchecked and 1 checked.
            ElSw(el).CheckState = f1.DumpP(PartNo)(adr)
            AWMEditPanel1.Controls.Add(ElSw(el), 2, el)
            ' Handlers are attached only after each control's value is set, so building the table
            ' sends nothing to f1.
            AddHandler ElSw(el).CheckedChanged, AddressOf AWMEditElSw_CheckedChanged

            '-----------------------------------------------エレメントの有効選択丸------------------------------------------------------------
            ElSelect(el) = New RadioButton
            AWMEditPanel1.Controls.Add(ElSelect(el), 0, el)
            ' The eight radio buttons share one parent panel, so checking one unchecks the others,
            ' which keeps exactly one match for the first-checked loops in the LFO and EQ
            ' handlers.
            AddHandler ElSelect(el).Click, AddressOf ElEGSelect_Click

            '------------------------------------------------Key-Assignの取得・表示--------------------------------------------------------
            XA(el) = New ComboBox
            XA(el).Items.AddRange(New Object() {"Normal", "Legato", "KeyOff", "Cycle", "Random", "A.SwOff", "A.Sw1On", "A.Sw2On"})
            XA(el).DropDownStyle = ComboBoxStyle.DropDownList
            ' A stored byte outside the item range makes this assignment throw
            ' ArgumentOutOfRangeException; the same holds for the group and insertion boxes.
            XA(el).SelectedIndex = f1.DumpP(PartNo)(adr + 12)
            AWMEditPanel1.Controls.Add(XA(el), 3, el)
            AddHandler XA(el).SelectedIndexChanged, AddressOf XA_SelectedIndexchanged

            '------------------------------------------------Pressure-Groupの取得・表示-------------------------------------------------------
            ElGroup(el) = New ComboBox
            ElGroup(el).Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
            ElGroup(el).DropDownStyle = ComboBoxStyle.DropDownList
            ElGroup(el).SelectedIndex = f1.DumpP(PartNo)(adr + 2)
            AWMEditPanel1.Controls.Add(ElGroup(el), 4, el)
            AddHandler ElGroup(el).SelectedIndexChanged, AddressOf ElGroup_SelectedIndexchanged

            '------------------------------------------------波形No,検索------------------------------------------------------------------------------
            ElWFNo(el) = New Label
            ElWFNo(el).TextAlign = ContentAlignment.MiddleCenter
            ElWFNo(el).BorderStyle = BorderStyle.Fixed3D


            ' The waveform number is a 14-bit value, high × 128 + low. It is 1-based, so rows of
            ' f1.Waveform are looked up at wfno − 1; a stored 0, no waveform, leaves the names empty.
            Dim wfno As Integer = f1.DumpP(PartNo)(adr + 3) * 128 + f1.DumpP(PartNo)(adr + 4)
            ' D4 pads to four digits, so 42 shows as "0042"; ElName_Click parses this text back
            ' into the number.
            ElWFNo(el).Text = wfno.ToString("D4")
            AWMEditPanel1.Controls.Add(ElWFNo(el), 5, el)
            '------------------------------------------------カテゴリー検索------------------------------------------------------------------------------
            ElCat(el) = New Label
            ElCat(el).TextAlign = ContentAlignment.MiddleCenter
            ElCat(el).BorderStyle = BorderStyle.Fixed3D
            ' Column 2 of the f1.Waveform row fills the category, column 3 the subcategory and
            ' column 1 the name button.
            If wfno > 0 Then ElCat(el).Text = f1.Waveform(wfno - 1)(2)
            AWMEditPanel1.Controls.Add(ElCat(el), 6, el)
            '------------------------------------------------サブカテゴリー検索------------------------------------------------------------------------------
            ElSubCat(el) = New Label
            ElSubCat(el).TextAlign = ContentAlignment.MiddleCenter
            ElSubCat(el).BorderStyle = BorderStyle.Fixed3D
            If wfno > 0 Then ElSubCat(el).Text = f1.Waveform(wfno - 1)(3)
            AWMEditPanel1.Controls.Add(ElSubCat(el), 7, el)

            '------------------------------------------------波形名検索------------------------------------------------------------------------------
            ElName(el) = New Button
            ElName(el).ForeColor = Color.White
            ElName(el).BackColor = Color.FromArgb(82, 144, 139)
            ElName(el).Width = 150
            If wfno > 0 Then ElName(el).Text = f1.Waveform(wfno - 1)(1)
            AWMEditPanel1.Controls.Add(ElName(el), 8, el)
            AddHandler ElName(el).Click, AddressOf ElName_Click

            '-----------------------------------------------ベロシティレンジの取得・表示---------------------------------------------------
            VLimit(el) = New RangeBar(120, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), Nothing, Nothing)
            VLimit(el).Value1 = f1.DumpP(PartNo)(adr + 15)
            VLimit(el).Value2 = f1.DumpP(PartNo)(adr + 16)
            AWMEditPanel1.Controls.Add(VLimit(el), 9, el)
            AddHandler VLimit(el).Value1Changed, AddressOf VLimit_ValueLowChanged
            AddHandler VLimit(el).Value2Changed, AddressOf VLimit_ValueHighChanged

            '------------------------------------------------キーレンジ値の取得・表示--------------------------------------------------------------------
            NLimit(el) = New RangeBar(120, 28, 0, 127, Color.FromArgb(231, 71, 46), Color.White, Color.FromArgb(82, 144, 139), AddressOf k2tone2, Nothing)
            NLimit(el).Value1 = f1.DumpP(PartNo)(adr + 13)
            NLimit(el).Value2 = f1.DumpP(PartNo)(adr + 14)
            AWMEditPanel1.Controls.Add(NLimit(el), 10, el)

            AddHandler NLimit(el).Value1Changed, AddressOf NLimit_ValueLowChanged
            AddHandler NLimit(el).Value2Changed, AddressOf NLimit_ValueHighChanged

            '----------------------------------------------Connect-FX-Insertionの表示----------------------------------------------------------
            ElConnectFx(el) = New ComboBox
            ElConnectFx(el).Items.AddRange(New Object() {"Thru", "InsA", "InsB"})
            ElConnectFx(el).DropDownStyle = ComboBoxStyle.DropDownList
            ElConnectFx(el).SelectedIndex = f1.DumpP(PartNo)(adr + 23)
            AWMEditPanel1.Controls.Add(ElConnectFx(el), 11, el)
            AddHandler ElConnectFx(el).SelectedIndexChanged, AddressOf ElConnectFx_SelectedIndexchanged

            '------------------------------------------------Coarse値の取得・表示-------------------------------------------------------
            ElCoarse(el) = New CustomKnob(100, 28, 16, 112, Color.Red, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
            ElCoarse(el).Value = f1.DumpP(PartNo)(adr + 73)
            AWMEditPanel1.Controls.Add(ElCoarse(el), 12, el)
            AddHandler ElCoarse(el).ValueChanged, AddressOf ElCoarse_ValueChanged
            '------------------------------------------------Fine値の取得・表示------------------------------------------------------------------------
            ElFine(el) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
            ElFine(el).Value = f1.DumpP(PartNo)(adr + 74)
            AWMEditPanel1.Controls.Add(ElFine(el), 13, el)
            AddHandler ElFine(el).ValueChanged, AddressOf ElFine_ValueChanged

            '-----------------------------------------------エレメントレベルの取得・表示----------------------------------------------------------------------
            ElLevel(el) = New CustomKnob(100, 28, 0, 127, Color.Red, Color.White, Color.ForestGreen, Nothing, Nothing)
            ElLevel(el).Value = f1.DumpP(PartNo)(adr + 40)
            AWMEditPanel1.Controls.Add(ElLevel(el), 14, el)
            AddHandler ElLevel(el).ValueChanged, AddressOf ElLevel_ValueChanged

        Next

    End Sub

    Private Sub ElName_Click(sender As Button, e As EventArgs)
        ' The clicked button's position in ElName is the element; it and its waveform number are
        ' stored in AWMEl and AWMWFNumber before the dialog opens.
        AWMEl = Array.IndexOf(ElName, sender)
        ' Parses the four-digit label text, so "0042" gives 42.
        AWMWFNumber = Integer.Parse(ElWFNo(AWMEl).Text)

        Dim ws1 As New WaveSearch()
        ws1.ShowDialog(Me)
        If ws1.Changed Then
            ' The table is rebuilt only when the dialog reports Changed; a rebuild replaces every
            ' control, ElSelect included.
            DispAWMAll()
        End If
        ws1.Dispose()

        ' After a rebuild ElSelect holds new buttons, so indexing by AWMEl clicks the current one
        ' for that element; PerformClick raises Click and runs ElEGSelect_Click as a user click
        ' would, and clearing ActiveControl then takes focus off every control.
        ElSelect(AWMEl).PerformClick()
        Me.ActiveControl = Nothing
    End Sub

    Private Sub AWMEditElSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        ' IndexOf gives the element because DispAWMAll stored each control at its element's index.
        Dim i As Integer = Array.IndexOf(ElSw, sender)
        With f1
            Dim data(2) As Byte
            ' Written at &H41 offset 0, the same byte DispAWMAll reads into CheckState.
            data(0) = sender.CheckState
            .PutSysParam(&H41, 16 * i + PartNo, 0, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 0, data, 1)
        End With
    End Sub

    Private Sub XA_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(XA, sender)
        With f1
            Dim data(2) As Byte
            ' SelectedIndex is -1 when nothing is selected, and the conversion to Byte then
            ' throws OverflowException. Any value above 255 also throws.
            data(0) = sender.SelectedIndex
            .PutSysParam(&H41, 16 * i + PartNo, 12, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 12, data, 1)
        End With
    End Sub

    Private Sub ElGroup_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(ElGroup, sender)
        With f1
            Dim data(2) As Byte
            data(0) = sender.SelectedIndex
            ' The group index 0 to 7 goes to offset 2, the byte DispAWMAll reads back into this
            ' box.
            .PutSysParam(&H41, 16 * i + PartNo, 2, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 2, data, 1)
        End With
    End Sub

    Private Sub VLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(VLimit, sender)
        With f1
            Dim data(2) As Byte
            ' Value1 is the lower end of the velocity range and goes to offset 15; the upper end
            ' goes to 16 in the next handler.
            data(0) = e.Value1
            .PutSysParam(&H41, 16 * i + PartNo, 15, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 15, data, 1)
        End With
    End Sub

    Private Sub VLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(VLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = e.Value2
            .PutSysParam(&H41, 16 * i + PartNo, 16, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 16, data, 1)
        End With
    End Sub

    Private Sub NLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(NLimit, sender)
        With f1
            Dim data(2) As Byte
            ' Lower key to offset 13, upper key to offset 14 in the next handler.
            data(0) = e.Value1
            .PutSysParam(&H41, 16 * i + PartNo, 13, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 13, data, 1)
        End With
    End Sub

    Private Sub NLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(NLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = e.Value2
            .PutSysParam(&H41, 16 * i + PartNo, 14, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 14, data, 1)
        End With
    End Sub

    Private Sub ElConnectFx_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(ElConnectFx, sender)
        With f1
            Dim data(2) As Byte
            ' Index 0 is Thru, 1 InsA and 2 InsB, stored at offset 23.
            data(0) = sender.SelectedIndex
            .PutSysParam(&H41, 16 * i + PartNo, 23, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 23, data, 1)
        End With
    End Sub

    Private Sub ElCoarse_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElCoarse, sender)
        With f1
            Dim data(2) As Byte
            ' The knob's Value, not its EGOffset text, is stored at offset 73; fine uses offset 74
            ' the same way.
            data(0) = e.Value
            .PutSysParam(&H41, 16 * i + PartNo, 73, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 73, data, 1)
        End With
    End Sub

    Private Sub ElFine_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElFine, sender)
        With f1
            Dim data(2) As Byte
            data(0) = e.Value
            .PutSysParam(&H41, 16 * i + PartNo, 74, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 74, data, 1)
        End With
    End Sub

    Private Sub ElLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElLevel, sender)
        With f1
            Dim data(2) As Byte
            ' Level is stored in one byte at offset 40.
            data(0) = e.Value
            .PutSysParam(&H41, 16 * i + PartNo, 40, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 40, data, 1)
        End With
    End Sub

End Class
