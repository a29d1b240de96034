''' <summary>
''' Tests the SuperKnob and MotionSeq dialogs opened from the main window's buttons. Each test
''' registers its dialog action with OnDialog before the button click, reads the tree views as text,
''' changes controls, and then checks the SysEx sent and the bytes held in the common cache DumpC or
''' a part cache DumpP. Both dialogs also open the editor on ControlAssign through their CaBtn
''' buttons and play typed parts from their keyboards.
''' </summary>
Public Class SuperKnobMotionSeqTests
    ''' <summary>
    ''' Flattens the tree depth first into one line per node, indented one space per level and
    ''' joined with LF; walk is declared before it is assigned so that the lambda can call itself.
    ''' </summary>
    Private Shared Function Tree(view As TreeView) As String
        Dim lines As New List(Of String)
        Dim walk As Action(Of TreeNodeCollection, String) = Nothing
        walk = Sub(nodes, indent)
                   For Each n As TreeNode In nodes
                       lines.Add(indent & n.Text)
                       walk(n.Nodes, indent & " ")
                   Next
               End Sub
        walk(view.Nodes, "")
        Return String.Join(vbLf, lines)
    End Function

    Private Shared Function Box(Of T)(dialog As Form, name As String) As T
        Return CType(Field(dialog, name), T)
    End Function

    <Fact>
    Public Sub SuperKnobShowsTheAssignmentsAndWritesItsValues()
        Dim f1 = Connect()
        Dim shown As String = Nothing
        OnDialog(Of SuperKnob)(Sub(sk)
                                   shown = Tree(sk.SuperKnobTreeView)
                                   ClearLog()
                                   ' Turning the knob to 100 sends 64, its hex value, in SysEx and
                                   ' then again in a control change; the values 10 and 90 below
                                   ' appear as 0A and 5A.
                                   Turn(Box(Of CustomKnob)(sk, "SKValue"), 100)
                                   Box(Of ComboBox)(sk, "SKLED").SelectedIndex = 3
                                   Box(Of CheckBox())(sk, "SKLink")(2).Checked = False
                                   Turn(Box(Of CustomKnob())(sk, "SKV1")(1), 10)
                                   Turn(Box(Of CustomKnob())(sk, "SKV2")(1), 90)
                               End Sub)
        f1.SuperKnobEdit.PerformClick()
        Assert.StartsWith("SuperKnob (V=64 LED=Type 1)" & vbLf & " AsgnKnob1 (0 to 127)" & vbLf & "  Part1 AsgnKnob1" & vbLf & "   Rev Send" & vbLf & " AsgnKnob2 (0 to 127)" & vbLf & "  Rev(Sample Effect A)", shown)
        Assert.Equal({"F0 43 10 7F 1C 02 30 4B 00 64 F7", "B0 5F 64", "F0 43 10 7F 1C 02 30 4B 11 03 F7",
                      "F0 43 10 7F 1C 02 30 4B 15 01 F7", "F0 43 10 7F 1C 02 30 4B 03 0A F7", "F0 43 10 7F 1C 02 30 4B 04 5A F7"}, Sent())
        Dim p = Block(f1, -1, &H30, &H4B)
        ' Offsets 17 and 21 are &H11 and &H15, the same bytes that address the LED and link
        ' messages.
        Assert.Equal({100, 10, 90, 3, 1}, {0, 3, 4, 17, 21}.Select(Function(o) CInt(f1.DumpC(p + o))))
        Release(f1)
    End Sub

    <Fact>
    Public Sub SuperKnobAndMotionSeqButtonsOpenTheEditorOnControlAssign()
        Dim f1 = Connect()
        Dim opened As New List(Of String)
        For Each dialogButton In {f1.SuperKnobEdit, f1.MotionSeqEdit}
            For Each index In {0, 2}
                Dim i = index
                Dim openEditor As Action(Of Form) = Sub(d)
                                                        OnDialog(Of Form2)(Sub(f2) opened.Add(f2.PartNo & " " & f2.PageTabs.SelectedTab.Text))
                                                        Item(Of Button)(d, "CaBtn", i).PerformClick()
                                                    End Sub
                If dialogButton Is f1.SuperKnobEdit Then OnDialog(Of SuperKnob)(openEditor) Else OnDialog(Of MotionSeq)(openEditor)
                dialogButton.PerformClick()
            Next
        Next
        ' CaBtn 0 opens the editor on part -1 and CaBtn 2 on part 1, and both dialogs behave the
        ' same way.
        Assert.Equal({"-1 ControlAssign", "1 ControlAssign", "-1 ControlAssign", "1 ControlAssign"}, opened)
        Release(f1)
    End Sub

    <Fact>
    Public Sub MotionSeqShowsTheLanesAndWritesItsSwitches()
        Dim f1 = Connect()
        Dim shown As String = Nothing, count As String = Nothing
        ' Clearing Messages lets the single message checked below be the one from the refused
        ' lane.
        Messages.Clear()
        OnDialog(Of MotionSeq)(Sub(ms)
                                   shown = Tree(ms.MotionSeqTreeView)
                                   ClearLog()
                                   Box(Of CheckBox)(ms, "MSMasterSw").Checked = True
                                   Box(Of CheckBox)(ms, "SKMSSw").Checked = True
                                   Box(Of ComboBox)(ms, "MSSelect").SelectedIndex = 2
                                   Dim parts = Box(Of CheckBox())(ms, "MSPartSw")
                                   parts(0).Checked = True
                                   parts(2).Checked = True
                                   Dim lanes = Box(Of CheckBox())(ms, "MSLaneSw")
                                   lanes(1).Checked = True
                                   ' Lane 14 writes into part index 2's block: the message 31 12
                                   ' 20 01 and the cache at Block + 32, which is &H20, agree.
                                   lanes(3 * 4 + 2).Checked = True
                                   ' The count is read after two lanes are on, so it shows 2/8.
                                   count = Box(Of Label)(ms, "MSActiveLabel").Text
                                   ' These seven add lanes 0 and 2 to 7, making nine in all with
                                   ' lanes 1 and 14, so lane 7, the last one switched on, goes
                                   ' over eight.
                                   For Each i In {0, 2, 3, 4, 5, 6, 7}
                                       lanes(i).Checked = True
                                   Next
                               End Sub)
        f1.MotionSeqEdit.PerformClick()
        Assert.StartsWith("MotionSeq" & vbLf & " Common" & vbLf & "  MotionSeq 1" & vbLf & "   Rev(Sample Effect A)-2", shown)
        Assert.Contains(vbLf & " Part2" & vbLf & "  MotionSeq 2" & vbLf, shown)
        Assert.Equal("2/8", count)
        Dim log = Sent()
        Assert.Equal({"F0 43 10 7F 1C 02 30 48 00 01 F7", "F0 43 10 7F 1C 02 30 4A 00 01 F7", "F0 43 10 7F 1C 02 30 48 01 02 F7",
                      "F0 43 10 7F 1C 02 30 4E 17 01 F7", "F0 43 10 7F 1C 02 31 01 74 01 F7",
                      "F0 43 10 7F 1C 02 30 49 10 01 F7", "F0 43 10 7F 1C 02 31 12 20 01 F7"}, log.Take(7))
        ' Eight lanes may be on: the ninth is refused and turned off again.
        Assert.Single(Messages)
        ' After the seven listed messages come six accepted lane writes and one more message for
        ' the refused ninth lane.
        Assert.Equal(6, log.Length - 7 - 1)
        Assert.Equal(1, f1.DumpP(2)(Block(f1, 2, &H31, &H12) + 32))
        Assert.Equal(1, f1.DumpC(Block(f1, -1, &H30, &H48) + 0))
        Release(f1)
    End Sub

    <Fact>
    Public Sub MotionSeqTreeFollowsTheEditor()
        Dim f1 = Connect()
        Dim shown As String = Nothing
        OnDialog(Of MotionSeq)(Sub(ms)
                                   ' Choosing source 20 in the editor must change the first lane's
                                   ' tree entry from MotionSeq 1 to MotionSeq 3 when the tree is
                                   ' read after the editor returns.
                                   OnDialog(Of Form2)(Sub(f2) Item(Of ComboBox)(f2, "Source", 2).SelectedIndex = 20)
                                   Item(Of Button)(ms, "CaBtn", 0).PerformClick()
                                   shown = Tree(ms.MotionSeqTreeView)
                               End Sub)
        f1.MotionSeqEdit.PerformClick()
        Assert.StartsWith("MotionSeq" & vbLf & " Common" & vbLf & "  MotionSeq 3" & vbLf, shown)
        Release(f1)
    End Sub

    <Fact>
    Public Sub KeyboardsPlayThePartsThatHaveAType()
        Dim f1 = Connect()
        Dim play As Action(Of Form) = Sub(d)
                                          ClearLog()
                                          Invoke(d, "kbd_keyOn", Nothing, New keyOnOffEventargs(60, 100))
                                          Invoke(d, "kbd_keyOff", Nothing, New keyOnOffEventargs(60, 0))
                                          ' Key 60 at velocity 100 is 3C 64, and note-on statuses
                                          ' 90, 91 and 92 are channels 1 to 3 for the three parts
                                          ' with a type. Key off repeats them with velocity 00.
                                          Assert.Equal({"90 3C 64", "91 3C 64", "92 3C 64", "90 3C 00", "91 3C 00", "92 3C 00"}, Sent())
                                      End Sub
        OnDialog(Of SuperKnob)(play)
        f1.SuperKnobEdit.PerformClick()
        OnDialog(Of MotionSeq)(play)
        f1.MotionSeqEdit.PerformClick()
        Release(f1)
    End Sub
End Class
