' Keeps a typed list of PlayerShip objects and, when given drawable and movable interface
' collections, mirrors each Add and Remove into them so ships are drawn and moved along with other
' game objects. The constructors decide once which mirrors are active by setting the two flags,
' and Add and Remove check those flags before touching the shared collections.
Imports Asteroids_Net.TypedCollections.InterfaceCollections

Namespace TypedCollections.ObjectCollections
Public NotInheritable Class PlayerShipCollection
    Inherits CollectionBase
    Private _iDrawableCollection As iDrawableCollection
    Private _iMovableCollection As iMovableCollection
    ''' <summary>
    ''' These flags, not null checks on the fields, decide whether Add and Remove touch the mirror
    ''' collections.
    ''' </summary>
    Private _HasDrawCol As Boolean
    Private _HasMoveCol As Boolean

#Region "Constructor"
    Sub New()
        'No interface collection has been set (nodrawing, nomoving)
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
    ''' A flag is raised only for an argument that is not Nothing, so passing Nothing for one side
    ''' acts like the matching one-argument constructor.
    ''' </summary>
    Sub New(ByVal iDrawableCollection As iDrawableCollection, ByVal iMovable As iMovableCollection)
        _iDrawableCollection = iDrawableCollection
        _iMovableCollection = iMovable
        If _iDrawableCollection IsNot Nothing Then _HasDrawCol = True
        If _iMovableCollection IsNot Nothing Then _HasMoveCol = True
    End Sub
#End Region

#Region "Public interface"
    Default Public Property Item(ByVal index As Integer) As PlayerShip
        Get
            Return CType(List(index), PlayerShip)
        End Get
        Set(ByVal value As PlayerShip)
            ' Replacing by index goes straight to this list, so the mirror collections still hold
            ' the old ship.
            List(index) = value
        End Set
    End Property
    Default Public ReadOnly Property Item(ByVal PlayerShip As PlayerShip) As PlayerShip
        Get
            ' A ship not in the list yields index -1, which makes the index lookup throw
            ' ArgumentOutOfRangeException.
            Return Item(IndexOf(PlayerShip))
        End Get
    End Property
    Public Function Add(ByVal PlayerShip As PlayerShip) As Integer
        If _HasDrawCol Then _iDrawableCollection.Add(PlayerShip)
        If _HasMoveCol Then _iMovableCollection.Add(PlayerShip)
        ' The mirrors are filled first, and the returned index is the position in this list only.
        Return List.Add(PlayerShip)
    End Function

    Public Function Contains(ByVal PlayerShip As PlayerShip) As Boolean
        Return List.Contains(PlayerShip)
    End Function

    Public Function IndexOf(ByVal PlayerShip As PlayerShip) As Integer
        Return List.IndexOf(PlayerShip)
    End Function

    Public Sub Remove(ByVal PlayerShip As PlayerShip)
        ' Nothing checks membership first, so a ship absent from this list reaches RemoveAt(-1)
        ' and throws ArgumentOutOfRangeException after the mirror removals have already run.
        If _HasDrawCol Then _iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(PlayerShip))
        If _HasMoveCol Then _iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(PlayerShip))
        RemoveAt(IndexOf(PlayerShip))
    End Sub

    Public Sub Sort()
        ' Orders ships by their own IComparable comparison, and ArrayList throws
        ' InvalidOperationException if they have none; the mirror collections keep their order.
        InnerList.Sort()
    End Sub
#End Region

    Protected Overrides Sub OnValidate(ByVal PlayerShip As Object)
        ' CollectionBase calls this on insert, set and remove; Nothing also fails the TypeOf test
        ' and gets the ArgumentException.
        If Not TypeOf PlayerShip Is PlayerShip Then
            Throw New ArgumentException("Fel typ av objekt. Det måste vara iUpdateable.")
        End If
    End Sub
End Class
End Namespace
