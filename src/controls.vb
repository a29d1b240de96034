' Defines WinForms controls: a rotary knob drawn on its own bitmap whose integer value changes as
' the mouse drags vertically, event argument classes for key and knob values, ComboBox,
' NumericUpDown, CheckBox and Label subclasses that carry integers set at construction, and an
' extension that empties a control collection and disposes its former children. The knob keeps one
' bitmap and Graphics for its whole life. Each Value assignment clamps to min..max, updates the
' label through a replaceable formatting delegate and redraws the arc and pointer. Mouse down
' records an anchor, mouse move recomputes the value from it and raises ValueChanged, and mouse up
' raises it once more.
Imports System.Drawing.Drawing2D

''' <summary>
''' M8のキーオンオフイベントの単なる引数
''' </summary>
Public Class keyOnOffEventargs
    Inherits EventArgs

    Public Property Note As Integer
    Public Property Velocity As Integer
    Public Sub New(note As Integer, velocity As Integer)
        Me.Note = note
        Me.Velocity = velocity
    End Sub

End Class

''' <summary>
''' The canvas is Height by Height, so the drawing ignores Width, and the rest of the control's
''' width shows the value label placed to the right of the square.
''' </summary>
Public Class CustomKnob
    Inherits PictureBox

    Private ValueLabel As Label
    Private Canvas As Bitmap
    Private g As Graphics
    Private pen As Pen
    Private penback As Pen
    Private pencircle As Pen
    Private brushback As Brush
    Private lastx As Integer
    Private lasty As Integer
    Private lastValue As Integer

    ''' <summary>
    ''' min and max bound every Value assignment and scale both the pointer angle and the drag
    ''' speed.
    ''' </summary>
    Private _value, max, min, count As Integer

    Private _arg As String()
    ''' <summary>
    ''' Turns a value and the constructor's string array into the label text; when no function is
    ''' passed, v2tbase gives the plain number and ignores the array.
    ''' </summary>
    Public Delegate Function v2tDelegate(ByVal v As Integer, ByVal arg() As String) As String
    Private v2tf As v2tDelegate
    Private Function v2tbase(ByVal v As Integer, ByVal arg() As String) As String
        Return v.ToString
    End Function

    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            _value = value
            If value > max Then _value = max
            If value < min Then _value = min

            ValueLabel.Text = v2tf.Invoke(_value, _arg)
            g.Clear(Me.BackColor)
            g.DrawArc(pencircle, 0, 0, Me.Height - 3, Me.Height - 3, 120, 300)

            ' Maps the value to degrees from -240 at min to 60 at max, a 300-degree sweep; with
            ' min 0 and max 100, value 50 gives 0.5*300-240 = -90.
            Dim Rate As Double = (_value - min) / (max - min) * 300 - 240
            Rate = Rate * Math.PI / 180
            ' The line end uses cos for the horizontal and sin for the vertical coordinate, since
            ' y2 and x2 are passed in that order. With screen y pointing down, the angle runs
            ' clockwise like DrawArc's: -240 lands lower left, where the arc starts at 120, and 60
            ' lands lower right, where it ends.
            Dim x2 As Double = (Me.Height / 2) + Math.Sin(Rate) * Me.Height / 2.2
            Dim y2 As Double = (Me.Height / 2) + Math.Cos(Rate) * Me.Height / 2.2
            g.DrawLine(pen, CInt(Me.Height / 2) - 1, CInt(Me.Height / 2) - 1, CInt(y2) - 1, CInt(x2) - 1)

            Image = Canvas
        End Set
    End Property


    Private _BackColor As Color
    ''' <summary>
    ''' These setters only store the colour; the pens and brush are built from them once in the
    ''' constructor, so later ForeColor or CircleColor changes do not alter the drawing, while
    ''' g.Clear reads BackColor on every redraw.
    ''' </summary>
    Public Overrides Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
        End Set
    End Property

    Private _ForeColor As Color
    Public Overrides Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property

    Private _CircleColor As Color
    Public Property CircleColor As Color
        Get
            Return _CircleColor
        End Get
        Set(value As Color)
            _CircleColor = value
        End Set
    End Property

    ''' <summary>
    ''' The canvas, pens and ValueLabel must exist before Value is first assigned at the end,
    ''' because the Value setter draws with them and writes the label text.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal min As Integer, ByVal max As Integer, ByVal fc As Color, ByVal bc As Color, cc As Color, Optional v2tfunc As v2tDelegate = Nothing, Optional arg As String() = Nothing)

        Me._arg = arg
        If v2tfunc Is Nothing Then
            Me.v2tf = AddressOf v2tbase
        Else
            Me.v2tf = v2tfunc
        End If

        Me.BorderStyle = BorderStyle.Fixed3D
        Me.Padding = New Padding(0, 0, 0, 0)
        Me.Margin = New Padding(0, 0, 0, 0)
        Me.Width = width
        Me.Height = height
        Me.min = min
        Me.max = max
        Me.BackColor = bc
        Me.ForeColor = fc
        Me.CircleColor = cc
        Canvas = New Bitmap(Me.Height, Me.Height)
        g = Graphics.FromImage(Canvas)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.PixelOffsetMode = PixelOffsetMode.HighQuality
        pen = New Pen(Me.ForeColor, 2)
        penback = New Pen(Me.BackColor, 2)
        pencircle = New Pen(Me.CircleColor, 2)
        brushback = New SolidBrush(Me.BackColor)
        g.Clear(Me.BackColor)
        g.DrawArc(pencircle, 0, 0, Me.Height - 3, Me.Height - 3, 120, 300)
        Image = Canvas

        ValueLabel = New Label
        ValueLabel.Width = 100
        ValueLabel.Height = 14
        ' Centres the 14-pixel label vertically, one pixel up; with height 40 this gives Top
        ' (40-14)/2-1 = 12.
        ValueLabel.Top = ((height - ValueLabel.Height) / 2) - 1
        ValueLabel.Left = height
        ' Value still reads 0 here; the assignment of min at the end replaces this text.
        ValueLabel.Text = v2tf.Invoke(Value, arg)
        ValueLabel.TextAlign = ContentAlignment.MiddleLeft
        ValueLabel.ForeColor = Color.Black
        Controls.Add(ValueLabel)


        AddHandler MouseDown, AddressOf Me_Mousedown
        AddHandler MouseUp, AddressOf Me_MouseUp
        AddHandler MouseMove, AddressOf Me_MouseMove
        Value = min
    End Sub

    ''' <summary>
    ''' Records where the drag starts; MouseMove measures from this anchor rather than from the
    ''' previous move, so rounding does not accumulate.
    ''' </summary>
    Private Sub Me_Mousedown(sender As Object, e As EventArgs)
        Dim X As Integer = PointToClient(MousePosition).X
        Dim Y As Integer = PointToClient(MousePosition).Y
        lastx = X
        lasty = Y
        lastValue = Me.Value
    End Sub
    Private Sub Me_MouseUp(sender As Object, e As EventArgs)
        ' Raised on release even when the press did not move the knob.
        RaiseEvent ValueChanged(Me, New CustomKnobEventArgs(Me.Value))
    End Sub
    Private Sub Me_MouseMove(sender As Object, e As EventArgs)
        If (Control.MouseButtons And MouseButtons.Left) = MouseButtons.Left Then
            Dim Y As Integer = PointToClient(MousePosition).Y
            ' Dragging up raises the value, and 150 pixels span the whole range: with min 0, max
            ' 127 and a 30-pixel upward drag, 30*127/150 = 25.4, which rounds to +25 on assignment
            ' to the Integer.
            Me.Value = lastValue - ((Y - lasty) * (max - min) / 150)

            If Me.Value > max Then Me.Value = max
            If Me.Value < min Then Me.Value = min
            ValueLabel.Text = v2tf.Invoke(Value, _arg)
            ' Raised on every move while the left button is held, so handlers also get repeated
            ' events with an unchanged value.
            RaiseEvent ValueChanged(Me, New CustomKnobEventArgs(Me.Value))
        End If
    End Sub

    Public Event ValueChanged(sender As Object, e As EventArgs)

    ''' <summary>The drawing bitmap, its graphics, pens and brush go with the knob.</summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        ' The drawing objects are released only on explicit disposal, not on a finalizer pass.
        If disposing Then
            g.Dispose()
            Canvas.Dispose()
            pen.Dispose()
            penback.Dispose()
            pencircle.Dispose()
            brushback.Dispose()
        End If
    End Sub
End Class
''' <summary>
''' The Object argument is converted to Integer on assignment, so a value that cannot convert throws
''' here.
''' </summary>
Public Class CustomKnobEventArgs
    Inherits EventArgs

    Public Property Value As Integer
    Public Sub New(value As Object)
        Me.Value = value
    End Sub

End Class

''' <summary>
''' Stores five integers fixed at construction alongside normal ComboBox behaviour; ENumericUpDown
''' below carries the same set.
''' </summary>
Public Class EComboBox
    Inherits ComboBox

    Public Property Index As Integer

    Public Property Ah As Integer
    Public Property Am As Integer
    Public Property Al As Integer
    Public Property Bytecnt As Integer
    Public Sub New(Index As Integer, Ah As Integer, Am As Integer, Al As Integer, Bytecnt As Integer)
        Me.Index = Index
        Me.Ah = Ah
        Me.Am = Am
        Me.Al = Al
        Me.Bytecnt = Bytecnt
    End Sub
End Class

Public Class ENumericUpDown
    Inherits NumericUpDown

    Public Property Index As Integer
    Public Property Ah As Integer
    Public Property Am As Integer
    Public Property Al As Integer
    Public Property Bytecnt As Integer
    Public Sub New(Index As Integer, Ah As Integer, Am As Integer, Al As Integer, Bytecnt As Integer)
        Me.Index = Index
        Me.Ah = Ah
        Me.Am = Am
        Me.Al = Al
        Me.Bytecnt = Bytecnt
    End Sub
End Class

''' <summary>
''' Carries an Index and an Element fixed at construction.
''' </summary>
Public Class ECheckBox
    Inherits CheckBox

    Public Property Index As Integer
    Public Property Element As Integer

    Public Sub New(Index As Integer, Element As Integer)
        Me.Index = Index
        Me.Element = Element
    End Sub
End Class

Public Class ELabel
    Inherits Label
    Public Property Index As Integer

    Public Sub New(Index As Integer)
        Me.Index = Index
    End Sub

End Class

''' <summary>
''' Empties a panel that is built anew and disposes what it held, with the controls' window handles
''' and handlers; Controls.Clear() alone only detaches them. A removed control may be the one whose
''' event rebuilds the panel, so on a shown panel they are disposed once that event has returned,
''' and the focus one of them holds goes first to the control at its index in the rebuilt panel
''' (a panel of an editor closed meanwhile is disposed and holds none).
''' </summary>
Public Module ControlCollectionDisposal
    <Runtime.CompilerServices.Extension>
    Public Sub ClearAndDispose(controls As Control.ControlCollection)
        ' Snapshot first, because Clear empties the collection and the later loop indexes controls
        ' for the rebuilt children instead.
        Dim removed() As Control = controls.Cast(Of Control).ToArray()
        controls.Clear()
        Dim disposeRemoved As Action = Sub()
                                           For i As Integer = 0 To removed.Length - 1
                                               ' Index i pairs an old child with the new child at
                                               ' the same position. When disposal runs at once,
                                               ' controls is still empty after Clear, so Count is 0
                                               ' and focus is not moved.
                                               If removed(i).ContainsFocus AndAlso i < controls.Count Then controls(i).Focus()
                                               removed(i).Dispose()
                                           Next
                                       End Sub
        If controls.Owner.IsHandleCreated Then
            ' The queued action reads controls only when it runs, by which time the caller's
            ' rebuild has refilled it.
            controls.Owner.BeginInvoke(disposeRemoved)
        Else
            disposeRemoved()
        End If
    End Sub
End Module
