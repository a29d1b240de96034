Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as a user would: the main window connected to the MIDI stand-in's instrument
''' port with the sample memory. Modal windows the program opens are answered by the actions queued
''' with OnDialog; message boxes are closed and their texts kept in Messages.
''' </summary>
Public Module Harness
    Public ReadOnly Base As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly LogFile As String = Path.Combine(Base, "midi.log")
    Public ReadOnly InputFile As String = Path.Combine(Base, "midi.in")
    Public Messages As New List(Of String)
    ''' <summary>What went wrong inside a dialog's action; Release throws it.</summary>
    Public Failures As New List(Of Exception)
    Private Pending As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private WithEvents Watch As Timer
    Private WatchThread As Threading.Thread

    Sub New()
        Directory.SetCurrentDirectory(Base)
        Environment.SetEnvironmentVariable("MIDIIO_PORTS", "MONTAGE-1;Other Synth")
        Environment.SetEnvironmentVariable("MIDIIO_MEMORY", Path.Combine(Base, "memory"))
        Environment.SetEnvironmentVariable("MIDIIO_LOG", LogFile)
        Environment.SetEnvironmentVariable("MIDIIO_INPUT", InputFile)
    End Sub

    ''' <summary>A main window, shown and connected to the named port, with the log emptied.</summary>
    Public Function Connect(Optional port As String = "MONTAGE-1") As Form1
        Failures.Clear()
        ' A window left open by a failed test would still poll the stand-in.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            Release(f)
        Next
        File.WriteAllText(LogFile, "")
        File.WriteAllText(InputFile, "")
        Dim f1 As New Form1
        StartWatch()
        f1.Show()
        Application.DoEvents()
        f1.PortSelect.Text = port
        f1.BtnOpen.PerformClick()
        Application.DoEvents()
        Return f1
    End Function

    ''' <summary>
    ''' Closes a window without its FormClosed handler: Form1's calls Application.Exit, whose quit
    ''' message would end the next test's modal windows.
    ''' </summary>
    Public Sub Release(f As Form)
        If TypeOf f Is Form1 Then CType(f, Form1).Online = 0
        f.Dispose()
        ThrowFailures()
    End Sub

    Private Sub ThrowFailures()
        If Failures.Count = 0 Then Exit Sub
        Dim ex = Failures(0)
        Failures.Clear()
        Throw New Exception("A dialog's action failed", ex)
    End Sub

    ''' <summary>The messages the stand-in received since the log was last emptied.</summary>
    Public Function Sent() As String()
        ThrowFailures()
        Return File.ReadAllLines(LogFile)
    End Function

    Public Sub ClearLog()
        File.WriteAllText(LogFile, "")
    End Sub

    ''' <summary>Queues an action for the next modal window of type T; the window is closed after it.</summary>
    Public Sub OnDialog(Of T As Form)(act As Action(Of T))
        Pending.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(CType(f, T))))
        StartWatch()
    End Sub

    ''' <summary>The watch runs on the thread of the test, where the program's windows live.</summary>
    Public Sub StartWatch()
        If WatchThread Is Threading.Thread.CurrentThread Then Exit Sub
        If Watch IsNot Nothing Then Watch.Dispose()
        WatchThread = Threading.Thread.CurrentThread
        Watch = New Timer With {.Interval = 100}
        Watch.Start()
    End Sub

    Private Sub Watch_Tick(sender As Object, e As EventArgs) Handles Watch.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse Not f.Modal Then Continue For
            If f.GetType().Name.Contains("MessageBox") Then
                Messages.Add(String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                f.Close()
                Continue For
            End If
            Dim i As Integer = Pending.FindIndex(Function(p) p.Key Is f.GetType())
            If i < 0 Then Continue For
            Dim act = Pending(i).Value
            Pending.RemoveAt(i)
            ' The action runs from the message loop, so this timer can serve the windows it opens.
            f.BeginInvoke(Sub()
                              Try
                                  act(f)
                              Catch ex As Exception
                                  Failures.Add(ex)
                              Finally
                                  If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                              End Try
                          End Sub)
        Next
    End Sub

    ''' <summary>Lets the program's timers run until the condition holds, at most three seconds.</summary>
    Public Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim limit = Date.Now.AddSeconds(3)
        Do Until condition() OrElse Date.Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    ''' <summary>Calls a method of the program that is not reachable from outside its class.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim m = target.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(target, args)
    End Function

    Public Function Field(target As Object, name As String) As Object
        ' A WithEvents field is a property whose value is kept in a field named with an underscore.
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Return If(target.GetType().GetField(name, flags), target.GetType().GetField("_" & name, flags)).GetValue(target)
    End Function

    ''' <summary>An element of a control array that the program keeps in a field.</summary>
    Public Function Item(Of T As Control)(target As Object, name As String, index As Integer) As T
        Return CType(CType(Field(target, name), Array).GetValue(index), T)
    End Function

    ''' <summary>The data offset of block ah am 00 in a cached dump, or -1.</summary>
    Public Function Block(f1 As Form1, part As Integer, ah As Byte, am As Byte) As Integer
        Dim pattern() As Byte = {&HF0, &H43, 0, &H7F, &H1C, &HFF, &HFF, f1.ProductId, ah, am, 0}
        Dim p As Integer
        If part < 0 Then
            p = f1.ByteSearch(f1.DumpC, f1.RecvLenC, pattern, 11, 0)
        Else
            p = f1.ByteSearch(f1.DumpP(part), f1.RecvLenP(part), pattern, 11, 0)
        End If
        Return If(p < 0, -1, p + 11)
    End Function

    ''' <summary>Message text in the log's form: hex bytes separated by spaces.</summary>
    Public Function Hex(ParamArray bytes As Integer()) As String
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function
End Module

Public Module Knobs
    ''' <summary>Turns a knob to a value and lets go of it, as the mouse does.</summary>
    Public Sub Turn(knob As CustomKnob, value As Integer)
        knob.Value = value
        Invoke(knob, "Me_MouseUp", knob, EventArgs.Empty)
    End Sub
End Module
