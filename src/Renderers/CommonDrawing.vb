' Shared helpers paint a list-style selection highlight on a GDI+ Graphics, and outline or fill a
' rectangle with rounded corners. DrawSelection fills the area in two stacked halves of one light
' blue, then outlines it in a darker blue. For rounded corners it calls DrawRoundedRectangle with
' a radius of 2. The two rounded-rectangle routines build the same clockwise GraphicsPath; one
' strokes it and the other fills it.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Renderers
Public Class CommonDrawing

Public Shared Sub DrawSelection(ByVal g As Graphics, ByVal rect As Rectangle, ByVal rounded As Boolean)

    Dim rectTop, rectBottom As Rectangle

    If rounded Then
        'Rounded corners
        Dim reducedRectangle As New Rectangle(rect.X + 1, rect.Y + 1, rect.Width - 1, rect.Height - 1)
        rectTop = reducedRectangle
        ' CInt rounds halves to even, so the split depends on parity: a reduced height of 19 takes
        ' CInt(9.5)=10 off, leaving top 9 and bottom 10, while a height of 21 takes CInt(10.5)=10,
        ' leaving top 11 and bottom 10. The bottom starts at rectTop.Bottom, so the halves meet
        ' with no gap or overlap.
        rectTop.Height -= CInt(rectTop.Height / 2)
        rectBottom = New Rectangle(rectTop.X, rectTop.Bottom, rectTop.Width, reducedRectangle.Height - rectTop.Height)
    Else
        'Square corners
        rectTop = rect
        rectTop.Height -= CInt(rectTop.Height / 2)
        rectBottom = New Rectangle(rectTop.X, rectTop.Bottom, rectTop.Width, rect.Height - rectTop.Height)
    End If
    ' Both gradient colours are the same, so the top half shows as a flat fill matching the bottom
    ' brush.
    Using linearBrush As New LinearGradientBrush(rectTop, Color.FromArgb(194, 224, 255), Color.FromArgb(194, 224, 255), LinearGradientMode.Vertical)
        g.FillRectangle(linearBrush, rectTop)
    End Using
    Using bottomBrush As New SolidBrush(Color.FromArgb(194, 224, 255))
        g.FillRectangle(bottomBrush, rectBottom)
    End Using

    Using linePen As New Pen(Color.FromArgb(51, 153, 255))
        If rounded Then
            DrawRoundedRectangle(g, linePen, rect.X, rect.Y, rect.Width, rect.Height, 2)
        Else
            g.DrawRectangle(linePen, rect)
        End If
    End Using

End Sub

Public Shared Sub DrawRoundedRectangle(ByVal g As Graphics, ByVal p As Pen, _
ByVal x As Single, ByVal y As Single, _
ByVal width As Single, ByVal height As Single, ByVal radius As Single)
    Using gp As New GraphicsPath
        ' The path runs clockwise from the top edge. Each corner arc sits in a square of side
        ' 2*radius and sweeps 90 degrees, starting at 270 (top-right), 0 (bottom-right), 90
        ' (bottom-left) and 180 (top-left). CloseFigure joins the last arc back to the start.
        gp.AddLine(x + radius, y, x + width - (radius * 2), y)
        gp.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
        gp.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
        gp.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
        gp.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
        gp.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
        gp.AddLine(x, y + height - (radius * 2), x, y + radius)
        gp.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        gp.CloseFigure()
        ' Anti-aliasing is on only for the stroke; afterwards the mode is set to Default, whatever
        ' it was before the call.
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.DrawPath(p, gp)
        g.SmoothingMode = SmoothingMode.Default
    End Using
End Sub

Public Shared Sub FillRoundedRectangle(ByVal g As Graphics, ByVal b As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single)
    Using gp As New GraphicsPath
        gp.AddLine(x + radius, y, x + width - (radius * 2), y)
        gp.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
        gp.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
        gp.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
        gp.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
        gp.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
        gp.AddLine(x, y + height - (radius * 2), x, y + radius)
        gp.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        gp.CloseFigure()
        ' Same path as DrawRoundedRectangle, filled instead of stroked, with the same smoothing
        ' handling.
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.FillPath(b, gp)
        g.SmoothingMode = SmoothingMode.Default
    End Using
End Sub

End Class
End Namespace
