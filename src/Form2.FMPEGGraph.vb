' Draws a picture of an envelope from one part's dump data. It finds an 11-byte header in
' f1.DumpP(PartNo) and reads four time bytes and five level bytes at fixed offsets past it. It
' turns these into points on a 400x200 bitmap and joins them with lines, marking each point with a
' circle. The bitmap then replaces the image in FMEGCanvas.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Threading.Thread


Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub FMPEGGraph()


        ' The 11-byte header pattern to search for. Bytes 8 and 9 are set below, so the values
        ' written here at those positions are not used.
        Dim FMCmd() As Byte = {&HF0, &H43, &H0, &H7F, &H1C, &HFF, &HFF, ProductId, &H41, &H0, &H0}

        FMCmd(8) = &H48
        FMCmd(9) = PartNo

        '先頭アドレス検索
        Dim RecaddressDumpF As Integer = f1.ByteSearch(f1.DumpP(PartNo), RecvLenP, FMCmd, 11, 0)
        ' Skip the 11 header bytes so that the offsets below count from the start of the data.
        RecaddressDumpF += 11

        Dim AW1 As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H40)
        Dim DR1 As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H41)
        Dim RR As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H42)
        Dim BR As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H43)


        '各フェーズのレベルを求める
        Dim AL As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H3B) - 50
        Dim DL1 As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H3C) - 50
        Dim SL As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H3D) - 50
        Dim DL2 As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H3E) - 50
        Dim DLB2 As Integer = f1.DumpP(PartNo)(RecaddressDumpF + &H3F) - 50


        Dim 表示倍率 As Single = 0.5
        Dim 表示倍率V As Single = 0.7
        Dim bm As New Bitmap(400, 200)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        Dim pen1 As New Pen(Color.LightGreen, 4)
        Dim pen2 As New Pen(Color.LightGreen, 4)
        Dim penB As New Pen(Color.Gray, 2)
        pen2.DashStyle = Drawing2D.DashStyle.Dot
        g.Clear(Color.FromArgb(255, 64, 0, 0))
        g.DrawLine(penB, 10, 10, 10, 190)
        g.DrawLine(penB, 10, 100, 390, 100)
        Dim FMG1(3) As Point
        FMG1(0) = New Point(10, 100 - AL * 表示倍率V)
        FMG1(1) = New Point(10 + AW1 * 表示倍率, 100 - DL1 * 表示倍率V)
        FMG1(2) = New Point(10 + (AW1 + DR1) * 表示倍率, 100 - SL * 表示倍率V)
        FMG1(3) = New Point(10 + (AW1 + DR1 + RR) * 表示倍率, 100 - DL2 * 表示倍率V)

        ' The segment after RR has a fixed width of 80 time units and keeps level DL2. It is drawn
        ' dotted, and then BR leads to DLB2.
        Dim FMG2 As New Point(10 + (AW1 + DR1 + RR + 80) * 表示倍率, 100 - DL2 * 表示倍率V)
        Dim FMG3 As New Point(10 + (AW1 + DR1 + RR + 80 + BR) * 表示倍率, 100 - DLB2 * 表示倍率V)
        g.DrawLines(pen1, FMG1)
        g.DrawLine(pen2, FMG1(3), FMG2)
        g.DrawLine(pen1, FMG2, FMG3)


        '節点に円を描く
        For i = 0 To 3
            g.DrawEllipse(Pens.Yellow, FMG1(i).X - 3, FMG1(i).Y - 3, 5, 5)
        Next
        g.DrawEllipse(Pens.Yellow, FMG2.X - 3, FMG2.Y - 3, 5, 5)
        g.DrawEllipse(Pens.Yellow, FMG3.X - 3, FMG3.Y - 3, 5, 5)

        ' Dispose the old image before it is replaced. ?. skips this when no image is set yet.
        FMEGCanvas.Image?.Dispose()
        FMEGCanvas.Image = bm
        g.Dispose()
        pen1.Dispose()
        pen2.Dispose()
        penB.Dispose()

    End Sub

End Class
