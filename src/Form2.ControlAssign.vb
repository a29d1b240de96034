' Rebuilds the control-assignment grid from parameter dumps that are already loaded: sixteen rows,
' each with a source, a destination and curve settings, plus per-element switch checkboxes for AWM
' and FM parts. With PartNo = -1 it reads f1.DumpC; otherwise it reads f1.DumpP(PartNo). Rows 0-12
' come from a block located by an 11-byte header search, and rows 13-15 come from a second block.
' Each row is a 9-byte record, and the Destination list built for PartType decides which stored
' value maps to which entry. Every control gets its loaded value before its change handler is
' attached, so loading does not fire the handlers.
Imports System.IO.Ports
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each record after a header holds the source at offset 0, the destination at offsets 1-2, the
    ''' curve at 4, the two numeric params at 5 and 6, polarity at 7 and ratio at 8; offset 3 is not
    ''' read here. The grid columns are 0 label, 1 source, 2 destination, 3 curve, 5 polarity, 6
    ''' ratio, 7-8 params and 9-16 element switches, and column 4 gets nothing in this method. A
    ''' missing header stops the rebuild partway, leaving the rows added so far in place.
    ''' </summary>
    Private Sub DispControlAssign()
        Dim i, j, k As Integer
        Dim bh As Integer
        Dim bl As Integer
        Dim top1, top2, topEl As Integer
        ' SearchP and SearchEG start as the same 11-byte header with ProductId at index 7. Indexes
        ' 8 and 9 are overwritten below to pick the block. Two arrays are needed because the curve
        ' loop later reads SearchP(8)/(9) and SearchEG(8)/(9) back as each row's address bytes,
        ' after both searches are done.
        Dim SearchP() As Byte = New Byte(10) {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H38, &H0, &H0}
        Dim SearchEG() As Byte = New Byte(10) {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H38, &H0, &H0}

        ' Layout is suspended while well over a hundred controls are added, and every exit from
        ' this method resumes it first.
        Me.CTable.SuspendLayout()
        ' This method is a full rebuild: every control, including the row labels and the CSTable
        ' spinners, is created afresh below, so both tables are emptied first.
        Me.CTable.Controls.ClearAndDispose()
        Me.CSTable.Controls.ClearAndDispose()

        'Control No
        For i = 0 To 15
            ' The labels show 1-16, while the control arrays and table rows stay zero-based.
            Cno(i) = New ELabel(i)
            Cno(i).Text = (i + 1).ToString
            Me.CTable.Controls.Add(Cno(i), 0, i)
        Next i

        ''Allocation Source
        If PartNo = -1 Then
            ' In common mode the first block is looked up in f1.DumpC, bounded by f1.RecvLenC,
            ' using &H30 and &H51 at bytes 8 and 9.
            SearchP(8) = &H30
            SearchP(9) = &H51
            top1 = f1.ByteSearch(f1.DumpC, f1.RecvLenC, SearchP, 11, 0)
            ' A negative position is treated as a missing block. Layout is resumed before the
            ' message so the form is not left suspended, and nothing but the row labels has been
            ' added yet.
            If top1 < 0 Then
                Me.CTable.ResumeLayout()
                MsgBox("Data Not Found")
                Exit Sub
            End If
        Else
            SearchP(8) = &H38
            ' In part mode byte 9 carries PartNo itself, so part 3 is looked up with &H38, &H03 in
            ' f1.DumpP(3), bounded by RecvLenP. The second block uses 16 + PartNo instead.
            SearchP(9) = PartNo
            top1 = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchP, 11, 0)
            If top1 < 0 Then
                Me.CTable.ResumeLayout()
                MsgBox("Data Not Found")
                Exit Sub
            End If
        End If
        ' The returned position is where the 11-byte header starts, so adding 11 lands on the
        ' first parameter byte. Row i's record then starts at top1 + i * 9; for example, row 2
        ' reads its source at top1 + 18.
        top1 = top1 + 11 '1 Parameter Top Address
        ' Only rows 0-12 are read from this block. Rows 13-15 come from the second block after
        ' this loop.
        For i = 0 To 12 'Part
            ' The constructor receives the row, the two address bytes taken from the search
            ' pattern, the record offset i * 9 and a final 1. Destination controls pass offset + 1
            ' and 2 instead, matching the two bytes the destination value occupies.
            Source(i) = New EComboBox(i, SearchP(8), SearchP(9), i * &H9, 1)
            ' The 40 source names run from index 0 to 39. The stored source byte is used directly
            ' as the list index, so this order must follow the stored numbering.
            Source(i).Items.AddRange(New Object() {"PitchBend", "ModWheel", "AfterTouch", "FootCtrl 1",
            "FootCtrl 2", "FootSwitch", "Ribbon", "Breath",
            "AsgnKnob 1", "AsgnKnob 2", "AsgnKnob 3", "AsgnKnob 4",
            "AsgnKnob 5", "AsgnKnob 6", "AsgnKnob 7", "AsgnKnob 8",
            "AsgnSw 1", "AsgnSw 2",
            "MotionSeq 1", "MotionSeq 2", "MotionSeq 3", "MotionSeq 4",
            "EnvFollow 1", "EnvFollow 2", "EnvFollow 3", "EnvFollow 4",
            "EnvFollow 5", "EnvFollow 6", "EnvFollow 7", "EnvFollow 8",
            "EnvFollow 9", "EnvFollow 10", "EnvFollow 11", "EnvFollow 12",
            "EnvFollow 13", "EnvFollow 14", "EnvFollow 15", "EnvFollow 16", "EnvFollowAD", "EnvFollowMst"})
            If PartNo = -1 Then
                ' k takes offset 0 of row i's record from whichever dump was searched above. Every
                ' field below repeats this same dump-and-offset choice.
                k = f1.DumpC(top1 + i * 9)
            Else
                k = f1.DumpP(PartNo)(top1 + i * 9)
            End If
            ' The selection is set while no handler is attached yet, so loading does not run
            ' Source_SelectedIndexChanged. lastSource(i) records the same loaded index.
            Source(i).SelectedIndex = k
            lastSource(i) = k
            Source(i).DropDownStyle = ComboBoxStyle.DropDownList
            Me.CTable.Controls.Add(Source(i), 1, i)
            AddHandler Source(i).SelectedIndexChanged, AddressOf Me.Source_SelectedIndexChanged

            'Destination
            'source val = k
            If PartNo = -1 Then
                ' The destination spans two stored bytes, bh at record offset 1 and bl at offset
                ' 2, each treated as carrying 7 bits.
                bh = f1.DumpC(top1 + 1 + i * 9)
                bl = f1.DumpC(top1 + 2 + i * 9)
            Else
                bh = f1.DumpP(PartNo)(top1 + 1 + i * 9)
                bl = f1.DumpP(PartNo)(top1 + 2 + i * 9)
            End If
            ' The pair is recombined as bh * 128 + bl; for example, bh = 1 and bl = 5 give index
            ' 133, which must exist in the list built for PartType below.
            k = bh * 128 + bl
            ' PartType picks one of four destination lists. An entry's position in the list is the
            ' stored destination value, so the lists differ in length and layout per type, and
            ' indexes must not shift.
            Select Case PartType
                Case "AWM"
                    ' The AWM list has 0 Off, 1-24 InsA, 25-48 InsB, 49-50 the sends, 51-58
                    ' part-wide entries from Porta Time to P.LFO Depth 3, and 59-86 element
                    ' parameters from Elem Level to Elem HPF Cutoff. The final loop relies on the
                    ' 58/59 boundary to enable the element switches.
                    Destination(i) = New EComboBox(i, SearchP(8), SearchP(9), i * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "Porta Time", "Mono/Poly", "Pitch", "Volume", "P.LFO Speed", "P.LFO Depth 1", "P.LFO Depth 2", "P.LFO Depth 3",
                        "Elem Level", "Elem Pan", "Elem Delay",
                        "E.LFO Speed", "E.LFO PMD", "E.LFO AMD", "E.LFO FMD",
                        "Elem CoarseTune", "Elem FineTune", "Elem PEG Depth", "Elem PEG Hold", "Elem PEG Attack", "Elem PEG Decay 1", "Elem PEG Decay 2", "Elem PEG Release",
                        "Elem AEG Attack", "Elem AEG Decay 1", "Elem AEG Decay 2", "Elem AEG Release",
                        "Elem FEG Depth", "Elem FEG Hold", "Elem FEG Attack", "Elem FEG Decay 1", "Elem FEG Decay 2", "Elem FEG Release",
                        "Elem Cutoff", "Elem Resonance", "Elem HPF Cutoff"})
                    For j = 0 To 23
                        ' The placeholder effect entries are replaced in place, which keeps the
                        ' count unchanged. For example, j = 0 rewrites item 1 as InsA(type)-1 plus
                        ' the first InsA parameter name, and item j + 25 does the same for InsB,
                        ' both taken for this PartNo.
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    ' The list is complete before k is applied. For an AWM part, the stored
                    ' destination has to fall within 0-86 to land on an entry.
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                ' The Drum list stops at Volume, index 54. Indexes 51-53 are "x" placeholders that
                ' keep Volume at index 54, the same index it has in the AWM and FM lists.
                Case "Drum"
                    Destination(i) = New EComboBox(i, SearchP(8), SearchP(9), i * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "x", "x", "x", "Volume"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    ' With 55 entries, the valid stored destinations for a drum part are 0-54. No
                    ' element switches are built for Drum, so the final enabling pass skips this
                    ' type.
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                ' The FM list keeps 0-58 identical to AWM, fills 59-86 with 28 "x" placeholders,
                ' then lists Pan at 87 through Feedback at 103 and operator entries from OP Freq
                ' at 104 to OP PEG Decay at 116. The final loop enables element switches only
                ' above 103.
                Case "FM"
                    Destination(i) = New EComboBox(i, SearchP(8), SearchP(9), i * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "Porta Time", "Mono/Poly", "Pitch", "Volume", "P.LFO Speed", "P.LFO Depth 1", "P.LFO Depth 2", "P.LFO Depth 3",
                        "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x",
                        "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x",
                        "Pan", "LFO2 Speed", "LFO2 PMD", "LFO2 AMD", "LFO2 FMD",
                        "PEG Attack", "PEG Release",
                        "AEG Attack", "AEG Decay 1&2", "AEG Release",
                        "FEG Depth", "FEG Attack", "FEG Decay 1&2", "FEG Release",
                        "Cutoff", "Resonance", "Feedback",
                        "OP Freq", "OP Level", "OP Spectral", "OP Skirt", "OP Resonance", "OP Detune",
                        "OP AEG Offset", "OP AEG Attack", "OP AEG Decay1", "OP AEG Decay2", "OP AEG Release",
                        "OP PEG Attack", "OP PEG Decay"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    ' For an FM part the stored destination must be within 0-116, the full length
                    ' of this list.
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                ' The Common list has 1-24 AD InsA, 25-48 AD InsB, 49-72 Rev, 73-96 Var, 97-120
                ' Mfx, 121-123 AD Volume and the two AD sends, then 124-251 as 16 parts times 8
                ' assigns. Part p Assign a sits at 124 + (p - 1) * 8 + (a - 1); for example, Part2
                ' Assign3 is 134.
                Case "Common"
                    Destination(i) = New EComboBox(i, SearchP(8), SearchP(9), i * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "AD InsA Param 1", "AD InsA Param 2", "AD InsA Param 3", "AD InsA Param 4",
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
                        "Rev Param 1", "Rev Param 2", "Rev Param 3", "Rev Param 4", "Rev Param 5", "Rev Param 6", "Rev Param 7", "Rev Param 8",
                        "Rev Param 9", "Rev Param 10", "Rev Param 11", "Rev Param 12", "Rev Param 13", "Rev Param 14", "Rev Param 15", "Rev Param 16",
                        "Rev Param 17", "Rev Param 18", "Rev Param 19", "Rev Param 20", "Rev Param 21", "Rev Param 22", "Rev Param 23", "Rev Param 24",
                        "Var Param 1", "Var Param 2", "Var Param 3", "Var Param 4", "Var Param 5", "Var Param 6", "Var Param 7", "Var Param 8",
                        "Var Param 9", "Var Param 10", "Var Param 11", "Var Param 12", "Var Param 13", "Var Param 14", "Var Param 15", "Var Param 16",
                        "Var Param 17", "Var Param 18", "Var Param 19", "Var Param 20", "Var Param 21", "Var Param 22", "Var Param 23", "Var Param 24",
                        "Mfx Param 1", "Mfx Param 2", "Mfx Param 3", "Mfx Param 4", "Mfx Param 5", "Mfx Param 6", "Mfx Param 7", "Mfx Param 8",
                        "Mfx Param 9", "Mfx Param 10", "Mfx Param 11", "Mfx Param 12", "Mfx Param 13", "Mfx Param 14", "Mfx Param 15", "Mfx Param 16",
                        "Mfx Param 17", "Mfx Param 18", "Mfx Param 19", "Mfx Param 20", "Mfx Param 21", "Mfx Param 22", "Mfx Param 23", "Mfx Param 24",
                        "AD Volume", "AD Rev Send", "AD Var Send",
                        "Part1 Assign1", "Part1 Assign2", "Part1 Assign3", "Part1 Assign4",
                        "Part1 Assign5", "Part1 Assign6", "Part1 Assign7", "Part1 Assign8",
                        "Part2 Assign1", "Part2 Assign2", "Part2 Assign3", "Part2 Assign4",
                        "Part2 Assign5", "Part2 Assign6", "Part2 Assign7", "Part2 Assign8",
                        "Part3 Assign1", "Part3 Assign2", "Part3 Assign3", "Part3 Assign4",
                        "Part3 Assign5", "Part3 Assign6", "Part3 Assign7", "Part3 Assign8",
                        "Part4 Assign1", "Part4 Assign2", "Part4 Assign3", "Part4 Assign4",
                        "Part4 Assign5", "Part4 Assign6", "Part4 Assign7", "Part4 Assign8",
                        "Part5 Assign1", "Part5 Assign2", "Part5 Assign3", "Part5 Assign4",
                        "Part5 Assign5", "Part5 Assign6", "Part5 Assign7", "Part5 Assign8",
                        "Part6 Assign1", "Part6 Assign2", "Part6 Assign3", "Part6 Assign4",
                        "Part6 Assign5", "Part6 Assign6", "Part6 Assign7", "Part6 Assign8",
                        "Part7 Assign1", "Part7 Assign2", "Part7 Assign3", "Part7 Assign4",
                        "Part7 Assign5", "Part7 Assign6", "Part7 Assign7", "Part7 Assign8",
                        "Part8 Assign1", "Part8 Assign2", "Part8 Assign3", "Part8 Assign4",
                        "Part8 Assign5", "Part8 Assign6", "Part8 Assign7", "Part8 Assign8",
                        "Part9 Assign1", "Part9 Assign2", "Part9 Assign3", "Part9 Assign4",
                        "Part9 Assign5", "Part9 Assign6", "Part9 Assign7", "Part9 Assign8",
                        "Part10 Assign1", "Part10 Assign2", "Part10 Assign3", "Part10 Assign4",
                        "Part10 Assign5", "Part10 Assign6", "Part10 Assign7", "Part10 Assign8",
                        "Part11 Assign1", "Part11 Assign2", "Part11 Assign3", "Part11 Assign4",
                        "Part11 Assign5", "Part11 Assign6", "Part11 Assign7", "Part11 Assign8",
                        "Part12 Assign1", "Part12 Assign2", "Part12 Assign3", "Part12 Assign4",
                        "Part12 Assign5", "Part12 Assign6", "Part12 Assign7", "Part12 Assign8",
                        "Part13 Assign1", "Part13 Assign2", "Part13 Assign3", "Part13 Assign4",
                        "Part13 Assign5", "Part13 Assign6", "Part13 Assign7", "Part13 Assign8",
                        "Part14 Assign1", "Part14 Assign2", "Part14 Assign3", "Part14 Assign4",
                        "Part14 Assign5", "Part14 Assign6", "Part14 Assign7", "Part14 Assign8",
                        "Part15 Assign1", "Part15 Assign2", "Part15 Assign3", "Part15 Assign4",
                        "Part15 Assign5", "Part15 Assign6", "Part15 Assign7", "Part15 Assign8",
                        "Part16 Assign1", "Part16 Assign2", "Part16 Assign3", "Part16 Assign4",
                        "Part16 Assign5", "Part16 Assign6", "Part16 Assign7", "Part16 Assign8"})
                    For j = 0 To 23
                        ' Five blocks of 24 placeholders, at offsets 1, 25, 49, 73 and 97, are
                        ' relabelled from effect type and parameter names that take no PartNo
                        ' index, unlike the part lists.
                        Destination(i).Items(j + 1) = "AD InsA(" & f1.ADInsATypeName & ")-" & (j + 1).ToString & " " & f1.ADInsAParamName(j)
                        Destination(i).Items(j + 25) = "AD InsB(" & f1.ADInsBTypeName & ")-" & (j + 1).ToString & " " & f1.ADInsBParamName(j)
                        Destination(i).Items(j + 49) = "Rev(" & f1.RevTypeName & ")-" & (j + 1).ToString & " " & f1.RevParamName(j)
                        Destination(i).Items(j + 73) = "Var(" & f1.VarTypeName & ")-" & (j + 1).ToString & " " & f1.VarParamName(j)
                        Destination(i).Items(j + 97) = "Mfx(" & f1.MfxTypeName & ")-" & (j + 1).ToString & " " & f1.MfxParamName(j)
                    Next j
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged
            End Select

            ' This runs once per row, after that row's Source and Destination exist and before its
            ' Curve, Polarity, Ratio and Param controls are created in the later loop.
            DecideSuperKnobParam(i)

        Next i

        If PartNo = -1 Then
            ' The second block holds rows 13-15. In common mode its header has &H52 at byte 9,
            ' where the first block had &H51.
            SearchEG(8) = &H30
            SearchEG(9) = &H52
            ' The not-found handling matches the first block. An exit here, though, leaves rows
            ' 0-12 already built in the table.
            top2 = f1.ByteSearch(f1.DumpC, f1.RecvLenC, SearchEG, 11, 0)
            If top2 < 0 Then
                Me.CTable.ResumeLayout()
                MsgBox("Data Not Found")
                Exit Sub
            End If
        Else
            SearchEG(8) = &H38
            ' In part mode byte 9 becomes 16 + PartNo, so part 3's second block is searched with
            ' &H13 at byte 9.
            SearchEG(9) = 16 + PartNo
            top2 = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchEG, 11, 0)
            If top2 < 0 Then
                Me.CTable.ResumeLayout()
                MsgBox("Data Not Found")
                Exit Sub
            End If
        End If


        ' The same 11-byte skip applies. Row i here uses record i - 13, so row 14 starts at top2 +
        ' 9.
        top2 = top2 + 11 '1 Parameter Top Address
        For i = 13 To 15 'Part
            ' Rows 13-15 keep their own row number for the control and its table position. Their
            ' record offset restarts at 0 through (i - 13) * 9, and their address bytes come from
            ' SearchEG rather than SearchP.
            Source(i) = New EComboBox(i, SearchEG(8), SearchEG(9), (i - 13) * &H9, 1)
            Source(i).Items.AddRange(New Object() {"PitchBend", "ModWheel", "AfterTouch", "FootCtrl 1",
            "FootCtrl 2", "FootSwitch", "Ribbon", "Breath",
            "AsgnKnob 1", "AsgnKnob 2", "AsgnKnob 3", "AsgnKnob 4",
            "AsgnKnob 5", "AsgnKnob 6", "AsgnKnob 7", "AsgnKnob 8",
            "AsgnSw 1", "AsgnSw 2",
            "MotionSeq 1", "MotionSeq 2", "MotionSeq 3", "MotionSeq 4",
            "EnvFollow 1", "EnvFollow 2", "EnvFollow 3", "EnvFollow 4",
            "EnvFollow 5", "EnvFollow 6", "EnvFollow 7", "EnvFollow 8",
            "EnvFollow 9", "EnvFollow 10", "EnvFollow 11", "EnvFollow 12",
            "EnvFollow 13", "EnvFollow 14", "EnvFollow 15", "EnvFollow 16", "EnvFollowAD", "EnvFollowMst"})
            If PartNo = -1 Then
                ' From here to the end of this loop, the code mirrors the first loop, with top2
                ' and i - 13 in place of top1 and i.
                k = f1.DumpC(top2 + (i - 13) * &H9)
            Else
                k = f1.DumpP(PartNo)(top2 + (i - 13) * &H9)
            End If
            Source(i).SelectedIndex = k
            lastSource(i) = k
            Source(i).DropDownStyle = ComboBoxStyle.DropDownList
            Me.CTable.Controls.Add(Source(i), 1, i)
            AddHandler Source(i).SelectedIndexChanged, AddressOf Me.Source_SelectedIndexChanged

            'DestiNation
            'source val = k
            If PartNo = -1 Then
                bh = f1.DumpC(top2 + 1 + (i - 13) * &H9)
                bl = f1.DumpC(top2 + 2 + (i - 13) * &H9)
            Else
                bh = f1.DumpP(PartNo)(top2 + 1 + (i - 13) * &H9)
                bl = f1.DumpP(PartNo)(top2 + 2 + (i - 13) * &H9)
            End If
            ' The destination is recombined from the 7-bit pair exactly as for rows 0-12, so these
            ' rows share the same index ranges per PartType.
            k = bh * 128 + bl
            Select Case PartType
                Case "AWM"
                    Destination(i) = New EComboBox(i, SearchEG(8), SearchEG(9), (i - 13) * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "Porta Time", "Mono/Poly", "Pitch", "Volume", "P.LFO Speed", "P.LFO Depth 1", "P.LFO Depth 2", "P.LFO Depth 3",
                        "Elem Level", "Elem Pan", "Elem Delay",
                        "E.LFO Speed", "E.LFO PMD", "E.LFO AMD", "E.LFO FMD",
                        "Elem CoarseTune", "Elem FineTune", "Elem PEG Depth", "Elem PEG Hold", "Elem PEG Attack", "Elem PEG Decay 1", "Elem PEG Decay 2", "Elem PEG Release",
                        "Elem AEG Attack", "Elem AEG Decay 1", "Elem AEG Decay 2", "Elem AEG Release",
                        "Elem FEG Depth", "Elem FEG Hold", "Elem FEG Attack", "Elem FEG Decay 1", "Elem FEG Decay 2", "Elem FEG Release",
                        "Elem Cutoff", "Elem Resonance", "Elem HPF Cutoff"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                Case "Drum"
                    Destination(i) = New EComboBox(i, SearchEG(8), SearchEG(9), (i - 13) * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "x", "x", "x", "Volume"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                Case "FM"
                    Destination(i) = New EComboBox(i, SearchEG(8), SearchEG(9), (i - 13) * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "InsA Param 1", "InsA Param 2", "InsA Param 3", "InsA Param 4",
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
                        "Rev Send", "Var Send",
                        "Porta Time", "Mono/Poly", "Pitch", "Volume", "P.LFO Speed", "P.LFO Depth 1", "P.LFO Depth 2", "P.LFO Depth 3",
                        "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x",
                        "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x", "x",
                        "Pan", "LFO2 Speed", "LFO2 PMD", "LFO2 AMD", "LFO2 FMD",
                        "PEG Attack", "PEG Release",
                        "AEG Attack", "AEG Decay 1&2", "AEG Release",
                        "FEG Depth", "FEG Attack", "FEG Decay 1&2", "FEG Release",
                        "Cutoff", "Resonance", "Feedback",
                        "OP Freq", "OP Level", "OP Spectral", "OP Skirt", "OP Resonance", "OP Detune",
                        "OP AEG Offset", "OP AEG Attack", "OP AEG Decay1", "OP AEG Decay2", "OP AEG Release",
                        "OP PEG Attack", "OP PEG Decay"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "InsA(" & f1.InsATypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsAParamName(PartNo)(j)
                        Destination(i).Items(j + 25) = "InsB(" & f1.InsBTypeName(PartNo) & ")-" & (j + 1).ToString & " " & f1.InsBParamName(PartNo)(j)
                    Next j
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged

                ' The Common entries here are listed eight per line instead of four, but the order
                ' and the count of 252 match the first loop, so the same stored value selects the
                ' same name in every row.
                Case "Common"
                    Destination(i) = New EComboBox(i, SearchEG(8), SearchEG(9), (i - 13) * &H9 + 1, 2)
                    Destination(i).Width = 260
                    Destination(i).Items.AddRange(New Object() {"Off", "AD InsA Param 1", "AD InsA Param 2", "AD InsA Param 3", "AD InsA Param 4",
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
                        "Rev Param 1", "Rev Param 2", "Rev Param 3", "Rev Param 4", "Rev Param 5", "Rev Param 6", "Rev Param 7", "Rev Param 8",
                        "Rev Param 9", "Rev Param 10", "Rev Param 11", "Rev Param 12", "Rev Param 13", "Rev Param 14", "Rev Param 15", "Rev Param 16",
                        "Rev Param 17", "Rev Param 18", "Rev Param 19", "Rev Param 20", "Rev Param 21", "Rev Param 22", "Rev Param 23", "Rev Param 24",
                        "Var Param 1", "Var Param 2", "Var Param 3", "Var Param 4", "Var Param 5", "Var Param 6", "Var Param 7", "Var Param 8",
                        "Var Param 9", "Var Param 10", "Var Param 11", "Var Param 12", "Var Param 13", "Var Param 14", "Var Param 15", "Var Param 16",
                        "Var Param 17", "Var Param 18", "Var Param 19", "Var Param 20", "Var Param 21", "Var Param 22", "Var Param 23", "Var Param 24",
                        "Mfx Param 1", "Mfx Param 2", "Mfx Param 3", "Mfx Param 4", "Mfx Param 5", "Mfx Param 6", "Mfx Param 7", "Mfx Param 8",
                        "Mfx Param 9", "Mfx Param 10", "Mfx Param 11", "Mfx Param 12", "Mfx Param 13", "Mfx Param 14", "Mfx Param 15", "Mfx Param 16",
                        "Mfx Param 17", "Mfx Param 18", "Mfx Param 19", "Mfx Param 20", "Mfx Param 21", "Mfx Param 22", "Mfx Param 23", "Mfx Param 24",
                        "AD Volume", "AD Rev Send", "AD Var Send", "Part1 Assign1", "Part1 Assign2", "Part1 Assign3", "Part1 Assign4", "Part1 Assign5",
                        "Part1 Assign6", "Part1 Assign7", "Part1 Assign8", "Part2 Assign1", "Part2 Assign2", "Part2 Assign3", "Part2 Assign4", "Part2 Assign5",
                        "Part2 Assign6", "Part2 Assign7", "Part2 Assign8", "Part3 Assign1", "Part3 Assign2", "Part3 Assign3", "Part3 Assign4", "Part3 Assign5",
                        "Part3 Assign6", "Part3 Assign7", "Part3 Assign8", "Part4 Assign1", "Part4 Assign2", "Part4 Assign3", "Part4 Assign4", "Part4 Assign5",
                        "Part4 Assign6", "Part4 Assign7", "Part4 Assign8", "Part5 Assign1", "Part5 Assign2", "Part5 Assign3", "Part5 Assign4", "Part5 Assign5",
                        "Part5 Assign6", "Part5 Assign7", "Part5 Assign8", "Part6 Assign1", "Part6 Assign2", "Part6 Assign3", "Part6 Assign4", "Part6 Assign5",
                        "Part6 Assign6", "Part6 Assign7", "Part6 Assign8", "Part7 Assign1", "Part7 Assign2", "Part7 Assign3", "Part7 Assign4", "Part7 Assign5",
                        "Part7 Assign6", "Part7 Assign7", "Part7 Assign8", "Part8 Assign1", "Part8 Assign2", "Part8 Assign3", "Part8 Assign4", "Part8 Assign5",
                        "Part8 Assign6", "Part8 Assign7", "Part8 Assign8", "Part9 Assign1", "Part9 Assign2", "Part9 Assign3", "Part9 Assign4", "Part9 Assign5",
                        "Part9 Assign6", "Part9 Assign7", "Part9 Assign8", "Part10 Assign1", "Part10 Assign2", "Part10 Assign3", "Part10 Assign4", "Part10 Assign5",
                        "Part10 Assign6", "Part10 Assign7", "Part10 Assign8", "Part11 Assign1", "Part11 Assign2", "Part11 Assign3", "Part11 Assign4", "Part11 Assign5",
                        "Part11 Assign6", "Part11 Assign7", "Part11 Assign8", "Part12 Assign1", "Part12 Assign2", "Part12 Assign3", "Part12 Assign4", "Part12 Assign5",
                        "Part12 Assign6", "Part12 Assign7", "Part12 Assign8", "Part13 Assign1", "Part13 Assign2", "Part13 Assign3", "Part13 Assign4", "Part13 Assign5",
                        "Part13 Assign6", "Part13 Assign7", "Part13 Assign8", "Part14 Assign1", "Part14 Assign2", "Part14 Assign3", "Part14 Assign4", "Part14 Assign5",
                        "Part14 Assign6", "Part14 Assign7", "Part14 Assign8", "Part15 Assign1", "Part15 Assign2", "Part15 Assign3", "Part15 Assign4", "Part15 Assign5",
                        "Part15 Assign6", "Part15 Assign7", "Part15 Assign8", "Part16 Assign1", "Part16 Assign2", "Part16 Assign3", "Part16 Assign4", "Part16 Assign5",
                        "Part16 Assign6", "Part16 Assign7", "Part16 Assign8"})
                    For j = 0 To 23
                        Destination(i).Items(j + 1) = "AD InsA(" & f1.ADInsATypeName & ")-" & (j + 1).ToString & " " & f1.ADInsAParamName(j)
                        Destination(i).Items(j + 25) = "AD InsB(" & f1.ADInsBTypeName & ")-" & (j + 1).ToString & " " & f1.ADInsBParamName(j)
                        Destination(i).Items(j + 49) = "Rev(" & f1.RevTypeName & ")-" & (j + 1).ToString & " " & f1.RevParamName(j)
                        Destination(i).Items(j + 73) = "Var(" & f1.VarTypeName & ")-" & (j + 1).ToString & " " & f1.VarParamName(j)
                        Destination(i).Items(j + 97) = "Mfx(" & f1.MfxTypeName & ")-" & (j + 1).ToString & " " & f1.MfxParamName(j)
                    Next j
                    Destination(i).SelectedIndex = k
                    lastDestination(i) = k
                    Destination(i).DropDownStyle = ComboBoxStyle.DropDownList
                    Me.CTable.Controls.Add(Destination(i), 2, i)
                    AddHandler Destination(i).SelectedIndexChanged, AddressOf Me.Destination_SelectedIndexChanged
            End Select

            ' Because it also runs for rows 13-15, DecideSuperKnobParam has been called for all 16
            ' rows before any curve control exists.
            DecideSuperKnobParam(i)

        Next i

        ' This second pass over all 16 rows adds the shaping controls. It needs every
        ' Destination(i) to be built, because FlagKS reads that selection.
        For i = 0 To 15 'Part
            Dim adr1, adr2 As Integer
            ' Rows below 13 address the first block and the rest address the second.
            ' SearchP(8)/(9) are read here, before the element-switch loops overwrite them.
            If i < 13 Then
                adr1 = SearchP(8)
                adr2 = SearchP(9)
            Else
                adr1 = SearchEG(8)
                adr2 = SearchEG(9)
            End If
            'Curve
            '1 Parameter k = val
            Curve(i) = New EComboBox(i, adr1, adr2, (i Mod 13) * &H9 + 4, 1)
            ' i Mod 13 maps rows 13-15 back to records 0-2, so row 14's curve offset is 1 * 9 + 4
            ' = 13 in the second block. The 18 curve names are indexed by the stored byte at
            ' record offset 4.
            Curve(i).Items.AddRange(New Object() {"Standard", "Sigmoid", "Threshold", "Bell", "Dogleg", "FM", "AM", "M", "Discrete Saw", "Smooth Saw", "Triangle", "Square", "Trapezoid", "Tilt Sine", "Bounce", "Resonance", "Sequence", "Hold"})
            ' Curve, Polarity, Ratio, Param1 and Param2 each choose between DumpC and
            ' DumpP(PartNo) and between top1 and top2. They differ only in the record offset read:
            ' 4, 7, 8, 5 and 6.
            If PartNo = -1 Then
                If i < 13 Then
                    k = f1.DumpC(top1 + 4 + i * &H9)
                Else
                    k = f1.DumpC(top2 + 4 + (i - 13) * &H9)
                End If
            Else
                If i < 13 Then
                    k = f1.DumpP(PartNo)(top1 + 4 + i * &H9)
                Else
                    k = f1.DumpP(PartNo)(top2 + 4 + (i - 13) * &H9)
                End If
            End If
            Curve(i).SelectedIndex = k
            Curve(i).DropDownStyle = ComboBoxStyle.DropDownList
            Me.CTable.Controls.Add(Curve(i), 3, i)
            Dim FlagKS As Boolean
            ' FlagKS is False only in common mode when the destination is a Part Assign entry,
            ' 124-251; for example, index 134 is Part2 Assign3. Curve, polarity, ratio and both
            ' params are then disabled for that row. In part mode they are left as created,
            ' whatever the destination.
            If PartNo = -1 And Destination(i).SelectedIndex > 123 And Destination(i).SelectedIndex < 252 Then
                FlagKS = False
            Else
                FlagKS = True
            End If
            If FlagKS = False Then
                Curve(i).Enabled = False
            End If
            AddHandler Curve(i).SelectedIndexChanged, AddressOf Me.Curve_SelectedIndexChanged

            'Polarity
            '1 Parameter k = val
            Polarity(i) = New EComboBox(i, adr1, adr2, (i Mod 13) * &H9 + 7, 1)
            ' Polarity reads record offset 7 and has just two entries, so stored 0 selects Uni and
            ' stored 1 selects Bi.
            Polarity(i).Items.Add("Uni")
            Polarity(i).Items.Add("Bi")
            If PartNo = -1 Then
                If i < 13 Then
                    k = f1.DumpC(top1 + 7 + i * &H9)
                Else
                    k = f1.DumpC(top2 + 7 + (i - 13) * &H9)
                End If
            Else
                If i < 13 Then
                    k = f1.DumpP(PartNo)(top1 + 7 + i * &H9)
                Else
                    k = f1.DumpP(PartNo)(top2 + 7 + (i - 13) * &H9)
                End If
            End If
            Polarity(i).SelectedIndex = k
            Polarity(i).DropDownStyle = ComboBoxStyle.DropDownList
            If FlagKS = False Then
                Polarity(i).Enabled = False
            End If
            Me.CTable.Controls.Add(Polarity(i), 5, i)
            AddHandler Polarity(i).SelectedIndexChanged, AddressOf Me.Polarity_SelectedIndexChanged

            'Ratio
            '1 Parameter k = val - 64
            Ratio(i) = New ENumericUpDown(i, adr1, adr2, (i Mod 13) * &H9 + 8, 1)
            ' Ratio is stored with a bias of 64. The range -64..63 covers stored values 0-127, so
            ' stored 64 shows 0 and stored 70 shows 6.
            Ratio(i).Minimum = -64
            Ratio(i).Maximum = 63
            If PartNo = -1 Then
                If i < 13 Then
                    k = f1.DumpC(top1 + 8 + i * &H9)
                Else
                    k = f1.DumpC(top2 + 8 + (i - 13) * &H9)
                End If
            Else
                If i < 13 Then
                    k = f1.DumpP(PartNo)(top1 + 8 + i * &H9)
                Else
                    k = f1.DumpP(PartNo)(top2 + 8 + (i - 13) * &H9)
                End If
            End If
            ' The range is set before Value, so a negative ratio is already inside the allowed
            ' bounds when it is assigned.
            Ratio(i).Value = k - 64
            If FlagKS = False Then
                Ratio(i).Enabled = False
            End If
            Me.CTable.Controls.Add(Ratio(i), 6, i)
            AddHandler Ratio(i).ValueChanged, AddressOf Me.Ratio_ValueChanged

            'Param1
            '1 Parameter k = val
            Param1(i) = New ENumericUpDown(i, adr1, adr2, (i Mod 13) * &H9 + 5, 1)
            ' Param1 reads offset 5 and Param2 reads offset 6, both unbiased in 0-127. They sit in
            ' columns 7 and 8 after Ratio, even though their offsets come before polarity and
            ' ratio.
            Param1(i).Minimum = 0
            Param1(i).Maximum = 127
            If PartNo = -1 Then
                If i < 13 Then
                    k = f1.DumpC(top1 + 5 + i * &H9)
                Else
                    k = f1.DumpC(top2 + 5 + (i - 13) * &H9)
                End If
            Else
                If i < 13 Then
                    k = f1.DumpP(PartNo)(top1 + 5 + i * &H9)
                Else
                    k = f1.DumpP(PartNo)(top2 + 5 + (i - 13) * &H9)
                End If
            End If
            Param1(i).Value = k
            Me.CTable.Controls.Add(Param1(i), 7, i)
            If FlagKS = False Then
                Param1(i).Enabled = False
            End If
            AddHandler Param1(i).ValueChanged, AddressOf Me.Param1_ValueChanged

            'Param2
            '1 Parameter k = val
            Param2(i) = New ENumericUpDown(i, adr1, adr2, (i Mod 13) * &H9 + 6, 1)
            Param2(i).Minimum = 0
            Param2(i).Maximum = 127
            If PartNo = -1 Then
                If i < 13 Then
                    k = f1.DumpC(top1 + 6 + i * &H9)
                Else
                    k = f1.DumpC(top2 + 6 + (i - 13) * &H9)
                End If
            Else
                If i < 13 Then
                    k = f1.DumpP(PartNo)(top1 + 6 + i * &H9)
                Else
                    k = f1.DumpP(PartNo)(top2 + 6 + (i - 13) * &H9)
                End If
            End If
            Param2(i).Value = k
            Me.CTable.Controls.Add(Param2(i), 8, i)
            If FlagKS = False Then
                Param2(i).Enabled = False
            End If
            AddHandler Param2(i).ValueChanged, AddressOf Me.Param2_ValueChanged
        Next i

        'EL. SW
        'AWM
        If PartType = "AWM" Then
            ' Each of the 8 elements has its own block, searched with &H41 at byte 8 and &H10 * j
            ' + PartNo at byte 9; element 2 of part 3, for example, uses &H23. This branch always
            ' reads f1.DumpP(PartNo), so it depends on a part being selected.
            For j = 0 To 7 'EL. No.
                SearchP(8) = &H41
                SearchP(9) = &H10 * j + PartNo
                SearchP(10) = &H0
                topEl = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchP, 11, 0)
                ' If any element block is missing, the rebuild stops, and the earlier rows and
                ' element columns stay in the table.
                If topEl < 0 Then
                    Me.CTable.ResumeLayout()
                    MsgBox("Data Not Found")
                    Exit Sub
                End If
                topEl = topEl + 11 '1 Parameter Top Address
                '1 Parameter k = val
                k = f1.DumpP(PartNo)(topEl + 27) * &H4000 + f1.DumpP(PartNo)(topEl + 28) * &H80 + f1.DumpP(PartNo)(topEl + 29)
                For i = 0 To 15 '1 Bit
                    ' Each checkbox is given its row i and element j and placed at column 9 + j,
                    ' so element 1 lands in column 9 and element 8 in column 16.
                    Dim ElSw As ECheckBox = New ECheckBox(i, j)
                    ' 2 ^ i produces a Double, so CLng turns it into an integer mask before the
                    ' bitwise And; bits above 15 are never examined.
                    If (k And CLng(2 ^ i)) = 0 Then
                        ElSw.Checked = False
                    Else
                        ElSw.Checked = True
                    End If
                    Me.CTable.Controls.Add(ElSw, 9 + j, i)
                    AddHandler ElSw.CheckedChanged, AddressOf Me.ElSw_CheckedChanged
                Next i
            Next j
        End If
        'FM
        If PartType = "FM" Then
            ' FM elements are found with &H49 at byte 8 and keep their switch bits at offsets
            ' 39-41 instead of 27-29. The three bytes are otherwise decoded the same way as for
            ' AWM.
            For j = 0 To 7 'EL. No.
                SearchP(8) = &H49
                SearchP(9) = &H10 * j + PartNo
                SearchP(10) = &H0
                topEl = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchP, 11, 0)
                If topEl < 0 Then
                    Me.CTable.ResumeLayout()
                    MsgBox("Data Not Found")
                    Exit Sub
                End If
                topEl = topEl + 11 '1 Parameter Top Address
                '1 Parameter k = val
                k = f1.DumpP(PartNo)(topEl + 39) * &H4000 + f1.DumpP(PartNo)(topEl + 40) * &H80 + f1.DumpP(PartNo)(topEl + 41)
                For i = 0 To 15 '1 Bit
                    Dim ElSw As ECheckBox = New ECheckBox(i, j)
                    If (k And CLng(2 ^ i)) = 0 Then
                        ElSw.Checked = False
                    Else
                        ElSw.Checked = True
                    End If
                    Me.CTable.Controls.Add(ElSw, 9 + j, i)
                    AddHandler ElSw.CheckedChanged, AddressOf Me.ElSw_CheckedChanged
                Next i
            Next j
        End If

        'LoopCS
        If PartType = "FM" Then
            ' The LoopCS and PhaseCS loops repeat the same eight FM element searches and read
            ' offsets 35 and 36 from each element block.
            For j = 0 To 7 'EL. No.
                SearchP(8) = &H49
                SearchP(9) = &H10 * j + PartNo
                SearchP(10) = &H0
                topEl = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchP, 11, 0)
                If topEl < 0 Then
                    Me.CTable.ResumeLayout()
                    MsgBox("Data Not Found")
                    Exit Sub
                End If
                topEl = topEl + 11 '1 Parameter Top Address
                '1 Parameter k = val - 7
                k = f1.DumpP(PartNo)(topEl + 35) - 7
                ' The stored values 0-14 map to -7..7 after subtracting 7; for example, stored 10
                ' shows 3. The offset passed is &H23, which is 35, the same offset read above.
                ' Each spinner sits in CSTable row 0, column j, and its range is set before Value
                ' so the biased value fits.
                Dim LoopCS As ENumericUpDown = New ENumericUpDown(j, SearchP(8), SearchP(9), &H23, 1)
                LoopCS.Minimum = -7
                LoopCS.Maximum = 7
                LoopCS.Value = k
                Me.CSTable.Controls.Add(LoopCS, j, 0)
                AddHandler LoopCS.ValueChanged, AddressOf Me.LoopCS_ValueChanged
            Next j 'EL. No.
        End If

        'PhaseCS
        If PartType = "FM" Then
            For j = 0 To 7 'EL. No.
                SearchP(8) = &H49
                SearchP(9) = &H10 * j + PartNo
                SearchP(10) = &H0
                topEl = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, SearchP, 11, 0)
                If topEl < 0 Then
                    Me.CTable.ResumeLayout()
                    MsgBox("Data Not Found")
                    Exit Sub
                End If
                topEl = topEl + 11 '1 Parameter Top Address
                '1 Parameter k = val - 7
                k = f1.DumpP(PartNo)(topEl + 36) - 7
                ' Phase reads offset &H24, which is 36, applies the same bias of 7 and fills
                ' CSTable row 1.
                Dim PhCS As ENumericUpDown = New ENumericUpDown(j, SearchP(8), SearchP(9), &H24, 1)
                PhCS.Minimum = -7
                PhCS.Maximum = 7
                PhCS.Value = k
                Me.CSTable.Controls.Add(PhCS, j, 1)
                AddHandler PhCS.ValueChanged, AddressOf Me.PhaseCS_ValueChanged
            Next j 'EL. No.
        End If

        ' This final pass enables a row's element switches only when its destination is
        ' element-level: above 58 for AWM, from Elem Level onward, and above 103 for FM, from OP
        ' Freq onward. Other part types have no switch columns, so they are left alone.
        For i = 0 To 15 'Part
            If PartType = "AWM" Then
                If Destination(i).SelectedIndex > 58 Then
                    For j = 0 To 7 'EL. No.
                        ' GetControlFromPosition finds the checkbox that the switch loops placed
                        ' at column 9 + j in row i, so those loops must run before this pass.
                        CTable.GetControlFromPosition(9 + j, i).Enabled = True
                    Next j
                Else
                    For j = 0 To 7 'EL. No.
                        CTable.GetControlFromPosition(9 + j, i).Enabled = False
                    Next j
                End If
            ElseIf PartType = "FM" Then
                ' For example, an FM row whose destination is 104 (OP Freq) enables all eight
                ' switches, while 103 (Feedback) disables them.
                If Destination(i).SelectedIndex > 103 Then
                    For j = 0 To 7 'EL. No.
                        CTable.GetControlFromPosition(9 + j, i).Enabled = True
                    Next j
                Else
                    For j = 0 To 7 'EL. No.
                        CTable.GetControlFromPosition(9 + j, i).Enabled = False
                    Next j
                End If
            End If

        Next i

        ' Layout is resumed only after every table, including CSTable, has been filled.
        Me.CTable.ResumeLayout()
    End Sub
End Class
