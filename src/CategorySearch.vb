' Shows the performance records held as CSV rows on the owning Form1 and lets the user filter them
' by category, subcategory or search text, then sends bank and program changes for the chosen row.
' Load copies the part number, names and online state from the owner, fills the list, builds both
' combo boxes and hosts an on-screen keyboard whose key events become note messages. The category
' and subcategory handlers both rebuild PerfList through MakeLVItem. The category handler also
' refills the subcategory choices, so the category has to be set before the subcategory.
' shouldNoteOnOff, set once in Load, decides which MIDI channels the keyboard plays, and Changed
' and Deleted are public results that remain readable after the form closes.
Option Explicit On

Public Class CategorySearch
    Dim f1 As Form1
    Dim ProductId As Byte
    Dim Silent As Boolean
    Dim PartNo As Integer
    Dim PartType As String
    Dim PartName As String
    Dim PCategory As String
    Dim PSubCategory As String
    ''' <summary>
    ''' Zero means neither the keyboard nor a list selection sends any MIDI message; only the
    ''' on-screen display changes.
    ''' </summary>
    Dim Online As Integer
    ''' <summary>
    ''' Set to True only after bank and program messages have actually been sent for a selection.
    ''' </summary>
    Public Changed As Boolean
    ''' <summary>
    ''' Set only by DeleteBtn, just before the form closes.
    ''' </summary>
    Public Deleted As Boolean
    Dim CategorySelect As ComboBox
    Dim SubCatSelect As ComboBox
    Dim kbd As Keyboard
    ''' <summary>
    ''' One flag per MIDI channel 0 to 15; the keyboard handlers send notes only on channels whose
    ''' flag is True.
    ''' </summary>
    Dim shouldNoteOnOff(15) As Boolean

    Private Sub CategorySearch_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The form must be shown with a Form1 owner, because every later method reaches the
        ' records, the MIDI port and the settings through f1.
        f1 = Me.Owner
        ProductId = f1.ProductId

        PartNo = f1.PartNo
        ' PartNo -1 stands for all parts: the label shows ALL, the keyboard plays channels 0 to 7,
        ' and delete is unavailable.
        If PartNo = -1 Then
            PartN.Text = "ALL"
            For i = 0 To 7
                shouldNoteOnOff(i) = True
            Next

            For i = 8 To 15
                shouldNoteOnOff(i) = False
            Next
            DeleteBtn.Enabled = False
        Else
            ' The part is shown 1-based, so PartNo 3 displays "4" and only channel 3 receives
            ' keyboard notes.
            PartN.Text = (PartNo + 1).ToString()
            For i = 0 To 15
                If i = PartNo Then
                    shouldNoteOnOff(i) = True
                Else
                    shouldNoteOnOff(i) = False
                End If
            Next
            ' Delete stays disabled for part index 0, as it is in the all-parts case.
            If PartNo = 0 Then
                DeleteBtn.Enabled = False
            Else
                DeleteBtn.Enabled = True
            End If
        End If

        PartName = f1.PartName
        PCategory = f1.PCategory
        PSubCategory = f1.PSubCategory

        SelectedName.Text = PartName
        SelectedCategory.Text = PCategory
        SelectedSubCategory.Text = PSubCategory

        Online = f1.Online
        ' Silent is True only while dispPerflist builds the list and combo boxes.
        Silent = True
        Changed = False
        Deleted = False
        ' This must run after the Selected labels are filled, because dispPerflist reads
        ' SelectedCategory and SelectedSubCategory to restore the previous filter.
        dispPerflist()
        Silent = False
        kbd = New Keyboard
        KeyboardPanel.Width = 800
        KeyboardPanel.Controls.Add(kbd)
        ' The key handlers are attached only after the keyboard has been created and placed in the
        ' panel.
        AddHandler kbd.keyOn, New Keyboard.keyOnEventHandler(AddressOf kbd_keyOn)
        AddHandler kbd.keyOff, New Keyboard.keyOffEventHandler(AddressOf kbd_keyOff)

        ActiveControl = Nothing
    End Sub

    Private Sub kbd_keyOn(sender As Object, e As keyOnOffEventargs)

        ' The key is drawn as pressed even when offline; only the MIDI output depends on Online.
        kbd.OnDisp(e.Note)

        If Online = 0 Then Exit Sub
        Dim MidiMessage(2) As Byte
        ' Note-on status on channel 0; the loop below overwrites the status byte for each enabled
        ' channel.
        MidiMessage = {&H90, e.Note, e.Velocity}


        For i = 0 To 15
            If (shouldNoteOnOff(i)) Then
                ' The channel goes into the low nibble of the status byte, so channel 3 gives
                ' &H93.
                MidiMessage(0) = &H90 + i
                Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
            End If
        Next
    End Sub

    Private Sub kbd_keyOff(sender As Object, e As keyOnOffEventargs)

        kbd.OffDisp(e.Note)

        If Online = 0 Then Exit Sub
        Dim MidiMessage(2) As Byte
        ' Note-on with velocity 0, which MIDI treats as note-off, sent to the same channels that
        ' got the note-on.
        MidiMessage = {&H90, e.Note, 0}

        For i = 0 To 15
            If (shouldNoteOnOff(i)) Then
                MidiMessage(0) = &H90 + i
                Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
            End If
        Next
    End Sub

    Private Sub dispPerflist()

        Dim n As Integer = f1.csvRecords.Count
        PerfList.FullRowSelect = True

        ' The list starts unfiltered, with one row per record in the owner's order.
        For i As Integer = 0 To (n - 1)
            PerfList.Items.Add(MakeLVItem(i))
        Next

        CategorySelect = New ComboBox
        CategorySelect.Items.Add("All")
        CategorySelect.Items.Add("Piano")
        CategorySelect.Items.Add("Keyboard")
        CategorySelect.Items.Add("Organ")
        CategorySelect.Items.Add("Guitar")
        CategorySelect.Items.Add("Bass")
        CategorySelect.Items.Add("Strings")
        CategorySelect.Items.Add("Brass")
        CategorySelect.Items.Add("Woodwind")
        CategorySelect.Items.Add("Syn Lead")
        CategorySelect.Items.Add("Pad/Choir")
        CategorySelect.Items.Add("Syn Comp")
        CategorySelect.Items.Add("Chromatic Perc")
        CategorySelect.Items.Add("Drum / Perc")
        CategorySelect.Items.Add("Sound FX")
        CategorySelect.Items.Add("Musical FX")
        CategorySelect.Items.Add("Ethnic")
        CategorySelect.Items.Add("No Assign")
        ' Index 0 is set before the handler is attached, so this first selection raises no event.
        CategorySelect.SelectedIndex = 0
        CategorySelect.Left = 420
        CategorySelect.Top = 16
        CategorySelect.Width = 100
        CategorySelect.DropDownStyle = ComboBoxStyle.DropDownList


        Me.Controls.Add(CategorySelect)
        AddHandler CategorySelect.SelectedIndexChanged, AddressOf CategorySelect_SelectedIndexChanged

        SubCatSelect = New ComboBox
        SubCatSelect.Items.Add("All")
        SubCatSelect.SelectedIndex = 0
        SubCatSelect.Left = 550
        SubCatSelect.Top = 16
        SubCatSelect.Width = 100
        SubCatSelect.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Controls.Add(SubCatSelect)
        AddHandler SubCatSelect.SelectedIndexChanged, AddressOf SubCatSelect_SelectedIndexChanged

        ' Because the handler is now attached, setting the text raises
        ' CategorySelect_SelectedIndexChanged, which refilters the list and resets the subcategory
        ' choices. That is why the category is restored before the subcategory.
        If SelectedCategory.Text <> "" Then
            CategorySelect.Text = SelectedCategory.Text
        End If

        ' This raises SubCatSelect_SelectedIndexChanged against the subcategory list that the
        ' category handler has just rebuilt.
        If SelectedSubCategory.Text <> "" Then
            SubCatSelect.Text = SelectedSubCategory.Text

        End If
    End Sub
    Private Sub CategorySelect_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' The Select Case below depends on the order in which dispPerflist added the category
        ' names: index 1 is Piano, 16 is Ethnic, and 0 and any other index give only "All".
        Dim SelItem As Integer = sender.selectedIndex
        ' Choosing a category discards any search text, so the list always shows a category filter
        ' rather than a search result.
        SearchText.Text = ""
        Select Case SelItem
            Case 0
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
            Case 1
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Acoustic")
                SubCatSelect.Items.Add("Layer")
                SubCatSelect.Items.Add("Modern")
                SubCatSelect.Items.Add("Vintage")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 2
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Electric Piano")
                SubCatSelect.Items.Add("FM Piano")
                SubCatSelect.Items.Add("Clavi")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 3
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Tone Wheel")
                SubCatSelect.Items.Add("Combo")
                SubCatSelect.Items.Add("Pipe")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 4
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Acoustic")
                SubCatSelect.Items.Add("Electric Clean")
                SubCatSelect.Items.Add("Distortion")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 5
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Acoustic")
                SubCatSelect.Items.Add("Electric")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
                SubCatSelect.Items.Add("No Assign")
            Case 6
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Solo")
                SubCatSelect.Items.Add("Ensemble")
                SubCatSelect.Items.Add("Pizzicato")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 7
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Solo")
                SubCatSelect.Items.Add("Ensemble")
                SubCatSelect.Items.Add("Orchestra")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 8
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Saxophone")
                SubCatSelect.Items.Add("Flute")
                SubCatSelect.Items.Add("Woodwind")
                SubCatSelect.Items.Add("Reed / Pipe")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 9
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Analog")
                SubCatSelect.Items.Add("Digital")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Dance")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 10
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Analog")
                SubCatSelect.Items.Add("Warm")
                SubCatSelect.Items.Add("Bright")
                SubCatSelect.Items.Add("Choir")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 11
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Analog")
                SubCatSelect.Items.Add("Digital")
                SubCatSelect.Items.Add("Decay")
                SubCatSelect.Items.Add("Hook")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 12
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Mallet")
                SubCatSelect.Items.Add("Bell")
                SubCatSelect.Items.Add("Synth Bell")
                SubCatSelect.Items.Add("Pitched Drum")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 13
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Drums")
                SubCatSelect.Items.Add("Percussion")
                SubCatSelect.Items.Add("Synth")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
                SubCatSelect.Items.Add("No Assign")
            Case 14
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Moving")
                SubCatSelect.Items.Add("Ambient")
                SubCatSelect.Items.Add("Nature")
                SubCatSelect.Items.Add("Sci-Fi")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 15
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Moving")
                SubCatSelect.Items.Add("Ambient")
                SubCatSelect.Items.Add("Sweep")
                SubCatSelect.Items.Add("Hit")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")
            Case 16
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Bowed")
                SubCatSelect.Items.Add("Plucked")
                SubCatSelect.Items.Add("Struck")
                SubCatSelect.Items.Add("Blown")
                SubCatSelect.Items.Add("Rock/Pop")
                SubCatSelect.Items.Add("R&B/Hip Hop")
                SubCatSelect.Items.Add("Electronic")
                SubCatSelect.Items.Add("Jazz/World")
                SubCatSelect.Items.Add("No Assign")

            Case Else
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")

        End Select

        ' The list was just cleared, so setting index 0 raises SubCatSelect_SelectedIndexChanged,
        ' which fills PerfList once; the loop below then clears it and refills it with the
        ' category filter.
        SubCatSelect.SelectedIndex = 0


        Dim n As Integer = f1.csvRecords.Count
        PerfList.Items.Clear()
        Dim flag As Boolean
        For i As Integer = 0 To (n - 1)
            ' Column 2 of a record is its category, and "All" keeps every record.
            If f1.csvRecords(i)(2) = sender.text Or sender.text = "All" Then

                PerfList.Items.Add(MakeLVItem(i))
            ElseIf sender.text = "No Assign" Then
                ' For "No Assign", a record is kept when its category equals none of the combo
                ' entries, for example a blank category. A record whose category is literally "No
                ' Assign" has already matched the first test.
                flag = False
                For Each itm As Object In CategorySelect.Items
                    If itm = f1.csvRecords(i)(2) Then
                        flag = True
                        Exit For
                    End If
                Next
                If Not flag Then
                    PerfList.Items.Add(MakeLVItem(i))
                End If
            End If
        Next
        ' Clears focus from the combo box after the list has been rebuilt.
        ActiveControl = Nothing
    End Sub

    Private Function MakeLVItem(i As Integer) As ListViewItem
        Dim itm As New ListViewItem
        ' Column 0 must be integer text or Parse throws; it is shown zero-padded to four digits,
        ' so "12" becomes "0012".
        Dim PN As Integer = Integer.Parse(f1.csvRecords(i)(0))
        itm.Text = (PN).ToString("D4")
        itm.SubItems.Add(f1.csvRecords(i)(1))
        itm.SubItems.Add(f1.csvRecords(i)(2))
        itm.SubItems.Add(f1.csvRecords(i)(3))
        ' A record with fewer than five fields gets "1" in the fifth column, and an empty fifth
        ' field gets "10".
        If f1.csvRecords(i).length < 5 Then
            itm.SubItems.Add("1")
        Else
            If f1.csvRecords(i)(4) = "" Then
                itm.SubItems.Add("10")
            Else
                itm.SubItems.Add(f1.csvRecords(i)(4))
            End If
        End If

        ' Without this, the row style would override the per-subitem colors set below.
        itm.UseItemStyleForSubItems = False

        ' The fifth column must also parse as an integer, including any value taken directly from
        ' the record.
        Dim n As Integer = Integer.Parse(itm.SubItems(4).Text)
        itm.SubItems(1).BackColor = Color.FromArgb(255, 80, 64, 64)

        ' The name color follows that value: 1 is light green, 2–3 cyan, 4–5 yellow, 6–8 orange,
        ' and anything else, including 0 and 10, red. A short record therefore shows green and an
        ' empty field shows red.
        Select Case n
            Case 1
                itm.SubItems(1).ForeColor = Color.LightGreen
            Case 2
                itm.SubItems(1).ForeColor = Color.Cyan
            Case 3
                itm.SubItems(1).ForeColor = Color.Cyan
            Case 4
                itm.SubItems(1).ForeColor = Color.Yellow
            Case 5
                itm.SubItems(1).ForeColor = Color.Yellow
            Case 6
                itm.SubItems(1).ForeColor = Color.Orange
            Case 7
                itm.SubItems(1).ForeColor = Color.Orange
            Case 8
                itm.SubItems(1).ForeColor = Color.Orange
            Case Else
                itm.SubItems(1).ForeColor = Color.Red
        End Select
        Return itm
    End Function

    Private Sub SubCatSelect_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' The category filter is read from the category combo, so a change of subcategory keeps
        ' the current category.
        Dim catSel As String = CategorySelect.SelectedItem
        Dim subcatSel As String = sender.text
        SearchText.Text = ""
        Dim n As Integer = f1.csvRecords.Count
        PerfList.Items.Clear()
        Dim flag As Boolean

        For i As Integer = 0 To (n - 1)
            ' Column 3 is the subcategory, and a record is kept only when both its category and
            ' its subcategory pass their tests.
            If (f1.csvRecords(i)(2) = catSel Or catSel = "All") _
                And (f1.csvRecords(i)(3) = subcatSel Or subcatSel = "All") Then
                PerfList.Items.Add(MakeLVItem(i))
            ElseIf subcatSel = "No Assign" Then
                ' For "No Assign", a record is kept when its subcategory equals none of the
                ' current subcategory entries and its category still passes the category test.
                flag = False
                For Each itm As Object In SubCatSelect.Items
                    If itm = f1.csvRecords(i)(3) Then
                        flag = True
                        Exit For
                    End If
                Next
                If Not flag Then
                    If f1.csvRecords(i)(2) = catSel Or catSel = "All" Then
                        PerfList.Items.Add(MakeLVItem(i))
                    End If
                End If
            End If

        Next
        ActiveControl = Nothing
    End Sub

    Private Sub PerfList_ItemSelectionChanged(sender As ListView, e As ListViewItemSelectionChangedEventArgs) Handles PerfList.ItemSelectionChanged

        ' This event also fires when an item is deselected, and then nothing is selected; in that
        ' case the labels and the device are left unchanged.
        If sender.SelectedItems.Count >= 1 Then
            SelectedNo.Text = sender.SelectedItems(0).Text
            SelectedName.Text = sender.SelectedItems(0).SubItems(1).Text
            SelectedCategory.Text = sender.SelectedItems(0).SubItems(2).Text
            SelectedSubCategory.Text = sender.SelectedItems(0).SubItems(3).Text

            Dim MidiMessage(16) As Byte
            If Online <> 0 Then
                ' The number shown in the list is 1-based, so PN is zero-based; "0001" gives PN 0.
                Dim PN As Integer = Integer.Parse(SelectedNo.Text) - 1
                If PartNo = -1 Then
                    ' In the all-parts case, bank select and program change always go to channel
                    ' 0.
                    MidiMessage(0) = &HB0 : MidiMessage(1) = &H0 : MidiMessage(2) = &H40   'Bnk Sel MSB
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
                    ' The bank LSB is the high part of PN and the program number is the low part.
                    ' "0300" gives PN 299, which becomes LSB 2 (Int of 2.33) and program 43 (299
                    ' Mod 128).
                    MidiMessage(1) = &H20 : MidiMessage(2) = Int(PN / 128)   'Bnk Sel LSB
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
                    MidiMessage(0) = &HC0 : MidiMessage(1) = PN Mod 128          'Pgm change
                    ' A program change has only a status byte and one data byte, so its length is
                    ' 2.
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 2)

                Else
                    ' A one-byte value of 1 is passed to PutSysParam for this part.
                    MidiMessage(0) = &H1
                    f1.PutSysParam(&H31, PartNo, &H16, MidiMessage, 1) 'Part Bypass to Play
                    ' Leaves a 20 ms gap between the parameter write and the channel messages that
                    ' follow it.
                    System.Threading.Thread.Sleep(20)

                    ' The part's own channel goes into the low nibble, and the bank MSB here is
                    ' &H3F where the all-parts case uses &H40.
                    MidiMessage(0) = &HB0 + PartNo : MidiMessage(1) = &H0 : MidiMessage(2) = &H3F   'Bnk Sel MSB
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
                    MidiMessage(1) = &H20 : MidiMessage(2) = Int(PN / 128)   'Bnk Sel LSB
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 3)
                    MidiMessage(0) = &HC0 + PartNo : MidiMessage(1) = PN Mod 128          'Pgm change
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, MidiMessage, 2)

                End If
                ' Changed is set only on the online path, so browsing offline leaves it False.
                Changed = True
            End If
        End If

    End Sub

    Private Sub SearchBtn_Click(sender As Object, e As EventArgs) Handles SearchBtn.Click
        Dim n As Integer = f1.csvRecords.Count
        Dim i As Integer
        Dim key As String = SearchText.Text
        PerfList.Items.Clear()
        For i = 0 To (n - 1)
            ' The search is case-insensitive and matches the number or the name column; an empty
            ' key matches every record because IndexOf of an empty string returns 0.
            If f1.csvRecords(i)(0).indexof(key, StringComparison.OrdinalIgnoreCase) >= 0 _
                Or f1.csvRecords(i)(1).indexof(key, StringComparison.OrdinalIgnoreCase) >= 0 Then

                PerfList.Items.Add(MakeLVItem(i))
            End If
        Next

        ActiveControl = Nothing

    End Sub

    Private Sub PerfList_Click(sender As Object, e As EventArgs) Handles PerfList.Click

    End Sub

    Private Sub CategorySearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        ' Carriage return is the Enter key; marking it handled stops further processing of the
        ' key.
        If e.KeyChar = vbCr Then
            ' キーが「Enter」なら
            e.Handled = True

            ' 処理を終了する
            Exit Sub
        End If
    End Sub

    Private Sub CategorySearch_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp

        ' The space key is passed to the owner's SendSpacekeyToCubase rather than being handled
        ' here.
        If e.KeyCode = Keys.Space Then f1.SendSpacekeyToCubase()
    End Sub

    Private Sub CategorySearch_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Clicking the form background removes focus from whatever control had it.
        ActiveControl = Nothing
    End Sub

    Private Sub SearchText_KeyUp(sender As Object, e As KeyEventArgs) Handles SearchText.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter in the search box runs the same search as the button.
            SearchBtn.PerformClick()
        End If
    End Sub

    Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
        ' The form only sets the flag and closes; it deletes nothing itself.
        Deleted = True
        Me.Close()
    End Sub
End Class
