Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub ElName_Click(sender As Button, e As EventArgs)
        ' AWMEl is a String, so the index is stored as text and converted back when it is used as
        ' an array index below.
        AWMEl = Array.IndexOf(ElName, sender)
        ' Integer.Parse throws if the label text isn't a plain integer.
        AWMWFNumber = Integer.Parse(ElWFNo(AWMEl).Text)

        Dim ws1 As New WaveSearch()
        ' ShowDialog blocks until the dialog closes, so Changed is read only after the user is
        ' done.
        ws1.ShowDialog(Me)
        If ws1.Changed Then
            DispAWMAll()
        End If
        ' A form shown with ShowDialog isn't disposed when it closes, so it is released here.
        ws1.Dispose()

        ElSelect(AWMEl).PerformClick()
        ' Leaves no control focused once the dialog has returned.
        Me.ActiveControl = Nothing
    End Sub

    Private Sub AWMEditElSw_CheckedChanged(sender As CheckBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(ElSw, sender)
        With f1
            Dim data(2) As Byte
            ' CheckState gives 0 for unchecked, 1 for checked and 2 for indeterminate.
            data(0) = CByte(sender.CheckState)
            ' The address is 16 * element + part, so with PartNo below 16, element 2 of part 3
            ' gives 35. The instrument gets the byte first, then the memory copy stores the same
            ' byte. Only the first byte of the three-byte array is sent (count 1).
            .PutSysParam(&H41, 16 * i + PartNo, 0, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 0, data, 1)
        End With
    End Sub

    Private Sub XA_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(XA, sender)
        With f1
            Dim data(2) As Byte
            ' SelectedIndex is -1 when nothing is selected, and CByte then throws
            ' OverflowException. Any value above 255 also throws.
            data(0) = CByte(sender.SelectedIndex)
            .PutSysParam(&H41, 16 * i + PartNo, 12, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 12, data, 1)
        End With
    End Sub

    Private Sub ElGroup_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(ElGroup, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(sender.SelectedIndex)
            .PutSysParam(&H41, 16 * i + PartNo, 2, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 2, data, 1)
        End With
    End Sub

    Private Sub VLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(VLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value1)
            ' Velocity limits use offset 15 (low) and 16 (high). Note limits use 13 and 14.
            .PutSysParam(&H41, 16 * i + PartNo, 15, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 15, data, 1)
        End With
    End Sub

    Private Sub VLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(VLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value2)
            .PutSysParam(&H41, 16 * i + PartNo, 16, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 16, data, 1)
        End With
    End Sub

    Private Sub NLimit_ValueLowChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(NLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value1)
            .PutSysParam(&H41, 16 * i + PartNo, 13, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 13, data, 1)
        End With
    End Sub

    Private Sub NLimit_ValueHighChanged(sender As RangeBar, e As RangeBarEventArgs)
        Dim i As Integer = Array.IndexOf(NLimit, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value2)
            .PutSysParam(&H41, 16 * i + PartNo, 14, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 14, data, 1)
        End With
    End Sub

    Private Sub ElConnectFx_SelectedIndexchanged(sender As ComboBox, e As EventArgs)
        Dim i As Integer = Array.IndexOf(ElConnectFx, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(sender.SelectedIndex)
            .PutSysParam(&H41, 16 * i + PartNo, 23, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 23, data, 1)
        End With
    End Sub

    Private Sub ElCoarse_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElCoarse, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value)
            .PutSysParam(&H41, 16 * i + PartNo, 73, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 73, data, 1)
        End With
    End Sub

    Private Sub ElFine_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElFine, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value)
            .PutSysParam(&H41, 16 * i + PartNo, 74, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 74, data, 1)
        End With
    End Sub

    Private Sub ElLevel_ValueChanged(sender As CustomKnob, e As CustomKnobEventArgs)
        Dim i As Integer = Array.IndexOf(ElLevel, sender)
        With f1
            Dim data(2) As Byte
            data(0) = CByte(e.Value)
            .PutSysParam(&H41, 16 * i + PartNo, 40, data, 1)
            .PutSysParamMem(PartNo, &H41, 16 * i + PartNo, 40, data, 1)
        End With
    End Sub

End Class
