' Typed list of iMovable objects over CollectionBase, filled here by AsteroidCollection.Add.
' OnValidate refuses any other type on insert or set.
Option Strict On
Option Explicit On
Public NotInheritable Class iMovableCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
    End Sub

    Default Public Overloads Property Item(ByVal index As Int32) As Interfaces.iMovable
        Get
            Return DirectCast(List(index), Interfaces.iMovable)
        End Get

        Set(ByVal value As Interfaces.iMovable)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Reference lookup that returns the same object. An absent item gives index -1 and an
    ''' ArgumentOutOfRangeException, and Remove behaves the same way.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal iMovable As Interfaces.iMovable) As Interfaces.iMovable
        Get
            Return Me.Item(IndexOf(iMovable))
        End Get
    End Property

    Public Function Add(ByVal iMovable As Interfaces.iMovable) As Int32
        Return List.Add(iMovable)
    End Function

    Public Function Contains(ByVal iMovable As Interfaces.iMovable) As Boolean
        Return List.Contains(iMovable)
    End Function

    Public Function IndexOf(ByVal iMovable As Interfaces.iMovable) As Int32
        Return List.IndexOf(iMovable)
    End Function

    Public Sub Remove(ByVal iMovable As Interfaces.iMovable)
        RemoveAt(IndexOf(iMovable))
    End Sub

    ''' <summary>
    ''' InnerList.Sort relies on the stored objects implementing IComparable.
    ''' </summary>
    Public Sub Sort()
        Me.InnerList.Sort()
    End Sub
    Protected Overrides Sub OnValidate(ByVal iMovable As Object)
        If Not TypeOf iMovable Is Interfaces.iMovable Then
            Throw New System.ArgumentException("Wrong type of object in iMovable collection")
        End If
    End Sub
End Class
