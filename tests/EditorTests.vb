''' <summary>
''' Each page of the part editor (Form2), opened from the main window: a change sends its write and
''' is mirrored into Form1's cached dump, and after the instrument is read anew the page shows it.
''' </summary>
Public Class EditorTests
    Private Shared Function At(panel As TableLayoutPanel, col As Integer, row As Integer) As Control
        Return panel.GetControlFromPosition(col, row)
    End Function

    Private Shared Function ValueOf(c As Control) As Integer
        If TypeOf c Is CustomKnob Then Return CType(c, CustomKnob).Value
        If TypeOf c Is ComboBox Then Return CType(c, ComboBox).SelectedIndex
        If TypeOf c Is CheckBox Then Return CType(c, CheckBox).CheckState
        Return CInt(CType(c, NumericUpDown).Value)
    End Function

    Private Shared Sub SetValue(c As Control, v As Integer)
        If TypeOf c Is CustomKnob Then
            Turn(CType(c, CustomKnob), v)
        ElseIf TypeOf c Is ComboBox Then
            CType(c, ComboBox).SelectedIndex = v
        ElseIf TypeOf c Is CheckBox Then
            CType(c, CheckBox).Checked = v <> 0
        Else
            CType(c, NumericUpDown).Value = v
        End If
    End Sub

    ''' <summary>Opens the editor on a part (-1: Common) at a page and runs the action in it.</summary>
    Public Shared Sub Edit(f1 As Form1, part As Integer, page As Integer, act As Action(Of Form2))
        OnDialog(Of Form2)(Sub(f2)
                               f2.PageTabs.SelectedIndex = page
                               act(f2)
                           End Sub)
        If part < 0 Then
            f1.CommonEdit.PerformClick()
        Else
            Item(Of Button)(f1, "pedit", part).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Sets the control found on the page, then checks the message sent, the bytes at the offset of
    ''' block ah am in the part's cached dump, and the control after a fresh read.
    ''' </summary>
    Private Shared Sub Check(f1 As Form1, part As Integer, page As Integer, find As Func(Of Form2, Control), value As Integer,
                             message As String, ah As Byte, am As Byte, offset As Integer, ParamArray bytes As Integer())
        ClearLog()
        Edit(f1, part, page, Sub(f2) SetValue(find(f2), value))
        Assert.Contains(message, Sent())
        Dim p = Block(f1, part, ah, am) + offset
        Assert.Equal(bytes, Enumerable.Range(p, bytes.Length).Select(Function(i) CInt(If(part < 0, f1.DumpC, f1.DumpP(part))(i))))
        f1.GetCurrent.PerformClick()
        Dim shown As Integer = -1
        Edit(f1, part, page, Sub(f2) shown = ValueOf(find(f2)))
        Assert.Equal(value, shown)
    End Sub

    ''' <summary>Whether the control found on part 1's page is disposed once the editor switches to the other part.</summary>
    Private Shared Function DisposedOnSwitch(f1 As Form1, page As Integer, find As Func(Of Form2, Control), other As String) As Boolean
        Dim old As Control = Nothing
        Edit(f1, 0, page, Sub(f2)
                              old = find(f2)
                              f2.CBPartNo.SelectedItem = other
                          End Sub)
        Return WaitFor(Function() old.IsDisposed)
    End Function

    <Fact>
    Public Sub EveryPageOpensForCommonAndEachPartType()
        Dim f1 = Connect()
        Dim opened As New List(Of String)
        Messages.Clear()
        For Each part In {-1, 0, 1, 2}
            Edit(f1, part, 0, Sub(f2)
                                  For page = 1 To 9
                                      f2.PageTabs.SelectedIndex = page
                                  Next
                                  opened.Add(f2.PartType & " " & f2.TBPartName.Text.Trim())
                              End Sub)
        Next
        Assert.Equal({"Common Common", "AWM Sample AWM Part", "FM Sample FM Part", "Drum Sample Drum Part"}, opened)
        Assert.Empty(Messages)
        Release(f1)
    End Sub

    <Fact>
    Public Sub GeneralPage()
        Dim f1 = Connect()
        Check(f1, -1, 0, Function(f2) At(f2.VolumePanPanel, 0, 0), 90, "F0 43 10 7F 1C 02 30 4E 01 5A F7", &H30, &H4E, 1, 90)
        Check(f1, 0, 0, Function(f2) At(f2.VolumePanPanel, 0, 0), 91, "F0 43 10 7F 1C 02 31 00 24 5B F7", &H31, 0, 36, 91)
        ' With both velocity limits on one value, a click left of it lowers the low limit.
        ClearLog()
        Edit(f1, 0, 0, Sub(f2)
                           Dim bar = CType(At(f2.VolumePanPanel, 5, 0), RangeBar)
                           bar.Value2 = 64
                           bar.Value1 = 64
                           Click(bar, 20)
                       End Sub)
        Assert.Equal({"F0 43 10 7F 1C 02 31 00 1C 1A F7"}, Sent())
        Release(f1)
    End Sub

    ''' <summary>Presses and releases the mouse on a range bar, x pixels from its left.</summary>
    Private Shared Sub Click(bar As RangeBar, x As Integer)
        Cursor.Position = bar.PointToScreen(New Point(x, 10))
        Invoke(bar, "Me_Mousedown", bar, EventArgs.Empty)
        Invoke(bar, "Me_MouseUp", bar, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub RangeBarAboveZeroStartsAtItsMinimumAndMapsItsPixels()
        Dim form As New Form, bar As New RangeBar(104, 28, 50, 150, Color.Red, Color.White, Color.Green, Nothing, Nothing)
        form.Controls.Add(bar)
        form.Show()
        Application.DoEvents()
        Assert.Equal({50, 150}, {bar.Value1, bar.Value2})
        ' The low handle's tick stands at the left edge.
        Assert.Equal(Color.Red.ToArgb(), CType(bar.Image, Bitmap).GetPixel(1, 12).ToArgb())
        Click(bar, 40)
        Assert.Equal(90, bar.Value1)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ControlAssignPage()
        Dim f1 = Connect()
        Check(f1, -1, 1, Function(f2) Item(Of Control)(f2, "Polarity", 0), 1, "F0 43 10 7F 1C 02 30 51 07 01 F7", &H30, &H51, 7, 1)
        Check(f1, 1, 1, Function(f2) Item(Of Control)(f2, "Polarity", 14), 1, "F0 43 10 7F 1C 02 38 11 10 01 F7", &H38, &H11, 16, 1)
        ' The grid built anew for another part disposes the controls it held.
        Assert.True(DisposedOnSwitch(f1, 1, Function(f2) At(f2.CTable, 1, 0), "2"))
        ' Without its block the grid shows the message and still lays out the row numbers.
        f1.DumpC(Block(f1, -1, &H30, &H51) - 2) = &H7F
        Dim tops As Integer() = Nothing
        Messages.Clear()
        Edit(f1, -1, 1, Sub(f2) tops = {0, 15}.Select(Function(r) At(f2.CTable, 0, r).Top).ToArray())
        Assert.Single(Messages)
        Assert.True(tops(1) > tops(0))
        Release(f1)
    End Sub

    ''' <summary>An effect type for Variation and Master effect whose preset row names it only by category and type.</summary>
    Private Shared Sub AddTypeC(f1 As Form1)
        f1.EffectParam.Add(New String() {"0", "2", "-1", "2", "-1", "-1", "-1", "2", "Type", "-1", "Sample", "Sample Effect C", ""})
        f1.EffectParam.Add(New String() {"0", "2", "-1", "-1", "-1", "-1", "-1", "-1", "Preset", "-1", "Sample Preset C1", "", ""})
    End Sub

    <Fact>
    Public Sub InsEffectPage()
        Dim f1 = Connect()
        Check(f1, -1, 2, Function(f2) f2.IsInsBOn, 1, "F0 43 10 7F 1C 02 30 4E 06 02 F7", &H30, &H4E, 6, 2)
        Check(f1, 0, 2, Function(f2) Item(Of Control)(f2, "InsAParamKnob", 0), 100, "F0 43 10 7F 1C 02 31 20 03 00 64 F7", &H31, &H20, 3, 0, 100)
        Check(f1, 2, 2, Function(f2) f2.InsConnect, 2, "F0 43 10 7F 1C 02 31 02 3B 02 F7", &H31, 2, 59, 2)
        Release(f1)
    End Sub

    <Fact>
    Public Sub RevVarPage()
        Dim f1 = Connect()
        Check(f1, -1, 3, Function(f2) Item(Of Control)(f2, "RevParamKnob", 1), 80, "F0 43 10 7F 1C 02 30 41 05 00 50 F7", &H30, &H41, 5, 0, 80)
        Check(f1, -1, 3, Function(f2) f2.IsVarOn, 0, "F0 43 10 7F 1C 02 30 42 47 00 F7", &H30, &H42, 71, 0)
        ' Another reverb preset disposes the knobs it replaces; another variation type sends its ids.
        AddTypeC(f1)
        Dim old As Control = Nothing
        ClearLog()
        Edit(f1, -1, 3, Sub(f2)
                            old = Item(Of Control)(f2, "RevParamKnob", 0)
                            CType(f2.RevPanel.GetControlFromPosition(2, 0), ComboBox).SelectedIndex = 1
                            CType(f2.VarPanel.GetControlFromPosition(1, 0), ComboBox).SelectedIndex = 2
                        End Sub)
        Assert.True(WaitFor(Function() old.IsDisposed))
        Assert.Contains("F0 43 10 7F 1C 02 30 42 00 00 02 F7", Sent())
        Release(f1)
    End Sub

    <Fact>
    Public Sub MasterEffectPage()
        Dim f1 = Connect()
        Check(f1, -1, 4, Function(f2) Item(Of Control)(f2, "MfxParamKnob", 0), 64, "F0 43 10 7F 1C 02 30 46 03 00 40 F7", &H30, &H46, 3, 0, 64)
        Check(f1, -1, 4, Function(f2) At(f2.MEQPanel, 0, 0), 70, "F0 43 10 7F 1C 02 30 45 00 46 F7", &H30, &H45, 0, 70)
        ' Down on the open type list: the panel is rebuilt while the list's own key handling runs,
        ' and the focus the list held goes to the rebuilt list.
        Dim shown As String = Nothing
        Dim focused As Boolean
        ClearLog()
        Edit(f1, -1, 4, Sub(f2)
                            Dim list = CType(f2.MfxPanel.GetControlFromPosition(1, 0), ComboBox)
                            list.Focus()
                            list.DroppedDown = True
                            Invoke(list, "OnKeyDown", New KeyEventArgs(Keys.Down))
                            Dim rebuilt = f2.MfxPanel.GetControlFromPosition(1, 0)
                            shown = rebuilt.Text
                            focused = WaitFor(Function() list.IsDisposed) AndAlso rebuilt.Focused
                        End Sub)
        Assert.Contains("F0 43 10 7F 1C 02 30 46 00 00 01 F7", Sent())
        Assert.Equal("Sample Sample Effect B", shown)
        Assert.True(focused)
        AddTypeC(f1)
        ClearLog()
        Edit(f1, -1, 4, Sub(f2) CType(f2.MfxPanel.GetControlFromPosition(1, 0), ComboBox).SelectedIndex = 2)
        Assert.Contains("F0 43 10 7F 1C 02 30 46 00 00 02 F7", Sent())
        Release(f1)
    End Sub

    <Fact>
    Public Sub PartLFOPage()
        Dim f1 = Connect()
        Check(f1, 0, 5, Function(f2) At(f2.PartLFOPanel1, 3, 0), 30, "F0 43 10 7F 1C 02 31 40 02 1E F7", &H31, &H40, 2, 30)
        Check(f1, 1, 5, Function(f2) f2.IsExLFO2On, 1, "F0 43 10 7F 1C 02 48 01 52 01 F7", &H48, 1, 82, 1)
        Assert.True(DisposedOnSwitch(f1, 5, Function(f2) At(f2.PartLFOPanel1, 3, 0), "3"))
        Release(f1)
    End Sub

    <Fact>
    Public Sub AWMEditPage()
        Dim f1 = Connect()
        Check(f1, 0, 6, Function(f2) Item(Of Control)(f2, "ElLevel", 1), 80, "F0 43 10 7F 1C 02 41 10 28 50 F7", &H41, &H10, 40, 80)
        Dim freq = f1.DumpP(0).Skip(Block(f1, 0, &H42, 0) + 55).Take(2).ToArray()
        Check(f1, 0, 6, Function(f2) At(f2.AWMEditPanel6, 2, 1), 70, "F0 43 10 7F 1C 02 42 00 39 46 F7", &H42, 0, 55, freq(0), freq(1), 70)
        ' Choosing elements again leaves one handler on the extended LFO switch, and loading sends nothing.
        ClearLog()
        Edit(f1, 0, 6, Sub(f2)
                           For Each el In {1, 2, 2}
                               Item(Of RadioButton)(f2, "ElSelect", el).PerformClick()
                           Next
                           f2.IsElLFOExOn.Checked = True
                       End Sub)
        Assert.Equal({"F0 43 10 7F 1C 02 41 20 1F 01 F7"}, Sent().Where(Function(l) l.StartsWith("F0 43 10 7F 1C 02 41")))
        Release(f1)
    End Sub

    <Fact>
    Public Sub DrumEditPageEditsTheKeyPlayedOnTheKeyboard()
        Dim f1 = Connect()
        Check(f1, 2, 7, Function(f2)
                            Invoke(f2, "kbd_keyOn", Nothing, New keyOnOffEventargs(36, 100))
                            Return At(f2.DrumKeyLPPanel, 0, 0)
                        End Function, 77, "F0 43 10 7F 1C 02 52 0C 10 4D F7", &H52, &HC, 16, 77)
        Release(f1)
    End Sub

    <Fact>
    Public Sub FMEditPage()
        Dim f1 = Connect()
        Check(f1, 1, 8, Function(f2) Item(Of Control)(f2, "FMOpLevel", 2), 60, "F0 43 10 7F 1C 02 49 21 1A 3C F7", &H49, &H21, 26, 60)
        Check(f1, 1, 8, Function(f2) CType(Field(f2, "Feedback"), Control), 5, "F0 43 10 7F 1C 02 48 01 50 05 F7", &H48, 1, 80, 5)
        Release(f1)
    End Sub

    <Fact>
    Public Sub ArpeggioPage()
        Dim f1 = Connect()
        Check(f1, 1, 9, Function(f2) At(f2.ArpPanel3, 3, 0), 65, "F0 43 10 7F 1C 02 31 61 1E 41 F7", &H31, &H61, 30, 65)
        Release(f1)
    End Sub

    <Fact>
    Public Sub PartSelectorSwitchesThePartAndTheKeyboardChannel()
        Dim f1 = Connect()
        Dim name As String = Nothing, volume As Integer
        ClearLog()
        Edit(f1, -1, 0, Sub(f2)
                            Invoke(f2, "kbd_keyOn", Nothing, New keyOnOffEventargs(60, 100))
                            f2.CBPartNo.SelectedItem = "2"
                            name = f2.TBPartName.Text
                            volume = ValueOf(At(f2.VolumePanPanel, 0, 0))
                            Invoke(f2, "kbd_keyOn", Nothing, New keyOnOffEventargs(62, 100))
                        End Sub)
        Assert.Equal("Sample FM Part", name.Trim())
        Assert.Equal(100, volume)
        Assert.Equal(Enumerable.Range(0, 8).Select(Function(c) Hex(&H90 + c, 60, 100)).Concat({"91 3E 64"}), Sent())
        Release(f1)
    End Sub
End Class
