''' <summary>
''' Shows and edits the instrument's SuperKnob settings, working from the common and per-part dump
''' buffers held by the owning Form1. On load it copies dump lengths, the product id and the online
''' flag from Form1, then DispTree parses the dumps into a tree of assign knobs and the targets they
''' drive and builds the knob, combo and checkbox editors. Each editor handler writes one byte back
''' through f1.PutSysParam and f1.PutSysParamMem at the same offset DispTree read it from, so read
''' and write layouts must stay in step. Buttons open Form2 for control assigns, after which
''' DispTree rebuilds everything. An on-screen keyboard plays notes on every MIDI channel whose part
''' has a type.
''' </summary>
Public Class SuperKnob
    Dim f1 As Form1
    Dim ProductId As Byte
    Dim Silent As Boolean
    ''' <summary>
    ''' Nonzero means live MIDI output is sent; it is copied from Form1 once at load and not
    ''' refreshed afterwards.
    ''' </summary>
    Dim Online As Integer
    Dim RecvLenC As Integer
    ''' <summary>
    ''' Valid byte counts of f1.DumpP(0..15), copied at load and used as search limits for each part
    ''' dump.
    ''' </summary>
    Dim RecvLenP(15) As Integer
    Dim kbd As Keyboard
    ''' <summary>
    ''' Seventeen buttons: slot 0 is the common assign and slots 1..16 are parts 1..16.
    ''' </summary>
    Dim CaBtn(16) As Button
    ''' <summary>
    ''' Per assign knob i, the two range values shown as "a to b", stored at data offsets 1+2i and
    ''' 2+2i.
    ''' </summary>
    Dim SKV1(7), SKV2(7) As CustomKnob
    ''' <summary>
    ''' Checked corresponds to a stored byte of 0 at data offset 19+i.
    ''' </summary>
    Dim SKLink(7) As CheckBox
    Dim AsgnKnob(7) As TreeNode
    Dim AsgnKnobText(7) As String
    Dim SuperKnobValue1(7), SuperKnobValue2(7) As Integer
    Dim SKValue As CustomKnob
    Dim SKLED As ComboBox
    Dim SKNode As TreeNode
    ''' <summary>
    ''' Entry i is MIDI channel i (part i+1); true only when that part's type text is non-empty,
    ''' which decides where keyboard notes go.
    ''' </summary>
    Dim shouldNoteOnOff(15) As Boolean

    Private Sub SuperKnob_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form must be shown with Form1 as its owner; otherwise f1 is Nothing and every
        ' following read fails.
        f1 = CType(Owner, Form1)
        RecvLenC = f1.RecvLenC
        For i As Integer = 0 To 15
            RecvLenP(i) = f1.RecvLenP(i)
        Next
        ProductId = f1.ProductId
        Online = f1.Online
        Silent = True
        SuperKnobTreeView.Indent = 50
        ' DispTree runs before the buttons exist because it reads only f1's data.
        DispTree()

        For i As Integer = 0 To 16
            CaBtn(i) = New Button()
            CaBtn(i).Width = 120
            CaBtn(i).Margin = New Padding(0)
            CaBtn(i).BackColor = Color.FromArgb(82, 144, 139)
            CaBtn(i).ForeColor = Color.White
            If i = 0 Then
                CaBtn(i).Text = "Common C.Asgn"
            Else
                CaBtn(i).Text = "Part" + i.ToString + " C.Asgn"
            End If
            ' The common button is always shown. A part button is only added, and only gets a
            ' handler, when its type text is non-empty. For example, an empty part 3 leaves
            ' CaBtn(3) unplaced and sets shouldNoteOnOff(2) False.
            If i = 0 Then
                CABtnPanel.Controls.Add(CaBtn(i), 0, i)
                AddHandler CaBtn(i).Click, AddressOf CaBtn_Click
            ElseIf f1.ptype(i - 1).Text <> "" Then
                CABtnPanel.Controls.Add(CaBtn(i), 0, i)
                AddHandler CaBtn(i).Click, AddressOf CaBtn_Click
                shouldNoteOnOff(i - 1) = True
            Else
                shouldNoteOnOff(i - 1) = False
            End If
        Next

        Silent = False

        kbd = New Keyboard
        KeyboardPanel.Width = 800
        KeyboardPanel.Controls.Add(kbd)
        AddHandler kbd.keyOn, AddressOf kbd_keyOn
        AddHandler kbd.keyOff, AddressOf kbd_keyOff
        ' Leaves no control focused once loading is done.
        Me.ActiveControl = Nothing
    End Sub

    Private Sub CaBtn_Click(sender As Button, e As EventArgs)
        ' The button's slot minus one gives the part number, so the common button yields -1.
        Dim ix As Integer = Array.IndexOf(CaBtn, sender)
        f1.PartNo = ix - 1
        f1.lastTab = 1
        Dim f2 As Form2 = New Form2
        ' PartNo, lastTab and PartType are set on f1 before the dialog is shown.
        If (f1.PartNo = -1) Then
            f1.PartType = "Common"
        Else
            f1.PartType = f1.ptype(f1.PartNo).Text
            ' A part with no type skips the dialog and the tree refresh.
            If f1.PartType = "" Then GoTo CAExit
        End If

        f2.ShowDialog(Me)
        f2.Dispose()
        ' Rebuilds the tree and editors so they reflect whatever the dialog changed in the dumps.
        DispTree()
        Me.ActiveControl = Nothing
CAExit:
    End Sub
    Private Sub DispTree()

        ' Empties the tree and both editor panels so repeated calls do not stack controls.
        SuperKnobTreeView.Nodes.Clear()
        SKValuePanel1.Controls.ClearAndDispose()
        SKValuePanel2.Controls.ClearAndDispose()

        ' Names for part-level assign target codes 0..116. Part entries only look codes 49 and
        ' above up here, because codes 1..48 are named from the part's own insertion effects.
        Dim GSKAP(116) As String
        GSKAP(0) = "Off"
        GSKAP(1) = "InsA Param 1"
        GSKAP(2) = "InsA Param 2"
        GSKAP(3) = "InsA Param 3"
        GSKAP(4) = "InsA Param 4"
        GSKAP(5) = "InsA Param 5"
        GSKAP(6) = "InsA Param 6"
        GSKAP(7) = "InsA Param 7"
        GSKAP(8) = "InsA Param 8"
        GSKAP(9) = "InsA Param 9"
        GSKAP(10) = "InsA Param 10"
        GSKAP(11) = "InsA Param 11"
        GSKAP(12) = "InsA Param 12"
        GSKAP(13) = "InsA Param 13"
        GSKAP(14) = "InsA Param 14"
        GSKAP(15) = "InsA Param 15"
        GSKAP(16) = "InsA Param 16"
        GSKAP(17) = "InsA Param 17"
        GSKAP(18) = "InsA Param 18"
        GSKAP(19) = "InsA Param 19"
        GSKAP(20) = "InsA Param 20"
        GSKAP(21) = "InsA Param 21"
        GSKAP(22) = "InsA Param 22"
        GSKAP(23) = "InsA Param 23"
        GSKAP(24) = "InsA Param 24"
        GSKAP(25) = "InsB Param 1"
        GSKAP(26) = "InsB Param 2"
        GSKAP(27) = "InsB Param 3"
        GSKAP(28) = "InsB Param 4"
        GSKAP(29) = "InsB Param 5"
        GSKAP(30) = "InsB Param 6"
        GSKAP(31) = "InsB Param 7"
        GSKAP(32) = "InsB Param 8"
        GSKAP(33) = "InsB Param 9"
        GSKAP(34) = "InsB Param 10"
        GSKAP(35) = "InsB Param 11"
        GSKAP(36) = "InsB Param 12"
        GSKAP(37) = "InsB Param 13"
        GSKAP(38) = "InsB Param 14"
        GSKAP(39) = "InsB Param 15"
        GSKAP(40) = "InsB Param 16"
        GSKAP(41) = "InsB Param 17"
        GSKAP(42) = "InsB Param 18"
        GSKAP(43) = "InsB Param 19"
        GSKAP(44) = "InsB Param 20"
        GSKAP(45) = "InsB Param 21"
        GSKAP(46) = "InsB Param 22"
        GSKAP(47) = "InsB Param 23"
        GSKAP(48) = "InsB Param 24"
        GSKAP(49) = "Rev Send"
        GSKAP(50) = "Var Send"
        GSKAP(51) = "Porta Time"
        GSKAP(52) = "Mono/Poly"
        GSKAP(53) = "Pitch"
        GSKAP(54) = "Volume"
        GSKAP(55) = "P.LFO Speed"
        GSKAP(56) = "P.LFO Depth 1"
        GSKAP(57) = "P.LFO Depth 2"
        GSKAP(58) = "P.LFO Depth 3"
        GSKAP(59) = "Elem Level"
        GSKAP(60) = "Elem Pan"
        GSKAP(61) = "Elem Delay"
        GSKAP(62) = "E.LFO Speed"


        GSKAP(63) = "E.LFO PMD"
        GSKAP(64) = "E.LFO AMD"
        GSKAP(65) = "E.LFO FMD"

        GSKAP(66) = "Elem CoarseTune"
        GSKAP(67) = "Elem FineTune"

        GSKAP(68) = "Elem PEG Depth"
        GSKAP(69) = "Elem PEG Hold"
        GSKAP(70) = "Elem PEG Attack"
        GSKAP(71) = "Elem PEG Decay 1"
        GSKAP(72) = "Elem PEG Decay 2"
        GSKAP(73) = "Elem PEG Release"

        GSKAP(74) = "Elem AEG Attack"
        GSKAP(75) = "Elem AEG Decay 1"
        GSKAP(76) = "Elem AEG Decay 2"
        GSKAP(77) = "Elem AEG Release"

        GSKAP(78) = "Elem FEG Depth"
        GSKAP(79) = "Elem FEG Hold"
        GSKAP(80) = "Elem FEG Attack"
        GSKAP(81) = "Elem FEG Decay 1"
        GSKAP(82) = "Elem FEG Decay 2"
        GSKAP(83) = "Elem FEG Release"

        GSKAP(84) = "Elem Cutoff"
        GSKAP(85) = "Elem Resonance"
        GSKAP(86) = "Elem HPF Cutoff"
        GSKAP(87) = "Pan"
        GSKAP(88) = "LFO2 Speed"
        GSKAP(89) = "LFO2 PMD"
        GSKAP(90) = "LFO2 AMD"
        GSKAP(91) = "LFO2 FMD"

        GSKAP(92) = "PEG Attack"
        GSKAP(93) = "PEG Release"

        GSKAP(94) = "AEG Attack"
        GSKAP(95) = "AEG Decay 1&2"
        GSKAP(96) = "AEG Release"

        GSKAP(97) = "FEG Depth"
        GSKAP(98) = "FEG Attack"
        GSKAP(99) = "FEG Decay 1&2"
        GSKAP(100) = "FEG Release"

        GSKAP(101) = "Cutoff"
        GSKAP(102) = "Resonance"
        GSKAP(103) = "Feedback"

        GSKAP(104) = "OP Freq"
        GSKAP(105) = "OP Level"
        GSKAP(106) = "OP Spectral"
        GSKAP(107) = "OP Skirt"
        GSKAP(108) = "OP Resonance"
        GSKAP(109) = "OP Detune"

        GSKAP(110) = "OP AEG Offset"

        GSKAP(111) = "OP AEG Attack"
        GSKAP(112) = "OP AEG Decay1"
        GSKAP(113) = "OP AEG Decay2"
        GSKAP(114) = "OP AEG Release"

        GSKAP(115) = "OP PEG Attack"
        GSKAP(116) = "OP PEG Decay"

        ' Names for common-level target codes. 1..24 are AD InsA, 25..48 AD InsB, 49..72 Rev,
        ' 73..96 Var, 97..120 Mfx and 121..123 the AD levels.
        Dim PGSKAP(123) As String

        PGSKAP(0) = "Off"
        PGSKAP(121) = "AD Volume"
        PGSKAP(122) = "AD Rev Send"
        PGSKAP(123) = "AD Var Send"

        ' Each pass fills one slot in each of the five 24-wide ranges. For example, i=0 fills 1,
        ' 25, 49, 73 and 97.
        For i As Integer = 0 To 23
            PGSKAP(i + 1) = "AD InsA(" + f1.ADInsATypeName + ")-" + (i + 1).ToString() + " " + f1.ADInsAParamName(i)
            PGSKAP(i + 25) = "AD InsB(" + f1.ADInsBTypeName + ")-" + (i + 1).ToString() + " " + f1.ADInsBParamName(i)
            PGSKAP(i + 49) = "Rev(" + f1.RevTypeName + ")-" + (i + 1).ToString() + " " + f1.RevParamName(i)
            PGSKAP(i + 73) = "Var(" + f1.VarTypeName + ")-" + (i + 1).ToString() + " " + f1.VarParamName(i)
            PGSKAP(i + 97) = "Mfx(" + f1.MfxTypeName + ")-" + (i + 1).ToString() + " " + f1.MfxParamName(i)
        Next

        Dim Rc As Integer
        Dim HeaderLength As Integer = 11
        Dim P2 As Integer = 0

        ' Eleven-byte block headers with the product id at index 7. Bytes 8 and 9 select the
        ' block, and id2's are rewritten before each later search.
        Dim id1() As Byte = {&HF0, &H43, 0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H4B, 0}
        Dim id2() As Byte = {&HF0, &H43, 0, &H7F, &H1C, &HFF, &HFF, ProductId, &H30, &H51, 0}
        ' Looks for the header within the first RecvLenC bytes of the common dump; -1 means the
        ' block is absent and nothing further is built.
        Rc = f1.ByteSearch(f1.DumpC, RecvLenC, id1, HeaderLength, 0)
        If Rc = -1 Then
            MsgBox("Control SuperKnob data Not found")
            Exit Sub
        End If
        ' Skips the 11-byte header. Rc is then data offset 0 (the SuperKnob value), 1..16 hold the
        ' range pairs, 17 the LED type and 19..26 the link flags.
        Rc += 11

        SKValue = New CustomKnob(60, 32, 0, 127, Color.Navy, Color.White, Color.DarkCyan, Nothing, Nothing)
        SKValue.Value = f1.DumpC(Rc)
        SKValuePanel1.Controls.Add(SKValue, 0, 0)
        AddHandler SKValue.ValueChanged, AddressOf SKValue_ValueChanged
        SKLED = New ComboBox()
        SKLED.Items.AddRange(New Object() {"Type 1", "Type 2-1", "Type 2-2", "Type 3-1", "Type 3-2", "Type 4-1", "Type 4-2", "Type 5-1", "Type 5-2", "Type 6", "Type 7-1", "Type 7-2", "Type 8-1", "Type 8-2", "Type 9", "Type 10", "Type 11", "Off"})
        ' The stored byte is used directly as the list index, so it must be 0..17 for the 18
        ' entries.
        SKLED.SelectedIndex = f1.DumpC(Rc + 17)
        SKLED.DropDownStyle = ComboBoxStyle.DropDownList
        SKValuePanel1.Controls.Add(SKLED, 1, 0)
        AddHandler SKLED.SelectedIndexChanged, AddressOf SKLED_SelectedIndexChanged

        ' The handlers rebuild this same text format whenever the value or LED changes.
        SKNode = New TreeNode("SuperKnob (V=" + SKValue.Value.ToString() + " LED=" + SKLED.Text + ")")

        For i As Integer = 0 To 7
            ' For knob i=3 these read offsets Rc+7 and Rc+8, matching the offsets
            ' SKV1_ValueChanged and SKV2_ValueChanged write.
            SuperKnobValue1(i) = f1.DumpC(Rc + 1 + i * 2)
            SuperKnobValue2(i) = f1.DumpC(Rc + 2 + i * 2)
            AsgnKnobText(i) = "AsgnKnob" + (i + 1).ToString() + " (" + SuperKnobValue1(i).ToString() + " to " + SuperKnobValue2(i).ToString() + ")"
            AsgnKnob(i) = New TreeNode(AsgnKnobText(i))
            Dim l2 As New Label
            l2.Text = (i + 1).ToString()
            l2.TextAlign = ContentAlignment.BottomCenter
            SKValuePanel2.Controls.Add(l2, 0, i)
            SKLink(i) = New CheckBox
            ' A byte of 0 shows the knob linked (blue, checked); any other value shows it unlinked
            ' (gray).
            If f1.DumpC(Rc + 19 + i) = 0 Then
                AsgnKnob(i).ForeColor = Color.Blue
                SKLink(i).Checked = True
            Else
                AsgnKnob(i).ForeColor = Color.Gray
                SKLink(i).Checked = False
            End If
            SKValuePanel2.Controls.Add(SKLink(i), 1, i)
            AddHandler SKLink(i).CheckedChanged, AddressOf SKLink_CheckedChanged
            SKNode.Nodes.Add(AsgnKnob(i))

            SKV1(i) = New CustomKnob(48, 25, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            SKV1(i).Value = SuperKnobValue1(i)
            SKValuePanel2.Controls.Add(SKV1(i), 2, i)
            AddHandler SKV1(i).ValueChanged, AddressOf SKV1_ValueChanged
            SKV2(i) = New CustomKnob(48, 25, 0, 127, Color.Navy, Color.White, Color.ForestGreen, Nothing, Nothing)
            SKV2(i).Value = SuperKnobValue2(i)
            SKValuePanel2.Controls.Add(SKV2(i), 3, i)
            AddHandler SKV2(i).ValueChanged, AddressOf SKV2_ValueChanged
        Next

        id2(8) = 48
        id2(9) = 81

        ' The block with selector 0x30 0x51 holds assign entries 0..12, each 9 bytes long.
        P2 = f1.ByteSearch(f1.DumpC, RecvLenC, id2, HeaderLength, 0)
        If P2 = -1 Then
            MsgBox("Control Asgn data Not found")
            Exit Sub
        End If
        P2 += 11

        ' In each entry, byte 0 is the source and bytes 1–2 are a 7-bit pair, so the target is
        ' hi*128+lo. Only sources 8..15 are shown, under AsgnKnob(source-8).
        For d2 As Integer = 0 To 12
            Dim st2 As Integer = f1.DumpC(P2 + d2 * 9)
            Dim ct2 As Integer = f1.DumpC(P2 + d2 * 9 + 1) * 128 + f1.DumpC(P2 + d2 * 9 + 2)
            If st2 > 7 And st2 < 16 Then
                If ct2 > 123 And ct2 < 252 Then
                    ' Targets 124..251 name another part's assign knob. For example, 135 gives 11,
                    ' so Int(11/8)+1 = Part2 and 11 Mod 8 +1 = AsgnKnob4.
                    Dim ASGNode As New TreeNode("Part" + (Int((ct2 - 124) / 8) + 1).ToString() + " AsgnKnob" + (((ct2 - 124) Mod 8) + 1).ToString())
                    ASGNode.ForeColor = Color.Green
                    AsgnKnob(st2 - 8).Nodes.Add(ASGNode)
                ElseIf ct2 <> 0 Then
                    ' Other nonzero targets are looked up in the common name table; a target of 0
                    ' adds nothing.
                    Dim ASGNode As New TreeNode(PGSKAP(ct2))
                    ASGNode.ForeColor = Color.Brown
                    AsgnKnob(st2 - 8).Nodes.Add(ASGNode)
                End If
            End If
        Next

        ' Entries 13..15 live in a separate block with selector 0x52, so offsets restart at that
        ' block's data start.
        id2(8) = 48
        id2(9) = 82

        P2 = f1.ByteSearch(f1.DumpC, RecvLenC, id2, HeaderLength, 0)
        If P2 = -1 Then
            MsgBox("Control Asgn data Not found")
            Exit Sub
        End If
        P2 += 11

        For d2 As Integer = 13 To 15
            Dim st2 As Integer = f1.DumpC(P2 + (d2 - 13) * 9)
            Dim ct2 As Integer = f1.DumpC(P2 + (d2 - 13) * 9 + 1) * 128 + f1.DumpC(P2 + (d2 - 13) * 9 + 2)
            If st2 > 7 And st2 < 16 Then
                If ct2 > 123 And ct2 < 252 Then
                    Dim ASGNode As New TreeNode("Part" + (Int((ct2 - 124) / 8) + 1).ToString() + " AsgnKnob" + (((ct2 - 124) Mod 8) + 1).ToString())
                    ASGNode.ForeColor = Color.Green
                    AsgnKnob(st2 - 8).Nodes.Add(ASGNode)
                ElseIf ct2 <> 0 Then
                    Dim ASGNode As New TreeNode(PGSKAP(ct2))
                    ASGNode.ForeColor = Color.Brown
                    AsgnKnob(st2 - 8).Nodes.Add(ASGNode)
                End If
            End If
        Next

        ' SKNode goes in only now, and it becomes Nodes(0), which the part pass below searches.
        SuperKnobTreeView.Nodes.Add(SKNode)

        Dim Rc2 As Integer
        ' For each part that has a dump block with selector 0x38,p3, its assign entries are
        ' decoded and hung under the matching part-knob node.
        For p3 As Integer = 0 To 15
            id2(8) = &H38
            id2(9) = p3
            Rc2 = f1.ByteSearch(f1.DumpP(p3), RecvLenP(p3), id2, HeaderLength, 0)
            If Rc2 <> -1 Then
                Rc2 += 11
                For d2 As Integer = 0 To 12
                    Dim flag As Boolean = False
                    Dim st2 As Integer = f1.DumpP(p3)(Rc2 + d2 * 9)
                    Dim ct2 As Integer = f1.DumpP(p3)(Rc2 + d2 * 9 + 1) * 128 + f1.DumpP(p3)(Rc2 + d2 * 9 + 2)
                    If st2 > 7 And st2 < 16 And ct2 <> 0 Then
                        Dim ASGNode As New TreeNode()
                        ' Targets 1..24 and 25..48 are named from this part's own InsA/InsB type
                        ' and parameter names; anything else uses the part table.
                        If ct2 > 0 And ct2 < 25 Then
                            ASGNode.Text = "InsA(" + f1.InsATypeName(p3) + ")-" + ct2.ToString() + " " + f1.InsAParamName(p3)(ct2 - 1)
                        ElseIf ct2 > 24 And ct2 < 49 Then
                            ASGNode.Text = "InsB(" + f1.InsBTypeName(p3) + ")-" + (ct2 - 24).ToString() + " " + f1.InsBParamName(p3)(ct2 - 25)
                        Else
                            ASGNode.Text = GSKAP(ct2)
                        End If
                        ' Rebuilds the text made for part-knob nodes above; source 8..15 minus 7
                        ' gives knob 1..8. For example, part index 0 with source 8 gives "Part1
                        ' AsgnKnob1".
                        Dim Change As String = "Part" + (p3 + 1).ToString() + " AsgnKnob" + (st2 - 7).ToString()

                        ' Searches only the grandchildren of SKNode and attaches to the first
                        ' match. If no common assign points at this part knob, the entry is not
                        ' shown.
                        For Each CNode As TreeNode In SuperKnobTreeView.Nodes(0).Nodes
                            For Each SNode As TreeNode In CNode.Nodes
                                If SNode.Text = Change Then
                                    ASGNode.ForeColor = Color.Brown
                                    SNode.Nodes.Add(ASGNode)
                                    flag = True
                                    Exit For
                                End If
                            Next
                            If flag Then Exit For
                        Next
                    End If
                Next

                ' The block for entries 13..15 (selector 16+p3) is only searched when the first
                ' part block was found.
                id2(8) = &H38
                id2(9) = 16 + p3
                Rc2 = f1.ByteSearch(f1.DumpP(p3), RecvLenP(p3), id2, HeaderLength, 0)
                If Rc2 <> -1 Then
                    Rc2 += 11
                    For d2 As Integer = 13 To 15
                        Dim flag As Boolean = False
                        Dim st2 As Integer = f1.DumpP(p3)(Rc2 + (d2 - 13) * 9)
                        Dim ct2 As Integer = f1.DumpP(p3)(Rc2 + (d2 - 13) * 9 + 1) * 128 + f1.DumpP(p3)(Rc2 + (d2 - 13) * 9 + 2)
                        If st2 > 7 And st2 < 16 And ct2 <> 0 Then
                            Dim ASGNode As New TreeNode()
                            If ct2 > 0 And ct2 < 25 Then
                                ASGNode.Text = "InsA(" + f1.InsATypeName(p3) + ")-" + ct2.ToString() + " " + f1.InsAParamName(p3)(ct2 - 1)
                            ElseIf ct2 > 24 And ct2 < 49 Then
                                ASGNode.Text = "InsB(" + f1.InsBTypeName(p3) + ")-" + (ct2 - 24).ToString() + " " + f1.InsBParamName(p3)(ct2 - 25)
                            Else
                                ASGNode.Text = GSKAP(ct2)
                            End If
                            Dim Change As String = "Part" + (p3 + 1).ToString() + " AsgnKnob" + (st2 - 7).ToString()

                            For Each CNode As TreeNode In SuperKnobTreeView.Nodes(0).Nodes
                                For Each SNode As TreeNode In CNode.Nodes
                                    If SNode.Text = Change Then
                                        ASGNode.ForeColor = Color.Brown
                                        SNode.Nodes.Add(ASGNode)
                                        flag = True
                                        Exit For
                                    End If
                                Next
                                If flag Then Exit For
                            Next
                        End If
                    Next

                End If
            End If
        Next
        ' Expands everything so every assign chain is visible at once.
        SuperKnobTreeView.ExpandAll()
    End Sub
    Private Sub SKValue_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Data(2) As Byte
        ' Knob range is 0..127, so the value always fits in a Byte.
        Data(0) = e.Value
        ' Keeps the root label in step with the knob.
        SKNode.Text = "SuperKnob (V=" + SKValue.Value.ToString() + " LED=" + SKLED.Text + ")"
        ' Writes data offset 0 of the 0x30 0x4B block, the same byte read as the SuperKnob value
        ' in DispTree.
        f1.PutSysParam(&H30, &H4B, &H0, Data, 1)
        f1.PutSysParamMem(-1, &H30, &H4B, &H0, Data, 1)
        ' Also sends control change 0x5F on channel 1 with the value, but only when online.
        Data(0) = &HB0
        Data(1) = &H5F
        Data(2) = e.Value
        If Online <> 0 Then
            Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, Data, 3)
        End If
    End Sub
    Private Sub SKLED_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim Data(2) As Byte
        ' The list index becomes the stored LED byte at offset 17, mirroring how DispTree selected
        ' it.
        Data(0) = sender.SelectedIndex
        SKNode.Text = "SuperKnob (V=" + SKValue.Value.ToString() + " LED=" + SKLED.Text + ")"
        f1.PutSysParam(&H30, &H4B, 17, Data, 1)
        f1.PutSysParamMem(-1, &H30, &H4B, 17, Data, 1)
    End Sub
    Private Sub SKLink_CheckedChanged(sender As CheckBox, e As EventArgs)
        Dim Data(2) As Byte
        Dim ix As Integer = Array.IndexOf(SKLink, sender)
        ' Checked stores 0 and unchecked stores 1, the inverse mapping of DispTree's read. For
        ' example, the third box (ix 2) writes offset 21.
        If sender.Checked = True Then
            Data(0) = 0
            AsgnKnob(ix).ForeColor = Color.Blue
        Else
            Data(0) = 1
            AsgnKnob(ix).ForeColor = Color.Gray
        End If
        f1.PutSysParam(&H30, &H4B, 19 + ix, Data, 1)
        f1.PutSysParamMem(-1, &H30, &H4B, 19 + ix, Data, 1)
    End Sub
    Private Sub SKV1_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Data(2) As Byte
        ' The sender's slot gives the knob index; the low value lives at offset 1+2·ix, so ix 3
        ' writes offset 7.
        Dim ix As Integer = Array.IndexOf(SKV1, sender)
        Data(0) = e.Value
        SuperKnobValue1(ix) = e.Value
        ' The node text is rebuilt from both cached values, so the other half of the range stays
        ' shown.
        AsgnKnobText(ix) = "AsgnKnob" + (ix + 1).ToString() + " (" + SuperKnobValue1(ix).ToString() + " to " + SuperKnobValue2(ix).ToString() + ")"
        AsgnKnob(ix).Text = AsgnKnobText(ix)
        f1.PutSysParam(&H30, &H4B, 1 + ix * 2, Data, 1)
        f1.PutSysParamMem(-1, &H30, &H4B, 1 + ix * 2, Data, 1)
    End Sub
    Private Sub SKV2_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim Data(2) As Byte
        ' The high value lives at offset 2+2·ix, so ix 3 writes offset 8.
        Dim ix As Integer = Array.IndexOf(SKV2, sender)
        Data(0) = e.Value
        SuperKnobValue2(ix) = e.Value
        AsgnKnobText(ix) = "AsgnKnob" + (ix + 1).ToString() + " (" + SuperKnobValue1(ix).ToString() + " to " + SuperKnobValue2(ix).ToString() + ")"
        AsgnKnob(ix).Text = AsgnKnobText(ix)
        f1.PutSysParam(&H30, &H4B, 2 + ix * 2, Data, 1)
        f1.PutSysParamMem(-1, &H30, &H4B, 2 + ix * 2, Data, 1)
    End Sub
    Private Sub kbd_keyOn(sender As Object, e As keyOnOffEventargs)
        kbd.OnDisp(e.Note)

        ' Sends note-on on each channel 0..15 whose part has a type, by adding the channel to the
        ' 0x90 status.
        If Online Then
            Dim Data() As Byte = {&H90, e.Note, e.Velocity}
            For i As Integer = 0 To 15
                If shouldNoteOnOff(i) Then
                    Data(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, Data, 3)
                End If
            Next
        End If
    End Sub
    Private Sub kbd_keyOff(sender As Object, e As keyOnOffEventargs)
        kbd.OffDisp(e.Note)
        If Online Then
            ' Key release is sent as note-on with velocity 0, which MIDI treats as note-off, to
            ' the same channels used for key press.
            Dim Data() As Byte = {&H90, e.Note, 0}
            For i As Integer = 0 To 15
                If shouldNoteOnOff(i) Then
                    Data(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, Data, 3)
                End If
            Next
        End If
    End Sub
End Class
