' Typed list of iDrawable objects over CollectionBase. OnValidate rejects any other type on insert
' or set, so the casts in the indexers hold for stored items.
Option Strict On
Option Explicit On 
Namespace TypedCollections.InterfaceCollections
Public NotInheritable Class iDrawableCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
    End Sub

    Default Public Overloads Property Item(ByVal index As Int32) As Interfaces.iDrawable
        Get
            Return DirectCast(List(index), Interfaces.iDrawable)
        End Get

        Set(ByVal value As Interfaces.iDrawable)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Looks an item up by reference and returns the same object. An item not in the list gives
    ''' index -1 and an ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal iDrawable As Interfaces.iDrawable) As Interfaces.iDrawable
        Get
            Return Me.Item(IndexOf(iDrawable))
        End Get
    End Property

    Public Function Add(ByVal iDrawable As Interfaces.iDrawable) As Int32
        Return List.Add(iDrawable)
    End Function

    Public Function Contains(ByVal iDrawable As Interfaces.iDrawable) As Boolean
        Return List.Contains(iDrawable)
    End Function

    Public Function IndexOf(ByVal iDrawable As Interfaces.iDrawable) As Int32
        Return List.IndexOf(iDrawable)
    End Function

    ''' <summary>
    ''' Also throws for an absent item, since IndexOf returns -1.
    ''' </summary>
    Public Sub Remove(ByVal iDrawable As Interfaces.iDrawable)
        RemoveAt(IndexOf(iDrawable))
    End Sub

    ''' <summary>
    ''' Sorting requires the stored objects to implement IComparable.
    ''' </summary>
    Public Sub Sort()
        Me.InnerList.Sort()
    End Sub
    Protected Overrides Sub OnValidate(ByVal iDrawable As Object)
        If Not TypeOf iDrawable Is Interfaces.iDrawable Then
            Throw New System.ArgumentException("Wrong type of object in iDrawable collection")
        End If
    End Sub
End Class
End Namespace
