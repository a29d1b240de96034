''' <summary>
''' Lets the user browse, filter and search the Arp list held by Form1, assign the picked entry to
''' the current part's Arp slot, and audition notes from an on-screen keyboard. On load it reaches
''' Form2 and Form1 through the owner chain and copies the part number, slot, Arp number and online
''' flag. It then builds the category and subcategory combo boxes in dispArpList. Category and
''' subcategory changes, the search button and the initial preselection each rebuild the ListView
''' from f1.ArpList through MakeLVItem. Selecting a row fills the labels and sets Changed, and when
''' online it sends the entry number and slot index through Form1's parameter methods.
''' </summary>
Public Class ArpSearch
    Private f1 As Form1
    Private f2 As Form2
    Dim ProductId As Byte
    Dim Silent As Boolean
    ''' <summary>
    ''' Zero-based part index taken from Form2. It is shown one-based in PartN, it picks the single
    ''' MIDI channel the keyboard plays on, and it offsets the parameter address used when an entry
    ''' is selected.
    ''' </summary>
    Dim PartNo As Integer
    Dim PartType As String
    Dim PartName As String
    Dim PCategory As String
    Dim PSubCategory As String
    ''' <summary>
    ''' Copied from f1 once in Load and never refreshed, so a change of Form1's online state while
    ''' this form is open is not seen here.
    ''' </summary>
    Dim Online As Integer
    ''' <summary>
    ''' Public so the opening form can read it. It starts False on load and becomes True as soon as
    ''' any row is selected, whether or not anything was sent.
    ''' </summary>
    Public Changed As Boolean
    Dim CategorySelect As ComboBox
    Dim SubCatSelect As ComboBox
    Dim kbd As Keyboard
    ''' <summary>
    ''' One flag per MIDI channel 0 to 15. Load sets only the entry for PartNo, so each key press
    ''' sends exactly one note message.
    ''' </summary>
    Dim shouldNoteOnOff(15) As Boolean
    Dim DrumKey As Integer
    ''' <summary>
    ''' One-based index into f1.ArpList for the entry already assigned to this slot, where 0 means
    ''' none. For example, 5 reads row 4 of the list.
    ''' </summary>
    Dim ArpNumber As Integer
    ''' <summary>
    ''' Index of the Arp slot being edited. It selects the entry in f2.ArpNo and is multiplied by 3
    ''' to build the parameter offset when sending.
    ''' </summary>
    Dim SelNumber As Integer

    Private Sub ArpSearch_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim o As Form = Me.Owner
        ' Must be shown with a Form2 as Owner, and that form must itself have an owner, or these
        ' casts and lookups fail. If the grand-owner is named "SuperKnob" or "MotionSeq", Form1 is
        ' one level further up; otherwise the grand-owner is Form1.
        Dim o2 As Form = Me.Owner.Owner
        f2 = o
        PartType = f2.PartType
        SelNumber = f2.ArpSelNo
        ' ArpNo must hold at least SelNumber + 1 entries, or this lookup throws before the form is
        ' built.
        ArpNumber = f2.ArpNo(SelNumber)
        If o2.Name = "SuperKnob" Or o2.Name = "MotionSeq" Then
            f1 = o2.Owner
        Else
            f1 = o2
        End If
        ProductId = f1.ProductId
        PartNo = f2.PartNo
        ' Displays the part one-based, so part 0 shows as "1".
        PartN.Text = (PartNo + 1).ToString
        ' Routes keyboard notes only to the channel equal to the part number. For example, with
        ' PartNo 3 only channel 3 is flagged.
        For i = 0 To 15
            If i = PartNo Then
                shouldNoteOnOff(i) = True
            Else
                shouldNoteOnOff(i) = False
            End If
        Next
        ' With an existing assignment, the name, category and subcategory labels are prefilled
        ' from columns 3, 0 and 1 of that row. dispArpList later copies the two category labels
        ' into the combo boxes, which filters the list to that entry's group.
        If ArpNumber > 0 Then
            SelectedName.Text = f1.ArpList(ArpNumber - 1)(3)
            SelectedCategory.Text = f1.ArpList(ArpNumber - 1)(0)
            SelectedSubCategory.Text = f1.ArpList(ArpNumber - 1)(1)
        End If

        Online = f1.Online
        Silent = True
        Changed = False
        ' Must run after the labels above are set, because dispArpList decides from ArpNumber and
        ' the label texts whether to list everything or to preselect a category.
        dispArpList()
        Silent = False
        ' The keyboard is created in code and its keyOn and keyOff events are wired by hand, so
        ' these handlers fire only for this instance.
        kbd = New Keyboard
        Me.KeyboardPanel.Width = 800
        Me.KeyboardPanel.Controls.Add(kbd)
        AddHandler kbd.keyOn, AddressOf kbd_keyOn
        AddHandler kbd.keyOff, AddressOf kbd_keyOff
        ' Clears focus from every control after setup, so no control keeps the keyboard focus when
        ' the form opens.
        ActiveControl = Nothing
    End Sub

    Private Sub kbd_keyOn(ByVal sender As Object, ByVal e As keyOnOffEventargs)
        ' The key is highlighted even when offline; only the MIDI send depends on Online.
        kbd.OnDisp(e.Note)
        ' Any nonzero Online value plays notes. The parameter sends in
        ' ArpList_ItemSelectionChanged require Online to be exactly 1.
        If Online Then
            Dim msg(2) As Byte
            ' The status byte is rebuilt inside the loop as note-on (&H90) plus the channel. For
            ' example, channel 3 gives &H93 with the pressed note and its velocity.
            msg(0) = &H90
            msg(1) = e.Note
            msg(2) = e.Velocity
            For i = 0 To 15
                If shouldNoteOnOff(i) Then
                    msg(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, msg, 3)
                End If
            Next
        End If
    End Sub

    Private Sub kbd_keyOff(ByVal sender As Object, ByVal e As keyOnOffEventargs)
        kbd.OffDisp(e.Note)
        If Online Then
            Dim msg(2) As Byte
            ' A note-on with velocity 0 is the standard MIDI way to end a note. It goes to the
            ' same channels as the matching key-on, so the sounding note is released.
            msg(0) = &H90
            msg(1) = e.Note
            msg(2) = 0
            For i = 0 To 15
                If shouldNoteOnOff(i) Then
                    msg(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, msg, 3)
                End If
            Next
        End If
    End Sub

    Private Sub dispArpList()
        ' When nothing is assigned yet (ArpNumber 0), every entry is listed at once. Otherwise the
        ' list is left empty here and filled by the category handler, which fires when
        ' CategorySelect.Text is set at the end of this method.
        Dim max As Integer = f1.ArpList.Count
        ArpList.FullRowSelect = True
        If ArpNumber = 0 Then
            For i As Integer = 0 To max - 1
                ArpList.Items.Add(MakeLVItem(i))
            Next
        End If
        ' The combo boxes are built in code. Their item order must match the Select Case indexes
        ' in CategorySelect_SelectedIndexChanged, where index 0 is "All" and index 18 is "No
        ' Assign".
        CategorySelect = New ComboBox
        CategorySelect.Items.Add("All")
        CategorySelect.Items.Add("Piano")
        CategorySelect.Items.Add("Keys")
        CategorySelect.Items.Add("Organ")
        CategorySelect.Items.Add("Gtr")
        CategorySelect.Items.Add("Bass")
        CategorySelect.Items.Add("Str")
        CategorySelect.Items.Add("Brass")
        CategorySelect.Items.Add("WW")
        CategorySelect.Items.Add("SynLd")
        CategorySelect.Items.Add("Pad")
        CategorySelect.Items.Add("SynCp")
        CategorySelect.Items.Add("CPerc")
        CategorySelect.Items.Add("Dr/Pc")
        CategorySelect.Items.Add("S.FX")
        CategorySelect.Items.Add("M.FX")
        CategorySelect.Items.Add("Ethnc")
        CategorySelect.Items.Add("Ct/Hb")
        CategorySelect.Items.Add("No Assign")

        ' SelectedIndex is set before the handler is attached, so this initial "All" selection
        ' does not filter the list.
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
        ' The category is set before the subcategory because the category handler refills
        ' SubCatSelect. Setting the subcategory first would leave its items as just "All" and drop
        ' the preselection. Both handlers are attached by now, so these assignments run the
        ' filtering.
        If SelectedCategory.Text <> "" Then
            CategorySelect.Text = SelectedCategory.Text
        End If
        If SelectedSubCategory.Text <> "" Then
            SubCatSelect.Text = SelectedSubCategory.Text
        End If
    End Sub

    Private Sub CategorySelect_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Late-bound read of the sender's index. Each case replaces the subcategory items with the
        ' set valid for that category.
        Dim i As Integer = sender.selectedIndex
        SearchText.Text = ""

        Select Case i
            Case 0 'All
                ' With "All" selected, the subcategory box offers only "All". A subcategory
                ' filter, including "No Assign", is therefore possible only after a specific
                ' category is chosen.
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
            ' The Piano, Keys and Organ sets lack "D&B". Entries in those categories with
            ' subcategory "D&B" are therefore listed only under "No Assign".
            Case 1 'Piano
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 2 'Keys
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 3 'Organ
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 4 'Gtr
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 5 'Bass
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 6 'Str
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 7 'Brass
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 8 'WW
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 9 'SynLd
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 10 'Pad
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 11 'SynCp
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 12 'CPerc
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 13 'Dr/Pc
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 14 'S.FX
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 15 'M.FX
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            Case 16 'Ethnc
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Rock")
                SubCatSelect.Items.Add("Pop Rock")
                SubCatSelect.Items.Add("Ballad")
                SubCatSelect.Items.Add("Hip Hop")
                SubCatSelect.Items.Add("Modern R&B")
                SubCatSelect.Items.Add("Classic R&B")
                SubCatSelect.Items.Add("Funk")
                SubCatSelect.Items.Add("Techno")
                SubCatSelect.Items.Add("House")
                SubCatSelect.Items.Add("D&B")
                SubCatSelect.Items.Add("Chill")
                SubCatSelect.Items.Add("Jazz")
                SubCatSelect.Items.Add("Latin")
                SubCatSelect.Items.Add("World")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("No Assign")
            ' Ct/Hb uses its own subcategory names instead of the musical styles used by the other
            ' categories.
            Case 17 'Ct/Hb
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
                SubCatSelect.Items.Add("Assign")
                SubCatSelect.Items.Add("Comb")
                SubCatSelect.Items.Add("Exprs")
                SubCatSelect.Items.Add("Filter")
                SubCatSelect.Items.Add("General")
                SubCatSelect.Items.Add("Mod")
                SubCatSelect.Items.Add("Pan")
                SubCatSelect.Items.Add("PBend")
                SubCatSelect.Items.Add("Z.Pad")
                SubCatSelect.Items.Add("Zone")
                SubCatSelect.Items.Add("No Assign")
            ' Reached for "No Assign" (index 18), which offers only "All" as a subcategory.
            Case Else
                SubCatSelect.Items.Clear()
                SubCatSelect.Items.Add("All")
        End Select
        ' Items.Clear leaves no selection, so "All" is reselected here. Any list the subcategory
        ' handler builds in response is replaced by the loop below.
        SubCatSelect.SelectedIndex = 0
        Dim max As Integer = f1.ArpList.Count
        ArpList.Items.Clear()
        For i = 0 To max - 1
            ' An entry is kept when its category equals the chosen text, or when "All" is chosen.
            ' A category stored literally as "No Assign" also matches here.
            If f1.ArpList(i)(0) = sender.text Or sender.text = "All" Then
                ArpList.Items.Add(MakeLVItem(i))
            ElseIf sender.text = "No Assign" Then
                Dim found As Boolean = False
                For Each maddr As Object In CategorySelect.Items
                    If maddr = f1.ArpList(i)(0) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    ArpList.Items.Add(MakeLVItem(i))
                End If
            End If
        Next
        ActiveControl = Nothing
    End Sub

    Private Function MakeLVItem(i As Integer) As ListViewItem
        Dim lvi As New ListViewItem
        ' Column 2 must parse as an integer or this throws. The number is zero-padded to four
        ' digits, so "12" shows as "0012", and ArpList_ItemSelectionChanged parses it back.
        lvi.Text = Int32.Parse(f1.ArpList(i)(2)).ToString("D4")

        ' The view columns are number, then source columns 3, 0, 1, 9 and 4 through 8.
        ' ArpList_ItemSelectionChanged reads SubItems 1 to 3 as name, category and subcategory, so
        ' that order must stay in step with this one.
        lvi.SubItems.Add(f1.ArpList(i)(3))
        lvi.SubItems.Add(f1.ArpList(i)(0))
        lvi.SubItems.Add(f1.ArpList(i)(1))
        lvi.SubItems.Add(f1.ArpList(i)(9))
        lvi.SubItems.Add(f1.ArpList(i)(4))
        lvi.SubItems.Add(f1.ArpList(i)(5))
        lvi.SubItems.Add(f1.ArpList(i)(6))
        lvi.SubItems.Add(f1.ArpList(i)(7))
        lvi.SubItems.Add(f1.ArpList(i)(8))

        ' Must be False, or the per-subitem colours set next are ignored and the name cell looks
        ' like the rest of the row.
        lvi.UseItemStyleForSubItems = False
        lvi.SubItems(1).BackColor = Color.FromArgb(255, 80, 64, 64)
        lvi.SubItems(1).ForeColor = Color.LightPink

        Return lvi
    End Function

    Private Sub SubCatSelect_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim i As Integer = sender.selectedIndex
        ' The current category combines with the chosen subcategory, so both filters apply
        ' together.
        Dim s2 As String = CategorySelect.SelectedItem
        Dim s3 As String = sender.text
        SearchText.Text = ""
        Dim max As Integer = f1.ArpList.Count
        ArpList.Items.Clear()
        For i = 0 To max - 1
            ' Both conditions must hold: the category matches or is "All", and the subcategory
            ' matches or is "All".
            If (f1.ArpList(i)(0) = s2 Or s2 = "All") And (f1.ArpList(i)(1) = s3 Or s3 = "All") Then
                ArpList.Items.Add(MakeLVItem(i))
            ElseIf s3 = "No Assign" Then
                Dim found As Boolean = False
                For Each maddr As Object In SubCatSelect.Items
                    If maddr = f1.ArpList(i)(1) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    If f1.ArpList(i)(0) = s2 Or s2 = "All" Then
                        ArpList.Items.Add(MakeLVItem(i))
                    End If
                End If
            End If
        Next
        ActiveControl = Nothing
    End Sub

    Private Sub ArpList_ItemSelectionChanged(sender As ListView, e As ListViewItemSelectionChangedEventArgs) Handles ArpList.ItemSelectionChanged
        ' ItemSelectionChanged also fires when a row is deselected, so the labels and sends are
        ' skipped unless some row is still selected.
        If sender.SelectedItems.Count >= 1 Then
            SelectedNo.Text = sender.SelectedItems(0).Text
            SelectedName.Text = sender.SelectedItems(0).SubItems(1).Text
            SelectedCategory.Text = sender.SelectedItems(0).SubItems(2).Text
            SelectedSubCategory.Text = sender.SelectedItems(0).SubItems(3).Text

            Dim d(2) As Byte
            Changed = True
            ' Sends only when Online is exactly 1, while the keyboard plays for any nonzero value.
            If Online = 1 Then
                ' The entry number is split into two 7-bit bytes, high then low. For example,
                ' "0300" gives 300, so d(0) = 2 and d(1) = 44. Numbers of 16384 or more would not
                ' fit in this split.
                d(0) = Int(Int32.Parse(SelectedNo.Text) / 128)
                d(1) = Int32.Parse(SelectedNo.Text) Mod 128
                ' The address's middle byte is 96 plus the part and the last byte is 69 plus three
                ' times the slot. For example, part 2, slot 1 gives 98 and 72. Each value is
                ' passed to PutSysParam and to PutSysParamMem with the same address.
                f1.PutSysParam(49, 96 + PartNo, 69 + SelNumber * 3, d, 2)
                f1.PutSysParamMem(PartNo, 49, 96 + PartNo, 69 + SelNumber * 3, d, 2)

                ' A second one-byte send carries the slot index itself. PutSysParamMem receives -1
                ' in place of the part number for this one.
                d(0) = SelNumber
                f1.PutSysParam(48, 71, 0, d, 1)
                f1.PutSysParamMem(-1, 48, 71, 0, d, 1)

            End If

        End If
    End Sub

    Private Sub SearchBtn_Click(sender As Object, e As EventArgs) Handles SearchBtn.Click
        ' Searching ignores the category filters. It matches a case-insensitive substring in
        ' columns 2, 9 or 3, and an empty search text lists every entry because IndexOf of an
        ' empty string returns 0.
        Dim max As Integer = f1.ArpList.Count
        Dim searchword As String = SearchText.Text
        ArpList.Items.Clear()
        For i As Integer = 0 To max - 1
            If (f1.ArpList(i)(2).indexof(searchword, StringComparison.OrdinalIgnoreCase) >= 0) Or
                    (f1.ArpList(i)(9).indexof(searchword, StringComparison.OrdinalIgnoreCase) >= 0) Or
                    (f1.ArpList(i)(3).indexof(searchword, StringComparison.OrdinalIgnoreCase) >= 0) Then
                ArpList.Items.Add(MakeLVItem(i))
            End If
        Next
        ' Drops focus after a search, as the other list rebuilds do.
        ActiveControl = Nothing
    End Sub

    Private Sub ArpList_Click(sender As Object, e As EventArgs) Handles ArpList.Click
    End Sub

    Private Sub ArpSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        'This is because Pressing Enter Key will cause Menu Action
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub ArpSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing the space bar calls the main form's SendSpacekeyToCubase method. The space key
        ' never plays a note on this form.
        If e.KeyCode = Keys.Space Then
            f1.SendSpacekeyToCubase()
        End If
    End Sub

    Private Sub ArpSearch_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        ' Clicking empty form space takes focus away from the list, combo boxes and search box.
        ActiveControl = Nothing
    End Sub

    Private Sub SearchText_KeyUp(sender As Object, e As KeyEventArgs) Handles SearchText.KeyUp
        ' Enter in the search box runs the same search as the button. KeyUp is used, while Enter's
        ' KeyPress is swallowed by the form handler above.
        If e.KeyCode = Keys.Enter Then
            SearchBtn.PerformClick()
        End If
    End Sub

End Class
