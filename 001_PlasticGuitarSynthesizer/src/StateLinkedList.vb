' A linked list with a cursor that wraps in both directions. Reading Current sets the cursor to
' First when it is unset.
Option Explicit On
Option Strict On

Imports System.Collections.Generic

Public Class StateLinkedList(Of T)

    Inherits LinkedList(Of T)

    Private _Current As LinkedListNode(Of T)

    Sub New()
        _Current = First
    End Sub

    Public ReadOnly Property Current() As LinkedListNode(Of T)
        Get
            If _Current Is Nothing Then _Current = First
            Return _Current
        End Get
    End Property

    Public Sub MoveNext()
        ' Uses the field directly, so the cursor must already be set by reading Current on a
        ' non-empty list.
        If _Current.Next Is Nothing Then
            _Current = First
        Else
            _Current = _Current.Next
        End If
    End Sub

    Public Sub MovePrevious()
        If _Current.Previous Is Nothing Then
            _Current = Last
        Else
            _Current = _Current.Previous
        End If
    End Sub

End Class
