''' <summary>
''' Lets the user pick a waveform for one part, either a drum key's waveform or an AWM element's
''' waveform, from the rows in f1.Waveform, and sends each pick to the instrument. Load reads the
''' part context from the owning Form2 and the Form1 above it. It then fills the list, builds the
''' category and subcategory combo boxes and adds a preview keyboard. The combo handlers and the
''' search button each clear WaveformList and refill it through MakeLVItem, so only the last filter
''' applied shows. Picking a row sets Changed and, when Online is 1, writes the two-byte waveform
''' number through PutSysParam and PutSysParamMem.
''' </summary>
Public Class WaveSearch
    Private f1 As Form1
    Private f2 As Form2
    Private ProductId As Byte
    Private Silent As Boolean
    Private PartNo As Integer
    Private PartType As String
    Private PartName As String
    Private PCategory As String
    Private PSubCategory As String
    Private Online As Integer
    Public Changed As Boolean
    Private CategorySelect As ComboBox
    Private SubCatSelect As ComboBox
    Private kbd As Keyboard
    ''' <summary>
    ''' One flag per MIDI channel 0 to 15. Load sets only index PartNo, so preview notes go out on
    ''' the part's own channel only.
    ''' </summary>
    Private shouldNoteOnOff(15) As Boolean

    Private DrumKey As Integer
    Private DrumWFNumber As Integer
    Private AWMEl As Integer
    Private AWMWFNumber As Integer
    Private Sub WaveSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This form must be owned by a Form2. That Form2's owner is either Form1 or a form named
        ' "SuperKnob" or "MotionSeq" owned by Form1; any other chain makes the cast fail.
        f2 = CType(Me.Owner, Form2)
        PartType = f2.PartType

        If PartType = "Drum" Then
            DrumKey = f2.DrumKey
            DrumWFNumber = f2.DrumWFNumber
        Else
            AWMEl = f2.AWMEl
            AWMWFNumber = f2.AWMWFNumber
        End If

        Dim objOwner As Form = Me.Owner.Owner

        If objOwner.Name = "SuperKnob" Or objOwner.Name = "MotionSeq" Then
            f1 = CType(objOwner.Owner, Form1)
        Else
            f1 = CType(objOwner, Form1)
        End If

        ProductId = f1.ProductId
        PartNo = f2.PartNo
        ' PartNo is 0-based; the label shows it 1-based, so part 0 displays as 1.
        Me.PartN.Text = (Me.PartNo + 1).ToString

        Dim i As Integer

        For i = 0 To 15
            If i = Me.PartNo Then
                Me.shouldNoteOnOff(i) = True
            Else
                Me.shouldNoteOnOff(i) = False
            End If
        Next

        ' The drum and AWM branches read different waveform numbers, so a drum part ignores
        ' AWMWFNumber and the other way round.
        If PartType = "Drum" And DrumWFNumber > 0 Then
            ' Waveform numbers are 1-based while Waveform rows are 0-based. Columns are 0 number,
            ' 1 name, 2 category, 3 subcategory. Number 0, no waveform, leaves the boxes empty.
            Me.SelectedName.Text = f1.Waveform(DrumWFNumber - 1)(1)
            Me.SelectedCategory.Text = f1.Waveform(DrumWFNumber - 1)(2)
            Me.SelectedSubCategory.Text = f1.Waveform(DrumWFNumber - 1)(3)
        ElseIf PartType <> "Drum" And AWMWFNumber > 0 Then
            Me.SelectedName.Text = f1.Waveform(AWMWFNumber - 1)(1)
            Me.SelectedCategory.Text = f1.Waveform(AWMWFNumber - 1)(2)
            Me.SelectedSubCategory.Text = f1.Waveform(AWMWFNumber - 1)(3)
        End If

        Online = f1.Online

        Silent = True                'パッチリスト初期表示の間だけ、トーンジェネネレータ側へのパッチ送信を行わない
        Changed = False              'パッチが変更されたかどうか
        ' Silent is true only while the list is built and the combos are created, including any
        ' filter events fired by restoring the category and subcategory.
        Call dispWaveformList()
        Silent = False               '初期化の終了

        ' The keyboard is created after the list so its key events cannot fire before the waveform
        ' list exists.
        kbd = New Keyboard
        Me.KeyboardPanel.Width = 800
        Me.KeyboardPanel.Controls.Add(kbd)

        AddHandler kbd.keyOn, AddressOf kbd_keyOn
        AddHandler kbd.keyOff, AddressOf kbd_keyOff

        ' For a drum part the target key starts highlighted, and kbd_keyOff never clears it.
        If PartType = "Drum" Then
            kbd.OnDisp(DrumKey)
        End If

        Me.ActiveControl = Nothing

    End Sub
    ''' <summary>
    ''' Highlights the played key and, when Online is nonzero, sends a note-on for each flagged
    ''' channel. Online is tested here as a truth value, but WaveformList_ItemSelectionChanged
    ''' requires Online = 1.
    ''' </summary>
    Private Sub kbd_keyOn(ByVal sender As System.Object, ByVal e As keyOnOffEventargs)
        kbd.OnDisp(e.Note)

        If Online Then

            Dim vBuf = New Byte() {&H90, e.Note, e.Velocity}

            For i = 0 To 15
                If shouldNoteOnOff(i) = True Then

                    ' The status byte is &H90 plus the channel, so PartNo 2 gives &H92. The same
                    ' buffer is reused for each flagged channel.
                    vBuf(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, vBuf, 3)

                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' In drum mode, releasing any key other than DrumKey clears its highlight, so the drum key
    ''' stays marked.
    ''' </summary>
    Private Sub kbd_keyOff(ByVal sender As System.Object, ByVal e As keyOnOffEventargs)
        If Me.PartType = "Drum" Then
            If e.Note <> Me.DrumKey Then kbd.OffDisp(e.Note)
        Else
            kbd.OffDisp(e.Note)
        End If

        If Online Then

            ' Key-off is sent as a note-on with velocity 0, which MIDI treats as note-off for that
            ' note and channel.
            Dim vBuf = New Byte() {&H90, e.Note, 0}

            For i = 0 To 15
                If shouldNoteOnOff(i) = True Then

                    vBuf(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, vBuf, 3)

                End If
            Next i

        End If

    End Sub
    ''' <summary>
    ''' Shows every waveform row, then creates both combo boxes in code. The order of the category
    ''' items matters because CategorySelect_SelectedIndexChanged picks subcategories by index: 1 is
    ''' Piano, 16 is Ethnc, and 17 ("No Assign") falls to Case Else.
    ''' </summary>
    Private Sub dispWaveformList()
        Dim i, WFListSize As Integer

        WFListSize = f1.Waveform.Count       '表示するパッチの数
        Me.WaveformList.FullRowSelect = True

        For i = 0 To WFListSize - 1            ' パフォーマンスリストの作成
            Call Me.WaveformList.Items.Add(MakeLVItem(i))
        Next

        Me.CategorySelect = New ComboBox
        Me.CategorySelect.Items.Add("All")

        Me.CategorySelect.Items.Add("Piano")
        Me.CategorySelect.Items.Add("Keys")
        Me.CategorySelect.Items.Add("Organ")
        Me.CategorySelect.Items.Add("Guitr")
        Me.CategorySelect.Items.Add("Bass")
        Me.CategorySelect.Items.Add("Strng")
        Me.CategorySelect.Items.Add("Brass")
        Me.CategorySelect.Items.Add("SaxWW")
        Me.CategorySelect.Items.Add("SynLd")
        Me.CategorySelect.Items.Add("Pads")
        Me.CategorySelect.Items.Add("SyCmp")
        Me.CategorySelect.Items.Add("CPerc")
        Me.CategorySelect.Items.Add("Dr/Pc")
        Me.CategorySelect.Items.Add("S.EFX")
        Me.CategorySelect.Items.Add("M.EFX")
        Me.CategorySelect.Items.Add("Ethnc")
        Me.CategorySelect.Items.Add("No Assign")

        ' SelectedIndex is set before the handler is attached, so this assignment does not trigger
        ' filtering.
        Me.CategorySelect.SelectedIndex = 0
        Me.CategorySelect.Left = 420
        Me.CategorySelect.Top = 16
        Me.CategorySelect.Width = 100
        Me.CategorySelect.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.CategorySelect)
        AddHandler Me.CategorySelect.SelectedIndexChanged, AddressOf Me.CategorySelect_SelectedIndexChanged

        Me.SubCatSelect = New ComboBox
        Me.SubCatSelect.Items.Add("All")

        Me.SubCatSelect.SelectedIndex = 0
        Me.SubCatSelect.Left = 550
        Me.SubCatSelect.Top = 16
        Me.SubCatSelect.Width = 100
        Me.SubCatSelect.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.SubCatSelect)
        ' Both combos and their handlers exist before the restore below. This matters because
        ' changing CategorySelect runs a handler that rewrites SubCatSelect.
        AddHandler Me.SubCatSelect.SelectedIndexChanged, AddressOf Me.SubCatSelect_SelectedIndexChanged

        ' Restoring the current waveform's category fires CategorySelect_SelectedIndexChanged,
        ' which refills subcategories and filters the list. The subcategory restore then narrows
        ' it further. For example, category "Keys" with subcategory "FM" ends showing only Keys/FM
        ' rows.
        If Me.SelectedCategory.Text <> "" Then
            CategorySelect.Text = Me.SelectedCategory.Text
        End If

        If Me.SelectedSubCategory.Text <> "" Then
            SubCatSelect.Text = Me.SelectedSubCategory.Text
        End If


    End Sub
    ''' <summary>
    ''' Clears the search text, replaces the subcategory items to match the chosen category index
    ''' and refilters the list on column 2. "All" shows every row. "No Assign" shows rows whose
    ''' category matches no CategorySelect item.
    ''' </summary>
    Private Sub CategorySelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i, WFListSize As Integer
        Dim v As Object

        ' The variable i first holds the selected index for the Select Case. It is reused as the
        ' loop counter only after the subcategory items are rebuilt.
        i = sender.selectedIndex
        Me.SearchText.Text = ""

        Select Case i
            Case 0
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
            Case 1
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Piano")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 2
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Rd")
                Me.SubCatSelect.Items.Add("Wr")
                Me.SubCatSelect.Items.Add("FM")
                Me.SubCatSelect.Items.Add("Clavi")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 3
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("TnWhl")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 4
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("A.Gtr")
                Me.SubCatSelect.Items.Add("E.Cln")
                Me.SubCatSelect.Items.Add("E.Dst")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 5
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("ABass")
                Me.SubCatSelect.Items.Add("EBass")
                Me.SubCatSelect.Items.Add("SynBs")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 6
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Solo")
                Me.SubCatSelect.Items.Add("Ensem")
                Me.SubCatSelect.Items.Add("Pizz")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 7
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Solo")
                Me.SubCatSelect.Items.Add("Ensem")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 8
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Sax")
                Me.SubCatSelect.Items.Add("Orche")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 9
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Analg")
                Me.SubCatSelect.Items.Add("Digi")
                Me.SubCatSelect.Items.Add("Voice")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 10
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Voice")
                Me.SubCatSelect.Items.Add("Str")
                Me.SubCatSelect.Items.Add("Brass")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 11
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Stab")
                Me.SubCatSelect.Items.Add("Voice")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 12
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Malet")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 13
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("PC")
                Me.SubCatSelect.Items.Add("Ethnc")
                Me.SubCatSelect.Items.Add("Kick")
                Me.SubCatSelect.Items.Add("Snare")
                Me.SubCatSelect.Items.Add("HHat")
                Me.SubCatSelect.Items.Add("Tom")
                Me.SubCatSelect.Items.Add("Cymbl")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 14
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("MgFX")
                Me.SubCatSelect.Items.Add("SE")
                Me.SubCatSelect.Items.Add("Scrtc")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 15
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Ambie")
                Me.SubCatSelect.Items.Add("Hit")
                Me.SubCatSelect.Items.Add("EFX")
                Me.SubCatSelect.Items.Add("Other")
                Me.SubCatSelect.Items.Add("No Assign")
            Case 16
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
                Me.SubCatSelect.Items.Add("Bowed")
                Me.SubCatSelect.Items.Add("Pluk")
                Me.SubCatSelect.Items.Add("Blown")
                Me.SubCatSelect.Items.Add("No Assign")
            Case Else
                Me.SubCatSelect.Items.Clear()
                Me.SubCatSelect.Items.Add("All")
        End Select

        ' Items.Clear left SubCatSelect with no selection, so setting index 0 raises
        ' SubCatSelect_SelectedIndexChanged. That fills the list once, and the loop below then
        ' clears and refills it.
        Me.SubCatSelect.SelectedIndex = 0
        WFListSize = f1.Waveform.Count
        Me.WaveformList.Items.Clear()

        For i = 0 To WFListSize - 1            ' パフォーマンスリストの作成
            ' Matching compares the category column with the combo text exactly, so case and
            ' spelling must match the items added in dispWaveformList.
            If f1.Waveform(i)(2) = sender.text Or sender.text = "All" Then
                Call Me.WaveformList.Items.Add(MakeLVItem(i))
            ElseIf sender.text = "No Assign" Then

                Dim assignedReverbType As Boolean = False
                ' The scan covers every item, including "All" and "No Assign". A row whose
                ' category is literally "No Assign" is therefore caught by the first branch
                ' instead.
                For Each v In Me.CategorySelect.Items
                    If v = f1.Waveform(i)(2) Then
                        assignedReverbType = True
                        Exit For
                    End If
                Next

                If Not assignedReverbType Then
                    Call Me.WaveformList.Items.Add(MakeLVItem(i))
                End If
            End If
        Next
        Me.ActiveControl = Nothing
    End Sub
    ''' <summary>
    ''' Builds one list row from Waveform row i: number, name, category and subcategory. Column 0
    ''' must parse as an integer or Integer.Parse throws.
    ''' </summary>
    Private Function MakeLVItem(ByVal i As Integer) As ListViewItem
        Dim lvi As New ListViewItem
        Dim ColorIndex As Integer

        ' Pads the number to four digits, so "12" becomes "0012".
        ' WaveformList_ItemSelectionChanged later parses this text back.
        lvi.Text = (Integer.Parse(f1.Waveform(i)(0))).ToString("D4")
        lvi.SubItems.Add(f1.Waveform(i)(1))
        lvi.SubItems.Add(f1.Waveform(i)(2))
        lvi.SubItems.Add(f1.Waveform(i)(3))

        ' Without this, the item's own style would override the subitem colors set below.
        lvi.UseItemStyleForSubItems = False
        ' ColorIndex is fixed at 2, so every name shows cyan on the dark red-brown background.
        ColorIndex = 2

        lvi.SubItems(1).BackColor = Color.FromArgb(&HFF, &H50, &H40, &H40)
        Select Case ColorIndex
            Case 1
                lvi.SubItems(1).ForeColor = Color.LightGreen
            Case 2
                lvi.SubItems(1).ForeColor = Color.Cyan
            Case 3
                lvi.SubItems(1).ForeColor = Color.Cyan
            Case 4
                lvi.SubItems(1).ForeColor = Color.Yellow
            Case 5
                lvi.SubItems(1).ForeColor = Color.Yellow
            Case 6
                lvi.SubItems(1).ForeColor = Color.Orange
            Case 7
                lvi.SubItems(1).ForeColor = Color.Orange
            Case 8
                lvi.SubItems(1).ForeColor = Color.Orange
            Case Else
                lvi.SubItems(1).ForeColor = Color.Red

        End Select

        Return lvi

    End Function
    ''' <summary>
    ''' Filters rows on both the current category (j) and the chosen subcategory. "All" on either
    ''' side matches anything.
    ''' </summary>
    Private Sub SubCatSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i, WFListSize As Integer
        Dim j As String
        Dim v As Object

        i = sender.selectedIndex

        ' SelectedItem is an Object and is assigned to a String here. CategorySelect always holds
        ' a selection once filtering runs, because it is a DropDownList given an index in
        ' dispWaveformList.
        j = Me.CategorySelect.SelectedItem
        Dim CatStr As String = sender.text

        Me.SearchText.Text = ""

        WFListSize = f1.Waveform.Count
        Me.WaveformList.Items.Clear()

        For i = 0 To WFListSize - 1            ' パフォーマンスリストの追加
            If (f1.Waveform(i)(2) = j Or j = "All") And (f1.Waveform(i)(3) = CatStr Or CatStr = "All") Then
                Call Me.WaveformList.Items.Add(MakeLVItem(i))
            ElseIf CatStr = "No Assign" Then
                Dim assignedReverbType As Boolean = False
                For Each v In Me.SubCatSelect.Items
                    If v = f1.Waveform(i)(3) Then
                        assignedReverbType = True
                        Exit For
                    End If
                Next

                If Not assignedReverbType Then
                    If f1.Waveform(i)(2) = j Or j = "All" Then
                        Call Me.WaveformList.Items.Add(MakeLVItem(i))
                    End If
                End If
            End If
        Next
        Me.ActiveControl = Nothing

    End Sub

    ''' <summary>
    ''' This event fires on both selection and deselection, so the count check ignores pure
    ''' deselects.
    ''' </summary>
    Private Sub WaveformList_ItemSelectionChanged(ByVal sender As ListView, ByVal e As ListViewItemSelectionChangedEventArgs) Handles WaveformList.ItemSelectionChanged

        If sender.SelectedItems.Count >= 1 Then

            Me.SelectedNo.Text = sender.SelectedItems(0).Text

            Me.SelectedName.Text = sender.SelectedItems(0).SubItems(1).Text
            Me.SelectedCategory.Text = sender.SelectedItems(0).SubItems(2).Text
            Me.SelectedSubCategory.Text = sender.SelectedItems(0).SubItems(3).Text

            Dim paramSetRequest(16) As Byte

            ' Changed is set even when offline, so the owner can tell a pick was made whether or
            ' not anything was sent.
            Me.Changed = True                                  'パッチが変更になったかどうか

            If Online = 1 Then
                ' Splits the number into two 7-bit bytes, high then low. For example, 300 gives 2
                ' and 44, since 2 × 128 + 44 = 300. The array has 17 bytes, but a length of 2 is
                ' passed.
                paramSetRequest(0) = Int(Integer.Parse(Me.SelectedNo.Text) / 128)
                paramSetRequest(1) = Integer.Parse(Me.SelectedNo.Text) Mod 128

                If PartType = "Drum" Then
                    ' Drum address: 80 + PartNo, DrumKey - 24, 6. For example, part 0 with key 36
                    ' gives 80, 12, 6. PutSysParamMem gets the same address and data plus PartNo.
                    f1.PutSysParam(80 + PartNo, DrumKey - 24, 6, paramSetRequest, 2)
                    f1.PutSysParamMem(PartNo, 80 + PartNo, DrumKey - 24, 6, paramSetRequest, 2)
                Else
                    ' AWM address: 65, 16 × AWMEl + PartNo, 3. For example, element 2 on part 5
                    ' gives 65, 37, 3.
                    f1.PutSysParam(65, 16 * AWMEl + PartNo, 3, paramSetRequest, 2)
                    f1.PutSysParamMem(PartNo, 65, 16 * AWMEl + PartNo, 3, paramSetRequest, 2)
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Does a case-insensitive substring match on the number column or the name column. An empty
    ''' search string matches every row. It ignores the combo filters and leaves their displayed
    ''' values as they are.
    ''' </summary>
    Private Sub SearchBtn_Click(sender As Object, e As EventArgs) Handles SearchBtn.Click
        Dim i, WFListSize As Integer
        Dim SearchStr As String = Me.SearchText.Text

        WFListSize = f1.Waveform.Count       '表示するパッチの数
        Me.WaveformList.Items.Clear()

        For i = 0 To WFListSize - 1            ' パフォーマンスリストの作成
            If f1.Waveform(i)(0).indexof(SearchStr, StringComparison.OrdinalIgnoreCase) >= 0 Or
                f1.Waveform(i)(1).indexof(SearchStr, StringComparison.OrdinalIgnoreCase) >= 0 Then
                Call Me.WaveformList.Items.Add(MakeLVItem(i))
            End If
        Next
        Me.ActiveControl = Nothing

    End Sub

    Private Sub WaveformList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WaveformList.Click


    End Sub

    ''' <summary>
    ''' Marks Enter as handled so it goes no further. Search on Enter is triggered in
    ''' SearchText_KeyUp instead.
    ''' </summary>
    Private Sub WaveSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ControlChars.Cr Then

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' When Space is released on the form, it is handed to f1.SendSpacekeyToCubase rather than
    ''' handled here.
    ''' </summary>
    Private Sub WaveSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Space Then
            f1.SendSpacekeyToCubase()
        End If
    End Sub

    ''' <summary>
    ''' Clicking empty form space removes focus from every control, as the filter and search
    ''' handlers also do when they finish.
    ''' </summary>
    Private Sub WaveSearch_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        Me.ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Pressing Return in the search box runs the same search as the button.
    ''' </summary>
    Private Sub SearchText_KeyUp(sender As Object, e As KeyEventArgs) Handles SearchText.KeyUp
        If e.KeyCode = Keys.Return Then
            Me.SearchBtn.PerformClick()
        End If
    End Sub
End Class
