' Stand-in for Nevron Diagram (commercial, served by no registry): the document, its elements
' and its events, with only the members that the WorldMap program calls.
Imports System.Drawing.Drawing2D
Imports Nevron.GraphicsCore

Namespace Nevron.Diagram

    ''' <summary>
    ''' NBinaryState is an empty class in this stub, so a DesignTimeState set from it restores
    ''' nothing, unlike Nevron, where it carries the state saved by the designer.
    ''' </summary>
    Public Class NBinaryState
    End Class

    Public Class DataGrouping
    End Class

    Public Class NDiagramElement
        Public Property Name As String
        Public Property Tag As Object
        Public ReadOnly Style As New NStyle()
    End Class

    Public Class NNodeCollection
        Inherits List(Of NDiagramElement)

        Public Sub AddChild(ByVal child As NDiagramElement)
            Add(child)
        End Sub

        Public Sub RemoveAllChildren()
            Clear()
        End Sub

        Public Function GetChildByName(ByVal name As String) As NDiagramElement
            Return Find(Function(child) child.Name = name)
        End Function
    End Class

    Public Class NLayer
        Inherits NDiagramElement
        Public ReadOnly Children As New NNodeCollection()
        Friend EnableShowInZoomRange As Boolean
        Friend MinShowZoomFactor As Single
    End Class

    Public Class NStyleSheet
        Inherits NDiagramElement
    End Class

    ''' <summary>A shape made of figures in document coordinates: closed ones are filled, open ones are lines.</summary>
    Public Class NShape
        Inherits NDiagramElement
        Friend ReadOnly Figures As New List(Of PointF())
        Friend Closed As Boolean

        Friend Function GetPath() As GraphicsPath
            Dim path As New GraphicsPath()
            For Each figure As PointF() In Figures
                path.StartFigure()
                If Closed Then path.AddPolygon(figure) Else path.AddLines(figure)
            Next
            Return path
        End Function
    End Class

    ''' <summary>A shape made of one polygon.</summary>
    Public Class NPolygonPath
        Inherits NShape
    End Class

    Public Enum PathType
        Closed
    End Enum

    Public Class NCustomPath
        Inherits NDiagramElement
        Friend ReadOnly Path As GraphicsPath

        Public Sub New(ByVal path As GraphicsPath, ByVal type As PathType)
            Me.Path = path
        End Sub
    End Class

    Public Enum PointShape
        Circle
        CustomPoint
    End Enum

    Public Class NPointElement
        Inherits NDiagramElement
        Public Property Shape As PointShape = PointShape.Circle
        Public Property CustomShapeName As String
        Public Property Size As New NSizeF(10, 10)
        Friend Location As PointF
    End Class

    Public Class NDiagramService
        ''' <summary>
        ''' Enabled is only stored in this stub and nothing reads it, since no connectors are routed
        ''' and no bridges are drawn; in Nevron, turning off the routing or bridge manager stops
        ''' that routing or bridge drawing.
        ''' </summary>
        Public Property Enabled As Boolean = True
    End Class

    Public Class NDrawingDocument
        Public ReadOnly Layers As New NNodeCollection()
        Public ReadOnly StyleSheets As New NNodeCollection()
        Public ReadOnly PointShapeStencil As New NNodeCollection()
        Public ReadOnly Style As New NStyle()
        Public ReadOnly BackgroundStyle As New NStyle()
        Public ReadOnly RoutingManager As New NDiagramService()
        Public ReadOnly BridgeManager As New NDiagramService()
        Public ReadOnly EventSinkService As New NDiagramEventSinkService()
        Public Property Bounds As New NRectangleF(0, 0, 1000, 1000)
        Public Property DesignTimeState As NBinaryState
    End Class

    Public Delegate Sub NodeMouseEventHandler(ByVal args As NNodeMouseEventArgs)
    Public Delegate Sub NodeViewEventHandler(ByVal args As NNodeViewEventArgs)

    Public Class NNodeViewEventArgs
        Public Node As NDiagramElement
    End Class

    Public Class NNodeMouseEventArgs
        Inherits NNodeViewEventArgs
        Public Button As MouseButtons
        Public Handled As Boolean
    End Class

    Public Class NDiagramEventSinkService
        Public Event NodeMouseUp As NodeMouseEventHandler
        Public Event NodeClick As NodeViewEventHandler

        Friend Sub OnNodeMouseUp(ByVal args As NNodeMouseEventArgs)
            RaiseEvent NodeMouseUp(args)
        End Sub

        Friend Sub OnNodeClick(ByVal args As NNodeViewEventArgs)
            RaiseEvent NodeClick(args)
        End Sub
    End Class

End Namespace
