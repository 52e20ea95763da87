''' <summary>
''' The toolbar's renderer: a hot or pressed button gets CommonDrawing's selection look, rounded
''' when RoundedEdges is set. Everything else is drawn by the professional renderer.
''' </summary>
Public Class clsMyToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        If e.Item.Selected OrElse e.Item.Pressed Then
            Renderers.CommonDrawing.DrawSelection(e.Graphics, New Rectangle(0, 0, e.Item.Width - 1, e.Item.Height - 1), Me.RoundedEdges)
        Else
            MyBase.OnRenderButtonBackground(e)
        End If
    End Sub

End Class
