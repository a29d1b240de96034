''' <summary>
''' A two-handle range slider drawn on a PictureBox. Value1 and Value2 are kept within min..max,
''' with Value1 never above Value2. Each change repaints one fixed-size bitmap and sets that
''' handle's label text through the formatting delegate. A mouse press on the bar or either label
''' picks the nearer handle, moves it to the pointer and records it in target. Dragging with the
''' left button then moves that same handle and raises its Changed event on each move, and releasing
''' raises it once more. RangeBarEventArgs carries both values to handlers.
''' </summary>
Public Class RangeBar
    Inherits PictureBox

    Dim ValueLabel1 As Label
    Dim ValueLabel2 As Label
    ''' <summary>
    ''' The only drawing surface; it is created once at the constructor's size, so resizing the
    ''' control later does not resize it.
    ''' </summary>
    Dim Canvas As Bitmap
    Dim g As Graphics
    Dim pen As Pen
    Dim penback As Pen
    Dim penline As Pen

    Private _value1 As Integer
    Private _value2 As Integer
    ''' <summary>
    ''' 1 means the last press took handle 1; any other value, including the initial 0, sends drags
    ''' and releases to handle 2.
    ''' </summary>
    Private target As Integer
    Private min As Integer
    Private max As Integer
    Private _arg As String()
    ''' <summary>
    ''' Turns a handle value into its label text; arg is the array given to the constructor, passed
    ''' on unchanged.
    ''' </summary>
    Public Delegate Function v2tDelegate(v As Integer, arg As String()) As String
    Private v2tf As v2tDelegate
    Private Function v2tbase(v As Integer, arg As String()) As String
        Return v.ToString
    End Function

    Public Property Value1 As Integer
        Get
            Return _value1
        End Get
        Set(value As Integer)
            ' Each check tests the incoming value, and Value2 is already clamped to max, so the
            ' result lands in [min, Value2]. With min 0, max 100 and Value2 60, setting 150 gives
            ' 60 and setting -5 gives 0.
            _value1 = value
            If (value > max) Then
                _value1 = max
            End If
            If (value < min) Then
                _value1 = min
            End If
            If (value > Value2) Then
                _value1 = Value2
            End If
            ValueLabel1.Text = v2tf(_value1, _arg)
            ' The whole bar is repainted from scratch on every change, reading the other handle's
            ' stored value, so the picture always shows both current values.
            g.Clear(BackColor)
            g.DrawLine(penline, 0, CSng(Height / 3), Width - 4, CSng(Height / 3))
            ' Maps a value to an x pixel as (value-min)*(Width-4)/(max-min). With Width 204, min 0
            ' and max 100, a value of 50 lands at x 100. A max equal to min divides by zero. Ticks 5
            ' pixels deep mark each handle.
            g.DrawLine(pen, CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3))
            g.DrawLine(pen, CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3 + 5))
            g.DrawLine(pen, CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3 + 5))
            ' Reassigning Image makes the PictureBox show the freshly drawn bitmap.
            Image = Canvas
        End Set
    End Property
    Public Property Value2 As Integer
        Get
            Return _value2
        End Get
        Set(value As Integer)
            ' The mirror of Value1's clamps, giving [Value1, max]. With Value1 30, setting 10
            ' gives 30.
            _value2 = value
            If (value > max) Then
                _value2 = max
            End If
            If (value < min) Then
                _value2 = min
            End If
            If (value < Value1) Then
                _value2 = Value1
            End If
            ValueLabel2.Text = v2tf(_value2, _arg)
            g.Clear(BackColor)
            g.DrawLine(penline, 0, CSng(Height / 3), Width - 2, CSng(Height / 3))
            g.DrawLine(pen, CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3))
            g.DrawLine(pen, CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value1 - min) * (Width - 4) / (max - min)), CSng(Height / 3 + 5))
            g.DrawLine(pen, CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3), CSng((Value2 - min) * (Width - 4) / (max - min)), CSng(Height / 3 + 5))
            Image = Canvas
        End Set
    End Property
    Private _BackColor As Color
    ''' <summary>
    ''' Kept in its own field and not passed to the base; g.Clear reads it on each repaint, so a
    ''' later change shows at the next value change.
    ''' </summary>
    Public Overrides Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
        End Set
    End Property
    Private _ForeColor As Color
    ''' <summary>
    ''' Read only when the constructor builds pen, so a later change does not recolor the handle
    ''' segment.
    ''' </summary>
    Public Overrides Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Color)
            _ForeColor = value
        End Set
    End Property
    Private _LineColor As Color
    ''' <summary>
    ''' Like ForeColor, read only when penline is built, so a later change has no visible effect.
    ''' </summary>
    Public Property LineColor As Color
        Get
            Return _LineColor
        End Get
        Set(value As Color)
            _LineColor = value
        End Set
    End Property

    Public Sub New(width As Integer, height As Integer, min As Integer, max As Integer, fc As Color, bc As Color, lc As Color, v2tfunc As v2tDelegate, arg As String())
        _arg = arg
        ' With no formatter given, labels show the plain integer.
        If v2tfunc Is Nothing Then
            v2tf = AddressOf v2tbase
        Else
            v2tf = v2tfunc
        End If
        BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        Padding = New Padding(0, 0, 0, 0)
        Margin = New Padding(0, 0, 0, 0)
        Me.Width = width
        Me.Height = height
        Me.min = min
        Me.max = max
        ' The colors must be set before the pens below are built from them.
        BackColor = bc
        ForeColor = fc
        LineColor = lc

        Me.Canvas = New Bitmap(Me.Width, Me.Height)
        g = Graphics.FromImage(Me.Canvas)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        pen = New Pen(ForeColor, 4)
        penback = New Pen(BackColor, 2)
        penline = New Pen(LineColor, 2)
        g.Clear(BackColor)
        Image = Canvas

        ' The labels are one line of text high; they start 2 pixels above the middle so that the
        ' text stays inside the 3D border, just below the bar's line.
        ValueLabel1 = New Label
        ' The / yields a Double that is rounded on assignment. With width 204 and height 40, each
        ' label is 100 by 20 with top 18, and the second starts at x 102.
        ValueLabel1.Width = width / 2 - 2
        ValueLabel1.Height = height / 2
        ValueLabel1.Top = height / 2 - 2
        ValueLabel1.Left = 0
        ValueLabel1.TextAlign = ContentAlignment.MiddleLeft
        ' Label text is black whatever fc is.
        ValueLabel1.ForeColor = Color.Black
        Controls.Add(ValueLabel1)

        ValueLabel2 = New Label
        ValueLabel2.Width = width / 2 - 2
        ValueLabel2.Height = height / 2
        ValueLabel2.Top = height / 2 - 2
        ValueLabel2.Left = width / 2
        ValueLabel2.TextAlign = ContentAlignment.MiddleLeft
        ValueLabel2.ForeColor = Color.Black
        Controls.Add(ValueLabel2)

        ' The labels cover the lower half of the bar, so they get the same handlers. Each handler
        ' ignores sender and reads the pointer in bar coordinates, so it does not matter which
        ' control fired.
        AddHandler ValueLabel1.MouseDown, AddressOf Me_Mousedown
        AddHandler ValueLabel2.MouseDown, AddressOf Me_Mousedown
        AddHandler Me.MouseDown, AddressOf Me_Mousedown
        AddHandler Me.MouseUp, AddressOf Me_MouseUp
        AddHandler ValueLabel1.MouseUp, AddressOf Me_MouseUp
        AddHandler ValueLabel2.MouseUp, AddressOf Me_MouseUp
        AddHandler Me.MouseMove, AddressOf Me_MouseMove
        AddHandler ValueLabel1.MouseMove, AddressOf Me_MouseMove
        AddHandler ValueLabel2.MouseMove, AddressOf Me_MouseMove

        ' These setters write the labels and draw on g, so they must follow the creation of both.
        ' Value2 comes first, so Value1 is not clamped to a Value2 still at 0.
        Value2 = max
        Value1 = min

    End Sub
    Private Sub Me_Mousedown(sender As Object, e As EventArgs)
        Dim point_x As Integer = Me.PointToClient(MousePosition).X
        ' The pointer in value units. With Width 204, min 0 and max-min 100, x 102 maps to 51.
        Dim point_v As Double = min + (point_x * (max - min)) / (Me.Width - 4)
        ' Picks the handle nearer the pointer. A tie goes to handle 2, but with both handles on one
        ' value a pointer left of it takes handle 1, so the range can widen either way.
        If Math.Abs(point_v - Value1) < Math.Abs(point_v - Value2) OrElse (Value1 = Value2 AndAlso point_v < Value1) Then
            target = 1
            ' The Double is rounded to an Integer on assignment, with ties to even, and the setter
            ' clamps it. The handle jumps at once, but no event is raised until release or drag.
            Value1 = point_v
        Else
            target = 2
            Value2 = point_v
        End If
    End Sub
    ''' <summary>
    ''' Raises one event for the handle picked at press; with target still 0, it is Value2Changed.
    ''' </summary>
    Private Sub Me_MouseUp(sender As Object, e As EventArgs)
        Dim args As New RangeBarEventArgs(Value1, Value2)
        If target = 1 Then
            RaiseEvent Value1Changed(Me, args)
        Else
            RaiseEvent Value2Changed(Me, args)
        End If
    End Sub

    Private Sub Me_MouseMove(sender As Object, e As EventArgs)
        ' Checks the live button state rather than the event, so only a left-button drag moves a
        ' handle.
        If (MouseButtons And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then

            Dim point_x As Integer = Me.PointToClient(MousePosition).X
            Dim args As RangeBarEventArgs
            If target = 1 Then
                ' With Width 204, min 0 and max 100, x 150 maps to 150 and is clamped to 100; a
                ' pointer left of the bar gives a negative value and ends at min. These checks
                ' repeat the setter's clamps, and each assignment repaints again.
                Value1 = min + (point_x * (max - min)) / (Me.Width - 4)
                If (Value1 > max) Then
                    Value1 = max
                End If
                If (Value1 < min) Then
                    Value1 = min
                End If
                If (Value1 > Value2) Then
                    Value1 = Value2
                End If
                ValueLabel1.Text = v2tf(Value1, _arg)
                args = New RangeBarEventArgs(Value1, Value2)
                ' Raised on every move while held, even when the value did not change.
                RaiseEvent Value1Changed(Me, args)
            Else
                Value2 = min + (point_x * (max - min)) / (Me.Width - 4)
                If (Value2 > max) Then
                    Value2 = max
                End If
                If (Value2 < min) Then
                    Value2 = min
                End If
                If (Value2 < Value1) Then
                    Value2 = Value1
                End If
                ValueLabel2.Text = v2tf(Value2, _arg)
                args = New RangeBarEventArgs(Value1, Value2)
                RaiseEvent Value2Changed(Me, args)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both events are declared with System.EventArgs, but e is always a RangeBarEventArgs.
    ''' Handlers can cast it to read both values.
    ''' </summary>
    Public Event Value1Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Value2Changed(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>The drawing bitmap, its graphics and pens go with the bar.</summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        If disposing Then
            g.Dispose()
            Canvas.Dispose()
            pen.Dispose()
            penback.Dispose()
            penline.Dispose()
        End If
    End Sub
End Class

''' <summary>
''' A snapshot of both handle values taken when the event was raised.
''' </summary>
Public Class RangeBarEventArgs
    Inherits System.EventArgs
    Private _Value1 As Integer
    Private _Value2 As Integer
    Public Property Value1() As Integer
        Get
            Return _Value1
        End Get
        Set(value As Integer)
            _Value1 = value
        End Set
    End Property
    Public Property Value2() As Integer
        Get
            Return _Value2
        End Get
        Set(value As Integer)
            _Value2 = value
        End Set
    End Property


    ''' <summary>
    ''' CInt converts the boxed arguments. A Double would be rounded, and a value that cannot
    ''' convert throws InvalidCastException.
    ''' </summary>
    Public Sub New(value1 As Object, value2 As Object)
        Me.Value1 = CInt(value1)
        Me.Value2 = CInt(value2)
    End Sub
End Class
