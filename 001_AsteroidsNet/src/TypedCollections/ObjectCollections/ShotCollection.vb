' Stores Shot objects in a typed list and, when given them, also adds and removes each shot in
' drawable and movable interface collections so shots get drawn and moved. Constructors set two
' flags that Add and Remove read. Unlike the ship and saucer lists, Remove here checks membership
' in each collection separately, so removing a shot that is missing anywhere is simply skipped
' there.
Imports Asteroids_Net.TypedCollections.InterfaceCollections

Namespace TypedCollections.ObjectCollections
Public NotInheritable Class ShotCollection
    Inherits CollectionBase
    Private _iDrawableCollection As iDrawableCollection
    Private _iMovableCollection As iMovableCollection
    ''' <summary>
    ''' These flags, not the fields themselves, gate every access to the mirror collections.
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
    ''' A flag is only raised for a non-Nothing argument.
    ''' </summary>
    Sub New(ByVal iDrawableCollection As iDrawableCollection, ByVal iMovable As iMovableCollection)
        _iDrawableCollection = iDrawableCollection
        _iMovableCollection = iMovable
        If _iDrawableCollection IsNot Nothing Then _HasDrawCol = True
        If _iMovableCollection IsNot Nothing Then _HasMoveCol = True
    End Sub
#End Region

#Region "Public interface"
    Default Public Property Item(ByVal index As Integer) As ShootingShip.Shot
        Get
            Return CType(List(index), ShootingShip.Shot)
        End Get
        Set(ByVal value As ShootingShip.Shot)
            ' Index assignment bypasses the mirror collections.
            List(index) = value
        End Set
    End Property
    Default Public ReadOnly Property Item(ByVal Shot As ShootingShip.Shot) As ShootingShip.Shot
        Get
            ' An unknown shot gives index -1, so this throws ArgumentOutOfRangeException.
            Return Item(IndexOf(Shot))
        End Get
    End Property
    Public Function Add(ByVal Shot As ShootingShip.Shot) As Integer
        If _HasDrawCol Then _iDrawableCollection.Add(Shot)
        If _HasMoveCol Then _iMovableCollection.Add(Shot)
        ' Each enabled mirror gets the shot before this list; the result is the index in this
        ' list.
        Return List.Add(Shot)
    End Function

    Public Function Contains(ByVal Shot As ShootingShip.Shot) As Boolean
        Return List.Contains(Shot)
    End Function

    Public Function IndexOf(ByVal Shot As ShootingShip.Shot) As Integer
        Return List.IndexOf(Shot)
    End Function

    Public Sub Remove(ByVal Shot As ShootingShip.Shot)
        ' The Contains checks make Remove safe to call twice for the same shot: the second call
        ' finds it nowhere and does nothing.
        If _HasDrawCol Then If _iDrawableCollection.Contains(Shot) Then _iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(Shot))
        If _HasMoveCol Then If _iMovableCollection.Contains(Shot) Then _iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(Shot))
        If Contains(Shot) Then RemoveAt(IndexOf(Shot))

    End Sub

    Public Sub Sort()
        ' Sorts only this list by the shots' IComparable order.
        InnerList.Sort()
    End Sub
#End Region

    Protected Overrides Sub OnValidate(ByVal Shot As Object)
        ' CollectionBase runs this on insert, set and remove, so Nothing is rejected as well.
        If Not TypeOf Shot Is ShootingShip.Shot Then
            Throw New ArgumentException("Fel typ av objekt. Det måste vara Ship.shot.")
        End If
    End Sub
End Class
End Namespace
