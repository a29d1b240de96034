''' <summary>
''' Draws a piano keyboard from picture boxes for notes 24 to 108, and turns mouse clicks and drags
''' on it into keyOn and keyOff events that carry a note number and a value taken from the pointer's
''' height. Each note in that range has two stacked boxes: a normal image, and a pressed image that
''' starts hidden. OnDisp and OffDisp record a note's state in Key and show or hide its pressed
''' image, while the mouse handlers only raise events and leave Key and the images alone. The
''' lastNote field links the handlers: a press sets it, a drag compares against it to send keyOff
''' for the old note before keyOn for the new one, and a release sends keyOff for it. All three
''' arrays are sized for notes 0 to 127, but only 24 to 108 hold boxes.
''' </summary>
Public Class Keyboard

    ''' <summary>
    ''' Horizontal span of one octave in pixels: seven white keys placed 16 pixels apart, 7 × 16 =
    ''' 112. Both the layout in the constructor and the hit zones in KeyPict_mouseMove use fixed
    ''' 16-pixel steps beside it, so changing this value alone would misalign them.
    ''' </summary>
    Private Const octaveWidth As Integer = 112
    ''' <summary>
    ''' Pressed state per note number 0 to 127, where the index is the note. It is cleared in the
    ''' constructor and written only by OnDisp and OffDisp.
    ''' </summary>
    Private _Key() As Boolean 'private shadow member
    ''' <summary>
    ''' Normal key images indexed by note. Only 24 to 108 are filled and the other slots stay
    ''' Nothing. The mouse handlers find a note from the sender's index here.
    ''' </summary>
    Private _keyPict() As PictureBox
    ''' <summary>
    ''' Pressed images with the same indexing. Each is added to Controls just before its normal box,
    ''' so it sits in front of that box and hides it while visible.
    ''' </summary>
    Private _keyPictOn() As PictureBox

    ''' <summary>
    ''' Note most recently sent in a keyOn from the mouse, or the key last released. It starts at 0,
    ''' which is outside the drawn range.
    ''' </summary>
    Private lastNote As Integer
    ''' <summary>
    ''' Returns the array itself, so callers see later OnDisp and OffDisp changes. Assigning a new
    ''' array here makes that array the one those methods write.
    ''' </summary>
    Public Property Key() As Boolean() 'public property
        Get
            Return _Key
        End Get
        Set(ByVal value As Boolean())
            _Key = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this array does not move or add controls. The boxes already on the keyboard stay,
    ''' and the mouse handlers would then look senders up in the new array, where a box that is
    ''' missing gives index -1.
    ''' </summary>
    Public Property keyPict() As PictureBox()
        Get
            Return _keyPict
        End Get
        Set(ByVal value As PictureBox())
            _keyPict = value
        End Set
    End Property

    ''' <summary>
    ''' OnDisp and OffDisp toggle boxes through this array, so a replacement changes which boxes
    ''' they show and hide, not the ones placed in the constructor.
    ''' </summary>
    Public Property keyPictOn() As PictureBox()
        Get
            Return _keyPictOn
        End Get
        Set(ByVal value As PictureBox())
            _keyPictOn = value
        End Set
    End Property
    ''' <summary>
    ''' Marks a note pressed and shows its pressed image, which covers the normal one. Notes 0 to 23
    ''' and 109 to 127 only update Key because they have no boxes, and a note outside 0 to 127
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Sub OnDisp(ByVal note As Integer)
        Key(note) = True
        ' Only 24 to 108 hold boxes; the other slots are Nothing and would throw if dereferenced.
        If (note >= 24 And note <= 108) Then
            keyPictOn(note).Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Mirror of OnDisp: it clears the note and hides its pressed image so the normal image shows
    ''' again, with the same range rules.
    ''' </summary>
    Sub OffDisp(ByVal note As Integer)
        Key(note) = False
        If (note >= 24 And note <= 108) Then
            keyPictOn(note).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds all boxes in two passes, black keys first and then white keys, and then hooks up the
    ''' mouse events. The pass order sets the stacking: in WinForms, controls added earlier are in
    ''' front, so black keys sit over the white keys they overlap.
    ''' </summary>
    Public Sub New()
        ' Slots 0 to 127, so any note in that range can be indexed even where no box exists.
        ReDim Key(127)
        ReDim keyPict(127)
        ReDim keyPictOn(127)
        ' 800 pixels is wide enough for the highest key: note 108 starts at x = 9 × 112 − 224 =
        ' 784.
        Me.Width = 800
        Me.Height = 100
        ' Black keys are the remainders 1, 3, 6, 8 and 10 of note mod 12. Each sits 10 pixels
        ' right of a white-key slot, which matches the 12-pixel hit zones such as 10 to 21 in
        ' KeyPict_mouseMove.
        For i As Integer = 24 To 108
            Select Case i Mod 12
                Case 1
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.blackkeyOn
                    keyPictOn(i).Top = 0
                    ' Int(i / 12) is the octave, and subtracting 224 (two octaves) puts octave 2
                    ' at x = 0. For note 25: 2 × 112 + 10 − 224 = 10.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 10 - 224
                    ' Stays hidden until OnDisp shows it.
                    keyPictOn(i).Visible = False
                    ' Added before the normal box so that it is in front of it.
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.blackkey
                    keyPict(i).Top = 0
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 10 - 224
                    Me.Controls.Add(keyPict(i))

                Case 3
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.blackkeyOn
                    keyPictOn(i).Top = 0
                    ' One white slot further along: note 27 gives 2 × 112 + 16 + 10 − 224 = 26,
                    ' the start of the 26 to 37 zone.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 + 10 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.blackkey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 + 10 - 224
                    Me.Controls.Add(keyPict(i))
                Case 6
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.blackkeyOn
                    keyPictOn(i).Top = 0
                    ' Skips a slot across the gap between the two black-key groups: note 30 gives
                    ' 48 + 10 = 58, which matches the 58 to 69 zone in KeyPict_mouseMove.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 3 + 10 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.blackkey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 3 + 10 - 224
                    Me.Controls.Add(keyPict(i))

                Case 8
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.blackkeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 4 + 10 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.blackkey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 4 + 10 - 224
                    Me.Controls.Add(keyPict(i))
                Case 10
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.blackkeyOn
                    keyPictOn(i).Top = 0
                    ' The last black key of the octave is at 16 × 5 + 10 = 90, zone 90 to 101.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 5 + 10 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.blackkey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 5 + 10 - 224
                    Me.Controls.Add(keyPict(i))
            End Select
        Next i
        ' White keys use the seven remaining remainders at 16-pixel steps from the octave start.
        ' They are added after all black keys, so they lie behind them.
        For i As Integer = 24 To 108
            Select Case i Mod 12
                Case 0
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whiteKeyOn
                    keyPictOn(i).Top = 0
                    ' Note 24 lands at 2 × 112 − 224 = 0, the left edge of the keyboard.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whiteKey
                    keyPict(i).Left = Int(i / 12) * octaveWidth - 224
                    Me.Controls.Add(keyPict(i))
                Case 2
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whiteKeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whiteKey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 - 224
                    Me.Controls.Add(keyPict(i))
                Case 4
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whiteKeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 2 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whiteKey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 2 - 224
                    Me.Controls.Add(keyPict(i))
                Case 5
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whiteKeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 3 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whiteKey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 3 - 224
                    Me.Controls.Add(keyPict(i))
                Case 7
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    ' VB names are not case-sensitive, so whitekeyOn and whiteKeyOn refer to the
                    ' same resource.
                    keyPictOn(i).Image = My.Resources.whitekeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 4 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whitekey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 4 - 224
                    Me.Controls.Add(keyPict(i))
                Case 9
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whitekeyOn
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 5 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whitekey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 5 - 224
                    Me.Controls.Add(keyPict(i))
                Case 11
                    keyPictOn(i) = New PictureBox()
                    keyPictOn(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPictOn(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPictOn(i).Top = 0
                    keyPictOn(i).Image = My.Resources.whitekeyOn
                    keyPictOn(i).Top = 0
                    ' Remainder 11 is the seventh white slot, at 96, which ends the octave at 112.
                    keyPictOn(i).Left = Int(i / 12) * octaveWidth + 16 * 6 - 224
                    keyPictOn(i).Visible = False
                    Me.Controls.Add(keyPictOn(i))
                    keyPict(i) = New PictureBox()
                    keyPict(i).Margin = System.Windows.Forms.Padding.Empty
                    keyPict(i).Padding = System.Windows.Forms.Padding.Empty
                    keyPict(i).SizeMode = PictureBoxSizeMode.AutoSize
                    keyPict(i).Top = 0
                    keyPict(i).Image = My.Resources.whitekey
                    keyPict(i).Left = Int(i / 12) * octaveWidth + 16 * 6 - 224
                    Me.Controls.Add(keyPict(i))
            End Select
        Next i
        ' Clears every note's state, and wires handlers only for 24 to 108, the slots that hold
        ' boxes.
        For i As Integer = 0 To 127
            Key(i) = False
            If i > 23 And i < 109 Then
                AddHandler keyPict(i).MouseDown, AddressOf KeyPict_mouseDown
                AddHandler keyPict(i).MouseUp, AddressOf KeyPict_mouseUp
                ' Drag tracking is attached to normal boxes only; pressed boxes get down and up
                ' handlers but no move handler.
                AddHandler keyPict(i).MouseMove, AddressOf KeyPict_mouseMove
                AddHandler keyPictOn(i).MouseDown, AddressOf KeyPictOn_mouseDown
                AddHandler keyPictOn(i).MouseUp, AddressOf KeyPictOn_mouseUp
            End If
        Next i

        '動作テスト用
        TB1 = New TextBox
        TB1.Top = 80
        TB1.Left = 0
        TB1.Width = 150

    End Sub

    ''' <summary>
    ''' Both events pass a keyOnOffEventargs built from a note and a second value: the
    ''' pointer-derived value for keyOn, and 0 for keyOff.
    ''' </summary>
    Public Event keyOn(ByVal sender As Object, ByVal e As EventArgs)
    Public Event keyOff(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Starts a note when a normal key is pressed. The sender's index in keyPict is the note, and
    ''' it becomes lastNote so that a later drag or release can end it.
    ''' </summary>
    Private Sub KeyPict_mouseDown(sender As Object, e As EventArgs)
        lastNote = Array.IndexOf(keyPict, sender)
        ' Y is taken relative to the keyboard. The boxes have Top = 0, so it equals the height
        ' within the key.
        Dim yPos As Integer = Me.PointToClient(MousePosition).Y
        ' The value grows with depth into the key: y = 20 gives Int(20 × 127 / 40) = 63, and any y
        ' of 40 or more is capped at 127.
        Dim args As New keyOnOffEventargs(lastNote, Math.Min(127, Int(((yPos * 127 / 40)))))

        RaiseEvent keyOn(Me, args)

    End Sub

    ''' <summary>
    ''' Same as KeyPict_mouseDown, for a press on a visible pressed image, whose note is found in
    ''' keyPictOn.
    ''' </summary>
    Private Sub KeyPictOn_mouseDown(sender As Object, e As EventArgs)
        lastNote = Array.IndexOf(keyPictOn, sender)
        Dim yPos As Integer = Me.PointToClient(MousePosition).Y
        Dim args As New keyOnOffEventargs(lastNote, Math.Min(127, Int(((yPos * 127 / 40)))))

        RaiseEvent keyOn(Me, args)

    End Sub

    ''' <summary>
    ''' Ends the sounding note on release. WinForms sends MouseUp to the box that received the
    ''' press, so i is the key first pressed, while lastNote may be a key reached by dragging.
    ''' </summary>
    Private Sub KeyPict_mouseUp(sender As Object, e As EventArgs)
        Dim i As Integer = Array.IndexOf(keyPict, sender)
        TB1.Text = "Up " + i.ToString
        ' Built before lastNote changes, so keyOff names the note last sent in keyOn rather than
        ' the sender's note.
        Dim args As New keyOnOffEventargs(lastNote, 0)
        lastNote = i
        RaiseEvent keyOff(Me, args)

    End Sub

    ''' <summary>
    ''' Same as KeyPict_mouseUp, for a press that began on a pressed image.
    ''' </summary>
    Private Sub KeyPictOn_mouseUp(sender As Object, e As EventArgs)
        Dim i As Integer = Array.IndexOf(keyPictOn, sender)
        TB1.Text = "Up " + i.ToString
        Dim args As New keyOnOffEventargs(lastNote, 0)
        lastNote = i
        RaiseEvent keyOff(Me, args)

    End Sub

    Private Sub KeyPict_mouseEnter(sender As Object, e As EventArgs)
    End Sub
    Private Sub KeyPict_mouseLeave(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Lets a held left button slide across keys. The event keeps arriving at the box first
    ''' pressed, so the note is computed from the pointer position instead of from the sender.
    ''' </summary>
    Private Sub KeyPict_mouseMove(sender As Object, e As EventArgs)
        Dim note As Integer
        ' Moves without the left button held do nothing.
        If (Control.MouseButtons And MouseButtons.Left) = MouseButtons.Left Then
            ' Used only in the text written to TB1 below.
            Dim i As Integer = Array.IndexOf(keyPict, sender) 'sender, PictureBox
            Dim xPos As Integer = Me.PointToClient(MousePosition).X
            Dim yPos As Integer = Me.PointToClient(MousePosition).Y
            ' Above y = 48 the black keys cover parts of the white ones, so the octave is split
            ' into twelve zones. Below that line only white keys reach, and seven 16-pixel zones
            ' are used.
            If yPos < 48 Then

                ' Offset within the octave. Black zones are 12 pixels wide and the white slivers
                ' between them 4 to 10. For xPos 60: offset 60, octave 0, note 6, which becomes 30
                ' after the shift below. A negative xPos gives a negative Mod that matches no
                ' case, so note stays 0 and becomes 24.
                Select Case (xPos Mod octaveWidth)
                    Case 0 To 9
                        note = Int(xPos / octaveWidth) * 12 + 0
                    Case 10 To 21
                        note = Int(xPos / octaveWidth) * 12 + 1
                    Case 22 To 25
                        note = Int(xPos / octaveWidth) * 12 + 2
                    Case 26 To 37
                        note = Int(xPos / octaveWidth) * 12 + 3
                    Case 38 To 47
                        note = Int(xPos / octaveWidth) * 12 + 4
                    Case 48 To 57
                        note = Int(xPos / octaveWidth) * 12 + 5
                    Case 58 To 69
                        note = Int(xPos / octaveWidth) * 12 + 6
                    Case 70 To 73
                        note = Int(xPos / octaveWidth) * 12 + 7
                    Case 74 To 85
                        note = Int(xPos / octaveWidth) * 12 + 8
                    Case 86 To 89
                        note = Int(xPos / octaveWidth) * 12 + 9
                    Case 90 To 101
                        note = Int(xPos / octaveWidth) * 12 + 10
                    Case 102 To 111
                        note = Int(xPos / octaveWidth) * 12 + 11
                End Select
            Else
                ' Each white key owns 16 pixels. xPos 200 gives offset 88 and octave 1, so the
                ' note is 12 + 9 = 21, which becomes 45 after the shift.
                Select Case (xPos Mod octaveWidth)
                    Case 0 To 0 + 15
                        note = Int(xPos / octaveWidth) * 12 + 0
                    Case 16 To 31
                        note = Int(xPos / octaveWidth) * 12 + 2
                    Case 32 To 32 + 15
                        note = Int(xPos / octaveWidth) * 12 + 4
                    Case 48 To 63
                        note = Int(xPos / octaveWidth) * 12 + 5
                    Case 64 To 64 + 15
                        note = Int(xPos / octaveWidth) * 12 + 7
                    Case 80 To 95
                        note = Int(xPos / octaveWidth) * 12 + 9
                    Case 96 To 96 + 15
                        note = Int(xPos / octaveWidth) * 12 + 11

                End Select
            End If
            ' Panel x = 0 is note 24. For example, xPos 130 gives octave 1 and offset 18, so the
            ' note is 37 in the upper band and 38 below it. Past the right edge it stays at the last
            ' key, 108.
            note = note + 24
            If note > 108 Then note = 108
            TB1.Text = i.ToString + " " + note.ToString
            ' Only a change of key raises events, so small moves within one key do not retrigger
            ' it.
            If note <> lastNote Then
                ' The old note is released before the new one starts.
                Dim argsOff As New keyOnOffEventargs(lastNote, 0)
                RaiseEvent keyOff(Me, argsOff)
                ' Drag velocity scales over 48 pixels, not the 40 used on click. y = 24 gives 63,
                ' and the value is kept within 0 to 127, also above the top edge.
                Dim argsOn As New keyOnOffEventargs(note, Math.Max(0, Math.Min(127, Int(((yPos * 127 / 48))))))
                RaiseEvent keyOn(Me, argsOn)
                ' This becomes the note that the next move or release ends.
                lastNote = note
            End If

        End If

    End Sub

End Class
