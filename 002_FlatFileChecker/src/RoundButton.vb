''' <summary>
''' Draws a round control with a diagonal gradient fill from BackgroundColor to white, a gray
''' ellipse border and a centered plus sign. The paint handler reads the public colour fields on
''' every repaint. The mouse enter and leave handlers swap those fields between a highlight pair and
''' the resting pair, then force an immediate repaint, so hovering visibly recolours the control.
''' </summary>
Public Class RoundButton

    Public BackgroundColor As Color = Color.LightGray
    ''' <summary>
    ''' Instance field initializers run in declaration order, so these two must stay above
    ''' BorderColor and BorderColor2, which copy them.
    ''' </summary>
    Dim myDarkGray As Color = ColorTranslator.FromHtml("#5F5A59")
    Dim myGray As Color = ColorTranslator.FromHtml("#747170")
    Public BorderColor As Color = myDarkGray
    Public BorderColor2 As Color = myGray

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim g As Graphics = e.Graphics
        Dim borderwidth As Single = 1.0F
        Dim BorderPen As New Pen(Me.BorderColor, borderwidth)
        Dim BorderPen2 As New Pen(Me.BorderColor2, borderwidth)
        Dim myFontEmSize As Integer = 8
        Dim myFont As New Font("Arial", myFontEmSize)
        Dim tRect As New RectangleF(0, 0, Me.Width, Me.Height)
        Dim bgLGB As New System.Drawing.Drawing2D.LinearGradientBrush(tRect, Me.BackgroundColor, Color.White, 45)
        g.FillEllipse(bgLGB, 0, 0, Me.Width, Me.Height)
        Dim myBrush As New SolidBrush(Color.Black)
        ' Integer division by "/" gives a Double that VB rounds to even, e.g. Width 25 gives 12.5,
        ' stored as 12, and Width 27 gives 13.5, stored as 14.
        Dim lwidth As Integer = Me.Width / 2
        Dim lheight As Integer = Me.Height / 2
        ' The border is inset one pixel and shrunk by two so the full stroke stays inside the
        ' client area.
        g.DrawEllipse(BorderPen, 1, 1, Me.Width - 2, Me.Height - 2)
        Dim symbolPen As New Pen(myDarkGray, 2)
        Dim w4 As Integer = Me.Width / 4
        Dim h4 As Integer = Me.Height / 4
        ' With Width 25 the quarter is 6, so this horizontal bar runs from x 6 to x 20 at y =
        ' centre + 1; the +1 and +2 offsets make up for the 2-pixel pen width.
        g.DrawLine(symbolPen, New Point(lwidth - w4, lheight + 1), New Point(lwidth + w4 + 2, lheight + 1))
        g.DrawLine(symbolPen, New Point(lwidth + 1, lheight - h4), New Point(lwidth + 1, lheight + h4 + 2))
        symbolPen.Dispose()
        myBrush.Dispose()
        bgLGB.Dispose()
        myFont.Dispose()
        BorderPen2.Dispose()
        BorderPen.Dispose()

    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        ' The new colours only show because Refresh repaints at once instead of waiting for the
        ' next invalidation.
        Me.BorderColor = Color.RoyalBlue
        Me.BackgroundColor = Color.Aquamarine
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Me.BorderColor = myDarkGray
        Me.BackgroundColor = Color.LightGray
        Me.Refresh()
    End Sub
End Class
