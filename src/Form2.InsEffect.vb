' Shows and edits two insertion-effect switches and an insertion connection setting, for Common
' when PartNo is -1 or else for the selected part. Each setting is one byte of a system-parameter
' block. DispInsInfo reads the bytes with f1.GetSysParam into the two check boxes and the
' InsConnect list. The change handlers send the byte with PutSysParam and mirror it into Form1's
' cached dump with PutSysParamMem. Common and parts use different block and offset numbers for the
' same setting, so reads and writes must stay paired.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub DispInsInfo()
        Dim InsData(2) As Byte

        If PartNo = -1 Then
            f1.GetSysParam(48, 78, 6, InsData, 1)
            ' Bit 0 holds the A switch and bit 1 the B switch, so a stored 3 checks both boxes.
            If (InsData(0) And 1) = 1 Then
                IsInsAOn.Checked = True
            Else
                IsInsAOn.Checked = False
            End If
            If (InsData(0) And 2) = 2 Then
                IsInsBOn.Checked = True
            Else
                IsInsBOn.Checked = False
            End If
            f1.GetSysParam(48, 78, 5, InsData, 1)
            ' Byte is unsigned, so only the upper bound matters: a stored 3 or more leaves the
            ' current selection unchanged.
            If InsData(0) >= 0 And InsData(0) <= 2 Then
                InsConnect.SelectedIndex = InsData(0)
            End If
        Else
            f1.GetSysParam(49, PartNo, 38, InsData, 1)
            If (InsData(0) And 1) = 1 Then
                IsInsAOn.Checked = True
            Else
                IsInsAOn.Checked = False
            End If
            If (InsData(0) And 2) = 2 Then
                IsInsBOn.Checked = True
            Else
                IsInsBOn.Checked = False
            End If
            f1.GetSysParam(49, PartNo, 59, InsData, 1)
            If InsData(0) >= 0 And InsData(0) <= 2 Then
                InsConnect.SelectedIndex = InsData(0)
            End If
        End If
    End Sub

    Private Sub IsInsAOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsInsAOn.CheckedChanged
        Dim pB(2) As Byte

        If PartNo = -1 Then
            ' Both bits are rebuilt from the two boxes, so either change rewrites the whole byte.
            ' A checked and B unchecked gives 1 + 0*2 = 1.
            pB(0) = IsInsAOn.CheckState + IsInsBOn.CheckState * 2
            f1.PutSysParam(48, 78, 6, pB, 1)
            f1.PutSysParamMem(-1, 48, 78, 6, pB, 1)
        Else
            pB(0) = IsInsAOn.CheckState + IsInsBOn.CheckState * 2
            f1.PutSysParam(49, PartNo, 38, pB, 1)
            f1.PutSysParamMem(PartNo, 49, PartNo, 38, pB, 1)
        End If
    End Sub

    Private Sub IsInsBOn_CheckedChanged(sender As Object, e As EventArgs) Handles IsInsBOn.CheckedChanged
        ' B reuses A's handler because both switches share one byte.
        IsInsAOn_CheckedChanged(sender, e)
    End Sub

    Private Sub InsConnect_SelectedIndexChanged(sender As ComboBox, e As EventArgs) Handles InsConnect.SelectedIndexChanged
        Dim n As Integer
        Dim pB(2) As Byte

        n = sender.SelectedIndex
        pB(0) = n
        If PartNo = -1 Then
            f1.PutSysParam(48, 78, 5, pB, 1)
            f1.PutSysParamMem(-1, 48, 78, 5, pB, 1)
        Else
            f1.PutSysParam(49, PartNo, 59, pB, 1)
            f1.PutSysParamMem(PartNo, 49, PartNo, 59, pB, 1)
        End If
    End Sub
End Class
