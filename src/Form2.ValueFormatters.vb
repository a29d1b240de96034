' Form2 turns raw integer parameter values into display strings. Some formatters read a string
' record in which fields 11 and 12 hold the value range and fields from 14 on hold labels, output
' bounds or a unit suffix; the rest work from the value alone through fixed arithmetic or a lookup
' table. Every method except k2tone takes an Integer and a String array and returns a String, so
' one formatter can be picked for each parameter. Numeric output uses the current culture's number
' format.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the label stored at field 14 + v, so label 0 sits at field 14. Fields 11 and 12 must
    ''' parse as integers or Integer.Parse throws.
    ''' </summary>
    Private Function V2TEnum(v As Integer, rec As String()) As String
        Dim st As String
        Dim mn, mx As Integer
        mn = Integer.Parse(rec(11))
        mx = Integer.Parse(rec(12))

        st = rec(14 + v)
        Return st
    End Function

    ''' <summary>
    ''' Maps v linearly from the range in fields 11 and 12 onto the range in fields 14 and 15, keeps
    ''' two decimals and appends field 16 as a unit when it exists. For example, with 0 and 127
    ''' mapped onto -12 and 12, v = 64 gives 64/127*24 - 12 ≈ 0.09.
    ''' </summary>
    Private Function V2TLinear(v As Integer, rec As String()) As String
        Dim mn, mx, omn, omx As Single
        Dim ot As String
        mn = Single.Parse(rec(11))
        mx = Single.Parse(rec(12))
        omn = Single.Parse(rec(14))
        omx = Single.Parse(rec(15))
        If rec.Length > 16 Then
            ot = rec(16)
        Else
            ot = ""
        End If
        Return ((v - mn) / (mx - mn) * (omx - omn) + omn).ToString("F2") + ot
    End Function

    ''' <summary>
    ''' Shows a balance around the centre value 64 between two labels, taken from fields 14 and 15
    ''' or defaulting to "D" and "W". The count sits on the side that is stronger.
    ''' </summary>
    Private Function V2TDW(v As Integer, rec As String()) As String
        Dim st As String
        Dim d, w As String
        If rec.Length > 14 Then
            d = rec(14)
            w = rec(15)
        Else
            d = "D"
            w = "W"
        End If

        ' v = 60 gives "D4>W", v = 64 gives "D=W" and v = 70 gives "D<W6".
        If v < 64 Then
            st = d + (64 - v).ToString + ">" + w
        ElseIf v = 64 Then
            st = d + "=" + w
        Else
            st = d + "<" + w + (v - 64).ToString
        End If
        Return st
    End Function
    Private Function V2TPercent(v As Integer, rec As String()) As String
        Dim mn, mx As Integer
        mn = Integer.Parse(rec(11))
        mx = Integer.Parse(rec(12))
        ' The output is the raw value with "%" added. It is not scaled by the parsed range.
        Return v.ToString + "%"
    End Function


    Private Function V2TT3(v As Integer, rec As String()) As String
        ' v / 20 is a floating division, so the value is a log scale of 20 Hz per decade step: v =
        ' 0 gives 20Hz, v = 20 gives 200Hz and v = 60 gives 20000Hz. CInt rounds to the nearest
        ' integer.
        Return CInt(20 * 10 ^ (v / 20)).ToString("D") + "Hz"
    End Function

    Private Function V2TT4(v As Integer, rec As String()) As String
        Dim mn, mx As Integer
        mn = Integer.Parse(rec(11))
        mx = Integer.Parse(rec(12))
        Dim str As String
        ' Four linear segments give coarser time steps as v grows: 0→0.3s and 47→5s; 48→5.5s and
        ' 57→10s; 58→11s and 67→20s; then 68→25s, 69→30s and so on in 5 s steps.
        If v < 48 Then
            str = (v / 10 + 0.3).ToString + "s"
        ElseIf v < 58 Then
            str = (v / 2 - 18.5).ToString + "s"
        ElseIf v < 68 Then
            str = (v - 47).ToString + "s"
        Else
            str = ((v - 68) * 5 + 25).ToString + "s"
        End If
        Return str
    End Function

    Private Function V2TT5(v As Integer, rec As String()) As String
        Dim mn, mx As Integer
        mn = Integer.Parse(rec(11))
        mx = Integer.Parse(rec(12))
        ' Linear from 0.1ms at v = 0 to 200.0ms at v = 127, with one decimal.
        Return (1.574015748031496 * v + 0.1).ToString("F1") + "ms"
    End Function

    ''' <summary>
    ''' Pan position around centre 64: v = 0 gives "L64", 64 gives "C" and 127 gives "R63".
    ''' </summary>
    Private Function V2Pan(v As Integer, rec As String()) As String
        Dim st As String
        If v < 64 Then
            st = "L" + (64 - v).ToString
        ElseIf v = 64 Then
            st = "C"
        Else
            st = "R" + (v - 64).ToString
        End If
        Return st
    End Function

    ''' <summary>
    ''' Shows v as an offset from 64, so 0..127 reads as -64..63.
    ''' </summary>
    Private Function minus64(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 64).ToString
        Return (s)
    End Function


    ''' <summary>
    ''' Shows v as an offset from 128.
    ''' </summary>
    Private Function minus128(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 128).ToString
        Return (s)
    End Function

    ''' <summary>
    ''' Shows one tenth of v with one decimal, so 25 gives "2.5".
    ''' </summary>
    Private Function D10(ByVal v As Integer, ByVal arg() As String) As String
        Return (v / 10).ToString("F1")
    End Function

    ''' <summary>
    ''' Same arithmetic as minus128. It is kept as a separate name for envelope level values.
    ''' </summary>
    Private Function EGLevel128(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 128).ToString
        Return (s)
    End Function

    ''' <summary>
    ''' Converts a note number to a name plus octave. The pitch class comes from k Mod 12, and names
    ''' are padded to two characters so natural notes carry a trailing space.
    ''' </summary>
    Private Function k2tone2(ByVal k As Integer, ByVal dummy() As String) As String
        Dim d As String
        Select Case k Mod 12
            Case 0
                d = "C "
            Case 1
                d = "C#"
            Case 2
                d = "D "
            Case 3
                d = "D#"
            Case 4
                d = "E "
            Case 5
                d = "F "
            Case 6
                d = "F#"
            Case 7
                d = "G "
            Case 8
                d = "G#"
            Case 9
                d = "A "
            Case 10
                d = "A#"
            Case 11
                d = "B "
        End Select

        ' The octave is offset by two, so k = 60 gives "C 3" and k = 0 gives "C -2".
        Dim o As Integer = Int(k / 12) - 2
        Return d & o.ToString
    End Function

    ''' <summary>
    ''' Same conversion as k2tone2, but it takes only the note number, so it can be called where no
    ''' record is at hand.
    ''' </summary>
    Private Function k2tone(ByVal k As Integer) As String
        Dim d As String
        Select Case k Mod 12
            Case 0
                d = "C "
            Case 1
                d = "C#"
            Case 2
                d = "D "
            Case 3
                d = "D#"
            Case 4
                d = "E "
            Case 5
                d = "F "
            Case 6
                d = "F#"
            Case 7
                d = "G "
            Case 8
                d = "G#"
            Case 9
                d = "A "
            Case 10
                d = "A#"
            Case 11
                d = "B "
        End Select

        Dim o As Integer = Int(k / 12) - 2
        Return d & o.ToString
    End Function

    ''' <summary>
    ''' Shows a zero-based value as one-based.
    ''' </summary>
    Private Function Plus1(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v + 1).ToString
        Return (s)
    End Function

    Private Function Minus15(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 15).ToString
        Return (s)
    End Function

    Private Function Minus7(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 7).ToString
        Return (s)
    End Function
    Private Function minus50(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v - 50).ToString
        Return (s)
    End Function

    ''' <summary>
    ''' "/" divides as floating point, so the gain moves in 0.375 dB steps: v = 64 gives 0dB and v =
    ''' 0 gives -24dB.
    ''' </summary>
    Private Function EQ3G(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v * 3 / 8 - 24).ToString
        Return (s & "dB")
    End Function

    ''' <summary>
    ''' Linear Q scale: v = 0 gives 0.7 and v = 10 gives 3.7. No fixed decimal format is applied.
    ''' </summary>
    Private Function EQ3QStr(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v * 0.3 + 0.7).ToString
        Return (s)
    End Function

    ''' <summary>
    ''' Gain in 0.5 dB steps centred at 64: v = 0 gives -32dB and v = 64 gives 0dB.
    ''' </summary>
    Private Function EQ2G(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v * 0.5 - 32).ToString
        Return (s & "dB")
    End Function

    ''' <summary>
    ''' Shows one tenth of v, unformatted, so v = 7 gives "0.7".
    ''' </summary>
    Private Function EQ2QStr(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v * 0.1).ToString
        Return (s)
    End Function

    ''' <summary>
    ''' Same offset as minus64. It is used for envelope offsets.
    ''' </summary>
    Private Function EGOffset(ByVal v As Integer, ByVal arg() As String) As String
        Return (v - 64).ToString
    End Function

    ''' <summary>
    ''' Q scale rounded to one decimal: v = 0 gives 0.7 and v = 10 gives 3.8.
    ''' </summary>
    Private Function ElEQQStr(ByVal v As Integer, ByVal arg() As String) As String
        Dim s As String
        s = (v * 0.31 + 0.7).ToString("F1")
        Return (s)
    End Function


    ''' <summary>
    ''' Looks up a frequency label indexed directly by v across 256 entries, 0..255. Indices 0..45
    ''' are empty, so they return just "Hz". Index 46 is the first real label, "50.1", and 255 gives
    ''' "14.0k". A value outside 0..255 makes the array access throw.
    ''' </summary>
    Private Function EQ3Str(ByVal v As Integer, ByVal arg() As String) As String
        Dim tbl As String() = {"", "", "", "", "", "", "", "", "", "", _
 "", "", "", "", "", "", "", "", "", "", _
 "", "", "", "", "", "", "", "", "", "", _
  "", "", "", "", "", "", "", "", "", "", _
  "", "", "", "", "", "", _
  "50.1", "51.2", "52.3", "53.3", "54.4", "56.1", "58.3", "60.4", "62.5", "64.7", _
  "66.8", "69.0", "71.1", "73.3", "75.4", "77.5", "79.7", "81.8", "84.0", "86.1", _
  "88.2", "90.4", "92.5", "94.7", "96.8", "99.0", "101.1", "103.2", "105.4", "107.5", _
  "109.7", "114.0", "118.2", "122.5", "126.8", "131.1", "135.4", "139.7", "143.9", "148.2", _
  "152.5", "156.8", "161.1", "165.4", "169.6", "173.9", "178.2", "182.5", "186.8", "191.1", _
  "195.3", "199.6", "203.9", "208.2", "212.5", "216.8", "222.8", "231.3", "239.9", "248.5", _
  "257.0", "265.6", "274.2", "282.7", "291.3", "299.9", "308.4", "317.0", "325.6", "334.1", _
  "342.7", "351.3", "359.8", "368.4", "377.0", "385.5", "394.1", "402.7", "411.3", "419.8", _
  "428.4", "437.0", "452.4", "469.5", "486.6", "503.8", "520.9", "538.1", "555.2", "572.3", _
  "589.5", "606.6", "623.7", "640.9", "658.0", "675.1", "692.3", "709.4", "726.5", "743.7", _
  "760.8", "778.0", "795.1", "812.2", "829.4", "846.5", "863.6", "884.2", "918.5", "952.7", _
  "987.0", "1.02k", "1.06k", "1.09k", "1.12k", "1.16k", "1.19k", "1.23k", "1.26k", "1.30k", _
  "1.33k", "1.36k", "1.40k", "1.43k", "1.47k", "1.50k", "1.54k", "1.57k", "1.60k", "1.64k", _
  "1.67k", "1.71k", "1.74k", "1.80k", "1.86k", "1.93k", "2.00k", "2.07k", "2.14k", "2.21k", _
  "2.28k", "2.34k", "2.41k", "2.48k", "2.55k", "2.62k", "2.69k", "2.76k", "2.82k", "2.89k", _
  "2.96k", "3.03k", "3.10k", "3.17k", "3.24k", "3.30k", "3.37k", "3.44k", "3.51k", "3.65k", _
  "3.78k", "3.92k", "4.06k", "4.19k", "4.33k", "4.47k", "4.61k", "4.74k", "4.88k", "5.02k", _
  "5.15k", "5.29k", "5.43k", "5.57k", "5.70k", "5.84k", "5.98k", "6.11k", "6.25k", "6.39k", _
  "6.53k", "6.66k", "6.80k", "6.94k", "7.13k", "7.40k", "7.68k", "7.95k", "8.23k", "8.50k", _
  "8.77k", "9.05k", "9.32k", "9.60k", "9.87k", "10.1k", "10.4k", "10.7k", "11.0k", "11.2k", _
  "11.5k", "11.8k", "12.1k", "12.3k", "12.6k", "12.9k", "13.2k", "13.4k", "13.7k", "14.0k"}

        ' Labels at 1000 and above already carry "k", so only the unit is appended.
        Return tbl(v) & "Hz"

    End Function

    ''' <summary>
    ''' Frequency lookup with 256 entries, 0..255, all filled: v = 0 gives "16.0Hz", v = 64 gives
    ''' "100Hz" and v = 255 gives "24.4kHz". An index outside that range throws.
    ''' </summary>
    Private Function EQ2Str(ByVal v As Integer, ByVal arg() As String) As String
        Dim tbl As String() = {"16.0", "16.3", "17.0", "17.3", "18.0", "18.3", "19.0", "19.4", "20.0", "20.5", _
    "21.2", "21.8", "22.4", "23.0", "23.6", "24.4", "25.0", "25.9", "26.5", "27.4", _
    "28.0", "29.0", "30.0", "30.7", "31.5", "32.5", "33.5", "34.5", "35.5", "36.5", _
    "37.5", "38.7", "40.0", "41.0", "42.5", "43.4", "45.0", "46.0", "47.5", "48.7", _
    "50.0", "51.6", "53.0", "54.6", "56.0", "57.9", "60.0", "61.3", "63.0", "64.9", _
    "67.0", "68.8", "71.0", "72.9", "75.0", "77.2", "80.0", "81.8", "85.0", "86.6", _
    "90.0", "91.7", "95.0", "97.2", "100", "103", "106", "109", "112", "115", _
    "118", "122", "125", "130", "132", "137", "140", "145", "150", "154", _
    "160", "163", "170", "173", "180", "183", "190", "194", "200", "205", _
    "212", "218", "224", "230", "236", "244", "250", "259", "265", "274", _
    "280", "290", "300", "307", "315", "325", "335", "345", "355", "365", _
    "375", "387", "400", "410", "425", "434", "450", "460", "475", "487", _
    "500", "516", "530", "546", "560", "579", "600", "613", "630", "649", _
    "670", "688", "710", "729", "750", "772", "800", "818", "850", "866", _
    "900", "917", "950", "972", "1.00k", "1.03k", "1.06k", "1.09k", "1.12k", "1.15k", _
    "1.18k", "1.22k", "1.25k", "1.30k", "1.32k", "1.37k", "1.40k", "1.45k", "1.50k", "1.54k", _
    "1.60k", "1.63k", "1.70k", "1.73k", "1.80k", "1.83k", "1.90k", "1.94k", "2.00k", "2.05k", _
    "2.12k", "2.18k", "2.24k", "2.30k", "2.36k", "2.44k", "2.50k", "2.59k", "2.65k", "2.74k", _
    "2.80k", "2.90k", "3.00k", "3.07k", "3.15k", "3.25k", "3.35k", "3.45k", "3.55k", "3.65k", _
    "3.75k", "3.87k", "4.00k", "4.10k", "4.25k", "4.34k", "4.50k", "4.60k", "4.75k", "4.87k", _
    "5.00k", "5.16k", "5.30k", "5.46k", "5.60k", "5.79k", "6.00k", "6.13k", "6.30k", "6.49k", _
    "6.70k", "6.88k", "7.10k", "7.29k", "7.50k", "7.72k", "8.00k", "8.18k", "8.50k", "8.66k", _
    "9.00k", "9.17k", "9.50k", "9.72k", "10.0k", "10.3k", "10.6k", "10.9k", "11.2k", "11.5k", _
    "11.8k", "12.2k", "12.5k", "13.0k", "13.2k", "13.7k", "14.0k", "14.5k", "15.0k", "15.4k", _
    "16.0k", "16.3k", "17.0k", "17.3k", "18.0k", "18.3k", "19.0k", "19.4k", "20.0k", "20.5k", _
    "21.2k", "21.8k", "22.4k", "23.0k", "23.6k", "24.4k"}
        Return tbl(v) & "Hz"
    End Function

End Class
