Imports System.ComponentModel

''' <summary>
''' Runs a job on a BackgroundWorker while a modal window shows its progress. ShowDialog ends with
''' OK (Result holds the job's result), Abort ([Error] holds the exception) or Cancel, and only once
''' the worker has finished.
''' </summary>
Public Class ProgressDialog
    Inherits System.Windows.Forms.Form

    Private WithEvents Worker As New BackgroundWorker
    Private CancelBtn As New Button
    Private ProgressBar1 As New ProgressBar
    Private MessageLabel As New Label
    Private Argument As Object
    Private Done As Boolean

    Public ReadOnly Property Result As Object
    Public ReadOnly Property [Error] As Exception

    Public Sub New(caption As String, doWork As DoWorkEventHandler, argument As Object)
        Text = caption
        Me.Argument = argument
        Worker.WorkerReportsProgress = True
        Worker.WorkerSupportsCancellation = True
        AddHandler Worker.DoWork, doWork
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 100)
        MessageLabel.SetBounds(12, 10, 336, 20)
        ProgressBar1.SetBounds(12, 34, 336, 20)
        CancelBtn.SetBounds(273, 64, 75, 25)
        CancelBtn.Text = "Cancel"
        CancelBtn.DialogResult = DialogResult.Cancel
        Controls.AddRange({MessageLabel, ProgressBar1, CancelBtn})
        CancelButton = CancelBtn
    End Sub

    Private Sub ProgressDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Worker.RunWorkerAsync(Argument)
    End Sub

    Private Sub Worker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles Worker.ProgressChanged
        ' The job reports up to 101 percent, so the value is held inside the bar's range.
        ProgressBar1.Value = Math.Max(ProgressBar1.Minimum, Math.Min(ProgressBar1.Maximum, e.ProgressPercentage))
        MessageLabel.Text = CStr(e.UserState)
    End Sub

    Private Sub Worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles Worker.RunWorkerCompleted
        Done = True
        If e.Error IsNot Nothing Then
            _Error = e.Error
            DialogResult = DialogResult.Abort
        ElseIf e.Cancelled OrElse Worker.CancellationPending Then
            DialogResult = DialogResult.Cancel
        Else
            _Result = e.Result
            DialogResult = DialogResult.OK
        End If
    End Sub

    ' Cancel, ESC and the X button ask the worker to stop; the window stays until it has finished.
    Private Sub ProgressDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Done Then Exit Sub
        e.Cancel = True
        Worker.CancelAsync()
        CancelBtn.Enabled = False
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Worker.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
