' Stand-in for Microsoft.VisualBasic.PowerPacks (not available here): ShapeContainer, Shape and
' LineShape with only the members Diag_Timing.Designer.vb uses. The container draws its lines
' on its parent.
Namespace Global.Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Public Property Name As String
        Friend MustOverride Sub Draw(ByVal g As System.Drawing.Graphics)
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            g.DrawLine(System.Drawing.Pens.Black, X1, Y1, X2, Y2)
        End Sub
    End Class

    Public Class ShapeContainer
        Inherits System.Windows.Forms.Control
        Public ReadOnly Property Shapes As New System.Collections.Generic.List(Of Shape)

        ' Hidden, drawing its lines on its parent: a window the size of the form would cover the
        ' parent's other controls under Mono.
        Public Sub New()
            Visible = False
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
            MyBase.OnParentChanged(e)
            If Parent IsNot Nothing Then AddHandler Parent.Paint, Sub(sender, args) Shapes.ForEach(Sub(item) item.Draw(args.Graphics))
        End Sub
    End Class
End Namespace
