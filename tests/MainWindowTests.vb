''' <summary>
''' Exercises the main window directly: private handlers are called by name through the harness, and
''' each change is checked three ways. The checks are the logged messages, the bytes in the cached
''' dumps located with Block, and the controls after GetCurrent reads the instrument anew. Part
''' files are saved from one part's cache and loaded into another. Incoming notes are fed by
''' appending lines to the input file.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub RenamingThePerformanceWritesTwentyBytesAndTheCache()
        Dim f1 = Connect()
        ClearLog()
        ' The name is changed between the double-click handler and the Enter KeyUp handler, the
        ' order a user would follow.
        Invoke(f1, "PerformanceName_MouseDoubleClick", f1.PerformanceName, EventArgs.Empty)
        f1.PerformanceName.Focus()
        f1.PerformanceName.Text = "Renamed"
        Invoke(f1, "PerformanceName_KeyUp", f1.PerformanceName, New KeyEventArgs(Keys.Enter))
        Application.DoEvents()
        ' Each of the 20 name bytes goes out as its own one-byte write at offsets 0 to 19: offset
        ' 6 holds the "d" of "Renamed" and offset 19 holds padding space &H20.
        Dim writes = Sent().Where(Function(l) l.StartsWith("F0 43 10 7F 1C 02 30 40")).ToArray()
        Assert.Equal(20, writes.Length)
        Assert.Equal(Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H30, &H40, 6, AscW("d"c), &HF7), writes(6))
        Assert.Equal(Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H30, &H40, 19, &H20, &HF7), writes(19))
        ' The cache holds the same 20 bytes, the name padded with spaces.
        Assert.Equal("Renamed             ", Text.Encoding.ASCII.GetString(f1.DumpC, Block(f1, -1, &H30, &H40), 20))
        f1.GetCurrent.PerformClick()
        Assert.Equal("Renamed", f1.PerformanceName.Text.Trim())
        Release(f1)
    End Sub

    <Fact>
    Public Sub PartTableSwitchesNotesSoloAndArpeggioAndTheKnobs()
        Dim f1 = Connect()
        Dim pno = Item(Of Label)(f1, "pno", 1)
        ' The first click turns the part's notes off (transparent, flag False), and the second
        ' restores them (pink).
        Invoke(f1, "pno_click", pno, EventArgs.Empty)
        Assert.Equal(Color.Transparent, pno.BackColor)
        Assert.False(CType(Field(f1, "shouldNoteOnOff"), Boolean())(1))
        Invoke(f1, "pno_click", pno, EventArgs.Empty)
        Assert.Equal(Color.Pink, pno.BackColor)

        ' solo is read once, so the later asserts pass only because the handlers update this same
        ' array; entry 16 is True while one part is soloed and False once clicking the soloed part
        ' again restores all sixteen.
        Dim solo = CType(Field(f1, "solo"), Boolean())
        Invoke(f1, "psolo_click", Item(Of Label)(f1, "psolo", 2), EventArgs.Empty)
        Assert.True(solo(2) AndAlso Not solo(1) AndAlso solo(16))
        Invoke(f1, "psolo_click", Item(Of Label)(f1, "psolo", 0), EventArgs.Empty)
        Assert.True(solo(0) AndAlso Not solo(2))
        Invoke(f1, "psolo_click", Item(Of Label)(f1, "psolo", 0), EventArgs.Empty)
        Assert.True(solo.Take(16).All(Function(s) s) AndAlso Not solo(16))

        ClearLog()
        ' The offset is taken before the changes; each control below sends exactly one write, in
        ' the order it is set.
        Dim arp = Block(f1, 1, &H31, &H61)
        Item(Of CheckBox)(f1, "arpSw", 1).Checked = False
        Item(Of CheckBox)(f1, "arpOnlySw", 1).Checked = True
        Item(Of ComboBox)(f1, "arpHold", 1).SelectedIndex = 2
        Turn(Item(Of CustomKnob)(f1, "var", 1), 90)
        Turn(Item(Of CustomKnob)(f1, "rev", 1), 33)
        Assert.Equal({
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H31, &H61, 0, 0, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H31, &H61, 3, 1, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H31, &H61, 7, 2, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H31, 1, &H2A, 90, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H31, 1, &H29, 33, &HF7)}, Sent())
        ' Offsets 0, 3 and 7 of the arpeggio block hold the switch (off, 0), arpeggio-only (on, 1)
        ' and hold index 2.
        Assert.Equal({0, 1, 2}, {0, 3, 7}.Select(Function(o) CInt(f1.DumpP(1)(arp + o))))
        Dim p = Block(f1, 1, &H31, 1)
        Assert.Equal({90, 33}, {&H2A, &H29}.Select(Function(o) CInt(f1.DumpP(1)(p + o))))
        f1.GetCurrent.PerformClick()
        Assert.Equal(90, Item(Of CustomKnob)(f1, "var", 1).Value)
        Assert.Equal(33, Item(Of CustomKnob)(f1, "rev", 1).Value)
        Release(f1)
    End Sub

    <Fact>
    Public Sub KeyboardPlaysTheEnabledUnmutedPartsAndShowsIncomingNotes()
        Dim f1 = Connect()
        ' With part index 2's notes off, a key goes to channels 0 and 1 only, and key-off is sent
        ' as note-on with velocity 0.
        Invoke(f1, "pno_click", Item(Of Label)(f1, "pno", 2), EventArgs.Empty)
        ClearLog()
        Invoke(f1, "kbd_keyOn", Nothing, New keyOnOffEventargs(60, 100))
        Invoke(f1, "kbd_keyOff", Nothing, New keyOnOffEventargs(60, 0))
        Assert.Equal({"90 3C 64", "91 3C 64", "90 3C 00", "91 3C 00"}, Sent())
        ' Soloing part index 1 narrows the keyboard to its channel.
        Invoke(f1, "psolo_click", Item(Of Label)(f1, "psolo", 1), EventArgs.Empty)
        ClearLog()
        Invoke(f1, "kbd_keyOn", Nothing, New keyOnOffEventargs(62, 80))
        Assert.Equal({"91 3E 50"}, Sent())

        Dim kbd = CType(f1.KeyboardPanel.Controls(0), Keyboard)
        ' An incoming note-on for key 64 (&H40) shows its key picture, and one with velocity 0
        ' hides it; WaitFor lets the polling timers run.
        File.AppendAllText(InputFile, "90 40 64" & vbLf)
        Assert.True(WaitFor(Function() kbd.keyPictOn(64).Visible))
        File.AppendAllText(InputFile, "90 40 00" & vbLf)
        Assert.True(WaitFor(Function() Not kbd.keyPictOn(64).Visible))
        Release(f1)
    End Sub

    <Fact>
    Public Sub SystemSwitchesAndArpMasterWriteTheirAddresses()
        Dim f1 = Connect()
        ClearLog()
        ' Two system addresses (00 00 09 and 00 00 27) are written with 1, and the arpeggio master
        ' switch writes 0 at offset 3 of block 30 47.
        f1.LocalControlSw.Checked = True
        f1.DirectMonitorSw.Checked = True
        f1.arpMasterSw.Checked = False
        Assert.Equal({
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, 0, 0, 9, 1, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, 0, 0, &H27, 1, &HF7),
            Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H30, &H47, 3, 0, &HF7)}, Sent())
        Assert.Equal(0, f1.DumpC(Block(f1, -1, &H30, &H47) + 3))
        f1.GetCurrent.PerformClick()
        Assert.True(f1.LocalControlSw.Checked AndAlso f1.DirectMonitorSw.Checked)
        Release(f1)
    End Sub

    <Fact>
    Public Sub SavedPartLoadsIntoAnEmptyPart()
        Dim f1 = Connect()
        Dim mep = Path.Combine(Base, "part1.mep")
        Invoke(f1, "pfilesave", 0, mep)
        ' The saved file is exactly the part's cached dump up to RecvLenP.
        Assert.Equal(f1.DumpP(0).Take(f1.RecvLenP(0)), File.ReadAllBytes(mep))
        ClearLog()
        Invoke(f1, "pfileload", 4, mep)
        ' GetCurrentBuffer and DispPerformance are called after the load to read part 4 back and
        ' show it.
        Invoke(f1, "GetCurrentBuffer", 4)
        Invoke(f1, "DispPerformance")
        Assert.Contains(Sent(), Function(l) l.StartsWith("F0 43 00 7F 1C 00 65 02 41 04 00"))
        Assert.Equal("Sample AWM Part", f1.pname(4).Text.Trim())
        Assert.Equal({"Piano", "Acoustic", "AWM"}, {"cat", "subcat", "ptype"}.Select(Function(n) Item(Of Control)(f1, n, 4).Text))
        Assert.True(Block(f1, 4, &H41, &H74) > 0)
        Release(f1)
    End Sub

    <Fact>
    Public Sub LoadedPartReplacesTheInstrumentsPartAndALargerPartIsReadAgain()
        Dim f1 = Connect()
        Messages.Clear()
        Dim awm = Path.Combine(Base, "awm.mep"), fm = Path.Combine(Base, "fm.mep")
        Invoke(f1, "pfilesave", 0, awm)
        Invoke(f1, "pfilesave", 1, fm)
        Invoke(f1, "pfileload", 0, fm)
        Invoke(f1, "GetCurrentBuffer", 0)
        Invoke(f1, "DispPerformance")
        Assert.Equal({"Sample FM Part", "FM"}, {f1.pname(0).Text.Trim(), Item(Of Control)(f1, "ptype", 0).Text})
        ' The instrument's own change: the AWM part's blocks, still addressed to part 1.
        Dim data = File.ReadAllBytes(awm), start = 0
        For i = 0 To data.Length - 1
            If data(i) <> &HF7 Then Continue For
            ' The file is split at each F7, and each complete message is handed with its length to
            ' the output as if the instrument had changed; start then moves past that F7 for the
            ' next one.
            Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, data.Skip(start).Take(i - start + 1).ToArray(), i - start + 1)
            start = i + 1
        Next
        f1.GetCurrent.PerformClick()
        ' After the re-read, part 0 shows the AWM part again, and no message box appeared along
        ' the way.
        Assert.Equal({"Sample AWM Part", "AWM"}, {f1.pname(0).Text.Trim(), Item(Of Control)(f1, "ptype", 0).Text})
        Assert.Empty(Messages)
        Release(f1)
    End Sub

    <Fact>
    Public Sub LoadDoesNothingUnlessConnectedToTheInstrument()
        Dim f1 = Connect("Other Synth")
        ClearLog()
        ' Connected to the other port, the load handler sends nothing.
        Invoke(f1, "pload_click", Item(Of Button)(f1, "pload", 4), EventArgs.Empty)
        Assert.Empty(Sent())
        Release(f1)
    End Sub

    <Fact>
    Public Sub AboutBoxOpensAndClosesWithOK()
        Dim f1 = Connect()
        Dim shown As String = Nothing
        OnDialog(Of AboutBox1)(Sub(a)
                                   shown = a.Text
                                   ' AcceptButton closes the box itself; otherwise the harness
                                   ' closes it after the action.
                                   a.AcceptButton.PerformClick()
                               End Sub)
        f1.AboutBtn.PerformClick()
        Assert.Equal("About MontageEditor", shown)
        Release(f1)
    End Sub
End Class
