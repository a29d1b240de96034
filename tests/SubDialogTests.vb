''' <summary>The editor's sub-dialogs: waveform search, arpeggio search and algorithm choice.</summary>
Public Class SubDialogTests
    ''' <summary>
    ''' Returns the second column, which holds the name, of every row in list order, so an assert
    ''' sees exactly what a filter or search left.
    ''' </summary>
    Private Shared Function Names(list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>Searches a search dialog for the name and chooses the row found.</summary>
    Private Shared Sub Choose(dialog As Object, list As ListView, name As String)
        ' The search runs before the row is picked, and First throws if the search hid the name,
        ' so the calling test fails at that point.
        CType(Field(dialog, "SearchText"), TextBox).Text = name
        CType(Field(dialog, "SearchBtn"), Button).PerformClick()
        list.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = name).Selected = True
    End Sub

    ''' <summary>Clicks the element's name button on AWMEdit and chooses the waveform in WaveSearch.</summary>
    Private Shared Sub ChooseWaveform(f2 As Form2, element As Integer, name As String)
        ' Tab 6 holds the ElName buttons, and the dialog action is set up before the click that
        ' opens the dialog.
        f2.PageTabs.SelectedIndex = 6
        OnDialog(Of WaveSearch)(Sub(w) Choose(w, w.WaveformList, name))
        CType(Item(Of Control)(f2, "ElName", element), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub WaveSearchFiltersSearchesAndSetsTheWaveformOfAnElementAndADrumKey()
        Dim f1 = Connect()
        Dim bass, found As String(), shown As String = Nothing
        EditorTests.Edit(f1, 0, 6, Sub(f2)
                                       OnDialog(Of WaveSearch)(Sub(w)
                                                                   ' The Bass category alone leaves one waveform, and
                                                                   ' the lower-case search "strings" still finds
                                                                   ' "Sample Strings 1".
                                                                   CType(Field(w, "CategorySelect"), ComboBox).Text = "Bass"
                                                                   bass = Names(w.WaveformList)
                                                                   w.SearchText.Text = "strings"
                                                                   w.SearchBtn.PerformClick()
                                                                   found = Names(w.WaveformList)
                                                                   ' Clearing the log here leaves only what choosing
                                                                   ' the row sends, which is checked as a single
                                                                   ' message below.
                                                                   ClearLog()
                                                                   Choose(w, w.WaveformList, "Sample Strings 1")
                                                               End Sub)
                                       CType(Item(Of Control)(f2, "ElName", 2), Button).PerformClick()
                                       shown = Item(Of Control)(f2, "ElName", 2).Text
                                   End Sub)
        Assert.Equal({"Sample Bass 1"}, bass)
        Assert.Equal({"Sample Strings 1"}, found)
        ' The address bytes 41 20 are the same pair passed to Block below, and the value 06 at the
        ' end is what the cache must then hold.
        Assert.Equal({"F0 43 10 7F 1C 02 41 20 03 00 06 F7"}, Sent())
        Assert.Equal(6, f1.DumpP(0)(Block(f1, 0, &H41, &H20) + 4))
        Assert.Equal("Sample Strings 1", shown)

        EditorTests.Edit(f1, 2, 7, Sub(f2)
                                       ' Playing key 36 picks the drum key the name panel edits;
                                       ' key 36 pairs with block &HC here and key 37 with &HD
                                       ' below.
                                       Invoke(f2, "kbd_keyOn", Nothing, New keyOnOffEventargs(36, 100))
                                       OnDialog(Of WaveSearch)(Sub(w)
                                                                   ClearLog()
                                                                   Choose(w, w.WaveformList, "Sample Hat 1")
                                                               End Sub)
                                       ' Column 5 of row 0 in the drum key name panel is the
                                       ' button that shows the played key's waveform name.
                                       CType(f2.DrumKeyNamePanel.GetControlFromPosition(5, 0), Button).PerformClick()
                                       shown = f2.DrumKeyNamePanel.GetControlFromPosition(5, 0).Text
                                   End Sub)
        Assert.Equal({"F0 43 10 7F 1C 02 52 0C 06 00 08 F7"}, Sent())
        Assert.Equal(8, f1.DumpP(2)(Block(f1, 2, &H52, &HC) + 7))
        Assert.Equal("Sample Hat 1", shown)

        ' A key without a waveform (number 0) shows and opens the dialog with no name chosen.
        f1.DumpP(2)(Block(f1, 2, &H52, &HD) + 7) = 0
        EditorTests.Edit(f1, 2, 7, Sub(f2)
                                       Invoke(f2, "kbd_keyOn", Nothing, New keyOnOffEventargs(37, 100))
                                       ' The name is read as the dialog opens, before any row is
                                       ' chosen, so it reflects the waveform 0 written into the
                                       ' cache just above.
                                       OnDialog(Of WaveSearch)(Sub(w) shown = w.SelectedName.Text)
                                       CType(f2.DrumKeyNamePanel.GetControlFromPosition(5, 0), Button).PerformClick()
                                   End Sub)
        Assert.Equal("", shown)
        Release(f1)
    End Sub

    <Fact>
    Public Sub ArpSearchSetsThePatternOfASlot()
        Dim f1 = Connect()
        Dim filtered, found As String(), shown As String = Nothing
        EditorTests.Edit(f1, 1, 9, Sub(f2)
                                       OnDialog(Of ArpSearch)(Sub(a)
                                                                  ' The Ct/Hb category leaves only "Sample Arp 4", and
                                                                  ' searching "arp 5" then finds a single row.
                                                                  CType(Field(a, "CategorySelect"), ComboBox).Text = "Ct/Hb"
                                                                  filtered = Names(a.ArpList)
                                                                  a.SearchText.Text = "arp 5"
                                                                  a.SearchBtn.PerformClick()
                                                                  found = Names(a.ArpList)
                                                                  ClearLog()
                                                                  Choose(a, a.ArpList, "Sample Arp 5")
                                                              End Sub)
                                       ' Slot 3 gives two messages: the pattern value 05 into
                                       ' block 31 61, then a 30 47 message ending in 03; in a
                                       ' later test slot 0 ends that message in 00.
                                       CType(Item(Of Control)(f2, "ArpName", 3), Button).PerformClick()
                                       shown = Item(Of Control)(f2, "ArpName", 3).Text
                                   End Sub)
        Assert.Equal({"Sample Arp 4"}, filtered)
        Assert.Equal({"Sample Arp 5"}, found)
        Assert.Equal({"F0 43 10 7F 1C 02 31 61 4E 00 05 F7", "F0 43 10 7F 1C 02 30 47 00 03 F7"}, Sent())
        ' The cache byte and the first message both carry 5, so the cache is updated along with
        ' the instrument.
        Assert.Equal(5, f1.DumpP(1)(Block(f1, 1, &H31, &H61) + &H4F))
        Assert.Equal("Sample Arp 5", shown)
        Release(f1)
    End Sub

    <Fact>
    Public Sub AlgorithmSelectRedrawsFMEdit()
        Dim f1 = Connect()
        Dim shown As String = Nothing, picture As Image = Nothing
        EditorTests.Edit(f1, 1, 8, Sub(f2)
                                       OnDialog(Of AlgorithmSelect)(Sub(a)
                                                                        ' The algorithm pictures sit in the dialog's first
                                                                        ' container, each with its number in Tag, and
                                                                        ' clicking the one tagged 12 chooses algorithm 12.
                                                                        Dim pict = a.Controls(0).Controls.Cast(Of Control).First(Function(c) CInt(c.Tag) = 12)
                                                                        Invoke(pict, "OnClick", EventArgs.Empty)
                                                                    End Sub)
                                       ' Labels and picture boxes have no PerformClick, so their
                                       ' protected OnClick is invoked to raise Click.
                                       Dim label = CType(Field(f2, "Algorithm"), Control)
                                       Invoke(label, "OnClick", EventArgs.Empty)
                                       shown = CType(Field(f2, "Algorithm"), Control).Text
                                       picture = f2.AlgorithmPicture.Image
                                   End Sub)
        ' The label text carries padding, hence the Trim before comparing.
        Assert.Equal("12", shown.Trim())
        Assert.NotNull(picture)
        Release(f1)
    End Sub

    <Fact>
    Public Sub DialogsWriteToThePartChosenInTheEditor()
        Dim f1 = Connect()
        ClearLog()
        ' The editor starts on -1 and the part is switched through CBPartNo before each dialog, so
        ' the messages must follow the combo box. Across these tests the element index sets the
        ' second address byte of a 41 message: element 0 gives 00, element 1 gives 10 and element
        ' 2 gives 20.
        EditorTests.Edit(f1, -1, 0, Sub(f2)
                                        f2.CBPartNo.SelectedItem = "1"
                                        ChooseWaveform(f2, 0, "Sample Pad 1")
                                        f2.CBPartNo.SelectedItem = "2"
                                        f2.PageTabs.SelectedIndex = 9
                                        OnDialog(Of ArpSearch)(Sub(a) Choose(a, a.ArpList, "Sample Arp 2"))
                                        CType(Item(Of Control)(f2, "ArpName", 0), Button).PerformClick()
                                    End Sub)
        Assert.Equal({"F0 43 10 7F 1C 02 41 00 03 00 07 F7", "F0 43 10 7F 1C 02 31 61 45 00 02 F7", "F0 43 10 7F 1C 02 30 47 00 00 F7"}, Sent())
        Release(f1)
    End Sub

    <Fact>
    Public Sub DialogsFindTheMainWindowFromAnEditorOpenedByMotionSeq()
        Dim f1 = Connect()
        ClearLog()
        ' The editor here is opened from the MotionSeq dialog's CaBtn 1 rather than from the main
        ' window, yet the waveform choice must still reach the instrument. Both dialog actions are
        ' set before the click that opens the outer dialog.
        OnDialog(Of MotionSeq)(Sub(ms)
                                   OnDialog(Of Form2)(Sub(f2) ChooseWaveform(f2, 1, "Sample Pad 1"))
                                   Item(Of Button)(ms, "CaBtn", 1).PerformClick()
                               End Sub)
        f1.MotionSeqEdit.PerformClick()
        Assert.Contains("F0 43 10 7F 1C 02 41 10 03 00 07 F7", Sent())
        Release(f1)
    End Sub
End Class
