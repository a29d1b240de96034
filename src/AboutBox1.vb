''' <summary>
''' The about box: the program's title and version, and OK.
''' </summary>
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Dim Info As New Label
        Dim OKButton As New Button
        Text = "About " & My.Application.Info.Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ' The label and button bounds below are fixed pixel positions inside this 300 by 110 area.
        ClientSize = New Size(300, 110)
        Info.SetBounds(12, 12, 276, 50)
        Info.Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString
        OKButton.SetBounds(213, 75, 75, 25)
        OKButton.Text = "OK"
        ' Setting DialogResult lets a click close the form when it is shown with ShowDialog, with
        ' no Click handler needed.
        OKButton.DialogResult = DialogResult.OK
        Controls.AddRange({Info, OKButton})
        AcceptButton = OKButton
        ' Enter and Esc both press the same OK button, so either key closes the dialog.
        CancelButton = OKButton
    End Sub
End Class
