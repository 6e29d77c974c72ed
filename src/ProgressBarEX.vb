''' <summary>
''' Selbst gezeichneter Fortschrittsbalken: AddValue setzt den angezeigten Wert, der Mittelwert
''' aller Werte seit Reset lässt sich als Rechteck darüber zeichnen.
''' </summary>
Public Class ProgressBarEX
    Inherits Control

    ''' <summary>
    ''' Teil divides by this value; a value of 0 or less makes every bar empty.
    ''' </summary>
    Public maximumValue As Single = 100
    Public colorAverage As Color = Color.DarkOrange
    Public colorBorder As Color = Color.Silver
    Public colorValue As Color = Color.DarkOrange
    Public drawAverageRectangle As Boolean = False
    Public drawBorder As Boolean = True
    Public drawValueFilled As Boolean = True
    Public drawVertical As Boolean = False
    Public drawKantenglaettung As Drawing2D.SmoothingMode = Drawing2D.SmoothingMode.None
    Public drawMarginRectangle As Integer = 2

    ''' <summary>
    ''' Wert is the last value passed in; Summe and Anzahl give the mean for the average rectangle.
    ''' </summary>
    Private Wert, Summe As Single
    Private Anzahl As Integer

    Public Sub New()
        ' AddValue repaints on every call, and the layout depends on the size, so double buffering
        ' avoids flicker and ResizeRedraw repaints after a resize.
        DoubleBuffered = True : ResizeRedraw = True
    End Sub

    Public Sub AddValue(ByVal value As Single)
        Wert = value : Summe += value : Anzahl += 1
        Invalidate()
    End Sub

    Public Sub Reset()
        Wert = 0 : Summe = 0 : Anzahl = 0
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = drawKantenglaettung
        ' DrawRectangle covers one pixel more than Width and Height, so subtracting 1 keeps the
        ' right and bottom border edges inside the control.
        Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
        If drawBorder Then
            Using p As New Pen(colorBorder) : e.Graphics.DrawRectangle(p, r) : End Using
            r.Inflate(-1, -1)
        End If
        ' Example: at 100x20 with a border and a margin of 2, r goes from (0,0,99,19) to
        ' (1,1,97,17) to (3,3,93,13).
        r.Inflate(-drawMarginRectangle, -drawMarginRectangle)
        Dim v = Teil(r, Wert)
        If v.Width > 0 AndAlso v.Height > 0 Then
            If drawValueFilled Then
                ' FillRectangle covers exactly Width by Height, so the +1 gives the filled bar the
                ' same extent as the outlined one.
                Using b As New SolidBrush(colorValue) : e.Graphics.FillRectangle(b, v.X, v.Y, v.Width + 1, v.Height + 1) : End Using
            Else
                Using p As New Pen(colorValue) : e.Graphics.DrawRectangle(p, v) : End Using
            End If
        End If
        ' Anzahl > 0 avoids a division by zero after Reset.
        If drawAverageRectangle AndAlso Anzahl > 0 Then
            v = Teil(r, Summe / Anzahl)
            If v.Width > 0 AndAlso v.Height > 0 Then
                Using p As New Pen(colorAverage) : e.Graphics.DrawRectangle(p, v) : End Using
            End If
        End If
    End Sub

    ' Anteil w/maximumValue von r, waagrecht von links oder senkrecht von unten
    Private Function Teil(ByVal r As Rectangle, ByVal w As Single) As Rectangle
        ' The share is clamped to 0..1: with maximumValue 100 and a width of 93, the value 25
        ' gives 23 pixels, and 150 gives the full width.
        Dim a As Single = If(maximumValue > 0, Math.Max(0, Math.Min(1, w / maximumValue)), 0)
        If drawVertical Then
            Dim h = CInt(r.Height * a)
            ' In vertical mode the bar grows upward from the bottom edge.
            Return New Rectangle(r.X, r.Bottom - h, r.Width, h)
        End If
        Return New Rectangle(r.X, r.Y, CInt(r.Width * a), r.Height)
    End Function
End Class
