' Runs a part editor window that copies its part number, part type, receive lengths and online
' state from the owning Form1, then lets the user switch parts and tabs and play an on-screen
' keyboard. Form2_Load and the part combo handler both choose which MIDI channels get notes, clear
' every per-tab Init flag, pick a tab and call DispSelectedPage. DispSelectedPage fills a tab only
' the first time it is shown after the flags were cleared, and saves the tab index back in
' f1.lastTab. Keyboard events light keys and, when online, send note messages to f1.pMIDI1Out on
' each flagged channel.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The owner is used directly when it is named "Form1"; otherwise the owner's owner is cast
        ' to Form1.
        If (Me.Owner.Name = "Form1") Then
            f1 = CType(Me.Owner, Form1)
        Else
            f1 = CType(Me.Owner.Owner, Form1)
        End If
        PartNo = f1.PartNo
        ' PartNo -1 means the common part, which sends notes on channels 0 to 7. Any other part
        ' sends on its own channel only, so PartNo 2 flags only index 2.
        If (PartNo = -1) Then
            For i = 0 To 7
                shouldNoteOnOff(i) = True
            Next
            For i = 8 To 15
                shouldNoteOnOff(i) = False
            Next
        Else
            For i = 0 To 15
                If (i = PartNo) Then
                    shouldNoteOnOff(i) = True
                Else
                    shouldNoteOnOff(i) = False
                End If
            Next
        End If
        RecvLenC = f1.RecvLenC
        ProductId = f1.ProductId
        ' The common part takes no part receive length, so RecvLenP is set to 0 instead of
        ' indexing f1.RecvLenP with -1.
        If PartNo = -1 Then
            RecvLenP = 0
        Else
            RecvLenP = f1.RecvLenP(PartNo)
        End If
        PartType = f1.PartType
        Online = f1.Online

        ' Item "0" stands for the common part, and each part switched on in f1.PartSw is listed as
        ' its index plus one. This keeps item text equal to PartNo + 1, so PartNo -1 selects "0"
        ' and PartNo 4 selects "5".
        CBPartNo.Items.Add("0")
        For i = 0 To 15
            If (f1.PartSw(i)) Then
                CBPartNo.Items.Add((i + 1).ToString)
            End If
        Next
        CBPartNo.DropDownStyle = ComboBoxStyle.DropDownList
        CBPartNo.SelectedItem = (PartNo + 1).ToString
        If PartNo = -1 Then
            TBPartName.Text = "Common"
        Else
            TBPartName.Text = f1.pname(PartNo).Text
        End If
        ' Clearing every Init flag makes each tab redraw from the current part the first time it
        ' is shown.
        InitGeneral = False
        InitControlAssign = False
        InitIns = False
        InitRev = False
        InitMfx = False
        InitDrumEdit = False
        InitPartLFO = False
        InitAWMEdit = False
        InitFMEdit = False
        InitArpeggio = False
        ' If the last tab was one of the three edit tabs, the edit tab for this part's type is
        ' shown: index 6 for AWM, 7 for Drum and 8 for FM. Any other part type keeps the last tab.
        Select Case PageTabs.TabPages(f1.lastTab).Text
            Case "AWMEdit", "DrumEdit", "FMEdit"
                Select Case PartType
                    Case "AWM"
                        PageTabs.SelectedIndex = 6
                    Case "Drum"
                        PageTabs.SelectedIndex = 7
                    Case "FM"
                        PageTabs.SelectedIndex = 8
                    Case Else
                        PageTabs.SelectedIndex = f1.lastTab
                End Select
            Case Else
                PageTabs.SelectedIndex = f1.lastTab
        End Select
        ' The handlers are attached only after the combo and tab selections are set, so those
        ' settings raise no events during load. DispSelectedPage is then called once, directly.
        AddHandler CBPartNo.SelectedIndexChanged, AddressOf CBPartNo_SelectedIndexChanged
        AddHandler PageTabs.SelectedIndexChanged, AddressOf PageTabs_SelectedIndexChanged

        ' A new Keyboard control is placed in the panel, and its keyOn and keyOff events are
        ' routed to the handlers below.
        kbd = New Keyboard
        KeyboardPanel.Width = 800
        KeyboardPanel.Controls.Add(kbd)
        AddHandler kbd.keyOn, AddressOf Me.kbd_keyOn
        AddHandler kbd.keyOff, AddressOf Me.kbd_keyOff

        DispSelectedPage()
        Me.ActiveControl = Nothing
    End Sub

    Private Sub CBPartNo_SelectedIndexChanged(sender As ComboBox, e As EventArgs)
        Dim n As Integer
        Dim lastTab As Integer

        lastTab = PageTabs.SelectedIndex
        ' The item text is the part number plus one, so subtracting 1 gives PartNo. For example,
        ' "0" gives -1, the common part.
        n = Integer.Parse(CStr(sender.SelectedItem)) - 1
        PartNo = n
        If n = -1 Then
            RecvLenP = 0
            TBPartName.Text = "Common"
            PartType = "Common"
            For i = 0 To 7
                shouldNoteOnOff(i) = True
            Next
            For i = 8 To 15
                shouldNoteOnOff(i) = False
            Next
        Else
            RecvLenP = f1.RecvLenP(PartNo)
            TBPartName.Text = f1.pname(PartNo).Text
            PartType = f1.ptype(PartNo).Text
            For i = 0 To 15
                If (i = PartNo) Then
                    shouldNoteOnOff(i) = True
                Else
                    shouldNoteOnOff(i) = False
                End If
            Next
        End If
        InitGeneral = False
        InitControlAssign = False
        InitIns = False
        InitRev = False
        InitMfx = False
        InitDrumEdit = False
        InitPartLFO = False
        InitAWMEdit = False
        InitFMEdit = False
        InitArpeggio = False
        ' lastTab was read before the part changed, so leaving an edit tab moves the view to the
        ' edit tab that matches the new part type.
        Select Case PageTabs.TabPages(lastTab).Text
            Case "AWMEdit", "DrumEdit", "FMEdit"
                Select Case PartType
                    Case "AWM"
                        PageTabs.SelectedIndex = 6
                    Case "Drum"
                        PageTabs.SelectedIndex = 7
                    Case "FM"
                        PageTabs.SelectedIndex = 8
                    Case Else
                        PageTabs.SelectedIndex = lastTab
                End Select
            Case Else
                PageTabs.SelectedIndex = lastTab
        End Select
        DispSelectedPage()
    End Sub

    Private Sub kbd_keyOn(sender As Object, e As keyOnOffEventargs)
        ' For a drum part, the previously lit key is turned off first, so only the latest drum key
        ' stays lit.
        If PartType = "Drum" Then
            kbd.OffDisp(lastDrumKey)
        End If
        kbd.OnDisp(e.Note)
        lastDrumKey = e.Note
        ' Notes are sent only when Online is nonzero. The status byte &H90 + i is a note-on for
        ' channel i, so PartNo 3 sends &H93, and the common part sends &H90 to &H97.
        If Online <> 0 Then
            'send MIDI note on
            Dim m(2) As Byte
            m(0) = &H90
            m(1) = e.Note
            m(2) = e.Velocity
            For i = 0 To 15
                If shouldNoteOnOff(i) Then
                    m(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, m, 3)
                End If
            Next
            ' Only when online does a drum key press also show that key's drum settings.
            If PartType = "Drum" Then
                DispDrumKey(e.Note)
            End If
        End If
    End Sub

    Private Sub kbd_keyOff(sender As Object, e As keyOnOffEventargs)
        ' Drum keys stay lit after release and are turned off only when the next drum key is
        ' pressed or the page changes.
        If PartType <> "Drum" Then
            kbd.OffDisp(e.Note)
        End If
        If Online <> 0 Then
            'send MIDI note off
            Dim m(2) As Byte
            m(0) = &H90
            m(1) = e.Note
            ' A note-on with velocity 0 acts as a note-off, sent on the same flagged channels as
            ' the note-on.
            m(2) = 0
            For i = 0 To 15
                If shouldNoteOnOff(i) Then
                    m(0) = &H90 + i
                    Form1.MIDIOut_PutMIDIMessage(f1.pMIDI1Out, m, 3)
                End If
            Next
        End If
    End Sub

    Private Sub Form2_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' A released space key is passed on to f1 instead of being handled by this form.
        If e.KeyCode = Keys.Space Then
            f1.SendSpacekeyToCubase()
        End If
    End Sub

    Private Sub Form2_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Clicking the form background clears focus, so no control keeps keyboard input.
        Me.ActiveControl = Nothing
    End Sub

    Private Sub PageTabs_SelectedIndexChanged(sender As TabControl, e As EventArgs)
        DispSelectedPage()
    End Sub

    Private Sub DispSelectedPage()
        ' Saving the tab in f1.lastTab lets the next opening of this window return to the same
        ' tab.
        f1.lastTab = PageTabs.SelectedIndex
        ' The key lit for the drum part before is turned off, so at most one key stays lit.
        kbd.OffDisp(lastDrumKey)
        ' On every page change a drum part resets its lit key to 38. DrumEdit shows that key when
        ' it is first displayed.
        If PartType = "Drum" Then
            lastDrumKey = 38
            kbd.OnDisp(lastDrumKey)
        End If
        Select Case PageTabs.TabPages(PageTabs.SelectedIndex).Text
            Case "General"
                If InitGeneral = False Then
                    DispGeneral()
                    InitGeneral = True
                End If
            Case "ControlAssign"
                If InitControlAssign = False Then
                    DispControlAssign()
                    InitControlAssign = True
                End If
            Case "InsEffect"
                If InitIns = False Then
                    DispInsInfo()
                    DispInsA()
                    DispInsB()
                    InitIns = True
                End If
                ' Showing InsEffect clears the ControlAssign and PartLFO flags, so those tabs
                ' redraw on their next visit. Rev Var and MasterEffect clear ControlAssign the
                ' same way.
                InitControlAssign = False
                InitPartLFO = False
            Case "Rev Var"
                If InitRev = False Then
                    DispRev()
                    DispVar()
                    InitRev = True
                End If
                InitControlAssign = False
            Case "MasterEffect"
                If InitMfx = False Then
                    DispMfx()
                    DispMEQ()
                    InitMfx = True
                End If
                InitControlAssign = False
            Case "PartLFO"
                ' Every part type gets DispPartLFO, and only an FM part also gets DispFMLFO2.
                If (PartType = "AWM") Then
                    If InitPartLFO = False Then
                        DispPartLFO()
                        InitPartLFO = True
                    End If
                ElseIf (PartType = "FM") Then
                    If InitPartLFO = False Then
                        DispPartLFO()
                        DispFMLFO2()
                        InitPartLFO = True
                    End If
                Else
                    If InitPartLFO = False Then
                        DispPartLFO()
                        InitPartLFO = True
                    End If
                End If
            Case "AWMEdit"
                If InitAWMEdit = False Then
                    DispAWMAll()
                    DispAWMEdit()
                    InitAWMEdit = True
                End If
            Case "DrumEdit"
                If InitDrumEdit = False Then
                    ' DrumEdit displays lastDrumKey, which is 38 for a drum part when the page is
                    ' entered.
                    DispDrumKey(lastDrumKey)
                    InitDrumEdit = True
                End If
            Case "FMEdit"
                If InitFMEdit = False Then
                    DispFMAll()
                    DispFMEdit()
                    InitFMEdit = True
                End If
            Case "Arpeggio"
                If InitArpeggio = False Then
                    DispArpeggio()
                    InitArpeggio = True
                End If
        End Select
    End Sub

End Class
