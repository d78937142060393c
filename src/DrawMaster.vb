' Draws simple shapes straight onto a Windows Forms control's surface. Each call creates a new
' Graphics object from the target and disposes it afterwards, so nothing is kept and the control's
' next repaint erases the drawing. A shared pen and solid brush hold the current color and width.
' TargetControl must be set before any drawing call; otherwise noInit shows an error box and the
' call does nothing.
Option Strict On
Option Explicit On


Friend Class DrawMaster

    Private aTarget As Control
    Private aAutoRedraw As Boolean ' doesn't do much atm...

    Private Pen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Private Brush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
    
    Friend Property PenColor As Color
        Get
            Return Pen.Color
        End Get

        Set(ByVal value As Color)
            Pen.Color = value
            ' The brush follows the pen's color, so outlined and filled shapes always share one
            ' color.
            Brush.Color = value
        End Set
    End Property

    Friend Property PenWidth As Short
        Get
            ' The pen's width is a Single, and CShort rounds it half to even, so a width of 2.5
            ' reads back as 2.
            Return CShort(Pen.Width)
        End Get

        Set(value As Short)
            Pen.Width = value
        End Set
    End Property

    Friend Property BackgroundColor As Color

        Get
            Return aTarget.BackColor
        End Get

        Set(value As Color)
            aTarget.BackColor = value
        End Set
    End Property

    Friend Property TargetControl As Control
        Get
            Return aTarget
        End Get

        Set(value As Control)
            aTarget = value
        End Set
    End Property

    Friend Property AutoRedraw As Boolean
        Get
            Return aAutoRedraw
        End Get

        Set(value As Boolean)
            If value Then
                ' This only suspends or resumes layout on the target and never calls noInit, so
                ' TargetControl must already be set or the call fails on Nothing.
                aTarget.ResumeLayout()
            Else
                aTarget.SuspendLayout()
            End If
            aAutoRedraw = value
        End Set
    End Property

    Friend Sub Clear()
        If noInit() = True Then Exit Sub

        Using g As Graphics = aTarget.CreateGraphics
            g.Clear(aTarget.BackColor)
        End Using
    End Sub

    Friend Sub ForceRedraw()
        ' ForceRedraw has no noInit check either.
        aTarget.Refresh()
    End Sub

    Friend Sub DrawPoint(ByVal X As Single, ByVal Y As Single)
        If noInit() = True Then Exit Sub

        Using g As Graphics = aTarget.CreateGraphics
            ' Graphics has no point primitive, so a line from X to X+1 draws the point.
            g.DrawLine(Pen, X, Y, X + 1, Y)
        End Using
    End Sub

    Friend Sub DrawLine(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        If noInit() = True Then Exit Sub

        Using g As Graphics = aTarget.CreateGraphics
            g.DrawLine(Pen, X1, Y1, X2, Y2)
        End Using
    End Sub

    Friend Sub DrawCircle(ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, Optional ByVal Fill As Boolean = False)
        If noInit() = True Then Exit Sub
        Using g As Graphics = aTarget.CreateGraphics
            If Fill = False Then
                ' X and Y give the center, so X=50 with Width=20 puts the left edge at 40.
                g.DrawEllipse(Pen, X - Width / 2, Y - Height / 2, Width, Height)
            Else
                g.FillEllipse(Brush, X - Width / 2, Y - Height / 2, Width, Height)
            End If
        End Using
    End Sub

    Friend Sub DrawBox(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, Optional ByVal Fill As Boolean = False)
        If noInit() = True Then Exit Sub

        Using g As Graphics = aTarget.CreateGraphics
            If Fill = False Then
                ' DrawRectangle reads its third and fourth arguments as width and height, so X2
                ' and Y2 act as a size here, not as a far corner.
                g.DrawRectangle(Pen, X1, Y1, X2, Y2)
            Else
                g.FillRectangle(Brush, X1, Y1, X2, Y2)
            End If
        End Using
    End Sub

    Private Function noInit() As Boolean
        ' The message is shown first, then True is returned so the calling method exits.
        If aTarget Is Nothing Then MsgBox("Please initialize a TargetControl first!", MsgBoxStyle.Critical, "Drawing Error") : Return True

        Return False
    End Function

End Class
