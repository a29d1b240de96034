' Builds a window that shows the motion-sequence settings stored in the byte dumps held by the
' owning Form1, and writes any change back through Form1. On load it copies a few values from
' Form1, then MSDisp fills the tree and the switch grid, with DispTree running first. MSDisp
' locates each data block with an 11-byte header pattern and reads switch bytes at fixed offsets
' after it. The change handlers write to the same offsets, and the shared Silent flag keeps them
' quiet while MSDisp sets the initial states. An on-screen keyboard sends notes to every part row
' that was filled in.
Imports MontageEditor.Form1

Public Class MotionSeq

    ''' <summary>
    ''' Owner form; every dump, name table and write routine used here is reached through it.
    ''' </summary>
    Dim f1 As Form1
    ''' <summary>
    ''' Snapshots taken from Form1 at load. ProductId fills byte 7 of every search header. Online =
    ''' 0 stops keyboard notes from being sent. Silent is True while controls are set from the dump,
    ''' so handlers ignore those programmatic changes.
    ''' </summary>
    Dim ProductId As Byte, Silent As Boolean, Online As Integer
    ''' <summary>
    ''' Valid lengths of the common dump and of the 16 part dumps, copied once at load and passed to
    ''' every ByteSearch call.
    ''' </summary>
    Dim RecvLenC As Integer, RecvLenP(15) As Integer

    Dim kbd As Keyboard

    ''' <summary>
    ''' Grid arrays are indexed by row: row 0 is Common and rows 1 to 16 are parts 1 to 16. Rows for
    ''' parts with no type keep Nothing in these slots.
    ''' </summary>
    Dim CaBtn(16) As Button
    Dim PartNode(15) As TreeNode
    Dim CommonNode As TreeNode, MSNode As TreeNode
    ''' <summary>
    ''' Set per part by MSDisp; only parts marked True receive keyboard notes.
    ''' </summary>
    Dim shouldNoteOnOff(15) As Boolean

    Dim MSMasterSw As CheckBox, SKMSSw As CheckBox
    ''' <summary>
    ''' Four lane boxes per row, stored at Row * 4 + lane, so 17 rows need 68 slots (0 to 67).
    ''' </summary>
    Dim MSPartSw(16) As CheckBox, MSLaneSw(67) As CheckBox
    ''' <summary>
    ''' Count of lane switches that are on, across all shown rows. It is shown as n/8, and
    ''' MSLaneSw_CheckedChanged keeps it at 8 or below.
    ''' </summary>
    Dim MSActive As Integer, MSActiveLabel As Label
    Dim MSSelect As ComboBox

    Private Sub MotionSeq_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form must be opened with Form1 as its Owner, because everything below goes through
        ' f1.
        f1 = Owner
        ' These values are copied before MSDisp runs, because its searches use RecvLenC, RecvLenP
        ' and ProductId.
        RecvLenC = f1.RecvLenC
        For i = 0 To 15
            RecvLenP(i) = f1.RecvLenP(i)
        Next
        ProductId = f1.ProductId
        Online = f1.Online

        MotionSeqTreeView.Indent = 30
        MSDisp()

        kbd = New Keyboard
        KeyboardPanel.Width = 800
        KeyboardPanel.Controls.Add(kbd)
        AddHandler kbd.keyOn, AddressOf kbd_keyOn
        AddHandler kbd.keyOff, AddressOf kbd_keyOff
        ActiveControl = Nothing 'キーボードへのフォーカスをはずす
    End Sub
    ''' <summary>
    ''' Rebuilds the whole window from the dumps: first the tree, then the SuperKnob and master
    ''' switches, the sequence selector, and a grid row for Common and for each typed part. Any
    ''' header that is not found shows a message and stops the build partway.
    ''' </summary>
    Private Sub MSDisp()
        Dim Sysex1(10) As Byte, Sysex2(2) As Byte
        ' Keeps the change handlers from writing back while the boxes are set to the values read
        ' from the dump.
        Silent = True
        ' Bytes 0 to 10 form the 11-byte pattern handed to ByteSearch. Only bytes 8 and 9 are
        ' changed below to select which block is searched.
        Sysex1(0) = &HF0 : Sysex1(1) = &H43 : Sysex1(2) = &H0 : Sysex1(3) = &H7F : Sysex1(4) = &H1C
        Sysex1(5) = &HFF : Sysex1(6) = &HFF : Sysex1(7) = ProductId : Sysex1(8) = &H30 : Sysex1(9) = &H48 : Sysex1(10) = &H0
        ' Clears the panels first, so that a rebuild after the dialog in CaBtn_Click does not
        ' stack a second set of controls.
        MSPanel.Controls.ClearAndDispose()
        MSActivePanel.Controls.ClearAndDispose()
        MSMasterPanel.Controls.ClearAndDispose()
        MSSelectPanel.Controls.ClearAndDispose()
        SKMSPanel.Controls.ClearAndDispose()

        DispTree()

        Dim ADD0 As Integer, SA As Integer, SplitCnt As Integer
        ReDim Sysex2(2)

        Sysex1(8) = &H30 : Sysex1(9) = &H4A
        ' ByteSearch returns the start of the header or -1. The data begins right after the 11
        ' header bytes, which is why SA is ADD0 + 11 throughout.
        ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
        If (ADD0 = -1) Then
            MsgBox("MS data Not found")
            Silent = False
            Exit Sub
        End If
        SA = ADD0 + 11
        SKMSSw = New CheckBox
        SKMSSw.Text = "SuperKnobMS"
        ' Any nonzero byte counts as on.
        If f1.DumpC(SA) = 0 Then
            SKMSSw.Checked = False
        Else
            SKMSSw.Checked = True
        End If
        SKMSPanel.Controls.Add(SKMSSw)
        AddHandler SKMSSw.CheckedChanged, AddressOf SKMSSw_CheckedChanged

        Sysex1(8) = &H30 : Sysex1(9) = &H48
        ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
        If (ADD0 = -1) Then
            MsgBox("MS data Not found")
            Silent = False
            Exit Sub
        End If
        SA = ADD0 + 11
        MSMasterSw = New CheckBox
        MSMasterSw.Text = "MSMaster"
        If f1.DumpC(SA) = 0 Then
            MSMasterSw.Checked = False
        Else
            MSMasterSw.Checked = True
        End If
        MSMasterPanel.Controls.Add(MSMasterSw)
        AddHandler MSMasterSw.CheckedChanged, AddressOf MSMasterSw_CheckedChanged

        MSSelect = New ComboBox
        MSSelect.Width = 50
        MSSelect.Items.AddRange({"1", "2", "3", "4", "5", "6", "7", "8"})
        ' The byte after the master switch is used directly as the list index, so it must be 0 to
        ' 7; a larger value would throw when SelectedIndex is set.
        MSSelect.SelectedIndex = f1.DumpC(SA + 1)
        MSSelect.DropDownStyle = ComboBoxStyle.DropDownList
        MSSelectPanel.Controls.Add(MSSelect)
        AddHandler MSSelect.SelectedIndexChanged, AddressOf MSSelect_SelectedIndexChanged

        ' Recounted from zero on every rebuild, by adding one for each lane byte that is nonzero.
        MSActive = 0
        For Row = 0 To 16
            Dim rowLabel As New Label()
            rowLabel.Text = Row.ToString
            MSPanel.Controls.Add(rowLabel, 0, Row)

            ' Parts whose type label is blank get no switches and no button. The same test decides
            ' whether keyboard notes go to that part's channel.
            If (Row > 0) Then
                If f1.ptype(Row - 1).Text = "" Then
                    shouldNoteOnOff(Row - 1) = False
                    Continue For
                Else
                    shouldNoteOnOff(Row - 1) = True
                End If
            End If

            MSPanel.Controls.Add(rowLabel, 0, Row)
            MSPartSw(Row) = New CheckBox

            If Row = 0 Then
                Sysex1(8) = &H30 : Sysex1(9) = &H4E
                ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
                If (ADD0 = -1) Then
                    MsgBox("MS data Not found")
                    Silent = False
                    Exit Sub
                End If
                SA = ADD0 + 11
                ' In the common block the part switch sits 23 bytes after the header. SplitCnt is
                ' only tested for zero here.
                SplitCnt = f1.DumpC(SA + 23)
            Else
                ' Part blocks use group &H31, with the part index (0 to 15) as the second address
                ' byte.
                Sysex1(8) = &H31 : Sysex1(9) = Row - 1
                ADD0 = f1.ByteSearch(f1.DumpP(Row - 1), RecvLenP(Row - 1), Sysex1, 11)
                If (ADD0 = -1) Then
                    MsgBox("MS data Not found")
                    Silent = False
                    Exit Sub
                End If
                SA = ADD0 + 11
                ' In a part block the part switch sits 116 bytes after the header.
                ' MSPartSw_CheckedChanged writes to the same offset.
                SplitCnt = f1.DumpP(Row - 1)(SA + 116)
            End If
            If SplitCnt = 0 Then
                MSPartSw(Row).Checked = False
            Else
                MSPartSw(Row).Checked = True
            End If

            MSPanel.Controls.Add(MSPartSw(Row), 1, Row)
            AddHandler MSPartSw(Row).CheckedChanged, AddressOf MSPartSw_CheckedChanged

            ' The four lane switches are 16 bytes apart in their block. For example, lane 2 is
            ' read at SA + 32, and the handler writes at lane * 16 = 32.
            For i = 0 To 3
                MSLaneSw(Row * 4 + i) = New CheckBox
                If Row = 0 Then
                    Sysex1(8) = &H30 : Sysex1(9) = &H49
                    ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
                    If (ADD0 = -1) Then
                        MsgBox("MS data Not found")
                        Silent = False
                        Exit Sub
                    End If
                    SA = ADD0 + 11
                    SplitCnt = f1.DumpC(SA + 16 * i)
                Else
                    ' Lane data for a part is in a second block whose address byte is 16 plus the
                    ' part index, for example 19 for part 4 (Row 4).
                    Sysex1(8) = &H31 : Sysex1(9) = 16 + Row - 1
                    ADD0 = f1.ByteSearch(f1.DumpP(Row - 1), RecvLenP(Row - 1), Sysex1, 11)
                    If (ADD0 = -1) Then
                        MsgBox("MS data Not found")
                        Silent = False
                        Exit Sub
                    End If
                    SA = ADD0 + 11
                    SplitCnt = f1.DumpP(Row - 1)(SA + i * 16)
                End If
                If SplitCnt = 0 Then
                    MSLaneSw(Row * 4 + i).Checked = False
                Else
                    MSLaneSw(Row * 4 + i).Checked = True
                    MSActive += 1
                End If
                MSPanel.Controls.Add(MSLaneSw(Row * 4 + i), 2 + i, Row)
                AddHandler MSLaneSw(Row * 4 + i).CheckedChanged, AddressOf MSLaneSw_CheckedChanged
            Next i

            ' The button's position in CaBtn gives its row to CaBtn_Click.
            CaBtn(Row) = New Button
            CaBtn(Row).Width = 120
            CaBtn(Row).Margin = New Padding(0)
            CaBtn(Row).BackColor = Color.FromArgb(82, 144, 139)
            CaBtn(Row).ForeColor = Color.White
            If Row = 0 Then
                CaBtn(Row).Text = "Common C.Asgn"
            Else
                CaBtn(Row).Text = "Part" + Row.ToString + " C.Asgn"
            End If
            MSPanel.Controls.Add(CaBtn(Row), 6, Row)
            AddHandler CaBtn(Row).Click, AddressOf CaBtn_Click
        Next Row
        MSActiveLabel = New Label
        MSActiveLabel.Text = MSActive.ToString + "/8"
        MSActivePanel.Controls.Add(MSActiveLabel)
        ' Silent is cleared only once the whole grid is built. The early exits above clear it
        ' before leaving as well.
        Silent = False

    End Sub
    ''' <summary>
    ''' Opens the control-assign dialog for the clicked row. Row 0 becomes PartNo -1 ("Common") and
    ''' row n becomes part n - 1. Form1's PartNo, lastTab and PartType are set before the dialog
    ''' opens.
    ''' </summary>
    Private Sub CaBtn_Click(sender As Button, e As EventArgs)
        Dim I As Integer, f2 As Form2
        I = Array.IndexOf(CaBtn, sender)
        f1.PartNo = I - 1
        f1.lastTab = 1
        f2 = New Form2
        If f1.PartNo = -1 Then
            f1.PartType = "Common"
        Else
            f1.PartType = f1.ptype(f1.PartNo).Text
            ' A part with a blank type does not open the dialog.
            If f1.PartType = "" Then Exit Sub
        End If
        ' The dialog is shown modally with this form as owner. MSDisp then rereads the dumps, so
        ' the tree and switches match whatever the dialog left in them.
        f2.ShowDialog(Me)
        f2.Dispose() : f2 = Nothing
        MSDisp()
        ActiveControl = Nothing
    End Sub
    ''' <summary>
    ''' The SuperKnob switch is sent as one byte (0 or 1) at offset 0 of the block MSDisp read it
    ''' from. PutSysParamMem gets -1 as its first argument for common data.
    ''' </summary>
    Private Sub SKMSSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent Then Exit Sub
        Dim Dt(2) As Byte
        If sender.CheckState = 0 Then
            Dt(0) = 0
        Else
            Dt(0) = 1
        End If
        f1.PutSysParam(&H30, &H4A, &H0, Dt, 1)
        f1.PutSysParamMem(-1, &H30, &H4A, &H0, Dt, 1)
    End Sub
    ''' <summary>
    ''' Same pattern as the SuperKnob switch, at offset 0 of the master block.
    ''' </summary>
    Private Sub MSMasterSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent Then Exit Sub
        Dim Dt(2) As Byte
        If sender.CheckState = 0 Then
            Dt(0) = 0
        Else
            Dt(0) = 1
        End If
        f1.PutSysParam(&H30, &H48, &H0, Dt, 1)
        f1.PutSysParamMem(-1, &H30, &H48, &H0, Dt, 1)
    End Sub
    Private Sub MSSelect_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        If Silent Then Exit Sub
        Dim Dt2(2) As Byte
        ' The list index 0 to 7 is written as-is to offset 1, the same byte MSDisp uses to set the
        ' list.
        Dt2(0) = sender.SelectedIndex
        f1.PutSysParam(&H30, &H48, &H1, Dt2, 1)
        f1.PutSysParamMem(-1, &H30, &H48, &H1, Dt2, 1)
    End Sub
    ''' <summary>
    ''' Writes the per-row part switch. Common goes to offset 23 of its block; a part goes to offset
    ''' 116 of its own block, and the part index is also passed as the first argument to
    ''' PutSysParamMem.
    ''' </summary>
    Private Sub MSPartSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent Then Exit Sub
        Dim PartNo As Integer
        ' MSPartSw slot 0 is Common, so subtracting 1 gives -1 for Common and 0 to 15 for parts.
        PartNo = Array.IndexOf(MSPartSw, sender) - 1
        Dim Dt(2) As Byte
        If sender.CheckState = 0 Then
            Dt(0) = 0
        Else
            Dt(0) = 1
        End If
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H4E, 23, Dt, 1)
            f1.PutSysParamMem(-1, &H30, &H4E, 23, Dt, 1)
        Else
            f1.PutSysParam(&H31, PartNo, 116, Dt, 1)
            f1.PutSysParamMem(PartNo, &H31, PartNo, 116, Dt, 1)
        End If
    End Sub
    ''' <summary>
    ''' Updates the active-lane count and writes the lane byte at lane * 16 in the common or part
    ''' lane block.
    ''' </summary>
    Private Sub MSLaneSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent Then Exit Sub
        Dim PartNo As Integer, lane As Integer
        Dim Dt(2) As Byte
        ' Recovers the row and lane from the slot index. For example, slot 9 gives Int(9 / 4) - 1
        ' = 1 (part index 1, Row 2) and lane 9 Mod 4 = 1, so the write lands at offset 16.
        PartNo = Int(Array.IndexOf(MSLaneSw, sender) / 4) - 1
        lane = Array.IndexOf(MSLaneSw, sender) Mod 4

        If sender.CheckState = 0 Then
            Dt(0) = 0 : MSActive -= 1
        Else
            Dt(0) = 1 : MSActive += 1
            ' Checking a ninth lane makes the count 9. Unchecking the box runs this handler again,
            ' which lowers the count back to 8, updates the label and writes 0. So the device
            ' never receives the rejected 1.
            If MSActive > 8 Then
                MsgBox("Number of MSLane Overflow")
                sender.Checked = False
                Exit Sub
            End If
        End If
        MSActiveLabel.Text = MSActive.ToString + "/8"
        If PartNo = -1 Then
            f1.PutSysParam(&H30, &H49, lane * 16, Dt, 1)
            f1.PutSysParamMem(-1, &H30, &H49, lane * 16, Dt, 1)
        Else
            f1.PutSysParam(&H31, 16 + PartNo, lane * 16, Dt, 1)
            f1.PutSysParamMem(PartNo, &H31, 16 + PartNo, lane * 16, Dt, 1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree in two passes. The first pass adds a green "MotionSeq n" node under Common
    ''' or a part when any of its control-assign slots uses source 18 to 21. The second pass adds a
    ''' brown child for each such slot, naming its destination parameter.
    ''' </summary>
    Private Sub DispTree()
        ' Names for part destinations, indexed by the 14-bit value. Values 1 to 48 are replaced by
        ' live InsA/InsB names further down, so only the other entries are read from this table.
        Dim ContName() As String = {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
                                    "InsA Param 5", "InsA Param 6", "InsA Param 7", "InsA Param 8",
                                    "InsA Param 9", "InsA Param 10", "InsA Param 11", "InsA Param 12",
                                    "InsA Param 13", "InsA Param 14", "InsA Param 15", "InsA Param 16",
                                    "InsA Param 17", "InsA Param 18", "InsA Param 19", "InsA Param 20",
                                    "InsA Param 21", "InsA Param 22", "InsA Param 23", "InsA Param 24",
                                    "InsB Param 1", "InsB Param 2", "InsB Param 3", "InsB Param 4",
                                    "InsB Param 5", "InsB Param 6", "InsB Param 7", "InsB Param 8",
                                    "InsB Param 9", "InsB Param 10", "InsB Param 11", "InsB Param 12",
                                    "InsB Param 13", "InsB Param 14", "InsB Param 15", "InsB Param 16",
                                    "InsB Param 17", "InsB Param 18", "InsB Param 19", "InsB Param 20",
                                    "InsB Param 21", "InsB Param 22", "InsB Param 23", "InsB Param 24",
                                    "Rev Send", "Var Send", "Porta Time", "Mono/Poly", "Pitch", "Volume",
                                    "P.LFO Speed", "P.LFO Depth 1", "P.LFO Depth 2", "P.LFO Depth 3",
                                    "Elem Level", "Elem Pan", "Elem Delay", "E.LFO Speed", "E.LFO PMD",
                                    "E.LFO AMD", "E.LFO FMD", "Elem CoarseTune", "Elem FineTune",
                                    "Elem PEG Depth", "Elem PEG Hold", "Elem PEG Attack", "Elem PEG Decay 1",
                                    "Elem PEG Decay 2", "Elem PEG Release", "Elem AEG Attack", "Elem AEG Decay 1",
                                    "Elem AEG Decay 2", "Elem AEG Release", "Elem FEG Depth", "Elem FEG Hold",
                                    "Elem FEG Attack", "Elem FEG Decay 1", "Elem FEG Decay 2", "Elem FEG Release",
                                    "Elem Cutoff", "Elem Resonance", "Elem HPF Cutoff", "Pan", "LFO2 Speed", "LFO2 PMD",
                                    "LFO2 AMD", "LFO2 FMD", "PEG Attack", "PEG Release", "AEG Attack", "AEG Decay 1&2",
                                    "AEG Release", "FEG Depth", "FEG Attack", "FEG Decay 1&2",
                                    "FEG Release", "Cutoff", "Resonance", "Feedback", "OP Freq", "OP Level", "OP Spectral",
                                    "OP Skirt", "OP Resonance", "OP Detune", "OP AEG Offset", "OP AEG Attack", "OP AEG Decay1", "OP AEG Decay2", "OP AEG Release", "OP PEG Attack", "OP PEG Decay"
                                    }
        ' Names for common destinations. Entries 1 to 120 are overwritten below with current
        ' effect type and parameter names, and the last three are fixed.
        Dim ContName2() As String = {"Off", "AD InsA Param 1", "AD InsA Param 2", "AD InsA Param 3", "AD InsA Param 4",
                                    "AD InsA Param 5", "AD InsA Param 6", "AD InsA Param 7", "AD InsA Param 8",
                                    "AD InsA Param 9", "AD InsA Param 10", "AD InsA Param 11", "AD InsA Param 12",
                                    "AD InsA Param 13", "AD InsA Param 14", "AD InsA Param 15", "AD InsA Param 16",
                                    "AD InsA Param 17", "AD InsA Param 18", "AD InsA Param 19", "AD InsA Param 20",
                                    "AD InsA Param 21", "AD InsA Param 22", "AD InsA Param 23", "AD InsA Param 24",
                                    "AD InsB Param 1", "AD InsB Param 2", "AD InsB Param 3", "AD InsB Param 4",
                                    "AD InsB Param 5", "AD InsB Param 6", "AD InsB Param 7", "AD InsB Param 8",
                                    "AD InsB Param 9", "AD InsB Param 10", "AD InsB Param 11", "AD InsB Param 12",
                                    "AD InsB Param 13", "AD InsB Param 14", "AD InsB Param 15", "AD InsB Param 16",
                                    "AD InsB Param 17", "AD InsB Param 18", "AD InsB Param 19", "AD InsB Param 20",
                                    "AD InsB Param 21", "AD InsB Param 22", "AD InsB Param 23", "AD InsB Param 24",
                                    "Rev Param 1", "Rev Param 2", "Rev Param 3", "Rev Param 4",
                                    "Rev Param 5", "Rev Param 6", "Rev Param 7", "Rev Param 8",
                                    "Rev Param 9", "Rev Param 10", "Rev Param 11", "Rev Param 12",
                                    "Rev Param 13", "Rev Param 14", "Rev Param 15", "Rev Param 16",
                                    "Rev Param 17", "Rev Param 18", "Rev Param 19", "Rev Param 20",
                                    "Rev Param 21", "Rev Param 22", "Rev Param 23", "Rev Param 24",
                                    "Var Param 1", "Var Param 2", "Var Param 3", "Var Param 4",
                                    "Var Param 5", "Var Param 6", "Var Param 7", "Var Param 8",
                                    "Var Param 9", "Var Param 10", "Var Param 11", "Var Param 12",
                                    "Var Param 13", "Var Param 14", "Var Param 15", "Var Param 16",
                                    "Var Param 17", "Var Param 18", "Var Param 19", "Var Param 20",
                                    "Var Param 21", "Var Param 22", "Var Param 23", "Var Param 24",
                                    "Mfx Param 1", "Mfx Param 2", "Mfx Param 3", "Mfx Param 4",
                                    "Mfx Param 5", "Mfx Param 6", "Mfx Param 7", "Mfx Param 8",
                                    "Mfx Param 9", "Mfx Param 10", "Mfx Param 11", "Mfx Param 12",
                                    "Mfx Param 13", "Mfx Param 14", "Mfx Param 15", "Mfx Param 16",
                                    "Mfx Param 17", "Mfx Param 18", "Mfx Param 19", "Mfx Param 20",
                                    "Mfx Param 21", "Mfx Param 22", "Mfx Param 23", "Mfx Param 24",
                                    "AD Volume", "AD Rev Send", "AD Var Send"
                                    }

        MotionSeqTreeView.Nodes.Clear()

        Dim Sysex1(10) As Byte

        Sysex1(0) = &HF0 : Sysex1(1) = &H43 : Sysex1(2) = &H0 : Sysex1(3) = &H7F : Sysex1(4) = &H1C
        Sysex1(5) = &HFF : Sysex1(6) = &HFF : Sysex1(7) = ProductId : Sysex1(8) = &H30 : Sysex1(9) = &H4B : Sysex1(10) = &H0
        Sysex1(0) = &HF0 : Sysex1(1) = &H43 : Sysex1(2) = &H0 : Sysex1(3) = &H7F : Sysex1(4) = &H1C
        Sysex1(5) = &HFF : Sysex1(6) = &HFF : Sysex1(7) = ProductId : Sysex1(8) = &H30 : Sysex1(9) = &H51 : Sysex1(10) = &H0

        ' Five blocks of 24 names: InsA at 1 to 24, InsB at 25 to 48, Rev at 49 to 72, Var at 73
        ' to 96, and Mfx at 97 to 120.
        For i = 0 To 23
            ContName2(i + 1) = "AD InsA(" + f1.ADInsATypeName + ")-" + (i + 1).ToString + " " + f1.ADInsAParamName(i)
            ContName2(i + 25) = "AD InsB(" + f1.ADInsBTypeName + ")-" + (i + 1).ToString + " " + f1.ADInsBParamName(i)
            ContName2(i + 49) = "Rev(" + f1.RevTypeName + ")-" + (i + 1).ToString + " " + f1.RevParamName(i)
            ContName2(i + 73) = "Var(" + f1.VarTypeName + ")-" + (i + 1).ToString + " " + f1.VarParamName(i)
            ContName2(i + 97) = "Mfx(" + f1.MfxTypeName + ")-" + (i + 1).ToString + " " + f1.MfxParamName(i)
        Next i

        ' Tree shape: MSNode holds Common at index 0, then Part1 to Part16 at indexes 1 to 16. The
        ' second pass finds parents by these positions.
        MSNode = New TreeNode("MotionSeq")
        CommonNode = New TreeNode("Common")
        MSNode.Nodes.Add(CommonNode)
        For Part = 0 To 15
            PartNode(Part) = New TreeNode("Part" + (Part + 1).ToString)
            MSNode.Nodes.Add(PartNode(Part))
        Next Part

        Dim ADD0 As Integer, SA As Integer, ctrl As Integer, val As Integer
        ' Sequences 1 to 4 are matched by source value MS + 18, so 18 to 21.
        For MS = 0 To 3
            Dim chk As Boolean = False
            Sysex1(8) = &H30 : Sysex1(9) = &H51
            ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
            If (ADD0 = -1) Then
                MsgBox("1Control Asgn data Not found")
                Exit Sub
            End If
            SA = ADD0 + 11
            ' Control-assign slots are 9 bytes each: source, then the value's high and low 7-bit
            ' bytes. The first block holds slots 0 to 12 and the second holds slots 13 to 15.
            For I = 0 To 12
                ctrl = f1.DumpC(SA + I * 9) : val = (f1.DumpC(SA + I * 9 + 1) * 128) + f1.DumpC(SA + I * 9 + 2)
                If ctrl = MS + 18 Then chk = True
            Next I

            Sysex1(8) = &H30 : Sysex1(9) = &H52
            ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
            If (ADD0 = -1) Then
                MsgBox("2Control Asgn data Not found")
                Exit Sub
            End If
            SA = ADD0 + 11
            For I = 13 To 15
                ctrl = f1.DumpC(SA + (I - 13) * 9) : val = (f1.DumpC(SA + (I - 13) * 9 + 1) * 128) + f1.DumpC(SA + (I - 13) * 9 + 2)
                If ctrl = MS + 18 Then chk = True
            Next I

            ' A sequence node is added only when at least one slot across both blocks uses it.
            If chk Then
                Dim node = New TreeNode("MotionSeq " + (MS + 1).ToString)
                node.ForeColor = Color.Green
                CommonNode.Nodes.Add(node)
            End If
        Next MS
        ' For a part, the sequence node is added only if both of its assign blocks (address Part
        ' and 16 + Part in group &H38) are found.
        For Part = 0 To 15
            For MS = 0 To 3
                Dim chk As Boolean = False
                Sysex1(8) = &H38 : Sysex1(9) = Part
                ADD0 = f1.ByteSearch(f1.DumpP(Part), RecvLenP(Part), Sysex1, 11)
                If ADD0 <> -1 Then
                    SA = ADD0 + 11
                    For I = 0 To 12
                        ctrl = f1.DumpP(Part)(SA + I * 9) : val = (f1.DumpP(Part)(SA + I * 9 + 1) * 128) + f1.DumpP(Part)(SA + I * 9 + 2)
                        If ctrl = MS + 18 Then chk = True
                    Next I
                    Sysex1(8) = &H38 : Sysex1(9) = 16 + Part
                    ADD0 = f1.ByteSearch(f1.DumpP(Part), RecvLenP(Part), Sysex1, 11)
                    If (ADD0 <> -1) Then
                        SA = ADD0 + 11
                        For Q = 13 To 15
                            ctrl = f1.DumpP(Part)(SA + (Q - 13) * 9) : val = (f1.DumpP(Part)(SA + (Q - 13) * 9 + 1) * 128) + f1.DumpP(Part)(SA + (Q - 13) * 9 + 2)
                            If ctrl = MS + 18 Then chk = True
                        Next Q
                        If chk Then
                            Dim node2 = New TreeNode("MotionSeq " + (MS + 1).ToString)
                            node2.ForeColor = Color.Green
                            PartNode(Part).Nodes.Add(node2)
                        End If
                    End If
                End If
            Next MS
        Next Part
        MotionSeqTreeView.Nodes.Add(MSNode)

        Sysex1(8) = &H30 : Sysex1(9) = &H51

        ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
        If (ADD0 = -1) Then
            MsgBox("1Control Asgn data Not found")
            Exit Sub
        End If
        SA = ADD0 + 11
        ' Second pass for Common. A slot counts when its source is 18 to 21 and its value is
        ' nonzero.
        For I = 0 To 12
            ctrl = f1.DumpC(SA + I * 9) : val = (f1.DumpC(SA + I * 9 + 1) * 128) + f1.DumpC(SA + I * 9 + 2)
            ' Example: source 19 and value bytes 1 and 2 give val = 1 * 128 + 2 = 130 under
            ' "MotionSeq 2" (19 - 17).
            If ctrl > &H11 And ctrl < &H16 And val <> 0 Then
                Dim child = New TreeNode(ContName2(val))
                Dim parent As String = "MotionSeq " + (ctrl - 17).ToString
                ' The child is added only when a matching sequence node exists under Common;
                ' otherwise it is dropped.
                For Each item As TreeNode In MotionSeqTreeView.Nodes(0).Nodes(0).Nodes
                    If item.Text = parent Then
                        child.ForeColor = Color.Brown : item.Nodes.Add(child)
                        Exit For
                    End If
                Next
            End If
        Next I

        Sysex1(8) = &H30 : Sysex1(9) = &H52
        ADD0 = f1.ByteSearch(f1.DumpC, RecvLenC, Sysex1, 11)
        If (ADD0 = -1) Then
            MsgBox("2Control Asgn data Not found")
            Exit Sub
        End If
        SA = ADD0 + 11
        For I = 13 To 15
            ctrl = f1.DumpC(SA + (I - 13) * 9) : val = (f1.DumpC(SA + (I - 13) * 9 + 1) * 128) + f1.DumpC(SA + (I - 13) * 9 + 2)
            If ctrl > &H11 And ctrl < &H16 And val <> 0 Then
                Dim child = New TreeNode(ContName2(val))
                Dim parent As String = "MotionSeq " + (ctrl - 17).ToString
                For Each item As TreeNode In MotionSeqTreeView.Nodes(0).Nodes(0).Nodes
                    If item.Text = parent Then
                        child.ForeColor = Color.Brown : item.Nodes.Add(child)
                        Exit For
                    End If
                Next
            End If
        Next I

        ' The same pass for each part. Parts whose first assign block is missing get no children.
        For Part = 0 To 15
            Sysex1(8) = &H38 : Sysex1(9) = Part
            ADD0 = f1.ByteSearch(f1.DumpP(Part), RecvLenP(Part), Sysex1, 11)
            If ADD0 <> -1 Then
                SA = ADD0 + 11
                For I = 0 To 12
                    ctrl = f1.DumpP(Part)(SA + I * 9) : val = (f1.DumpP(Part)(SA + I * 9 + 1) * 128) + f1.DumpP(Part)(SA + I * 9 + 2)
                    If ctrl > &H11 And ctrl < &H16 And val <> 0 Then
                        Dim child = New TreeNode()
                        ' Part values 1 to 24 name InsA parameters and 25 to 48 name InsB
                        ' parameters of that part. For example, val 30 shows InsB parameter 6,
                        ' read from index 5.
                        If val > 0 And val < 25 Then
                            child.Text = "InsA(" + f1.InsATypeName(Part) + ")-" + val.ToString + " " + f1.InsAParamName(Part)(val - 1)
                        ElseIf val > 24 And val < 49 Then
                            child.Text = "InsB(" + f1.InsBTypeName(Part) + ")-" + (val - 24).ToString + " " + f1.InsBParamName(Part)(val - 25)
                        Else
                            ' Any other value is looked up in the fixed ContName table.
                            child.Text = ContName(val)
                        End If
                        Dim parent As String = "MotionSeq " + (ctrl - 17).ToString
                        ' Nodes(Part + 1) skips Common at index 0 to reach this part's node.
                        For Each item As TreeNode In MotionSeqTreeView.Nodes(0).Nodes(Part + 1).Nodes
                            If item.Text = parent Then
                                child.ForeColor = Color.Brown : item.Nodes.Add(child)
                                Exit For
                            End If
                        Next
                    End If
                Next I
                Sysex1(8) = &H38 : Sysex1(9) = 16 + Part
                ADD0 = f1.ByteSearch(f1.DumpP(Part), RecvLenP(Part), Sysex1, 11)
                If (ADD0 <> -1) Then
                    SA = ADD0 + 11
                    For Q = 13 To 15
                        ctrl = f1.DumpP(Part)(SA + (Q - 13) * 9) : val = (f1.DumpP(Part)(SA + (Q - 13) * 9 + 1) * 128) + f1.DumpP(Part)(SA + (Q - 13) * 9 + 2)
                        If ctrl > &H11 And ctrl < &H16 And val <> 0 Then
                            Dim child = New TreeNode()
                            If val > 0 And val < 25 Then
                                child.Text = "InsA(" + f1.InsATypeName(Part) + ")-" + val.ToString + " " + f1.InsAParamName(Part)(val - 1)
                            ElseIf val > 24 And val < 49 Then
                                child.Text = "InsB(" + f1.InsBTypeName(Part) + ")-" + (val - 24).ToString + " " + f1.InsBParamName(Part)(val - 25)
                            Else
                                child.Text = ContName(val)
                            End If
                            Dim parent As String = "MotionSeq " + (ctrl - 17).ToString
                            For Each item As TreeNode In MotionSeqTreeView.Nodes(0).Nodes(Part + 1).Nodes
                                If item.Text = parent Then
                                    child.ForeColor = Color.Brown : item.Nodes.Add(child)
                                    Exit For
                                End If
                            Next
                        End If
                    Next Q
                End If
            End If
        Next Part
        ' Every level is expanded, so all assignments show without clicking.
        MotionSeqTreeView.ExpandAll()
    End Sub
    ''' <summary>
    ''' The key is always lit on screen. When online, a note-on with the key's velocity goes to
    ''' channel 0x90 + part for each part flagged by MSDisp.
    ''' </summary>
    Private Sub kbd_keyOn(sender As Object, e As keyOnOffEventargs)
        Dim Data(2) As Byte
        kbd.OnDisp(e.Note)
        ' Offline only the display changes.
        If Online = 0 Then Exit Sub
        Data(0) = &H90 : Data(1) = e.Note : Data(2) = e.Velocity
        For Partno As Integer = 0 To 15
            If shouldNoteOnOff(Partno) = True Then
                Data(0) = &H90 + Partno
                MIDIOut_PutMIDIMessage(f1.pMIDI1Out, Data, 3)
            End If
        Next Partno
    End Sub
    ''' <summary>
    ''' Sends note-on with velocity 0 to the same channels as key-on, which MIDI treats as note-off.
    ''' </summary>
    Private Sub kbd_keyOff(sender As Object, e As keyOnOffEventargs)
        Dim Data(2) As Byte
        kbd.OffDisp(e.Note)
        If Online = 0 Then Exit Sub
        ' The status byte is replaced per part below; here only the note and the zero velocity
        ' matter.
        Data(0) = &H90 : Data(1) = e.Note : Data(2) = 0
        For Partno As Integer = 0 To 15
            If shouldNoteOnOff(Partno) = True Then
                Data(0) = &H90 + Partno
                MIDIOut_PutMIDIMessage(f1.pMIDI1Out, Data, 3)
            End If
        Next Partno
    End Sub
End Class
