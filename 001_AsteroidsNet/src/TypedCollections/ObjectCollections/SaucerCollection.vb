' Holds the game's Saucer objects in a typed list and keeps optional drawable and movable
' interface collections in step with it. The constructor that is used sets two flags saying which
' of those collections exist, and Add and Remove read the flags to decide whether each saucer also
' goes into or out of them.
Imports Asteroids_Net.TypedCollections.InterfaceCollections

Namespace TypedCollections.ObjectCollections
Public NotInheritable Class SaucerCollection
    Inherits CollectionBase
    Private _iDrawableCollection As iDrawableCollection
    Private _iMovableCollection As iMovableCollection
    ''' <summary>
    ''' Set once by a constructor and never changed, so mirroring is fixed for the life of the
    ''' collection.
    ''' </summary>
    Private _HasDrawCol As Boolean
    Private _HasMoveCol As Boolean

#Region "Constructor"
    Sub New()
        'Ingen Interface collection inskickad(nodrawing, nomoving)
        _HasDrawCol = False
        _HasMoveCol = False
    End Sub
    Sub New(ByVal iDrawableCollection As iDrawableCollection)
        _iDrawableCollection = iDrawableCollection
        _HasMoveCol = False
        _HasDrawCol = True
    End Sub

    Sub New(ByVal iMovable As iMovableCollection)
        _iMovableCollection = iMovable
        _HasMoveCol = True
        _HasDrawCol = False
    End Sub

    ''' <summary>
    ''' Either argument may be Nothing; its flag then stays False and that side is skipped.
    ''' </summary>
    Sub New(ByVal iDrawableCollection As iDrawableCollection, ByVal iMovable As iMovableCollection)
        _iDrawableCollection = iDrawableCollection
        _iMovableCollection = iMovable
        If _iDrawableCollection IsNot Nothing Then _HasDrawCol = True
        If _iMovableCollection IsNot Nothing Then _HasMoveCol = True
    End Sub
#End Region

#Region "Public interface"
    Default Public Property Item(ByVal index As Integer) As Saucer
        Get
            Return CType(List(index), Saucer)
        End Get
        Set(ByVal value As Saucer)
            ' Assigning by index does not reach the draw or move collections.
            List(index) = value
        End Set
    End Property
    Default Public ReadOnly Property Item(ByVal Saucer As Saucer) As Saucer
        Get
            ' IndexOf gives -1 for a saucer that is not held, and the index lookup then throws
            ' ArgumentOutOfRangeException.
            Return Item(IndexOf(Saucer))
        End Get
    End Property
    Public Function Add(ByVal Saucer As Saucer) As Integer
        If _HasDrawCol Then _iDrawableCollection.Add(Saucer)
        If _HasMoveCol Then _iMovableCollection.Add(Saucer)
        ' Mirrors get the saucer before this list; the returned value is its index here.
        Return List.Add(Saucer)
    End Function

    Public Function Contains(ByVal Saucer As Saucer) As Boolean
        Return List.Contains(Saucer)
    End Function

    Public Function IndexOf(ByVal Saucer As Saucer) As Integer
        Return List.IndexOf(Saucer)
    End Function

    Public Sub Remove(ByVal Saucer As Saucer)
        ' Removal goes drawable, movable, then this list, with no Contains guard at any step.
        If _HasDrawCol Then _iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(Saucer))
        If _HasMoveCol Then _iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(Saucer))
        RemoveAt(IndexOf(Saucer))
    End Sub

    Public Sub Sort()
        ' Reorders only this list, using the saucers' IComparable implementation.
        InnerList.Sort()
    End Sub
#End Region

    Protected Overrides Sub OnValidate(ByVal Saucer As Object)
        ' Guards every insert, set and remove that CollectionBase performs; a Nothing value fails
        ' this test too.
        If Not TypeOf Saucer Is Saucer Then
            Throw New ArgumentException("Wrong type of object in Saucer collection")
        End If
    End Sub
End Class
End Namespace
