''' <summary>
''' Offers the FM algorithms 1 to 88 with their pictures. Choosing one writes it (0-based) to byte 79
''' of the owning Form2's FM block 48 pp, sets AlChanged and closes.
''' </summary>
Public Class AlgorithmSelect
    Inherits System.Windows.Forms.Form

    Public AlChanged As Boolean

    Public Sub New()
        Dim List As New FlowLayoutPanel
        Text = "Algorithm"
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(900, 600)
        List.Dock = DockStyle.Fill
        List.AutoScroll = True
        For n As Integer = 1 To 88
            Dim Pict As New PictureBox
            Pict.Size = New Size(160, 120)
            Pict.SizeMode = PictureBoxSizeMode.StretchImage
            Pict.BorderStyle = BorderStyle.FixedSingle
            Pict.Image = My.Resources.ResourceManager.GetObject("al" & n.ToString("D2"))
            Pict.Tag = n
            Dim Caption As New Label
            Caption.Text = n.ToString
            Caption.AutoSize = True
            Pict.Controls.Add(Caption)
            AddHandler Pict.Click, AddressOf Algorithm_Click
            AddHandler Caption.Click, Sub(sender, e) Algorithm_Click(Pict, e)
            List.Controls.Add(Pict)
        Next
        Controls.Add(List)
    End Sub

    Private Sub Algorithm_Click(sender As Object, e As EventArgs)
        Dim f2 As Form2 = CType(Owner, Form2)
        Dim f1 As Form1
        ' Form2's owner is Form1 itself or a window that Form1 owns, as in Form2_Load.
        If (f2.Owner.Name = "Form1") Then
            f1 = CType(f2.Owner, Form1)
        Else
            f1 = CType(f2.Owner.Owner, Form1)
        End If
        Dim b(2) As Byte
        b(0) = sender.Tag - 1
        f1.PutSysParam(&H48, f2.PartNo, 79, b, 1)
        f1.PutSysParamMem(f2.PartNo, &H48, f2.PartNo, 79, b, 1)
        AlChanged = True
        Close()
    End Sub
End Class
