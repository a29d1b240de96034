' Drives a sixteen-part synthesizer editor window. It opens an input and an output of the same
' name through native MIDI calls, requests system-exclusive bulk dumps, keeps them as raw byte
' arrays copied to files in the user's application-data folder, and fills a table of per-part
' controls from them. Most control edits go out as SysEx writes and are also patched into the
' cached dump at offsets found by ByteSearch, so later redisplays and part saves see them. A 50 ms
' timer polls the input for notes, and the timer is stopped around every wait for a reply. Online,
' Silent, PartNo and the dump arrays are the state these paths share.
Imports System.IO
Imports System.ComponentModel
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading

Public Class Form1
    ''' <summary>
    ''' Main window handle of the first process found at load whose window title contains a fixed
    ''' application name. It is captured once and never refreshed, so a window opened later is not
    ''' reached.
    ''' </summary>
    Private hdl As IntPtr
    ''' <summary>
    ''' Set in Form1_Load when such a window exists; the space-key forwarder sends nothing while it
    ''' is False.
    ''' </summary>
    Public IsCubaseRunning As Boolean

    Public Const MIDIIO_BUFSIZE = 1024

    Public Const MIDIIO_SYSXNUM = 4
    ''' <summary>
    ''' Length limit passed to MIDIIn_GetMIDIMessage by the poll timer; the dump and parameter
    ''' readers pass 512 instead.
    ''' </summary>
    Public Const MIDIIO_SYSXBUF = 256

    Public Const MIDIIO_NONE = ""
    Public Const MIDIIO_DEFAULT = "default"
    Public Const MIDIIO_MIDIMAPPER = "MIDI Mapper"


    ''' <summary>
    ''' Win32 SendMessage, used to deliver a key-down message synchronously to the window held in
    ''' hdl.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "User32.dll" (hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As Integer) As Integer

    ''' <summary>
    ''' Output side of the native MIDI library. A port is an Integer handle: BtnOpen_Click treats 0
    ''' from MIDIOut_Open as failure, and the senders treat 0 from MIDIOut_PutMIDIMessage as a send
    ''' error.
    ''' </summary>
    Public Declare Function MIDIOut_GetDeviceNum Lib "MIDIIO.dll" () As Integer
    Public Declare Function MIDIOut_GetDeviceName Lib "MIDIIO.dll" Alias "MIDIOut_GetDeviceNameA" (lID As Integer, ByRef pszDeviceName As String, lLen As Integer) As Integer
    Public Declare Function MIDIOut_Open Lib "MIDIIO.dll" Alias "MIDIOut_OpenA" (<MarshalAs(UnmanagedType.LPStr)> pszDeviceName As String) As Integer
    Public Declare Function MIDIOut_Close Lib "MIDIIO.dll" (pMIDIOut As Integer) As Integer
    Public Declare Function MIDIOut_Reopen Lib "MIDIIO.dll" Alias "MIDIOut_ReopenA" (pMIDIOut As Integer, ByRef pszDeviceName As String) As Integer
    Public Declare Function MIDIOut_Reset Lib "MIDIIO.dll" (pMIDIOut As Integer) As Integer
    Public Declare Function MIDIOut_PutMIDIMessage Lib "MIDIIO.dll" (pMIDIOut As Integer, pMIDIMessage As Byte(), lLen As Integer) As Integer
    Public Declare Function MIDIOut_PutByte Lib "MIDIIO.dll" (pMIDIOut As Integer, bByte As Byte) As Integer
    Public Declare Function MIDIOut_PutBytes Lib "MIDIIO.dll" (pMIDIOut As Integer, ByRef pData As Byte(), lLen As Integer) As Integer
    Public Declare Function MIDIOut_GetThisDeviceName Lib "MIDIIO.dll" Alias "MIDIOut_GetThisDeviceNameA" (pMIDIOut As Integer, ByRef pszDeviceName As String, lLen As Integer) As Integer

    ''' <summary>
    ''' Input side. The reading loops treat the return of MIDIIn_GetMIDIMessage as the length of one
    ''' message copied into the array, with 0 meaning nothing is waiting. Form1_Load reads back as
    ''' many characters from the MIDIIn_GetDeviceName builder as the call returns.
    ''' </summary>
    Public Declare Function MIDIIn_GetDeviceNum Lib "MIDIIO.dll" () As Integer
    Public Declare Function MIDIIn_GetDeviceName Lib "MIDIIO.dll" Alias "MIDIIn_GetDeviceNameA" (lID As Integer, pszDeviceName As StringBuilder, lLen As Integer) As Integer
    Public Declare Function MIDIIn_Open Lib "MIDIIO.dll" Alias "MIDIIn_OpenA" (<MarshalAs(UnmanagedType.LPStr)> pDeviceName As String) As Integer
    Public Declare Function MIDIIn_Close Lib "MIDIIO.dll" (pMIDIIn As Integer) As Integer
    Public Declare Function MIDIIn_Reopen Lib "MIDIIO.dll" Alias "MIDIIn_ReopenA" (pMIDIIn As Integer, ByRef pszDeviceName As String) As Integer
    Public Declare Function MIDIIn_Reset Lib "MIDIIO.dll" (pMIDIIn As Integer) As Integer
    Public Declare Function MIDIIn_GetMIDIMessage Lib "MIDIIO.dll" (pMIDIIn As Integer, pMIDIMessage As Byte(), lLen As Integer) As Integer
    Public Declare Function MIDIIn_GetByte Lib "MIDIIO.dll" (pMIDIIn As Integer, ByRef pByte As Byte) As Integer
    Public Declare Function MIDIIn_GetBytes Lib "MIDIIO.dll" (pMIDIIn As Integer, pData As Byte(), lLen As Integer) As Integer
    Public Declare Function MIDIIn_GetThisDeviceName Lib "MIDIIO.dll" Alias "MIDIIn_GetThisDeviceNameA" (pMIDIIn As Integer, ByRef pszDeviceName As String, lLen As Integer) As Integer

    ''' <summary>
    ''' Device byte written into every request and into the header pattern used to search the dumps.
    ''' BtnOpen_Click sets it to 2 or 7 from the port name, and readPerformanceList picks its CSV
    ''' file by it.
    ''' </summary>
    Public ProductId As Byte

    ''' <summary>
    ''' Handles from MIDIOut_Open and MIDIIn_Open, valid while Online is nonzero.
    ''' </summary>
    Public pMIDI1Out, pMIDI1In As Integer
    Public szMIDI1InName, szMIDI1OutName As String

    ''' <summary>
    ''' Raw common-block dump as received, a run of complete SysEx messages; only the first RecvLenC
    ''' bytes count. The array is kept at 10001 bytes so that edits and later dumps fit.
    ''' </summary>
    Public DumpC(10000) As Byte
    ''' <summary>
    ''' One raw dump per part, indexed 0–15. Each inner array is created at 10001 bytes in
    ''' Form1_Load and restored to that size after a file read.
    ''' </summary>
    Public DumpP(15)() As Byte

    ''' <summary>
    ''' Count of valid bytes in DumpC. ByteSearch gets it as its limit, so 0 makes every common
    ''' lookup fail.
    ''' </summary>
    Public RecvLenC As Integer
    ''' <summary>
    ''' Valid byte counts for each DumpP entry; 0 marks a part that is empty or not yet read.
    ''' </summary>
    Public RecvLenP(15) As Integer
    ''' <summary>
    ''' Sum of the part lengths received by the last ProgressDialog_DoWork run.
    ''' </summary>
    Public RecvLenT As Integer

    ''' <summary>
    ''' Selection state read by the modal dialogs. Handlers set these before ShowDialog, and -1 in
    ''' PartNo stands for the common block.
    ''' </summary>
    Public PartNo As Integer
    Public PartName, PartType, PCategory, PSubCategory As String

    ''' <summary>
    ''' Connection state: 0 means no ports are open, 1 is a recognized device with full SysEx
    ''' exchange, 2 is another device that gets note messages only.
    ''' </summary>
    Public Online As Integer
    ''' <summary>
    ''' While True, the value-changed handlers that test it return at once. This keeps the act of
    ''' filling controls from a dump from sending the same values back to the device.
    ''' </summary>
    Public Silent As Boolean

    Public lastTab As Integer

    ''' <summary>
    ''' Per-part row controls. The index equals the part number and the table row, and the shared
    ''' handlers find the part with Array.IndexOf on the matching array.
    ''' </summary>
    Private pno(15) As Label
    Private psolo(15) As Label
    Public pname(15) As Button
    Private cat(15) As Label
    Private subcat(15) As Label
    Public ptype(15) As Label
    Private arpSw(15) As CheckBox
    Private arpOnlySw(15) As CheckBox
    Private arpHold(15) As ComboBox
    Private low(15) As CustomKnob
    Private midd(15) As CustomKnob
    Private hi(15) As CustomKnob
    Private var(15) As CustomKnob
    Private rev(15) As CustomKnob
    Private pedit(15) As Button
    Private psave(15) As Button
    Private pload(15) As Button
    Public csvRecords As New ArrayList
    ''' <summary>
    ''' Each list holds one String() per CSV row. DispPerformance reads EffectParam columns as
    ''' follows: 0 type category, 1 type, 8 row kind ("Type" or "Param"), 9 parameter index, 10
    ''' parameter name, 11 type name.
    ''' </summary>
    Public EffectParam As New ArrayList
    Public Waveform As New ArrayList
    Public ArpList As New ArrayList
    Private kbd As Keyboard
    ''' <summary>
    ''' Parts that receive notes from the keyboard control. The number label toggles them, and
    ''' DispPerformance sets them for each active part.
    ''' </summary>
    Private shouldNoteOnOff(15) As Boolean
    ''' <summary>
    ''' Entries 0–15 say whether a part passes the solo filter, and entry 16 is True while a solo is
    ''' in effect. With no solo, all sixteen pass.
    ''' </summary>
    Private solo(16) As Boolean
    Private myTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Drains all pending input on each tick and mirrors note-on messages onto the keyboard
    ''' display. Active sensing, clock and every other message are dropped.
    ''' </summary>
    Private Sub myTimer_Tick(sender As Object, e As EventArgs)
        Dim b(512) As Byte
        Dim len As Integer
        Dim note As Integer
        Dim velo As Integer

        ' No port is open, so there is nothing to read.
        If Online = 0 Then
            Exit Sub
        End If

        ' The timer stays stopped while the queue is drained and is re-armed afterwards, so the
        ' next poll starts 50 ms after this one finishes.
        myTimer.Stop()

        Do
            len = MIDIIn_GetMIDIMessage(pMIDI1In, b, MIDIIO_SYSXBUF)
            If len = 0 Then
                Exit Do
            End If
            Select Case b(0)
                Case &HFE
                Case &HF8
                ' Note-on on any of the sixteen channels. By MIDI convention velocity 0 means
                ' release, so that case clears the key instead.
                Case &H90 To &H9F
                    note = b(1)
                    velo = b(2)
                    If velo > 0 Then
                        kbd.OnDisp(note)
                    Else
                        kbd.OffDisp(note)
                    End If
                Case Else
            End Select
        Loop

        myTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' True for each part whose dump block exists and has a nonzero byte at offset 22, as decided
    ''' in DispPerformance.
    ''' </summary>
    Public PartSw(15) As Boolean

    ''' <summary>
    ''' Insertion A and B settings per part, read from the part's &amp;H31 &amp;H20+i and &amp;H31
    ''' &amp;H30+i blocks. The name arrays are filled from EffectParam, with 24 parameter slots
    ''' each.
    ''' </summary>
    Public InsATypeCat(15) As Integer
    Public InsAType(15) As Integer
    Public InsATypeName(15) As String
    Public InsAParamName(15)() As String

    Public InsBTypeCat(15) As Integer
    Public InsBType(15) As Integer
    Public InsBTypeName(15) As String
    Public InsBParamName(15)() As String

    ''' <summary>
    ''' Common-block effect types and names. DispPerformance fills them from the &amp;H30 &amp;H41
    ''' to &amp;H46 blocks of DumpC, using the same EffectParam lookup as the part insertions.
    ''' </summary>
    Public ADInsATypeCat As Integer
    Public ADInsAType As Integer
    Public ADInsATypeName As String
    Public ADInsAParamName(23) As String

    Public ADInsBTypeCat As Integer
    Public ADInsBType As Integer
    Public ADInsBTypeName As String
    Public ADInsBParamName(23) As String

    Public RevTypeCat As Integer
    Public RevType As Integer
    Public RevTypeName As String
    Public RevParamName(23) As String

    Public VarTypeCat As Integer
    Public VarType As Integer
    Public VarTypeName As String
    Public VarParamName(23) As String

    Public MfxTypeCat As Integer
    Public MfxType As Integer
    Public MfxTypeName As String
    Public MfxParamName(23) As String

    ''' <summary>
    ''' Prepares the window before any port is open. It finds the external window, creates the
    ''' settings folder, lists input ports, resets the buffers and solo flags, builds sixteen rows
    ''' of controls, reads three CSV lists and starts the poll timer. The performance list is not
    ''' read here, because its file depends on ProductId, which BtnOpen_Click settles.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim PortName As StringBuilder
        Dim Portstr As String
        Dim DeviceNum, i, j As Integer

        IsCubaseRunning = False

        ' Takes the first process whose main window title contains the text, compared
        ' case-insensitively. Processes without a main window report an empty title and cannot
        ' match.
        Dim procs = Process.GetProcesses()
        For Each proc As Process In procs
            If proc.MainWindowTitle.IndexOf("Cubase", StringComparison.OrdinalIgnoreCase) >= 0 Then
                hdl = proc.MainWindowHandle
                IsCubaseRunning = True
                Exit For
            End If
        Next

        ' Dump_C.bin and the part dump files are written into this folder, so it must exist before
        ' the first GetCurrentBuffer.
        If Not System.IO.Directory.Exists(GetSettingPath()) Then System.IO.Directory.CreateDirectory(GetSettingPath())

        PortName = New StringBuilder(32)
        ' midi in
        DeviceNum = MIDIIn_GetDeviceNum()
        ' Only input device names are listed, and BtnOpen_Click opens the output by the same name,
        ' so a port works only where both sides share that name. The builder holds 32 characters
        ' and only the first ret are copied; for example, ret 12 gives a 12-character entry.
        For i = 0 To DeviceNum - 1
            Dim ret As Integer = MIDIIn_GetDeviceName(i, PortName, 32)
            Portstr = ""
            For j = 0 To ret - 1
                Portstr &= PortName(j).ToString()
            Next

            PortSelect.Items.Add(Portstr)

        Next
        If DeviceNum > 0 Then
            PortSelect.SelectedIndex = 0
        End If

        ProductId = &H2 ' とりあえず
        Online = 0
        Silent = True

        RecvLenC = 0
        ' ReDim without Preserve gives sixteen zero lengths, so every part counts as empty until a
        ' dump arrives.
        ReDim RecvLenP(15)

        lastTab = 0

        ' Each part buffer gets its 10001 bytes, no part receives keyboard notes yet, and all solo
        ' flags pass.
        For i = 0 To 15
            ReDim DumpP(i)(10000)
            shouldNoteOnOff(i) = False
            solo(i) = True
        Next
        solo(16) = False

        'Load/Saveダイアログ表示用ポート名初期化
        szMIDI1InName = Space(32)
        szMIDI1OutName = Space(32)

        PerformanceName.Text = ""

        ' Row i of PerformanceTBL gets fourteen columns, 0 to 13. Everything after the type label
        ' starts hidden and is shown by DispPerformance once the part is found active. The Load
        ' button stays visible so that an empty part can be filled from a file.
        For i = 0 To 15
            pno(i) = New Label
            pno(i).Text = ""
            pno(i).TextAlign = ContentAlignment.MiddleCenter
            pno(i).BorderStyle = BorderStyle.Fixed3D
            PerformanceTBL.Controls.Add(pno(i), 0, i)

            AddHandler pno(i).Click, AddressOf pno_click

            psolo(i) = New Label
            psolo(i).Text = ""
            psolo(i).BorderStyle = BorderStyle.Fixed3D
            PerformanceTBL.Controls.Add(psolo(i), 1, i)
            AddHandler psolo(i).Click, AddressOf psolo_click

            pname(i) = New Button
            pname(i).ForeColor = Color.White
            pname(i).Text = ""
            pname(i).Width = 145
            pname(i).TextAlign = ContentAlignment.MiddleLeft
            pname(i).BackColor = Color.FromArgb(82, 144, 139)
            PerformanceTBL.Controls.Add(pname(i), 2, i)

            AddHandler pname(i).Click, AddressOf pname_click

            cat(i) = New Label
            cat(i).Text = ""
            cat(i).BackColor = Color.White
            cat(i).BorderStyle = BorderStyle.Fixed3D
            cat(i).TextAlign = ContentAlignment.MiddleLeft
            PerformanceTBL.Controls.Add(cat(i), 3, i)

            subcat(i) = New Label
            subcat(i).Text = ""
            subcat(i).BackColor = Color.White
            subcat(i).BorderStyle = BorderStyle.Fixed3D
            subcat(i).TextAlign = ContentAlignment.MiddleLeft
            PerformanceTBL.Controls.Add(subcat(i), 4, i)

            ptype(i) = New Label
            ptype(i).Text = ""
            ptype(i).BackColor = Color.White
            ptype(i).BorderStyle = BorderStyle.Fixed3D
            ptype(i).TextAlign = ContentAlignment.MiddleLeft
            PerformanceTBL.Controls.Add(ptype(i), 5, i)

            arpSw(i) = New CheckBox
            arpSw(i).Visible = False
            PerformanceTBL.Controls.Add(arpSw(i), 6, i)

            AddHandler arpSw(i).CheckedChanged, AddressOf arpSw_CheckedChanged

            arpOnlySw(i) = New CheckBox
            arpOnlySw(i).Visible = False
            PerformanceTBL.Controls.Add(arpOnlySw(i), 7, i)

            AddHandler arpOnlySw(i).CheckedChanged, AddressOf arpOnlySw_CheckedChanged

            ' The item order matters: SelectedIndex 0–2 is sent as the parameter byte, and
            ' DispPerformance sets SelectedIndex directly from the stored byte.
            arpHold(i) = New ComboBox
            arpHold(i).Items.AddRange(New Object() {"Sync-Off", "Off", "On"})
            arpHold(i).DropDownStyle = ComboBoxStyle.DropDownList
            arpHold(i).Visible = False
            PerformanceTBL.Controls.Add(arpHold(i), 8, i)

            AddHandler arpHold(i).SelectedIndexChanged, AddressOf ArpHold_SelectedIndexchanged

            ' A knob's Value is sent unchanged as one SysEx data byte, which under MIDI must stay
            ' within 0–127.
            var(i) = New CustomKnob(48, 25, 0, 127, Color.FromArgb(47, 46, 51), Color.GhostWhite, Color.FromArgb(82, 144, 139), Nothing, Nothing)
            var(i).Visible = False
            PerformanceTBL.Controls.Add(var(i), 9, i)

            AddHandler var(i).ValueChanged, AddressOf var_valuechanged

            rev(i) = New CustomKnob(48, 25, 0, 127, Color.FromArgb(47, 46, 51), Color.GhostWhite, Color.FromArgb(82, 144, 139), Nothing, Nothing)
            rev(i).Visible = False
            PerformanceTBL.Controls.Add(rev(i), 10, i)

            AddHandler rev(i).ValueChanged, AddressOf rev_valuechanged

            pedit(i) = New Button
            pedit(i).Visible = False
            pedit(i).Text = "Edit " & (i + 1).ToString
            pedit(i).TextAlign = ContentAlignment.MiddleCenter
            pedit(i).ForeColor = Color.White
            pedit(i).BackColor = Color.FromArgb(82, 144, 139)
            PerformanceTBL.Controls.Add(pedit(i), 11, i)

            AddHandler pedit(i).Click, AddressOf pedit_click

            psave(i) = New Button
            psave(i).Visible = False
            psave(i).Text = "Save"
            psave(i).TextAlign = ContentAlignment.MiddleCenter
            psave(i).ForeColor = Color.White
            psave(i).BackColor = Color.FromArgb(82, 144, 139)
            PerformanceTBL.Controls.Add(psave(i), 12, i)

            AddHandler psave(i).Click, AddressOf psave_click

            pload(i) = New Button
            pload(i).Visible = True
            pload(i).Text = "Load"
            pload(i).TextAlign = ContentAlignment.MiddleCenter
            pload(i).ForeColor = Color.White
            pload(i).BackColor = Color.FromArgb(82, 144, 139)
            PerformanceTBL.Controls.Add(pload(i), 13, i)

            AddHandler pload(i).Click, AddressOf pload_click

        Next

        'kbd作成
        kbd = New Keyboard
        KeyboardPanel.Width = 800
        KeyboardPanel.Controls.Add(kbd)
        AddHandler kbd.keyOn, AddressOf kbd_keyOn
        AddHandler kbd.keyOff, AddressOf kbd_keyOff

        ' The three lists are read from the working directory in code page 932. If a file is
        ' absent, TextFieldParser throws here during load.
        readEffectParamList()
        readWaveformList()
        readArpList()

        AddHandler PerformanceName.MouseDoubleClick, AddressOf PerformanceName_MouseDoubleClick
        AddHandler PerformanceName.Validating, AddressOf PerformanceName_Validating
        AddHandler PerformanceName.KeyUp, AddressOf PerformanceName_KeyUp

        ' All 24 slots get empty names, so the arrays hold strings rather than Nothing before the
        ' first dump is shown.
        For i = 0 To 15
            InsATypeName(i) = ""
            ReDim InsAParamName(i)(23)
            InsBTypeName(i) = ""
            ReDim InsBParamName(i)(23)
            For j = 0 To 23
                InsAParamName(i)(j) = ""
                InsBParamName(i)(j) = ""
            Next
        Next
        ActiveControl = BtnOpen

        ' A 50 ms timer polls the MIDI input.
        myTimer = New System.Windows.Forms.Timer
        AddHandler myTimer.Tick, AddressOf myTimer_Tick
        myTimer.Interval = 50
        myTimer.Enabled = True
        myTimer.Start()
    End Sub

#Region "コントロールの基本動作"
    ''' <summary>
    ''' Double-click unlocks the name box; Validating locks it again and sends the text.
    ''' </summary>
    Private Sub PerformanceName_MouseDoubleClick(sender As TextBox, e As EventArgs)
        sender.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Sends the name as exactly 20 one-byte writes to offsets 0–19 of address &amp;H30 &amp;H40,
    ''' padded with spaces, and patches the same bytes into DumpC. For example, "Pad" gives
    ''' 'P','a','d' and then 17 spaces; text past 20 characters is dropped, and ASCII encoding turns
    ''' other characters into '?'. It runs on every validation, changed or not. PutSysParam sends
    ''' nothing unless Online is 1, but the cache is updated either way.
    ''' </summary>
    Private Sub PerformanceName_Validating(sender As TextBox, e As EventArgs)
        sender.ReadOnly = True

        Dim txt(2) As Byte
        Dim bytes As Byte() = System.Text.Encoding.GetEncoding("ascii").GetBytes(sender.Text)

        Dim len As Integer = bytes.Length

        For i = 0 To 19
            If i < len Then
                txt(0) = bytes(i)
            Else
                txt(0) = &H20 'スペース
            End If
            PutSysParam(&H30, &H40, i, txt, 1)
            PutSysParamMem(-1, &H30, &H40, i, txt, 1)
        Next
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control. That raises Validating, which sends the name.
    ''' </summary>
    Private Sub PerformanceName_KeyUp(sender As TextBox, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(sender, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Converts a raw value centred on &amp;H40 to decibels at 12 dB per 32 steps, with two
    ''' decimals. For example, 72 gives (72 - 64) * 12 / 32 = 3.00, 48 gives -6.00 and 64 gives
    ''' 0.00.
    ''' </summary>
    Private Function v2EQdb(v As Integer, arg() As String) As String
        Dim db As Double

        db = (v - &H40) * 12 / 32
        Return db.ToString("F2")
    End Function

    ''' <summary>
    ''' Toggles whether the part receives keyboard notes; pink marks a receiving part.
    ''' DispPerformance overwrites this choice on each redisplay.
    ''' </summary>
    Private Sub pno_click(sender As Object, e As EventArgs)
        Dim part As Integer

        part = Array.IndexOf(pno, sender)

        shouldNoteOnOff(part) = Not (shouldNoteOnOff(part))
        If shouldNoteOnOff(part) Then
            sender.backColor = Color.Pink
        Else
            sender.backColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' There are three outcomes. With no solo active, the clicked part becomes the only passing
    ''' part. Clicking the soloed part again clears the solo and lets all parts pass. Clicking
    ''' another part moves the solo there. The Integers 0 and 1 assigned to the Boolean array become
    ''' False and True.
    ''' </summary>
    Private Sub psolo_click(sender As Label, e As EventArgs)
        Dim part As Integer

        part = Array.IndexOf(psolo, sender)
        If solo(16) = 0 Then
            solo(16) = 1
            For i = 0 To 15
                If i = part Then
                    psolo(i).BackColor = Color.FromArgb(&HE7, &H47, &H2E) ' red
                    solo(i) = 1
                Else
                    psolo(i).BackColor = Color.Transparent
                    solo(i) = 0
                End If
            Next
        Else
            ' Under an active solo exactly one entry is True, so this tests whether the clicked
            ' part is the soloed one.
            If solo(part) Then
                solo(16) = 0
                For i = 0 To 15
                    psolo(i).BackColor = Color.Transparent
                    solo(i) = 1
                Next
            Else
                solo(16) = 1
                For i = 0 To 15
                    If i = part Then
                        psolo(i).BackColor = Color.FromArgb(&HE7, &H47, &H2E) ' red
                        solo(i) = 1
                    Else
                        psolo(i).BackColor = Color.Transparent
                        solo(i) = 0
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lights the key first, even when offline. While a port is open, including Online 2, one
    ''' note-on goes to each part that both receives notes and passes the solo filter. The channel
    ''' equals the part index, so part 3 uses status &amp;H93.
    ''' </summary>
    Private Sub kbd_keyOn(sender As Object, e As keyOnOffEventargs)
        Dim msg(2) As Byte
        Dim i As Integer

        kbd.OnDisp(e.Note)

        If Online = 0 Then Exit Sub

        msg(0) = &H90
        msg(1) = e.Note
        msg(2) = e.Velocity

        For i = 0 To 15
            If shouldNoteOnOff(i) And solo(i) Then
                msg(0) = &H90 + i
                MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 3)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Release is sent as note-on with velocity 0 on each enabled channel, the same form that
    ''' myTimer_Tick treats as a release.
    ''' </summary>
    Private Sub kbd_keyOff(sender As Object, e As keyOnOffEventargs)
        Dim msg(2) As Byte
        Dim i As Integer

        kbd.OffDisp(e.Note)

        If Online = 0 Then Exit Sub

        msg(0) = &H90
        msg(1) = e.Note
        msg(2) = 0

        For i = 0 To 15
            If shouldNoteOnOff(i) And solo(i) Then
                msg(0) = &H90 + i
                MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 3)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hands the part's name and categories to the search dialog. If it reports Deleted, the
    ''' prepared 11-byte message (address &amp;H31, part, offset &amp;H16, value 0) is sent for that
    ''' part and the part is re-read. If it reports Changed, the part is only re-read. Nothing is
    ''' sent or re-read unless Online is 1.
    ''' </summary>
    Private Sub pname_click(sender As Object, e As EventArgs)
        Dim f As New CategorySearch
        Dim msg(10) As Byte

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H16
        msg(9) = 0
        msg(10) = &HF7

        PartNo = Array.IndexOf(pname, sender)
        PartName = sender.text
        PCategory = cat(PartNo).Text
        PSubCategory = subcat(PartNo).Text

        f.ShowDialog(Me)

        If f.Deleted And Online = 1 Then
            msg(7) = PartNo
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
            GetCurrentBuffer(PartNo)
            DispPerformance()
        ElseIf f.Changed And Online = 1 Then
            GetCurrentBuffer(PartNo)
            DispPerformance()
        End If

        f.Dispose()
        ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Opens the selected name as both output and input; on failure Online stays 0 and no message
    ''' is shown. The port name decides the mode. Either of two fixed strings, matched
    ''' case-insensitively, sets Online 1 and the matching ProductId. Anything else sets Online 2,
    ''' and the message box says that only note on/off will be used. The display steps run under
    ''' Silent, so loading values into controls does not echo them to the device.
    ''' </summary>
    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        If Online <> 0 Then Exit Sub
        pMIDI1Out = MIDIOut_Open(PortSelect.Text)
        If pMIDI1Out = 0 Then Exit Sub
        pMIDI1In = MIDIIn_Open(PortSelect.Text)
        If pMIDI1In = 0 Then
            ' The output opened above is closed again, so a retry does not leave it open.
            MIDIOut_Close(pMIDI1Out)
            Exit Sub
        End If
        If PortSelect.Text.IndexOf("MONTAGE", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Online = 1
            BtnOpen.Text = "Online"
            ProductId = &H2
            BtnOpen.BackColor = Color.Pink
        ElseIf PortSelect.Text.IndexOf("MODX", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Online = 1
            BtnOpen.Text = "Online"
            ProductId = &H7
            BtnOpen.BackColor = Color.Pink
        Else
            Online = 2
            MsgBox("対象外のMIDIデバイスです。Note On/Off制御は行いますが、システムデータの通信は行われません。")
            BtnOpen.BackColor = Color.Yellow
        End If
        ' The list file depends on ProductId, so this call must follow the branch above. For
        ' Online 2, GetCurrentBuffer returns at once and the buffers stay empty.
        readPerformanceList()
        GetCurrentBuffer(-1)
        Silent = True
        DispSystem()
        DispPerformance()
        Silent = False
        ActiveControl = Nothing
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Online is an Integer, so both 1 and 2 count as True and close the two ports before the
        ' application exits.
        If Online Then
            MIDIOut_Close(pMIDI1Out)
            MIDIIn_Close(pMIDI1In)
            Online = 0
        End If

        Application.Exit()
    End Sub

    ''' <summary>
    ''' Fetches the common block and all parts (part -1), or one part, through a modal progress
    ''' dialog. The dialog runs ProgressDialog_DoWork with the part as its argument. The poll timer
    ''' is re-enabled after the dialog closes, whatever the result.
    ''' </summary>
    Private Sub GetCurrentBuffer(part As Integer)
        ' Online 2 has no SysEx exchange, so nothing is requested.
        If Online <> 1 Then Exit Sub

        ' The poll timer is paused so myTimer_Tick cannot take the dump replies.
        myTimer.Stop()

        ' ダイアログの生成
        Dim dialog As ProgressDialog = _
            New ProgressDialog("Now Receiving...", _
            AddressOf ProgressDialog_DoWork, part)

        ' ダイアログの表示
        Dim result As DialogResult = dialog.ShowDialog(Me)
        ' キャンセルボタン, Xボタン, ESCキーによるダイアログの終了
        If result = DialogResult.Cancel Then
            MessageBox.Show("キャンセルされました")
            ' 中断ボタンによるダイアログの終了（エラー）
        ElseIf result = DialogResult.Abort Then
            ' An Abort result carries the worker's exception in dialog.Error.
            Dim ex As Exception = dialog.[Error]
            MessageBox.Show("エラー: " + ex.Message)
        End If
        dialog.Dispose()
        ActiveControl = Nothing
        myTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker thread and does not touch the form's controls; it fills the
    ''' buffers and files and reports text through ReportProgress. Each request is a 10-byte message
    ''' that reuses Msg, changing bytes 2 and 6–8. The reply loops count only empty polls, 50 or 100
    ''' of them at 20 ms, which is about 1 or 2 seconds of silence. Non-SysEx messages are skipped
    ''' without spending a retry.
    ''' </summary>
    Private Sub ProgressDialog_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

        Dim worker As BackgroundWorker = _
           DirectCast(sender, BackgroundWorker)
        Dim ret As Integer
        Dim part As Integer
        Dim Msg As Byte() = New Byte(256) {}
        Dim Buffer As Byte() = New Byte(1024) {}
        Dim len As Integer

        part = CInt(e.Argument)

        Msg(0) = &HF0
        Msg(1) = &H43
        Msg(2) = &H20
        Msg(3) = &H7F
        Msg(4) = &H1C
        Msg(5) = ProductId
        Msg(6) = &HE
        Msg(7) = &H53
        Msg(8) = &H0
        Msg(9) = &HF7
        ' Common block: each SysEx reply is appended to DumpC until one with &HF in byte 8
        ' arrives. The copy continues from len, so the messages sit back to back.
        If part = -1 Then
            ret = MIDIOut_PutMIDIMessage(pMIDI1Out, Msg, 10)
            If ret = 0 Then
                MsgBox("message send error")
                Exit Sub
            End If
            len = 0
            Dim retry As Integer = 50
            While retry > 0
                ret = MIDIIn_GetMIDIMessage(pMIDI1In, Buffer, 512)
                If ret = 0 Then
                    retry -= 1
                    Thread.Sleep(20)
                    Continue While
                End If
                If Buffer(0) <> &HF0 Then
                    Continue While
                End If
                For i As Integer = 0 To ret - 1
                    DumpC(len) = Buffer(i)
                    len += 1
                Next
                If Buffer(8) = &HF Then
                    Exit While
                End If
            End While

            ' Progress is 4 after the common block. Part i later reports 5 + (i + 1) * 6, for
            ' example 11 for part 0 and 53 for part 7.
            worker.ReportProgress(4, "Common: Received " + len.ToString + " Bytes")

            RecvLenC = len
            ' The file holds exactly the received bytes. BtnReadDump_Click reads them back and
            ' takes the file length as RecvLenC.
            Dim oStreamC = New FileStream(GetSettingPath() + "Dump_C.bin", FileMode.Create, FileAccess.Write)
            oStreamC.Write(DumpC, 0, len)
            oStreamC.Close()

        End If

        ' RecvLenT is reset even for a single-part refresh, so it then holds only that part's
        ' length.
        RecvLenT = 0
        Dim tstart, tend As Integer
        ' With part -1, all sixteen parts follow the common block. Otherwise only the named part
        ' is refreshed and DumpC is left as it was.
        If part = -1 Then
            tstart = 0
            tend = 15
        Else
            tstart = part
            tend = part
        End If
        For i As Integer = tstart To tend
            len = 0
            ' First comes a request for address &H31, part, &H16, in the same form GetSysParam
            ' uses. Byte 9 of the reply decides whether the part's dump is requested.
            Msg(2) = &H30
            Msg(6) = &H31
            Msg(7) = i
            Msg(8) = &H16
            ret = MIDIOut_PutMIDIMessage(pMIDI1Out, Msg, 10)
            If ret = 0 Then
                MsgBox("message send error at buffer p get")
                Exit Sub
            End If
            Dim retry As Integer = 100
            While retry > 0
                ret = MIDIIn_GetMIDIMessage(pMIDI1In, Buffer, 512)
                If ret = 0 Then
                    retry -= 1
                    Thread.Sleep(20)
                    Continue While
                End If
                If Buffer(0) <> &HF0 Then
                    Continue While
                End If

                ' A nonzero value means the part is present. If 100 empty polls pass with no
                ' reply, the loop ends normally and the dump below is requested anyway.
                If Buffer(9) <> 0 Then
                    Exit While
                End If

                ' A zero value marks the part as empty. Its length becomes 0 and its file is
                ' emptied, so BtnReadDump_Click finds every part's file.
                RecvLenP(i) = 0
                File.WriteAllBytes(GetSettingPath() + "Dump_" + i.ToString + ".bin", New Byte() {})
                GoTo CONT
            End While

            ' Next is the bulk request for the part. The reply is collected into DumpP(i) the same
            ' way as the common block, ending on &HF in byte 8.
            Msg(2) = &H20
            Msg(6) = &HE
            Msg(7) = &H52
            Msg(8) = i
            ret = MIDIOut_PutMIDIMessage(pMIDI1Out, Msg, 10)
            If ret = 0 Then
                MsgBox("message send error")
                Exit Sub
            End If
            retry = 100
            While retry > 0
                ret = MIDIIn_GetMIDIMessage(pMIDI1In, Buffer, 512)
                If ret = 0 Then
                    retry -= 1
                    Thread.Sleep(20)
                    Continue While
                End If
                If Buffer(0) <> &HF0 Then
                    Continue While
                End If
                For j As Integer = 0 To ret - 1
                    DumpP(i)(len) = Buffer(j)
                    len += 1
                Next
                If Buffer(8) = &HF Then
                    Exit While
                End If
            End While

            worker.ReportProgress(5 + (i + 1) * 6, "Part" + i.ToString + ": Receive " + len.ToString + " Bytes")

            ' RecvLenP is set only after the whole part has arrived. The file gets exactly those
            ' bytes, in the same layout that pfilesave writes.
            RecvLenP(i) = len
            RecvLenT += len
            Dim oStreamP = New FileStream(GetSettingPath() + "Dump_" + i.ToString + ".bin", FileMode.Create, FileAccess.Write)
            oStreamP.Write(DumpP(i), 0, len)
            oStreamP.Close()

' Empty parts jump here, skipping the bulk request, the progress report and RecvLenT.
CONT:
        Next

    End Sub

    ''' <summary>
    ''' This pattern is shared by the knob handlers. msg is the outgoing write (address &amp;H31,
    ''' part, offset, value) and is sent only when Online is 1. msg1 is the 11-byte header of the
    ''' part's &amp;H31 block as it appears in the dump, with &amp;HFF in the two size bytes as
    ''' ByteSearch wildcards. The value is then stored at header + 11 + offset, since the first data
    ''' byte sits at header + 11. Here the offset is &amp;H55.
    ''' </summary>
    Private Sub low_valuechanged(sender As Object, e As EventArgs)
        Dim msg(10) As Byte
        Dim msg1(10) As Byte
        Dim v As Integer
        Dim pup As Integer

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H55
        msg(9) = 0
        msg(10) = &HF7

        msg1(0) = &HF0
        msg1(1) = &H43
        msg1(2) = &H0
        msg1(3) = &H7F
        msg1(4) = &H1C
        msg1(5) = &HFF
        msg1(6) = &HFF
        msg1(7) = ProductId
        msg1(8) = &H31
        msg1(9) = 0
        msg1(10) = 0

        ' Both messages are built before this test, but nothing is sent or stored while controls
        ' are being filled.
        If Silent = True Then Exit Sub

        ' PartNo is the shared selection field, so a knob turn also changes the part the dialogs
        ' last used.
        PartNo = Array.IndexOf(low, sender)

        v = sender.value

        msg(7) = PartNo ' part no.
        msg(9) = v

        If Online = 1 Then
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
        End If

        msg1(9) = PartNo
        ' On an empty or unread part the search fails and the box says Not Found. By then the
        ' device has already received the value if Online is 1.
        pup = ByteSearch(DumpP(PartNo), RecvLenP(PartNo), msg1, 11, 0)
        If pup < 0 Then
            MsgBox("Not Found")
            Exit Sub
        End If
        ' For example, a header found at 120 puts the value at 120 + 11 + 85 = 216.
        DumpP(PartNo)(pup + 11 + &H55) = v

    End Sub
    ''' <summary>
    ''' Same as low_valuechanged, with offset &amp;H59.
    ''' </summary>
    Private Sub midd_valuechanged(sender As Object, e As EventArgs)
        Dim msg(10) As Byte
        Dim msg1(10) As Byte
        Dim v As Integer
        Dim pup As Integer

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H59
        msg(9) = 0
        msg(10) = &HF7

        msg1(0) = &HF0
        msg1(1) = &H43
        msg1(2) = &H0
        msg1(3) = &H7F
        msg1(4) = &H1C
        msg1(5) = &HFF
        msg1(6) = &HFF
        msg1(7) = ProductId
        msg1(8) = &H31
        msg1(9) = 0
        msg1(10) = 0

        If Silent = True Then Exit Sub

        PartNo = Array.IndexOf(midd, sender)

        v = sender.value

        msg(7) = PartNo ' part no.
        msg(9) = v

        If Online = 1 Then
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
        End If
        msg1(9) = PartNo
        pup = ByteSearch(DumpP(PartNo), RecvLenP(PartNo), msg1, 11, 0)
        If pup < 0 Then
            MsgBox("Not Found")
            Exit Sub
        End If
        DumpP(PartNo)(pup + 11 + &H59) = v

    End Sub
    ''' <summary>
    ''' Same pattern, with offset &amp;H5D.
    ''' </summary>
    Private Sub hi_valuechanged(sender As Object, e As EventArgs)
        Dim msg(10) As Byte
        Dim msg1(10) As Byte
        Dim v As Integer
        Dim pup As Integer

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H5D
        msg(9) = 0
        msg(10) = &HF7

        msg1(0) = &HF0
        msg1(1) = &H43
        msg1(2) = &H0
        msg1(3) = &H7F
        msg1(4) = &H1C
        msg1(5) = &HFF
        msg1(6) = &HFF
        msg1(7) = ProductId
        msg1(8) = &H31
        msg1(9) = 0
        msg1(10) = 0

        If Silent = True Then Exit Sub
        PartNo = Array.IndexOf(hi, sender)

        v = sender.value

        msg(7) = PartNo ' part no.
        msg(9) = v
        If Online = 1 Then
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
        End If

        msg1(9) = PartNo
        pup = ByteSearch(DumpP(PartNo), RecvLenP(PartNo), msg1, 11, 0)
        If pup < 0 Then
            MsgBox("Not Found")
            Exit Sub
        End If
        DumpP(PartNo)(pup + 11 + &H5D) = v

    End Sub
    ''' <summary>
    ''' Writes the checkbox state to offset 0 of the part's &amp;H60 + part block, both on the
    ''' device and in DumpP. CheckState gives 1 when checked and 0 when unchecked, and
    ''' DispPerformance reads the same byte back.
    ''' </summary>
    Private Sub arpSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent = True Then Exit Sub

        PartNo = Array.IndexOf(arpSw, sender)

        Dim b(2) As Byte
        b(0) = sender.CheckState
        PutSysParam(&H31, &H60 + PartNo, 0, b, 1)
        PutSysParamMem(PartNo, &H31, &H60 + PartNo, 0, b, 1)

    End Sub
    ''' <summary>
    ''' Same as arpSw_CheckedChanged, at offset 3 of that block.
    ''' </summary>
    Private Sub arpOnlySw_CheckedChanged(sender As CheckBox, e As EventArgs)
        If Silent = True Then Exit Sub

        PartNo = Array.IndexOf(arpOnlySw, sender)

        Dim b(2) As Byte
        b(0) = sender.CheckState
        PutSysParam(&H31, &H60 + PartNo, &H3, b, 1)
        PutSysParamMem(PartNo, &H31, &H60 + PartNo, &H3, b, 1)

    End Sub
    ''' <summary>
    ''' Offset &amp;H2A (42) is the byte DispPerformance loads into this knob, so an edit survives a
    ''' redisplay from the cache.
    ''' </summary>
    Private Sub var_valuechanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msg(10) As Byte
        Dim msg1(10) As Byte
        Dim v As Integer
        Dim pup As Integer

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H2A
        msg(9) = 0
        msg(10) = &HF7

        msg1(0) = &HF0
        msg1(1) = &H43
        msg1(2) = &H0
        msg1(3) = &H7F
        msg1(4) = &H1C
        msg1(5) = &HFF
        msg1(6) = &HFF
        msg1(7) = ProductId
        msg1(8) = &H31
        msg1(9) = 0
        msg1(10) = 0

        If Silent = True Then Exit Sub

        PartNo = Array.IndexOf(var, sender)
        v = sender.value

        msg(7) = PartNo ' part no
        msg(9) = v

        If Online = 1 Then
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
        End If

        msg1(9) = PartNo
        pup = ByteSearch(DumpP(PartNo), RecvLenP(PartNo), msg1, 11, 0)
        If pup < 0 Then
            MsgBox("Not Found")
            Exit Sub
        End If
        DumpP(PartNo)(pup + 11 + &H2A) = v

    End Sub
    ''' <summary>
    ''' Offset &amp;H29 (41), read back by DispPerformance into the rev knob.
    ''' </summary>
    Private Sub rev_valuechanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msg(10) As Byte
        Dim msg1(10) As Byte
        Dim v As Integer
        Dim pup As Integer

        msg(0) = &HF0
        msg(1) = &H43
        msg(2) = &H10
        msg(3) = &H7F
        msg(4) = &H1C
        msg(5) = ProductId
        msg(6) = &H31
        msg(7) = 0 ' part no.
        msg(8) = &H29
        msg(9) = 0
        msg(10) = &HF7

        msg1(0) = &HF0
        msg1(1) = &H43
        msg1(2) = &H0
        msg1(3) = &H7F
        msg1(4) = &H1C
        msg1(5) = &HFF
        msg1(6) = &HFF
        msg1(7) = ProductId
        msg1(8) = &H31
        msg1(9) = 0
        msg1(10) = 0

        If Silent = True Then Exit Sub

        PartNo = Array.IndexOf(rev, sender)
        v = sender.value

        msg(7) = PartNo ' part no.
        msg(9) = v

        If Online = 1 Then
            MIDIOut_PutMIDIMessage(pMIDI1Out, msg, 11)
        End If

        msg1(9) = PartNo
        pup = ByteSearch(DumpP(PartNo), RecvLenP(PartNo), msg1, 11, 0)
        If pup < 0 Then
            MsgBox("Not Found")
            Exit Sub
        End If
        DumpP(PartNo)(pup + 11 + &H29) = v

    End Sub
    ''' <summary>
    ''' Opens Form2 only for a part whose type label is set, that is, an active part with an AWM,
    ''' Drum or FM block. Afterwards the table is redrawn from the cache.
    ''' </summary>
    Private Sub pedit_click(sender As Object, e As EventArgs)
        Dim f As New Form2

        PartNo = Array.IndexOf(pedit, sender)
        PartType = ptype(PartNo).Text
        If PartType <> "" Then
            f.ShowDialog(Me)
            f.Dispose()
            DispPerformance()
            ActiveControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Suggests the part name without trailing spaces, since names are space-padded to 20
    ''' characters, and writes the cached dump through pfilesave. Parts without a type label cannot
    ''' be saved.
    ''' </summary>
    Private Sub psave_click(sender As Object, e As EventArgs)
        Dim file As New SaveFileDialog

        PartNo = Array.IndexOf(psave, sender)
        PartType = ptype(PartNo).Text

        file.FileName = RTrim(pname(PartNo).Text) & ".mep"
        file.Filter = "MEditorPartData(*.mep)|*.mep"
        file.Title = "保存先のファイルを選択してください"

        If PartType <> "" Then
            If file.ShowDialog() = DialogResult.OK Then
                pfilesave(PartNo, file.FileName)
            End If
            file.Dispose()
            ActiveControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Load needs Online 1 because the file is sent to the device. The part is then re-read so that
    ''' the cache and table show what the device holds.
    ''' </summary>
    Private Sub pload_click(sender As Object, e As EventArgs)
        If Online <> 1 Then Exit Sub

        Dim file As New OpenFileDialog

        PartNo = Array.IndexOf(pload, sender)

        file.FileName = ""
        file.Filter = "MEditorPartData(*.mep)|*.mep"
        file.Title = "読み込むファイルを選択してください"

        If file.ShowDialog() = DialogResult.OK Then
            pfileload(PartNo, file.FileName)
            GetCurrentBuffer(PartNo)
            DispPerformance()
        End If
        file.Dispose()
        ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' A .mep file is the part's raw SysEx dump, RecvLenP bytes long, including any edits patched
    ''' into the cache. An empty part gives an empty file.
    ''' </summary>
    Private Sub pfilesave(partno As Integer, fname As String)
        Dim oStreamP = New FileStream(fname, FileMode.Create, FileAccess.Write)
        oStreamP.Write(DumpP(partno), 0, RecvLenP(partno))
        oStreamP.Close()

    End Sub

    ''' <summary>
    ''' Replaces the part's cached dump with the file's bytes, keeping the buffer's full size, and
    ''' sends them back as individual blocks. It is called only while Online is 1.
    ''' </summary>
    Private Sub pfileload(partno As Integer, fname As String)
        DumpP(partno) = File.ReadAllBytes(fname)
        ReDim Preserve DumpP(partno)(10000)

        Dim l As Integer
        Dim pat As Integer
        Dim msgp As Integer
        Dim len As Integer

        Dim fname1 As New FileInfo(fname)
        ' The file length becomes the valid length, the same role the received count plays after a
        ' dump.
        RecvLenP(partno) = fname1.Length
        ' Each message in a dump starts with these two bytes, so their next occurrence marks the
        ' end of the current message.
        Dim bytesAry1 As Byte() = {&HF0, &H43}

        Dim msg(512) As Byte
        l = 0
        pat = 0
        Dim endfg As Boolean = False
        Do While endfg = False
            ' The search starts one byte past the current start so that it finds the following
            ' message. With messages at 0 and 41, the first pass sends bytes 0–40.
            pat = ByteSearch(DumpP(partno), RecvLenP(partno), bytesAry1, 2, l + 1)
            If pat < 0 Then
                ' When no further start is found, the last message runs to the end of the valid
                ' data and the loop ends after sending it.
                pat = RecvLenP(partno)
                endfg = True
            End If
            ' msg is reused. Bytes beyond the current message remain from earlier passes but are
            ' not sent, because the send length is pat - l.
            For msgp = l To pat - 1
                msg(msgp - l) = DumpP(partno)(msgp)
            Next

            ' The message is retargeted to this part, so a file saved from one part can be loaded
            ' into another.
            Dim bytesAry As Byte() = ConvertPartNo(msg, partno)

            ' The size comes from two 7-bit bytes: 0 and &H20 give 32, and 1 and 2 give 130. The
            ' checksum covers that many bytes from index 7 and is stored right after them (indices
            ' 7–38 and 39 for size 32), because ConvertPartNo may have changed bytes in that
            ' range.
            len = msg(5) * 128 + msg(6)
            Dim sum As Integer = Checksum(bytesAry, 7, len)
            bytesAry(len + 7) = sum
            If MIDIOut_PutMIDIMessage(pMIDI1Out, bytesAry, pat - l) = 0 Then
                MsgBox("message send error")
                Exit Sub
            End If

            l = pat
        Loop

    End Sub

    ''' <summary>
    ''' Opens Form2 for the common block, with PartNo -1 and PartType "Common" set first.
    ''' </summary>
    Private Sub CommonEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonEdit.Click

        Dim Dialog As Form2

        PartNo = -1
        PartType = "Common"
        Dialog = New Form2

        Dialog.ShowDialog(Me)
        Dialog.Dispose()

        ' EditDialogから使ったフォーカスを奪還
        ActiveControl = Nothing
    End Sub
    ''' <summary>
    ''' Full refresh from the device, with Silent held while the controls are refilled.
    ''' </summary>
    Private Sub GetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetCurrent.Click
        If Online = 1 Then
            GetCurrentBuffer(-1)
            Silent = True
            DispSystem()
            DispPerformance()
            Silent = False
            ActiveControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reloads the files written by the last dump. The arrays keep their full size, so a later
    ''' read of a larger dump still fits.
    ''' </summary>
    Private Sub BtnReadDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReadDump.Click
        Dim partno As Integer
        ' File.ReadAllBytes throws if any of the seventeen files is absent. Each file's length
        ' becomes its valid length. System values are not read from the device here, so the two
        ' switches keep their state.
        DumpC = File.ReadAllBytes(GetSettingPath() & "Dump_C.bin")
        ReDim Preserve DumpC(10000)
        Dim finfo As New FileInfo(GetSettingPath() & "Dump_C.bin")
        RecvLenC = finfo.Length

        For partno = 0 To 15
            DumpP(partno) = File.ReadAllBytes(GetSettingPath() & "Dump_" & partno.ToString & ".bin")
            ReDim Preserve DumpP(partno)(10000)
            finfo = New FileInfo(GetSettingPath() & "Dump_" & partno.ToString & ".bin")
            RecvLenP(partno) = finfo.Length
        Next
        ' Silent guards the knob and arpeggio switch handlers while the table is filled.
        Silent = True
        DispPerformance()
        Silent = False
        ActiveControl = Nothing
    End Sub


    ''' <summary>
    ''' Reads two system values with GetSysParam and sets the switches from the first returned byte,
    ''' where nonzero means checked. When Checked changes here, LocalControlSw_CheckedChanged and
    ''' DirectMonitorSw_CheckedChanged send that value back, since those handlers test only Online.
    ''' </summary>
    Private Sub DispSystem()
        Dim msg(16) As Byte

        If Online = 1 Then
            ' LocalControl 取得
            If GetSysParam(0, 0, &H9, msg, 16) = 0 Then
                MsgBox("Sys Param Get Error")
                Exit Sub
            End If
            If msg(0) = 0 Then
                LocalControlSw.Checked = False
            Else
                LocalControlSw.Checked = True
            End If

            ' DirectMonitor 取得
            If GetSysParam(0, 0, &H27, msg, 16) = 0 Then
                MsgBox("Sys Param Get Error")
                Exit Sub
            End If
            If msg(0) = 0 Then
                DirectMonitorSw.Checked = False
            Else
                DirectMonitorSw.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the table from DumpC and DumpP and fills the public effect type and name fields.
    ''' Each lookup is a ByteSearch for an 11-byte block header, with data starting 11 bytes after
    ''' it. Returns 0 when the performance-name block is absent, leaving every control untouched.
    ''' Also returns 0 when one of the common effect blocks at the end is absent, by which point the
    ''' table is already updated. Returns 1 when all blocks are found.
    ''' </summary>
    Private Function DispPerformance() As Integer
        Dim retval As Integer
        Dim MidiHead(16) As Byte
        Dim p As Integer
        Dim i As Integer
        Dim buf As String
        Dim type As String
        Dim subtype As String

        ' The header pattern is F0 43 00 7F 1C, two &HFF size wildcards, ProductId, then the
        ' address high and mid bytes set per lookup and a zero low byte, so it matches the start
        ' of a block. Assigning the literal replaces the 17-byte array with this 11-byte one.
        MidiHead = New Byte() {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H31, 0, 0}

        buf = ""
        MidiHead(8) = &H30
        MidiHead(9) = &H40

        p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
        If p < 0 Then
            retval = 0
            GoTo Cexit
        Else
            ' The name is 20 raw bytes turned into characters one at a time, including trailing
            ' space padding.
            For i = 0 To 19
                buf &= (Chr(DumpC(p + 11 + i)))
            Next
            PerformanceName.Text = buf

            ' The arpeggio master switch is byte 3 of the &H30 &H47 block, the same byte
            ' arpMasterSw_CheckedChanged writes.
            MidiHead(8) = &H30
            MidiHead(9) = &H47
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Not Found")
            End If
            p += 11
            'Common
            If DumpC(p + 3) = 0 Then
                arpMasterSw.Checked = False
            Else
                arpMasterSw.Checked = True
            End If
            ' Layout is suspended while sixteen rows change and resumed after the loop.
            PerformanceTBL.SuspendLayout()

            For i = 0 To 15
                pno(i).Text = (i + 1).ToString
                MidiHead(8) = &H31
                MidiHead(9) = i
                p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                ' With no &H31 block for this part, the row is cleared, its editors are hidden and
                ' it stops receiving keyboard notes.
                If p < 0 Then
                    PartSw(i) = False

                    pname(i).Text = ""

                    cat(i).Text = ""
                    subcat(i).Text = ""
                    ptype(i).Text = ""

                    pedit(i).Visible = False
                    psave(i).Visible = False


                    arpSw(i).Visible = False
                    arpOnlySw(i).Visible = False
                    arpHold(i).Visible = False

                    var(i).Visible = False
                    rev(i).Visible = False

                    shouldNoteOnOff(i) = False
                    pno(i).BackColor = Color.Transparent

                Else
                    p = p + 11
                    ' Offset 22 of the part block: zero is treated the same as an absent block.
                    If DumpP(i)(p + 22) = 0 Then
                        PartSw(i) = False
                        pname(i).Text = ""

                        cat(i).Text = ""
                        subcat(i).Text = ""
                        ptype(i).Text = ""

                        pedit(i).Visible = False
                        psave(i).Visible = False

                        arpSw(i).Visible = False
                        arpOnlySw(i).Visible = False
                        arpHold(i).Visible = False

                        var(i).Visible = False
                        rev(i).Visible = False

                        shouldNoteOnOff(i) = False
                        pno(i).BackColor = Color.Transparent
                    Else
                        PartSw(i) = True
                        buf = ""
                        For j = 0 To 19
                            buf &= (Chr(DumpP(i)(p + j)))
                        Next
                        pname(i).Text = buf

                        ' On every redisplay an active part is set to receive keyboard notes,
                        ' overriding the number-label toggle.
                        shouldNoteOnOff(i) = True
                        pno(i).BackColor = Color.Pink

                        'category
                        Select Case DumpP(i)(p + 20)
                            ' Offset 20 picks the category and offset 21 the subcategory from
                            ' fixed tables; for example, 4 and 1 give Bass / Electric. Values
                            ' outside the tables show No Assign.
                            Case 0
                                type = "Piano"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Acoustic"
                                    Case 1
                                        subtype = "Layer"
                                    Case 2
                                        subtype = "Modern"
                                    Case 3
                                        subtype = "Vintage"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 1
                                type = "Keyboard"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Electric Piano"
                                    Case 1
                                        subtype = "FM Piano"
                                    Case 2
                                        subtype = "Clavi"
                                    Case 3
                                        subtype = "Synth"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 2
                                type = "Organ"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Tone Wheel"
                                    Case 1
                                        subtype = "Combo"
                                    Case 2
                                        subtype = "Pipe"
                                    Case 3
                                        subtype = "Synth"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 3
                                type = "Guitar"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Acoustic"
                                    Case 1
                                        subtype = "Electric Clean"
                                    Case 2
                                        subtype = "Distortion"
                                    Case 3
                                        subtype = "Synth"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 4
                                type = "Bass"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Acoustic"
                                    Case 1
                                        subtype = "Electric"
                                    Case 2
                                        subtype = "Synth"
                                    Case 3
                                        subtype = "Rock/Pop"
                                    Case 4
                                        subtype = "R&B/Hip Hop"
                                    Case 5
                                        subtype = "Electronic"
                                    Case 6
                                        subtype = "Jazz/World"
                                    Case 7
                                        subtype = "No Assign"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 5
                                type = "Strings"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Solo"
                                    Case 1
                                        subtype = "Ensemble"
                                    Case 2
                                        subtype = "Pizzicato"
                                    Case 3
                                        subtype = "Synth"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 6
                                type = "Brass"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Solo"
                                    Case 1
                                        subtype = "Ensemble"
                                    Case 2
                                        subtype = "Orchestra"
                                    Case 3
                                        subtype = "Synth"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select

                            Case 7
                                type = "Woodwind"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Saxophone"
                                    Case 1
                                        subtype = "Flute"
                                    Case 2
                                        subtype = "Woodwind"
                                    Case 3
                                        subtype = "Reed / Pipe"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 8
                                type = "Syn Lead"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Analog"
                                    Case 1
                                        subtype = "Digital"
                                    Case 2
                                        subtype = "Hip Hop"
                                    Case 3
                                        subtype = "Dance"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 9
                                type = "Pad/Choir"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Analog"
                                    Case 1
                                        subtype = "Warm"
                                    Case 2
                                        subtype = "Bright"
                                    Case 3
                                        subtype = "Choir"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 10
                                type = "Syn Comp"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Analog"
                                    Case 1
                                        subtype = "Digital"
                                    Case 2
                                        subtype = "Decay"
                                    Case 3
                                        subtype = "Hook"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 11
                                type = "Chromatic Perc"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Mallet"
                                    Case 1
                                        subtype = "Bell"
                                    Case 2
                                        subtype = "Synth Bell"
                                    Case 3
                                        subtype = "Pitched Drum"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 12
                                type = "Drum / Perc"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Drums"
                                    Case 1
                                        subtype = "Percussion"
                                    Case 2
                                        subtype = "Synth"
                                    Case 3
                                        subtype = "Rock/Pop"
                                    Case 4
                                        subtype = "R&B/Hip Hop"
                                    Case 5
                                        subtype = "Electronic"
                                    Case 6
                                        subtype = "Jazz/World"
                                    Case 7
                                        subtype = "No Assign"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 13
                                type = "Sound FX"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Moving"
                                    Case 1
                                        subtype = "Ambient"
                                    Case 2
                                        subtype = "Nature"
                                    Case 3
                                        subtype = "Sci-Fi"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 14
                                type = "Musical FX"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Moving"
                                    Case 1
                                        subtype = "Ambient"
                                    Case 2
                                        subtype = "Sweep"
                                    Case 3
                                        subtype = "Hit"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select
                            Case 15
                                type = "Ethnic"
                                Select Case DumpP(i)(p + 21)
                                    Case 0
                                        subtype = "Bowed"
                                    Case 1
                                        subtype = "Plucked"
                                    Case 2
                                        subtype = "Struck"
                                    Case 3
                                        subtype = "Blown"
                                    Case 4
                                        subtype = "Rock/Pop"
                                    Case 5
                                        subtype = "R&B/Hip Hop"
                                    Case 6
                                        subtype = "Electronic"
                                    Case 7
                                        subtype = "Jazz/World"
                                    Case Else
                                        subtype = "No Assign"
                                End Select

                            Case Else
                                type = "No Assign"
                                subtype = "No Assign"
                        End Select

                        cat(i).Text = type
                        subcat(i).Text = subtype

                        ' The part type comes from the first block found, in this order: &H41 part
                        ' (AWM), then &H50 + part with mid byte 0 (Drum), then &H48 part (FM).
                        MidiHead(8) = &H41
                        MidiHead(9) = i
                        p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                        If p >= 0 Then
                            ptype(i).Text = "AWM"
                        Else
                            MidiHead(8) = &H50 + i
                            MidiHead(9) = &H0
                            p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                            If p >= 0 Then
                                ptype(i).Text = "Drum"
                            Else
                                MidiHead(8) = &H48
                                MidiHead(9) = i
                                p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                                If p < 0 Then
                                    ' If none of the three blocks exists, the jump skips the
                                    ' knobs, the arpeggio controls and the Edit/Save buttons,
                                    ' which keep whatever visibility they had. The type label
                                    ' keeps its old text.
                                    GoTo cont
                                Else
                                    ptype(i).Text = "FM"
                                End If
                            End If
                        End If

                        MidiHead(8) = &H31
                        MidiHead(9) = i
                        p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                        If p < 0 Then
                            MsgBox("Not Found")
                        End If
                        p += 11

                        ' Bytes 42 and 41 are the offsets &H2A and &H29 that var_valuechanged and
                        ' rev_valuechanged write. Unless Silent is True, a value that changes here
                        ' is sent to the device.
                        var(i).Value = DumpP(i)(p + 42)
                        var(i).Visible = True
                        rev(i).Value = DumpP(i)(p + 41)
                        rev(i).Visible = True

                        ' Arpeggio settings live in the part's &H60 + part block: a switch at
                        ' offset 0, the second switch at 3 and the hold mode at 7.
                        MidiHead(8) = &H31
                        MidiHead(9) = &H60 + i
                        p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                        If p < 0 Then
                            MsgBox("Not Found")
                            ' Without the block the arpeggio controls keep what they show.
                            GoTo noarp
                        End If

                        p += 11
                        If DumpP(i)(p) = 0 Then
                            arpSw(i).Checked = False
                        Else
                            arpSw(i).Checked = True
                        End If
                        arpSw(i).Visible = True
                        If DumpP(i)(p + 3) = 0 Then
                            arpOnlySw(i).Checked = False
                        Else
                            arpOnlySw(i).Checked = True
                        End If
                        arpOnlySw(i).Visible = True

                        ' The stored byte is used directly as the index, so it must be 0–2 to
                        ' match the three items. The arpHold handler does not test Silent, so a
                        ' changed index is also sent back.
                        arpHold(i).SelectedIndex = DumpP(i)(p + 7)
                        arpHold(i).Visible = True
noarp:
                        pedit(i).Visible = True
                        psave(i).Visible = True

                        GoTo cont

                    End If
                End If
cont:
            Next
            PerformanceTBL.ResumeLayout()

            ' 現在のインサーションを取得
            ' インサーションのパラメータをアップデート
            For i = 0 To 15

                ' Insertion types per part: category and type are the first two data bytes of the
                ' &H20 + part and &H30 + part blocks. The B block is read only when A exists, and
                ' the names are reset only when both exist.
                MidiHead(8) = &H31
                MidiHead(9) = &H20 + i
                p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                If p >= 0 Then
                    p += 11
                    InsATypeCat(i) = DumpP(i)(p)
                    InsAType(i) = DumpP(i)(p + 1)

                    MidiHead(8) = &H31
                    MidiHead(9) = &H30 + i
                    p = ByteSearch(DumpP(i), RecvLenP(i), MidiHead, 11, 0)
                    If p >= 0 Then
                        p += 11
                        InsBTypeCat(i) = DumpP(i)(p)
                        InsBType(i) = DumpP(i)(p + 1)
                        For j = 0 To 23
                            InsAParamName(i)(j) = ""
                            InsBParamName(i)(j) = ""
                        Next
                        ' Rows whose columns 0 and 1 equal the category and type supply names: a
                        ' "Type" row gives the type name from column 11, and a "Param" row gives
                        ' the name for the index in column 9 from column 10. Columns 0 and 1 of
                        ' every row, and column 9 of each matching row, must parse as integers,
                        ' since And evaluates both sides. Type names are not cleared, so a type
                        ' without a Type row keeps the previous name.
                        For Each arry As Array In EffectParam
                            If Integer.Parse(arry(0)) = InsATypeCat(i) And Integer.Parse(arry(1)) = InsAType(i) Then
                                If arry(8) = "Type" Then
                                    InsATypeName(i) = arry(11)
                                End If
                                For j = 0 To 23
                                    ' The inner loop only checks that the index is 0–23; an index
                                    ' outside that range is ignored.
                                    If arry(8) = "Param" And Integer.Parse(arry(9)) = j Then
                                        InsAParamName(i)(j) = arry(10)
                                        Exit For
                                    End If
                                Next
                            End If
                            If Integer.Parse(arry(0)) = InsBTypeCat(i) And Integer.Parse(arry(1)) = InsBType(i) Then
                                If arry(8) = "Type" Then
                                    InsBTypeName(i) = arry(11)
                                End If
                                For j = 0 To 23
                                    If arry(8) = "Param" And Integer.Parse(arry(9)) = j Then
                                        InsBParamName(i)(j) = arry(10)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            'SystemData
            MidiHead(8) = &H30
            ' The common effect blocks follow: &H30 with mid bytes &H43, &H44, &H41, &H42 and
            ' &H46, each giving category and type from its first two data bytes. The first absent
            ' one ends the method with 0, and the later fields keep their previous values.
            MidiHead(9) = &H43
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Data Not found")
                retval = 0
                GoTo Cexit
            End If
            p += 11
            ADInsATypeCat = DumpC(p)
            ADInsAType = DumpC(p + 1)

            MidiHead(8) = &H30
            MidiHead(9) = &H44
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Data Not found")
                retval = 0
                GoTo Cexit
            End If
            p += 11
            ADInsBTypeCat = DumpC(p)
            ADInsBType = DumpC(p + 1)

            MidiHead(8) = &H30
            MidiHead(9) = &H41
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Data Not found")
                retval = 0
                GoTo Cexit
            End If
            p += 11
            RevTypeCat = DumpC(p)
            RevType = DumpC(p + 1)

            MidiHead(8) = &H30
            MidiHead(9) = &H42
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Data Not found")
                retval = 0
                GoTo Cexit
            End If
            p += 11
            VarTypeCat = DumpC(p)
            VarType = DumpC(p + 1)

            MidiHead(8) = &H30
            MidiHead(9) = &H46
            p = ByteSearch(DumpC, RecvLenC, MidiHead, 11, 0)
            If p < 0 Then
                MsgBox("Data Not found")
                retval = 0
                GoTo Cexit
            End If
            p += 11
            MfxTypeCat = DumpC(p)
            MfxType = DumpC(p + 1)

            ' All five parameter-name tables are cleared before the single pass over EffectParam
            ' fills them.
            For i = 0 To 23
                ADInsAParamName(i) = ""
                ADInsBParamName(i) = ""
                RevParamName(i) = ""
                VarParamName(i) = ""
                MfxParamName(i) = ""
            Next
            For Each arry1 As Array In EffectParam
                If Integer.Parse(arry1(0)) = ADInsATypeCat And Integer.Parse(arry1(1)) = ADInsAType Then
                    If arry1(8) = "Type" Then
                        ADInsATypeName = arry1(11)
                    End If
                    For i = 0 To 23
                        If arry1(8) = "Param" And Integer.Parse(arry1(9)) = i Then
                            ADInsAParamName(i) = arry1(10)
                            Exit For
                        End If
                    Next
                End If
                If Integer.Parse(arry1(0)) = ADInsBTypeCat And Integer.Parse(arry1(1)) = ADInsBType Then
                    If arry1(8) = "Type" Then
                        ADInsBTypeName = arry1(11)
                    End If
                    For i = 0 To 23
                        If arry1(8) = "Param" And Integer.Parse(arry1(9)) = i Then
                            ADInsBParamName(i) = arry1(10)
                            Exit For
                        End If
                    Next
                End If
                If Integer.Parse(arry1(0)) = RevTypeCat And Integer.Parse(arry1(1)) = RevType Then
                    If arry1(8) = "Type" Then
                        RevTypeName = arry1(11)
                    End If
                    For i = 0 To 23
                        If arry1(8) = "Param" And Integer.Parse(arry1(9)) = i Then
                            RevParamName(i) = arry1(10)
                            Exit For
                        End If
                    Next
                End If
                If Integer.Parse(arry1(0)) = VarTypeCat And Integer.Parse(arry1(1)) = VarType Then
                    If arry1(8) = "Type" Then
                        VarTypeName = arry1(11)
                    End If
                    For i = 0 To 23
                        If arry1(8) = "Param" And Integer.Parse(arry1(9)) = i Then
                            VarParamName(i) = arry1(10)
                            Exit For
                        End If
                    Next
                End If
                If Integer.Parse(arry1(0)) = MfxTypeCat And Integer.Parse(arry1(1)) = MfxType Then
                    If arry1(8) = "Type" Then
                        MfxTypeName = arry1(11)
                    End If
                    For i = 0 To 23
                        If arry1(8) = "Param" And Integer.Parse(arry1(9)) = i Then
                            MfxParamName(i) = arry1(10)
                            Exit For
                        End If
                    Next
                End If
            Next
            retval = 1

        End If

Cexit:
        Return retval

    End Function

    ''' <summary>
    ''' Opens the search dialog for the whole performance (PartNo -1), passing part 1's categories.
    ''' If the dialog reports a change, everything is re-read and redisplayed.
    ''' </summary>
    Private Sub PerfChange_Click(sender As Object, e As EventArgs) Handles PerfChange.Click
        Dim f As New CategorySearch

        PartNo = -1
        PartName = PerformanceName.Text
        PCategory = cat(0).Text
        PSubCategory = subcat(0).Text

        f.ShowDialog(Me)

        If f.Changed And Online = 1 Then
            GetCurrentBuffer(-1)
            DispPerformance()
        End If

        f.Dispose()
        ActiveControl = Nothing
    End Sub

    Private Sub AboutBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutBtn.Click

        Dim Dialog As AboutBox1

        PartNo = -1
        PartType = "Common"
        Dialog = New AboutBox1
        Dialog.ShowDialog(Me)
        Dialog.Dispose()

        ' EditDialogから使ったフォーカスを奪還
        ActiveControl = Nothing
    End Sub

#End Region

#Region "SysEx"

    ''' <summary>
    ''' Requests one system value and waits for the answer. The request is 10 bytes, with ProductId
    ''' at index 5 and the address at 6–8. The first SysEx message to arrive within 100 empty polls
    ''' (about 2 seconds) is taken as the reply, whatever address it carries. Bytes from index 9
    ''' onward are copied into buffer and ret - 10 is returned: an 11-byte reply copies its value
    ''' and the closing F7 and returns 1. A timeout, a reply under 11 bytes or one of 512 or more
    ''' returns 0.
    ''' </summary>
    Public Function GetSysParam(ah As Byte, am As Byte, al As Byte, ByVal buffer() As Byte, len As Integer) As Integer
        Dim i As Integer
        Dim MidiMsg() As Byte = {&HF0, &H43, &H30, &H7F, &H1C, 0, ah, am, al, &HF7}
        Dim ret As Integer
        Dim wait As Integer
        Dim MidiBuf(512) As Byte

        ' Online is checked before anything is sent, so offline or with Online 2 the call returns
        ' 0 without a request.
        If Online <> 1 Then Return 0

        MidiMsg(5) = ProductId
        ' The send result is overwritten by the first read, so a failed send shows up only as a
        ' timeout.
        ret = MIDIOut_PutMIDIMessage(pMIDI1Out, MidiMsg, 10)

        wait = 100

        ' The poll timer is stopped so that myTimer_Tick cannot consume the reply from the
        ' same input port.
        myTimer.Stop()

        While wait > 0
            ret = MIDIIn_GetMIDIMessage(pMIDI1In, MidiBuf, 512)
            If ret = 0 Then
                wait -= 1
                Thread.Sleep(20)
                Continue While
            End If
            ' Non-SysEx input such as notes is discarded without using a retry.
            If MidiBuf(0) <> &HF0 Then
                Continue While
            End If

            Exit While
        End While

        myTimer.Enabled = True

        If (ret < 11) Then
            Return 0
        End If

        If (ret >= 512) Then
            Return 0
        End If

        ' buffer must hold ret - 9 bytes; DispSystem passes a 17-byte array.
        For i = 0 To ret - 10
            buffer(i) = MidiBuf(i + 9)
        Next

        Return ret - 10

    End Function
    ''' <summary>
    ''' Sends one parameter write: header and address in bytes 0–8, len data bytes from index 9,
    ''' then the F7 already in the next slot. With len 1 the message is 11 bytes. The array holds 15
    ''' bytes, so a len above 5 is refused with 0. Offline it also returns 0; otherwise it returns
    ''' the output call's result.
    ''' </summary>
    Public Function PutSysParam(ah As Byte, am As Byte, al As Byte, ByVal buffer() As Byte, len As Integer) As Integer
        Dim i As Integer
        Dim MidiMsg() As Byte = {&HF0, &H43, &H10, &H7F, &H1C, 0, ah, am, al, &HF7, &HF7, &HF7, &HF7, &HF7, &HF7}
        Dim ret As Integer
        If Online <> 1 Then Return 0

        If len > 5 Then
            Return 0
        End If

        MidiMsg(5) = ProductId
        For i = 0 To len - 1
            MidiMsg(9 + i) = buffer(i)
        Next
        ret = MIDIOut_PutMIDIMessage(pMIDI1Out, MidiMsg, 10 + len)

        Return ret

    End Function
    ''' <summary>
    ''' Copies a write into the cache without sending anything. It finds the block header with
    ''' address ah am and low byte 0 in DumpC (partno -1) or in the part's dump, then writes len
    ''' bytes at header + 11 + al. For example, a header found at 200 with al 3 is written at 214.
    ''' Returns the header position, or 0 when the header is absent or len exceeds 5.
    ''' </summary>
    Public Function PutSysParamMem(partno As Integer, ah As Byte, am As Byte, al As Byte, ByVal buffer() As Byte, len As Integer) As Integer
        Dim i As Integer
        Dim MidiMsg() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, 0, 0, 0, &H0}
        Dim ofs As Integer

        If len > 5 Then
            Return 0
        End If

        MidiMsg(7) = ProductId
        MidiMsg(8) = ah
        MidiMsg(9) = am
        MidiMsg(10) = 0

        If partno = -1 Then
            ofs = ByteSearch(DumpC, RecvLenC, MidiMsg, 11, 0)
            If ofs < 0 Then
                Return 0
            End If
            For i = 0 To len - 1
                DumpC(ofs + 11 + al + i) = buffer(i)
            Next
        Else
            ofs = ByteSearch(DumpP(partno), RecvLenP(partno), MidiMsg, 11, 0)
            If ofs < 0 Then
                Return 0
            End If

            For i = 0 To len - 1
                DumpP(partno)(ofs + 11 + al + i) = buffer(i)
            Next
        End If

        Return ofs
    End Function

    ''' <summary>
    ''' Returns the index of the first place at or after StartIndex where Pattern's first Len bytes
    ''' match, or -1. Pattern(0) is located with Array.IndexOf and then bytes 1 to Len - 1 are
    ''' compared. The search fails once a candidate lies at or past MaxLen, or once StartIndex + Len
    ''' - 1 reaches MaxLen, so MaxLen 0 always gives -1.
    ''' </summary>
    Public Function ByteSearch(ByteArray() As Byte, MaxLen As Integer, _
           Pattern() As Byte, Len As Integer, Optional StartIndex As Integer = 0) As Integer
        '配列ByteArrayList中にPatternに一致するパターンがあればそのインデックスを返す。
        Dim idx As Integer
        Dim i As Integer
        Dim ret As Boolean

        Do
            idx = Array.IndexOf(ByteArray, Pattern(0), StartIndex)
            If idx < 0 Or StartIndex + Len - 1 >= MaxLen Or idx >= MaxLen Then
                idx = -1
                ret = False
                Exit Do
            End If

            ret = True
            For i = 1 To Len - 1
                ' &HFF in the pattern matches any byte. This is how header patterns such as F0 43
                ' 00 7F 1C FF FF id 31 05 00 accept any size bytes. The wildcard does not apply to
                ' Pattern(0).
                If Pattern(i) < &HFF Then
                    If ByteArray(idx + i) <> Pattern(i) Then
                        ret = False
                        Exit For
                    End If
                End If
            Next
            If ret Then
                Exit Do
            End If
            ' After a partial match the search resumes one byte past the candidate, so overlapping
            ' occurrences are still found.
            StartIndex = idx + 1
        Loop

        Return idx
    End Function


    ''' <summary>
    ''' Space forwards a key-down to the window found at load.
    ''' </summary>
    Private Sub Form1_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Space Then
            SendSpacekeyToCubase()
        End If
    End Sub

    ''' <summary>
    ''' Clearing ActiveControl leaves no child focused, so key presses reach the form's own KeyUp
    ''' handler. The many handlers here that clear it keep the space key working.
    ''' </summary>
    Private Sub Form1_Click(sender As Object, e As EventArgs) Handles Me.Click
        ActiveControl = Nothing
    End Sub


    ''' <summary>
    ''' Sends only a key-down, with no key-up, and only when the window was found at load.
    ''' </summary>
    Public Sub SendSpacekeyToCubase()
        If (IsCubaseRunning) Then
            ' &H100 is WM_KEYDOWN and &H20 the space key.
            SendMessage(hdl, &H100, &H20, 0)
        End If
    End Sub
#End Region

#Region "add 20150721"

    ''' <summary>
    ''' Common-level dialog, opened after the same PartNo and PartType setup as CommonEdit_Click.
    ''' </summary>
    Private Sub SuperKnobEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuperKnobEdit.Click

        Dim Dialog As SuperKnob

        PartNo = -1
        PartType = "Common"
        Dialog = New SuperKnob

        Dialog.ShowDialog(Me)
        Dialog.Dispose()

        ' EditDialogから使ったフォーカスを奪還
        ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Same setup as SuperKnobEdit_Click for another common-level dialog.
    ''' </summary>
    Private Sub MotionSeqEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotionSeqEdit.Click

        Dim Dialog As MotionSeq

        PartNo = -1
        PartType = "Common"
        Dialog = New MotionSeq

        Dialog.ShowDialog(Me)
        Dialog.Dispose()

        ' EditDialogから使ったフォーカスを奪還
        ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 to system address 0 0 &amp;H9, the value DispSystem reads back. The dump cache
    ''' is not involved.
    ''' </summary>
    Private Sub LocalControlSw_CheckedChanged(sender As Object, e As EventArgs) Handles LocalControlSw.CheckedChanged
        Dim b(16) As Byte

        If Online <> 1 Then Exit Sub

        If LocalControlSw.CheckState = CheckState.Checked Then
            b(0) = 1
        Else
            b(0) = 0
        End If
        If PutSysParam(&H0, &H0, &H9, b, 1) = 0 Then
            MsgBox("MIDI SEND Error")
        End If
        ActiveControl = Nothing

    End Sub

    ''' <summary>
    ''' Same as LocalControlSw_CheckedChanged, for system address 0 0 &amp;H27.
    ''' </summary>
    Private Sub DirectMonitorSw_CheckedChanged(sender As Object, e As EventArgs) Handles DirectMonitorSw.CheckedChanged
        Dim b(16) As Byte

        If Online <> 1 Then Exit Sub

        If DirectMonitorSw.CheckState = CheckState.Checked Then
            b(0) = 1
        Else
            b(0) = 0
        End If
        If PutSysParam(&H0, &H0, &H27, b, 1) = 0 Then
            MsgBox("MIDI SEND Error")
        End If
        ActiveControl = Nothing

    End Sub

    ''' <summary>
    ''' Tests neither Silent nor Online. When DispPerformance changes Checked, the value is sent
    ''' again, though PutSysParam sends nothing unless Online is 1. The cache byte that
    ''' DispPerformance reads is rewritten either way.
    ''' </summary>
    Private Sub arpMasterSw_CheckedChanged(sender As CheckBox, e As EventArgs) Handles arpMasterSw.CheckedChanged
        Dim b(2) As Byte

        b(0) = sender.CheckState
        PutSysParam(&H30, &H47, &H3, b, 1)
        PutSysParamMem(-1, &H30, &H47, &H3, b, 1)
    End Sub

    ''' <summary>
    ''' Sends SelectedIndex as offset 7 of the part's &amp;H60 + part block and patches DumpP. Like
    ''' arpMasterSw_CheckedChanged, it does not test Silent.
    ''' </summary>
    Private Sub ArpHold_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim partno As Integer
        Dim b(2) As Byte

        partno = Array.IndexOf(arpHold, sender)
        b(0) = sender.SelectedIndex
        PutSysParam(&H31, &H60 + partno, &H7, b, 1)
        PutSysParamMem(partno, &H31, &H60 + partno, &H7, b, 1)
    End Sub

    ''' <summary>
    ''' Appends every row of the performance list chosen by ProductId to csvRecords. The file is
    ''' read from the working directory in code page 932, with quoted fields and trimmed whitespace.
    ''' This method does not clear csvRecords first, so a second call adds the rows again.
    ''' </summary>
    Private Sub readPerformanceList()
        Dim tfp As TextFieldParser
        Dim fields As String()

        Dim fname As String = "PerformanceListMontage.csv"
        If ProductId = &H7 Then
            fname = "PerformanceListModx.csv"
        End If
        tfp = New TextFieldParser(fname, System.Text.Encoding.GetEncoding(932))
        tfp.TextFieldType = FieldType.Delimited
        tfp.Delimiters = New String() {","}
        tfp.HasFieldsEnclosedInQuotes = True
        tfp.TrimWhiteSpace = True

        ' 末尾まで繰り返す
        Do Until tfp.EndOfData
            ' フィールドを読み込む
            fields = tfp.ReadFields()
            ' 読み込んだデータを追加
            csvRecords.Add(fields)
        Loop

        ' 閉じる
        tfp.Close()
    End Sub

    ''' <summary>
    ''' Same reader for EffectParamList.csv. Its rows feed the type and parameter name lookups in
    ''' DispPerformance.
    ''' </summary>
    Private Sub readEffectParamList()
        Dim tfp As TextFieldParser
        Dim fields As String()

        Dim fname As String = "EffectParamList.csv"
        tfp = New TextFieldParser(fname, System.Text.Encoding.GetEncoding(932))
        tfp.TextFieldType = FieldType.Delimited
        tfp.Delimiters = New String() {","}
        tfp.HasFieldsEnclosedInQuotes = True
        tfp.TrimWhiteSpace = True

        ' 末尾まで繰り返す
        Do Until tfp.EndOfData
            ' フィールドを読み込む
            fields = tfp.ReadFields()
            ' 読み込んだデータを追加
            EffectParam.Add(fields)
        Loop

        ' 閉じる
        tfp.Close()

    End Sub

    ''' <summary>
    ''' Same reader for WaveformList.csv, filling Waveform.
    ''' </summary>
    Private Sub readWaveformList()
        Dim tfp As TextFieldParser
        Dim fields As String()

        Dim fname As String = "WaveformList.csv"
        tfp = New TextFieldParser(fname, System.Text.Encoding.GetEncoding(932))
        tfp.TextFieldType = FieldType.Delimited
        tfp.Delimiters = New String() {","}
        tfp.HasFieldsEnclosedInQuotes = True
        tfp.TrimWhiteSpace = True

        ' 末尾まで繰り返す
        Do Until tfp.EndOfData
            ' フィールドを読み込む
            fields = tfp.ReadFields()
            ' 読み込んだデータを追加
            Waveform.Add(fields)
        Loop

        ' 閉じる
        tfp.Close()

    End Sub

    ''' <summary>
    ''' On each activation, including the return from a dialog, focus is dropped from child controls
    ''' so that the form keeps receiving the space key.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Same reader for ArpList.csv, filling ArpList.
    ''' </summary>
    Private Sub readArpList()
        Dim tfp As TextFieldParser
        Dim fields As String()

        Dim fname As String = "ArpList.csv"
        tfp = New TextFieldParser(fname, System.Text.Encoding.GetEncoding(932))
        tfp.TextFieldType = FieldType.Delimited
        tfp.Delimiters = New String() {","}
        tfp.HasFieldsEnclosedInQuotes = True
        tfp.TrimWhiteSpace = True

        ' 末尾まで繰り返す
        Do Until tfp.EndOfData
            ' フィールドを読み込む
            fields = tfp.ReadFields()
            ' 読み込んだデータを追加
            ArpList.Add(fields)
        Loop

        ' 閉じる
        tfp.Close()
    End Sub

    ''' <summary>
    ''' A folder under the roaming application-data path, named from the assembly's company and
    ''' product names. It ends with a separator, so file names such as "Dump_C.bin" can be appended
    ''' directly.
    ''' </summary>
    Private Shared Function GetSettingPath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.CompanyName & "\" & Application.ProductName & "\")
    End Function

    ''' <summary>
    ''' Sums Len bytes from StartIndex modulo 128 and returns the value that brings the total back
    ''' to 0 modulo 128. For example, bytes 16, 32 and 5 sum to 53, giving 75; a sum of 0 gives 0.
    ''' </summary>
    Private Function Checksum(ByVal ByteArray() As Byte, ByVal StartIndex As Integer, ByVal Len As Integer) As Byte
        Dim sum1 As Integer = 0
        Dim i As Integer

        i = StartIndex
        While (i <= StartIndex + Len - 1)
            sum1 = (sum1 + ByteArray(i)) Mod 128
            i = i + 1
        End While

        Return (128 - sum1) Mod 128
    End Function

    ''' <summary>
    ''' Copies one dump message into a fresh 513-byte array aimed at partno. Byte 2 becomes 0, byte
    ''' 7 becomes ProductId, and the part is rewritten according to the address high byte in byte 8.
    ''' In the block cases the copy runs through index len + 8, the closing F7, and includes the
    ''' checksum slot at len + 7, which pfileload then overwrites.
    ''' </summary>
    Private Function ConvertPartNo(ByVal msg() As Byte, ByVal partno As Integer) As Byte()
        Dim i As Integer
        Dim resba(512) As Byte
        Dim len As Integer

        resba(0) = &HF0
        resba(1) = &H43
        resba(2) = 0
        resba(3) = &H7F
        resba(4) = &H1C
        resba(5) = msg(5)
        resba(6) = msg(6)
        len = msg(5) * 128 + msg(6)
        resba(7) = ProductId
        Select Case msg(8)
            ' High bytes &HE and &HF get a fixed 13-byte form, with the part at index 10 and F7 at
            ' 12; nothing past that is copied.
            Case &HE, &HF
                resba(8) = msg(8)
                resba(9) = msg(9)
                resba(10) = partno
                resba(11) = 0
                resba(12) = &HF7
            ' For these block groups the low four bits of byte 9 carry the part. For example, &H62
            ' from part 2 loaded into part 5 becomes (&H62 And &H70) + 5 = &H65.
            Case &H31 To &H38
                resba(8) = msg(8)
                resba(9) = (msg(9) And &H70) + partno
                resba(10) = msg(10)
                For i = 11 To len + 8
                    resba(i) = msg(i)
                Next
            Case &H41, &H42
                resba(8) = msg(8)
                resba(9) = (msg(9) And &H70) + partno
                resba(10) = msg(10)
                For i = 11 To len + 8
                    resba(i) = msg(i)
                Next
            Case &H48, &H49
                resba(8) = msg(8)
                resba(9) = (msg(9) And &H70) + partno
                resba(10) = msg(10)
                For i = 11 To len + 8
                    resba(i) = msg(i)
                Next
            ' Here the part is carried in byte 8 itself, so &H53 from part 3 becomes &H50 +
            ' partno.
            Case &H50 To &H5F
                resba(8) = &H50 + partno
                resba(9) = msg(9)
                resba(10) = msg(10)
                For i = 11 To len + 8
                    resba(i) = msg(i)
                Next
            ' Any other address is copied unchanged from byte 8 on, keeping the source bytes 9 and
            ' 10, and a message box reports the failed conversion.
            Case Else
                For i = 8 To len + 8
                    resba(i) = msg(i)
                Next
                MsgBox("Convert Error")
        End Select

        Return resba
    End Function

#End Region
End Class
