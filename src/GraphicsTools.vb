' Builds closed GraphicsPath outlines of a rectangle with rounded corners: all four, only the top
' two, or only the bottom two. Each function walks the outline clockwise in screen coordinates,
' starting at the top-left. It alternates 90-degree arcs drawn in (2 * radius)-square boxes with
' straight edges, then closes the figure. The caller receives a new path and owns it.
Option Strict On
Option Explicit On

Imports System.Security.Permissions
Imports System.Drawing.Drawing2D

Friend Class GraphicsTools

    ''' <summary>
    ''' Each corner is an arc in a (2 * radius)-square box, which ends where the edge, started radius
    ''' away from the corner, begins. Example: radius 4 puts the top-left arc in an 8x8 box at (l, t)
    ''' and starts the top edge at l+4.
    ''' </summary>
    Public Shared Function CreateRoundRectangle(ByVal rectangle As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As GraphicsPath = New GraphicsPath
        Dim l As Integer = rectangle.Left
        Dim t As Integer = rectangle.Top
        Dim w As Integer = rectangle.Width
        Dim h As Integer = rectangle.Height
        Dim d As Integer = radius * 2

        path.AddArc(l, t, d, d, 180, 90)
        path.AddLine(l + radius, t, l + (w - radius), t)
        path.AddArc(l + (w - d), t, d, d, 270, 90)
        path.AddLine(l + w, t + radius, l + w, t + (h - radius))
        path.AddArc(l + (w - d), t + (h - d), d, d, 0, 90)
        path.AddLine(l + (w - radius), t + h, l + radius, t + h)
        path.AddArc(l, t + (h - d), d, d, 90, 90)
        path.AddLine(l, t + (h - radius), l, t + radius)

        ' Closing joins the last point, (l, t+radius), back to where the first arc starts, so the
        ' outline can be filled as a single shape.
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Follows the same walk as CreateRoundRectangle, but the right edge runs straight down to
    ''' (l+w, t+h). The bottom and left edges are plain lines, so only the two top corners are
    ''' curved.
    ''' </summary>
    Public Shared Function CreateTopRoundRectangle(ByVal rectangle As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As GraphicsPath = New GraphicsPath
        Dim l As Integer = rectangle.Left
        Dim t As Integer = rectangle.Top
        Dim w As Integer = rectangle.Width
        Dim h As Integer = rectangle.Height
        Dim d As Integer = radius * 2

        path.AddArc(l, t, d, d, 180, 90)
        path.AddLine(l + radius, t, l + (w - radius), t)
        path.AddArc(l + (w - d), t, d, d, 270, 90)
        ' The edge stops at t+h instead of t+h-radius because there is no bottom-right arc to
        ' meet.
        path.AddLine(l + w, t + radius, l + w, t + h)
        path.AddLine(l + w, t + h, l, t + h)
        path.AddLine(l, t + h, l, t + radius)

        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Mirrors CreateTopRoundRectangle: the top-left and top-right corners stay square and only the
    ''' bottom two get arcs.
    ''' </summary>
    Public Shared Function CreateBottomRoundRectangle(ByVal rectangle As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As GraphicsPath = New GraphicsPath
        Dim l As Integer = rectangle.Left
        Dim t As Integer = rectangle.Top
        Dim w As Integer = rectangle.Width
        Dim h As Integer = rectangle.Height
        Dim d As Integer = radius * 2

        ' The walk starts at the square top-left corner (l, t) instead of on an arc, so
        ' CloseFigure later ends the left edge there.
        path.AddLine(l, t, l + w, t)
        path.AddLine(l + w, t, l + w, t + (h - radius))
        path.AddArc(l + (w - d), t + (h - d), d, d, 0, 90)
        path.AddLine(l + (w - radius), t + h, l + radius, t + h)
        path.AddArc(l, t + (h - d), d, d, 90, 90)
        path.AddLine(l, t + (h - radius), l, t + radius)

        path.CloseFigure()
        Return path
    End Function

End Class
