' Stand-in for Nevron Diagram (commercial, served by no registry): walking the node tree from a
' view through its document's layers to their elements, with only the members that the WorldMap
' program calls.
Imports Nevron.Diagram
Imports Nevron.Diagram.WinForm

Namespace Nevron.Dom

    Public Enum TreeTraversalOrder
        BreadthFirst
    End Enum

    ''' <summary>Yields the nodes below and including the root that the filter accepts, breadth first, with no depth limit.</summary>
    Public Class NNodeTreeEnumerator
        Private ReadOnly m_Nodes As New List(Of Object)
        Private m_Index As Integer = -1

        Public Sub New(ByVal root As Object, ByVal filter As Predicate(Of Object), ByVal depth As Integer, ByVal order As TreeTraversalOrder)
            Dim queue As New Queue(Of Object)
            queue.Enqueue(root)
            While queue.Count > 0
                Dim node As Object = queue.Dequeue()
                If filter(node) Then m_Nodes.Add(node)
                Dim children As IEnumerable = Nothing
                If TypeOf node Is NDrawingView Then
                    children = {CType(node, NDrawingView).Document}
                ElseIf TypeOf node Is NDrawingDocument Then
                    children = CType(node, NDrawingDocument).Layers
                ElseIf TypeOf node Is NLayer Then
                    children = CType(node, NLayer).Children
                End If
                If children IsNot Nothing Then
                    For Each child As Object In children
                        queue.Enqueue(child)
                    Next
                End If
            End While
        End Sub

        Public Function MoveNext() As Boolean
            m_Index += 1
            Return m_Index < m_Nodes.Count
        End Function

        Public ReadOnly Property Current As Object
            Get
                Return m_Nodes(m_Index)
            End Get
        End Property
    End Class

End Namespace

Namespace Nevron.Diagram.Filters

    Public Class NFilters
        Public Shared ReadOnly TypeNShape As Predicate(Of Object) = Function(node) TypeOf node Is NShape
    End Class

End Namespace
