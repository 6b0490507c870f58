' Part of the in-memory stand-in for the Inventor API (see Application.vb).

Namespace Inventor

    ''' <summary>
    ''' Base of the stand-in's collections: Item from 1 (or by name where the collection has names),
    ''' Count, and For Each over a copy, so the caller may delete items while it loops.
    ''' </summary>
    Public MustInherit Class InvCollection(Of T)
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    For Each x In Items
                        If String.Equals(KeyOf(x), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return x
                    Next
                    Return NotFound(CStr(Index))
                End If
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function

        ''' <summary>Name an item is found by with Item(String); Nothing when the collection has no names.</summary>
        Friend Overridable Function KeyOf(x As T) As String
            Return Nothing
        End Function

        Friend Overridable Function NotFound(name As String) As T
            Throw New ArgumentException("No item named '" & name & "'.")
        End Function

        Friend Function AddItem(Of U As T)(x As U) As U
            Items.Add(x)
            Return x
        End Function
    End Class

End Namespace
