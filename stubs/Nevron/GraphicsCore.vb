' Stand-in for Nevron Diagram (commercial, served by no registry): the graphics types that the
' WorldMap program uses, with only the members it calls.

Namespace Nevron.GraphicsCore

    Public Structure NRectangleF
        Public X As Single
        Public Y As Single
        Public Width As Single
        Public Height As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Me.X = x
            Me.Y = y
            Me.Width = width
            Me.Height = height
        End Sub

        Public Shared Function FromLTRB(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single) As NRectangleF
            Return New NRectangleF(left, top, right - left, bottom - top)
        End Function
    End Structure

    Public Structure NSizeF
        Public Width As Single
        Public Height As Single

        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.Width = width
            Me.Height = height
        End Sub
    End Structure

    Public Class NStyle
        Public Property FillStyle As NFillStyle
        Public Property StrokeStyle As NStrokeStyle
        Public Property InteractivityStyle As NInteractivityStyle
    End Class

    Public Class NStrokeStyle
        Public ReadOnly Width As Single
        Public ReadOnly Color As Color

        Public Sub New(ByVal width As Single, ByVal color As Color)
            Me.Width = width
            Me.Color = color
        End Sub
    End Class

    Public MustInherit Class NFillStyle
    End Class

    Public Class NColorFillStyle
        Inherits NFillStyle
        Public ReadOnly Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public Enum GradientStyle
        Horizontal
    End Enum

    Public Enum GradientVariant
        Variant3
    End Enum

    ''' <summary>A gradient fill; the stand-in view paints no element with it.</summary>
    Public Class NGradientFillStyle
        Inherits NFillStyle

        Public Sub New(ByVal style As GradientStyle, ByVal [variant] As GradientVariant, ByVal beginColor As Color, ByVal endColor As Color)
        End Sub
    End Class

    ''' <summary>The text that the view shows as a tooltip over an element.</summary>
    Public Class NInteractivityStyle
        Public ReadOnly Tooltip As String

        Public Sub New(ByVal tooltip As String)
            Me.Tooltip = tooltip
        End Sub
    End Class

End Namespace
