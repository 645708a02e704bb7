' Wraps a List(Of T) so that callers address items with indexes 1 to Count, shifting every index
' by one before it reaches the inner list. The Item getter first checks the index range for a few
' element types: Data, Fifo, Parameter, FParameter and Process. It uses the Tools.Check* helpers,
' which return an exception rather than throw one. MakeReadOnly turns on a flag that makes every
' mutating member throw. Lookups, copying and enumeration go straight to the inner list.
#If Not DRIVER_DLL Then
Option Explicit On
#End If
Option Strict On

#Region "Zusammenfassung"
' Allgemeine Basisklassen
#End Region

Namespace Driver


#Region "Allgemein"


    ''' <typeparam name="T">The type of the list members.</typeparam>
    Public Class OneBasedList(Of T)
        Implements IList(Of T)

        ''' <summary>
        ''' Holds the item for one-based index n at position n-1; every index translation in this
        ''' class happens against this list.
        ''' </summary>
        Private _List As New List(Of T)
        ''' <summary>
        ''' Starts False; no shown member sets it back after MakeReadOnly. While True, Add, Clear,
        ''' Remove, Insert, RemoveAt and the Item setter throw InvalidOperationException.
        ''' </summary>
        Private _IsReadOnly As Boolean = False

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of T).Count
            Get
                Return Me._List.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of T).IsReadOnly
            Get
                Return Me._IsReadOnly
            End Get
        End Property

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub MakeReadOnly()
            Me._IsReadOnly = True
        End Sub

        Default Public Property Item(ByVal index As Integer) As T Implements System.Collections.Generic.IList(Of T).Item
            Get
                ' Only these element types get a number check; for any other T, a bad index is
                ' caught only by the inner List, where index 0 becomes -1 and raises
                ' ArgumentOutOfRangeException.
                If GetType(T) Is GetType(Data) Or GetType(T) Is GetType(Fifo) Then
                    Dim ex As Exception = Tools.CheckDataNumber(index)
                    If Not ex Is Nothing Then Throw ex
                End If

                If GetType(T) Is GetType(Parameter) Or GetType(T) Is GetType(FParameter) Then
                    Dim ex As Exception = Tools.CheckParameterNumber(index)
                    If Not ex Is Nothing Then Throw ex
                End If

                If GetType(T) Is GetType(Process) Then
                    Dim ex As Exception = Tools.CheckProcessNumber(index)
                    If Not ex Is Nothing Then Throw ex
                End If

                ' Index 1 reads _List(0); with three items the valid indexes are 1, 2 and 3.
                Return Me._List(index - 1)
            End Get
            Set(ByVal value As T)
                If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
                ' The setter skips the type-based number checks, so an out-of-range index fails
                ' only inside the inner List.
                Me._List(index - 1) = value
            End Set
        End Property

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub Add(ByVal item As T) Implements System.Collections.Generic.ICollection(Of T).Add
            If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
            Me._List.Add(item)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of T).Clear
            If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
            Me._List.Clear()
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function Contains(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Contains
            Return Me._List.Contains(item)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of T).CopyTo
            ' arrayIndex is passed through unchanged, so it is a zero-based position in the target
            ' array, unlike the other index arguments here.
            Me._List.CopyTo(array, arrayIndex)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function Remove(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Remove
            If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
            Return Me._List.Remove(item)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
            Return Me._List.GetEnumerator()
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function IndexOf(ByVal item As T) As Integer Implements System.Collections.Generic.IList(Of T).IndexOf
            ' A miss keeps the inner list's -1 result, while a hit at position 0 reports 1, so 0
            ' is never returned.
            Dim index As Integer = Me._List.IndexOf(item)
            If index < 0 Then Return index
            Return index + 1
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub Insert(ByVal index As Integer, ByVal item As T) Implements System.Collections.Generic.IList(Of T).Insert
            If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
            ' Insert(1, x) puts x first and Insert(Count + 1, x) appends; anything outside that
            ' range fails in the inner List.
            Me._List.Insert(index - 1, item)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of T).RemoveAt
            If Me.IsReadOnly Then Throw New InvalidOperationException("The list is read only.")
            ' RemoveAt(1) removes the first item; the items after it move down one index.
            Me._List.RemoveAt(index - 1)
        End Sub

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' The non-generic enumerator goes through GetCollectionEnumerator, so both enumerators
            ' walk _List in index order.
            Return Me.GetCollectionEnumerator()
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetCollectionEnumerator() As System.Collections.IEnumerator
            Return Me._List.GetEnumerator()
        End Function

    End Class

#End Region


End Namespace
