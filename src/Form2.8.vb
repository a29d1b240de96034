Imports System.Drawing.Drawing2D

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------PEG---------------------------------------------------------

    Private Sub PEGGraph(ByVal el As Integer)
        '-----------------------------------------------------------------------------------------------------------------------エンベロープ表示
        Dim sd As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}
        sd(8) = &H41
        ' The header is matched with byte 8 as block and byte 9 as 16 × element + part. For
        ' element 2 of part 3 that is 35.
        sd(9) = CByte(16 * el + PartNo)
        Dim adr As Integer
        ' The search is bounded by RecvLenP, the byte count actually received, rather than by the
        ' buffer size.
        adr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
        ' This skips the 11 header bytes, so the offsets below count from the first data byte.
        adr += 11

        Dim rate1 As Integer = f1.DumpP(PartNo)(adr + 81)                       'Peg各数値の取得
        Dim rate2 As Integer = f1.DumpP(PartNo)(adr + 82)
        Dim rate3 As Integer = f1.DumpP(PartNo)(adr + 83)
        Dim rate4 As Integer = f1.DumpP(PartNo)(adr + 84)
        Dim rate5 As Integer = f1.DumpP(PartNo)(adr + 85)
        ' Each level is two 7-bit bytes, high × 128 + low, stored with a +128 bias. Bytes 1,0 give
        ' 0, bytes 0,0 give −128 and bytes 1,127 give 127.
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
        ' With rx = 0.5, four rates of at most 127 plus the 80 gap and a fifth rate reach x = 10 +
        ' 715 × 0.5 ≈ 367, inside the 400-pixel bitmap.
        Dim rx As Single = 0.5
        ' With ry = 0.7, level 127 lands near y = 11 and level −128 near y = 190, the ends of the
        ' drawn y axis. Level 0 sits on the x axis at y = 100.
        Dim ry As Single = 0.7
        pnt(0) = New Point(10, CInt(100 - lev1 * ry))
        pnt(1) = New Point(CInt(10 + rate1 * rx), CInt(100 - lev1 * ry))
        ' Each x is the running sum of the earlier rates, so a rate of 0 puts two points on the
        ' same x.
        pnt(2) = New Point(CInt(10 + (rate1 + rate2) * rx), CInt(100 - lev2 * ry))
        pnt(3) = New Point(CInt(10 + (rate1 + rate2 + rate3) * rx), CInt(100 - lev3 * ry))
        pnt(4) = New Point(CInt(10 + (rate1 + rate2 + rate3 + rate4) * rx), CInt(100 - lev4 * ry))
        ' A fixed gap of 80 rate units (40 px), drawn dotted, holds level 4 before the fifth rate
        ' runs to level 5.
        Dim pnt1 As New Point(CInt(10 + (rate1 + rate2 + rate3 + rate4 + 80) * rx), CInt(100 - lev4 * ry))
        Dim pnt2 As New Point(CInt(10 + (rate1 + rate2 + rate3 + rate4 + 80 + rate5) * rx), CInt(100 - lev5 * ry))
        g.DrawLines(p, pnt)
        g.DrawLine(cp, pnt(4), pnt1)
        g.DrawLine(p, pnt1, pnt2)
        For i As Integer = 0 To 4
            g.DrawEllipse(Pens.Yellow, pnt(i).X - 3, pnt(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, pnt1.X - 3, pnt1.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, pnt2.X - 3, pnt2.Y - 3, 5, 5)
        ' The bitmap is handed to the canvas and left undisposed here, because the PictureBox
        ' keeps drawing from it. Only the Graphics object and the pens are released.
        EGCanvas.Image?.Dispose()
        EGCanvas.Image = bmp
        g.Dispose()
        p.Dispose()
        cp.Dispose()
        pa.Dispose()
    End Sub

    '---------------------------------------------------LFO---------------------------------------------------------

    Private Sub ElLFOWave_SelectedIndexchanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        ' If no element button is checked, the loop runs out with el = 8, and the address byte
        ' becomes 128 + PartNo. The same loop recurs in every handler below.
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        ' The array holds three bytes, but only the count given as the last argument (1 or 2) is
        ' sent and stored.
        Dim sd(2) As Byte
        sd(0) = CByte(sender.SelectedIndex)
        ' The value goes to the instrument first and is then written into the local dump at the
        ' same address, so later redraws read it back. The offset matches the dump position after
        ' the header: the EQ type written at 50 is read back at adr + 50.
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 58, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 58, sd, 1)
    End Sub

    Private Sub ElLFOSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 61, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 61, sd, 1)
    End Sub

    Private Sub IsElLFOExOn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        ' CheckState converts to 0 for unchecked and 1 for checked.
        sd(0) = CByte(sender.CheckState)
        f1.PutSysParam(&H41, CByte(16 * el + PartNo), 31, sd, 1)
        f1.PutSysParamMem(PartNo, &H41, CByte(16 * el + PartNo), 31, sd, 1)
    End Sub

    Private Sub ElLFOExSpeed_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        ' A 14-bit value is split into two 7-bit bytes: 300 gives 2 and 44. The display code
        ' rebuilds it as high × 128 + low.
        sd(0) = CByte(Int(e.Value / 128))
        sd(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H41, CByte(16 * el + PartNo), 32, sd, 2)
        f1.PutSysParamMem(PartNo, &H41, CByte(16 * el + PartNo), 32, sd, 2)
    End Sub

    Private Sub ElLFODelayTime_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 60, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 60, sd, 1)
    End Sub

    Private Sub ElLFOFadeIn_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 65, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 65, sd, 1)
    End Sub

    Private Sub ElLFOKeyOnReset_SelectedIndexchanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(sender.SelectedIndex)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 59, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 59, sd, 1)
    End Sub

    Private Sub ElLFOPMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 63, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 63, sd, 1)
    End Sub

    Private Sub ElLFOFMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 64, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 64, sd, 1)
    End Sub

    Private Sub ElLFOAMD_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 62, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 62, sd, 1)
    End Sub

    '---------------------------------------------------EQ---------------------------------------------------------

    Private Sub ElEQType_SelectedIndexChanged(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(sender.SelectedIndex)
        Dim adr As Integer = f1.PutSysParam(&H42, CByte(16 * el + PartNo), 50, sd, 1)
        adr = f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 50, sd, 1)

        ' The EQ values sit in the 0x42 block of the element, not in the 0x41 block used for the
        ' element rows and the pitch envelope.
        Dim sd2 As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}
        sd2(8) = &H42
        sd2(9) = CByte(16 * el + PartNo)
        adr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd2, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
        adr += 11

        ' The whole EQ panel is rebuilt because the set of knobs depends on the type. A new
        ' ComboBox replaces the one that raised this event.
        AWMEditPanel6.Controls.ClearAndDispose()
        ElEQType(el) = New ComboBox
        ElEQType(el).Items.AddRange(New Object() {"2-band", "P.EQ", "Boost6", "Boost12", "Boost18", "Thru"})
        ' This reads the type stored just above by PutSysParamMem, so the rebuilt panel shows the
        ' new type.
        ElEQType(el).SelectedIndex = f1.DumpP(PartNo)(adr + 50)
        ElEQType(el).DropDownStyle = ComboBoxStyle.DropDownList
        AWMEditPanel6.Controls.Add(ElEQType(el), 0, 0)
        ' SelectedIndex is set before the handler is attached, so filling the combo from the dump
        ' does not re-enter this method or send the value back. Every control built below follows
        ' the same order.
        AddHandler ElEQType(el).SelectedIndexChanged, AddressOf ElEQType_SelectedIndexChanged

        ' Only index 0 (2-band: two frequency/gain pairs) and index 1 (P.EQ: one frequency/gain
        ' plus Q) get knobs. Boost and Thru show the type combo alone.
        If ElEQType(el).SelectedIndex = 0 Then
            ElEQ1Freq(el) = New CustomKnob(100, 28, 46, 182, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ' The frequency is two 7-bit bytes, rebuilt the same way ElEQ1Freq_ValueChanged splits
            ' it.
            ElEQ1Freq(el).Value = f1.DumpP(PartNo)(adr + 52) * 128 + f1.DumpP(PartNo)(adr + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(el), 1, 0)
            AddHandler ElEQ1Freq(el).ValueChanged, AddressOf ElEQ1Freq_ValueChanged

            ElEQ1Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ1Gain(el).Value = f1.DumpP(PartNo)(adr + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(el), 2, 0)
            AddHandler ElEQ1Gain(el).ValueChanged, AddressOf ElEQ1Gain_ValueChanged

            ElEQ2Freq(el) = New CustomKnob(100, 28, 131, 241, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ElEQ2Freq(el).Value = f1.DumpP(PartNo)(adr + 55) * 128 + f1.DumpP(PartNo)(adr + 56)
            AWMEditPanel6.Controls.Add(ElEQ2Freq(el), 1, 1)
            AddHandler ElEQ2Freq(el).ValueChanged, AddressOf ElEQ2Freq_ValueChanged

            ElEQ2Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ2Gain(el).Value = f1.DumpP(PartNo)(adr + 57)
            AWMEditPanel6.Controls.Add(ElEQ2Gain(el), 2, 1)
            AddHandler ElEQ2Gain(el).ValueChanged, AddressOf ElEQ2Gain_ValueChanged
        ElseIf ElEQType(el).SelectedIndex = 1 Then
            ElEQ1Freq(el) = New CustomKnob(100, 28, 83, 251, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3Str, Nothing)
            ElEQ1Freq(el).Value = f1.DumpP(PartNo)(adr + 52) * 128 + f1.DumpP(PartNo)(adr + 53)
            AWMEditPanel6.Controls.Add(ElEQ1Freq(el), 1, 0)
            AddHandler ElEQ1Freq(el).ValueChanged, AddressOf ElEQ1Freq_ValueChanged

            ElEQ1Gain(el) = New CustomKnob(100, 28, 32, 96, Color.Navy, Color.White, Color.ForestGreen, AddressOf EQ3G, Nothing)
            ElEQ1Gain(el).Value = f1.DumpP(PartNo)(adr + 54)
            AWMEditPanel6.Controls.Add(ElEQ1Gain(el), 2, 0)
            AddHandler ElEQ1Gain(el).ValueChanged, AddressOf ElEQ1Gain_ValueChanged

            ElEQQ(el) = New CustomKnob(100, 28, 0, 31, Color.Navy, Color.White, Color.ForestGreen, AddressOf ElEQQStr, Nothing)
            ElEQQ(el).Value = f1.DumpP(PartNo)(adr + 51)
            AWMEditPanel6.Controls.Add(ElEQQ(el), 0, 1)
            AddHandler ElEQQ(el).ValueChanged, AddressOf ElEQQ_ValueChanged
        End If
    End Sub

    Private Sub ElEQQ_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 51, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 51, sd, 1)
    End Sub

    Private Sub ElEQ1Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(Int(e.Value / 128))
        sd(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 52, sd, 2)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 52, sd, 2)
    End Sub

    Private Sub ElEQ1Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 54, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 54, sd, 1)
    End Sub

    Private Sub ElEQ2Freq_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(Int(e.Value / 128))
        sd(1) = CByte(e.Value Mod 128)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 55, sd, 2)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 55, sd, 2)
    End Sub

    Private Sub ElEQ2Gain_ValueChanged(ByVal sender As CustomKnob, ByVal e As CustomKnobEventArgs)
        Dim el As Integer
        For el = 0 To 7
            If ElSelect(el).Checked Then Exit For
        Next
        Dim sd(2) As Byte
        sd(0) = CByte(e.Value)
        f1.PutSysParam(&H42, CByte(16 * el + PartNo), 57, sd, 1)
        f1.PutSysParamMem(PartNo, &H42, CByte(16 * el + PartNo), 57, sd, 1)
    End Sub

    '--------------------------------------------------------------------AWMedit-----------------------------------------------------------------

    Private Sub DispAWMAll()
        ' The rows and the graph are cleared before the early exit, so a part that is unset or not
        ' AWM shows an empty editor.
        AWMEditPanel1.Controls.ClearAndDispose()

        EGCanvas.Image?.Dispose()
        EGCanvas.Image = Nothing

        Dim adr As Integer
        Dim sd As Byte() = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}


        ' PartNo = -1 means no part is chosen. Exiting here keeps DumpP(-1) from being indexed.
        If Me.PartNo = -1 OrElse PartType <> "AWM" Then Exit Sub

        For el As Integer = 0 To 7
            '-----------------------------------------------エレメント番号の取得-------------------------------------------------------
            sd(8) = &H41
            sd(9) = CByte(16 * el + PartNo)
            adr = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, sd, 11, 0)    'データダンプでエレメントが出てくる先頭位置を探す
            adr += 11

            '-----------------------------------------------Element番号の表示------------------------------------------------------
            Dim lbNo As New Label
            lbNo.TextAlign = ContentAlignment.MiddleCenter
            lbNo.BorderStyle = BorderStyle.Fixed3D
            lbNo.Text = (el + 1).ToString()
            ' Grid row = element. Column 0 holds the select button, column 1 the number, and then
            ' the switch, key assign and group follow.
            AWMEditPanel1.Controls.Add(lbNo, 1, el)

            '-----------------------------------------------Elスイッチの取得・表示---------------------------------------------------
            ElSw(el) = New CheckBox
            ' The stored byte is used directly as the CheckState, 0 unchecked and 1 checked.
            ElSw(el).CheckState = f1.DumpP(PartNo)(adr)
            AWMEditPanel1.Controls.Add(ElSw(el), 2, el)
            AddHandler ElSw(el).CheckedChanged, AddressOf AWMEditElSw_CheckedChanged

            '-----------------------------------------------エレメントの有効選択丸------------------------------------------------------------
            ElSelect(el) = New RadioButton
            AWMEditPanel1.Controls.Add(ElSelect(el), 0, el)
            AddHandler ElSelect(el).Click, AddressOf ElEGSelect_Click

            '------------------------------------------------Key-Assignの取得・表示--------------------------------------------------------
            XA(el) = New ComboBox
            XA(el).Items.AddRange(New Object() {"Normal", "Legato", "KeyOff", "Cycle", "Random", "A.SwOff", "A.Sw1On", "A.Sw2On"})
            XA(el).DropDownStyle = ComboBoxStyle.DropDownList
            ' The byte is used as a list index, so it must be 0–7 for the eight entries, or
            ' SelectedIndex throws.
            XA(el).SelectedIndex = f1.DumpP(PartNo)(CInt(adr + 12))
            AWMEditPanel1.Controls.Add(XA(el), 3, el)
            AddHandler XA(el).SelectedIndexChanged, AddressOf XA_SelectedIndexchanged

            '------------------------------------------------Pressure-Groupの取得・表示-------------------------------------------------------
            ElGroup(el) = New ComboBox
            ElGroup(el).Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
            ElGroup(el).DropDownStyle = ComboBoxStyle.DropDownList
            ' The group byte is 0-based while the list shows "1"–"8".
            ElGroup(el).SelectedIndex = f1.DumpP(PartNo)(CInt(adr + 2))
            AWMEditPanel1.Controls.Add(ElGroup(el), 4, el)
            AddHandler ElGroup(el).SelectedIndexChanged, AddressOf ElGroup_SelectedIndexchanged

            '------------------------------------------------波形No,検索------------------------------------------------------------------------------
            ElWFNo(el) = New Label
            ElWFNo(el).TextAlign = ContentAlignment.MiddleCenter
            ElWFNo(el).BorderStyle = BorderStyle.Fixed3D


            ' The waveform number is a 14-bit value, high × 128 + low. It is 1-based, so rows of
            ' f1.Waveform are looked up at wfno − 1; a stored 0, no waveform, leaves the names empty.
            Dim wfno As Integer = f1.DumpP(PartNo)(adr + 3) * 128 + f1.DumpP(PartNo)(adr + 4)
            ' D4 pads to four digits: 37 shows as "0037".
            ElWFNo(el).Text = wfno.ToString("D4")
            AWMEditPanel1.Controls.Add(ElWFNo(el), 5, el)
            '------------------------------------------------カテゴリー検索------------------------------------------------------------------------------
            ElCat(el) = New Label
            ElCat(el).TextAlign = ContentAlignment.MiddleCenter
            ElCat(el).BorderStyle = BorderStyle.Fixed3D
            ' Columns 2, 3 and 1 of the waveform row feed the category, subcategory and name
            ' cells.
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
            ' The velocity low/high bytes are at 15/16. The key range shown in the next column
            ' comes earlier in the dump, at 13/14.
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
            ' The byte indexes Thru/InsA/InsB, so only 0–2 are accepted.
            ElConnectFx(el).SelectedIndex = f1.DumpP(PartNo)(adr + 23)
            AWMEditPanel1.Controls.Add(ElConnectFx(el), 11, el)
            AddHandler ElConnectFx(el).SelectedIndexChanged, AddressOf ElConnectFx_SelectedIndexchanged

            '------------------------------------------------Coarse値の取得・表示-------------------------------------------------------
            ElCoarse(el) = New CustomKnob(100, 28, 16, 112, Color.Red, Color.White, Color.ForestGreen, AddressOf EGOffset, Nothing)
            ' Coarse is at offset 73 and Fine at 74. Both are shown through EGOffset.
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
            ' The element level is one byte at offset 40, 0–127, with no display formatter.
            ElLevel(el).Value = f1.DumpP(PartNo)(adr + 40)
            AWMEditPanel1.Controls.Add(ElLevel(el), 14, el)
            AddHandler ElLevel(el).ValueChanged, AddressOf ElLevel_ValueChanged

        Next

    End Sub


End Class
