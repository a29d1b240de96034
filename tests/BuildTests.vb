Imports System.ComponentModel

Public Class BuildTests
    <Fact>
    Public Sub ProgressDialogRunsTheJobWithItsArgumentAndEndsOK()
        Dim seen As Object = Nothing
        ' ProgressDialog takes a title, a worker handler and an argument, and the 7 arrives as
        ' e.Argument; with no OnDialog action queued, ShowDialog returning shows the dialog closes
        ' itself when the job ends.
        Dim dialog As New ProgressDialog("Now Receiving...", Sub(sender, e)
                                                                  seen = e.Argument
                                                                  ' Form1's job reports up to 101 percent.
                                                                  CType(sender, BackgroundWorker).ReportProgress(101, "Part16")
                                                                  ' The value put in e.Result is what dialog.Result
                                                                  ' returns after ShowDialog.
                                                                  e.Result = 5
                                                              End Sub, 7)
        Assert.Equal(DialogResult.OK, dialog.ShowDialog())
        Assert.Equal(7, seen)
        Assert.Equal(5, dialog.Result)
        dialog.Dispose()
    End Sub

    <Fact>
    Public Sub ProgressDialogEndsWithAbortAndTheErrorWhenTheJobThrows()
        Dim dialog As New ProgressDialog("Now Receiving...", Sub(sender, e)
                                                                  Throw New InvalidOperationException("no reply")
                                                              End Sub, -1)
        ' An exception thrown by the job ends the dialog with Abort and is kept in Error instead
        ' of escaping ShowDialog.
        Assert.Equal(DialogResult.Abort, dialog.ShowDialog())
        Assert.Equal("no reply", dialog.Error.Message)
        dialog.Dispose()
    End Sub

    <Fact>
    Public Sub ChoosingAnAlgorithmWritesByte79OfTheFMPartAndSetsAlChanged()
        Dim f1 = Connect()
        Dim changed As Boolean
        ClearLog()
        ' The AlgorithmSelect action is queued inside the Form2 action, before the picture click
        ' that opens it; the watch timer can serve it because Form2's action itself runs from the
        ' message loop.
        OnDialog(Of Form2)(Sub(f2)
                               f2.PageTabs.SelectedIndex = 8
                               OnDialog(Of AlgorithmSelect)(Sub(a)
                                                                Dim pict = CType(a.Controls(0), FlowLayoutPanel).Controls.Cast(Of Control).First(Function(c) CInt(c.Tag) = 10)
                                                                Invoke(pict, "OnClick", EventArgs.Empty)
                                                                changed = a.AlChanged
                                                            End Sub)
                               Invoke(f2, "AlgorithmPicture_Click", f2, EventArgs.Empty)
                           End Sub)
        Item(Of Button)(f1, "pedit", 1).PerformClick()
        Assert.True(changed)
        ' Choosing the picture tagged 10 stores 9 at byte 79 (&H4F) of block 48 01 in part 1's
        ' cache, the same offset and value the write message carries.
        Assert.Equal(9, f1.DumpP(1)(Block(f1, 1, &H48, 1) + 79))
        Assert.Contains(Hex(&HF0, &H43, &H10, &H7F, &H1C, 2, &H48, 1, &H4F, 9, &HF7), Sent())
        Release(f1)
    End Sub
End Class
