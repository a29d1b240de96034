''' <summary>
''' Drives the main window through start-up, connection, re-reading and offline loading of the last
''' dump, checking the controls each step fills. On start the window must list both ports, load
''' eight waveforms and five arpeggios, and build the performance table and the keyboard. Connecting
''' to the first port sets Online to 1 and shows a performance with three parts, while the other
''' port gives 2. Each test ends by releasing its window.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartListsThePortsLoadsTheListsAndBuildsTableAndKeyboard()
        Dim f1 As New Form1
        f1.Show()
        Application.DoEvents()
        Assert.Equal({"MONTAGE-1", "Other Synth"}, f1.PortSelect.Items.Cast(Of String).ToArray())
        Assert.Equal(8, f1.Waveform.Count)
        Assert.Equal(5, f1.ArpList.Count)
        Assert.NotEmpty(f1.EffectParam)
        ' Row index 15 sitting inside PerformanceTBL shows that both the name and the load
        ' controls exist for at least sixteen rows.
        Assert.Same(f1.PerformanceTBL, f1.pname(15).Parent)
        Assert.Same(f1.PerformanceTBL, Item(Of Control)(f1, "pload", 15).Parent)
        Dim kbd = Assert.IsType(Of Keyboard)(f1.KeyboardPanel.Controls(0))
        ' Key 60, which is middle C in MIDI numbering, must already have its image once the
        ' keyboard is built.
        Assert.NotNull(kbd.keyPict(60).Image)
        Release(f1)
    End Sub

    <Fact>
    Public Sub ConnectReadsThePerformanceAndShowsItsThreeParts()
        File.WriteAllText(InputFile, "")
        Dim f1 = Connect()
        Assert.Equal(1, f1.Online)
        Assert.Equal("Sample Performance", f1.PerformanceName.Text.Trim())
        ' Only three parts are filled, so the fourth name is empty and the received length for
        ' that part stays 0.
        Assert.Equal({"Sample AWM Part", "Sample FM Part", "Sample Drum Part", ""}, f1.pname.Take(4).Select(Function(b) b.Text.Trim()))
        Assert.Equal({"Piano", "Keyboard", "Drum / Perc"}, {0, 1, 2}.Select(Function(i) Item(Of Control)(f1, "cat", i).Text))
        Assert.Equal({"Acoustic", "FM Piano", "Drums"}, {0, 1, 2}.Select(Function(i) Item(Of Control)(f1, "subcat", i).Text))
        Assert.Equal({"AWM", "FM", "Drum"}, {0, 1, 2}.Select(Function(i) f1.ptype(i).Text))
        Assert.Equal(0, f1.RecvLenP(3))
        Assert.False(f1.LocalControlSw.Checked)
        Release(f1)
    End Sub

    <Fact>
    Public Sub ConnectingToAnotherDeviceGivesOnline2AndSendsNoSysEx()
        Messages.Clear()
        Dim f1 = Connect("Other Synth")
        Assert.Equal(2, f1.Online)
        Assert.Single(Messages)
        ' Lines starting with F0 are MIDI system exclusive messages, so none may go to the other
        ' device.
        Assert.DoesNotContain(Sent(), Function(l) l.StartsWith("F0"))
        Release(f1)
    End Sub

    <Fact>
    Public Sub GetCurrentShowsWhatTheInstrumentHoldsAfterTheCacheDrifted()
        Dim f1 = Connect()
        Dim p = Block(f1, 0, &H31, 0)
        ' Overwrites the first name letter in the part cache, so Get Current must read the part
        ' again and bring back the S of "Sample AWM Part".
        f1.DumpP(0)(p) = AscW("X"c)
        f1.GetCurrent.PerformClick()
        Assert.Equal(AscW("S"c), f1.DumpP(0)(p))
        Assert.Equal("Sample AWM Part", f1.pname(0).Text.Trim())
        Release(f1)
    End Sub

    <Fact>
    Public Sub ReadDumpShowsTheFilesOfTheLastReadAlsoOffline()
        Release(Connect())
        Dim f1 As New Form1
        f1.Show()
        Invoke(f1, "BtnReadDump_Click", f1, EventArgs.Empty)
        Assert.Equal(0, f1.Online)
        Assert.Equal("Sample FM Part", f1.pname(1).Text.Trim())
        ' The name of the empty fourth part is exactly empty, not padded like the filled names
        ' that are trimmed above.
        Assert.Equal("", f1.pname(3).Text)
        Release(f1)
    End Sub
End Class
