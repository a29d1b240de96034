''' <summary>
''' Drives the performance search dialog as a user would: OnDialog queues an action that reads the
''' listed numbers, changes the category, sub-category and search filters, and selects a row, and
''' the harness closes the dialog afterwards. PerfChange and the part name buttons open it modally,
''' so each PerformClick returns only after the action has run and the window has closed. The
''' asserts then check what the main window sent once a row was chosen. Listed and Choose read and
''' select rows by their number text.
''' </summary>
Public Class CategorySearchTests
    Private Shared Function Listed(d As CategorySearch) As String()
        Return d.PerfList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub Choose(d As CategorySearch, number As String)
        ' First throws if the number is not listed; the harness records the error and rethrows it
        ' from Sent or Release.
        d.PerfList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = number).Selected = True
    End Sub

    <Fact>
    Public Sub PerfChangeFiltersSearchesAndRecallsAPerformance()
        Dim f1 = Connect()
        ' Results are captured here and asserted after the dialog closes, since an assert failing
        ' inside the action would only surface later through Failures.
        Dim opened, piano, bass, synth, noAssign, byName, byNumber, empty As String()
        OnDialog(Of CategorySearch)(Sub(d)
                                        Dim cat = CType(Field(d, "CategorySelect"), ComboBox)
                                        Dim subcat = CType(Field(d, "SubCatSelect"), ComboBox)
                                        opened = {cat.Text, subcat.Text}
                                        piano = Listed(d)
                                        cat.Text = "Bass" : bass = Listed(d)
                                        subcat.Text = "Electric" : synth = Listed(d)
                                        cat.Text = "No Assign" : noAssign = Listed(d)
                                        d.SearchText.Text = "BASS"
                                        Invoke(d, "SearchText_KeyUp", d.SearchText, New KeyEventArgs(Keys.Enter))
                                        byName = Listed(d)
                                        d.SearchText.Text = "4" : d.SearchBtn.PerformClick() : byNumber = Listed(d)
                                        d.SearchText.Text = "" : d.SearchBtn.PerformClick() : empty = Listed(d)
                                        ' Emptying the log just before the choice leaves only the
                                        ' messages caused by selecting 0129 and closing.
                                        ClearLog()
                                        Choose(d, "0129")
                                    End Sub)
        f1.PerfChange.PerformClick()
        Assert.Equal({"Piano", "Acoustic"}, opened)
        Assert.Equal({"0001"}, piano)
        Assert.Equal({"0129"}, bass)
        Assert.Empty(synth)
        Assert.Equal({"0005"}, noAssign)
        Assert.Equal({"0129"}, byName)
        Assert.Equal({"0004"}, byNumber)
        Assert.Equal(6, empty.Length)
        Dim log = Sent()
        ' Choosing from PerfChange goes out on channel 0 (status B0 and C0): two bank-select
        ' controller messages, then the program change, then one further system exclusive message.
        Assert.Equal({"B0 00 40", "B0 20 01", "C0 00"}, log.Take(3))
        Assert.Equal("F0 43 20 7F 1C 02 0E 53 00 F7", log(3))
        Release(f1)
    End Sub

    <Fact>
    Public Sub PartNameOpensOnThePartAndLoadsAPerformanceIntoIt()
        Dim f1 = Connect()
        Dim opened As String() = Nothing
        OnDialog(Of CategorySearch)(Sub(d)
                                        opened = {CType(Field(d, "CategorySelect"), ComboBox).Text, CType(Field(d, "SubCatSelect"), ComboBox).Text}
                                        CType(Field(d, "CategorySelect"), ComboBox).Text = "All"
                                        ClearLog()
                                        Choose(d, "0002")
                                    End Sub)
        f1.pname(1).PerformClick()
        Assert.Equal({"Keyboard", "FM Piano"}, opened)
        Assert.Equal({"F0 43 10 7F 1C 02 31 01 16 01 F7", "B1 00 3F", "B1 20 00", "C1 01",
                      "F0 43 30 7F 1C 02 31 01 16 F7", "F0 43 20 7F 1C 02 0E 52 01 F7"}, Sent())
        Release(f1)
    End Sub

    <Fact>
    Public Sub DeleteEmptiesThePartButNotPartOne()
        Dim f1 = Connect()
        Dim firstCanDelete As Boolean = True
        ' Part one is index 0, and its dialog opens with Delete disabled; firstCanDelete starts
        ' True, so the assert proves the value was actually read.
        OnDialog(Of CategorySearch)(Sub(d) firstCanDelete = d.DeleteBtn.Enabled)
        f1.pname(0).PerformClick()
        Assert.False(firstCanDelete)
        OnDialog(Of CategorySearch)(Sub(d)
                                        ClearLog()
                                        d.DeleteBtn.PerformClick()
                                    End Sub)
        f1.pname(2).PerformClick()
        ' Deleting part index 2 sends one write ending in 00 and one further message, and blanks
        ' the part's name and type labels.
        Assert.Equal({"F0 43 10 7F 1C 02 31 02 16 00 F7", "F0 43 30 7F 1C 02 31 02 16 F7"}, Sent())
        Assert.Equal("", f1.pname(2).Text)
        Assert.Equal("", f1.ptype(2).Text)
        Release(f1)
    End Sub

    <Fact>
    Public Sub KeyboardPlaysThePartsChannelOrTheFirstEight()
        Dim f1 = Connect()
        ' Each pass empties the log inside its action, so Sent after the loop holds only the
        ' PerfChange pass, where one key goes out on channels 0 to 7.
        For Each button In {f1.pname(1), f1.PerfChange}
            OnDialog(Of CategorySearch)(Sub(d)
                                            ClearLog()
                                            Invoke(d, "kbd_keyOn", Nothing, New keyOnOffEventargs(60, 100))
                                        End Sub)
            button.PerformClick()
        Next
        Assert.Equal(Enumerable.Range(0, 8).Select(Function(c) Hex(&H90 + c, 60, 100)), Sent())
        OnDialog(Of CategorySearch)(Sub(d)
                                        ClearLog()
                                        Invoke(d, "kbd_keyOn", Nothing, New keyOnOffEventargs(60, 100))
                                        ' This assert runs inside the action, so a failure is
                                        ' stored in Failures and thrown by Release; from part 1's
                                        ' name button the note goes out on channel 1 alone.
                                        Assert.Equal({"91 3C 64"}, Sent())
                                    End Sub)
        f1.pname(1).PerformClick()
        Release(f1)
    End Sub
End Class
