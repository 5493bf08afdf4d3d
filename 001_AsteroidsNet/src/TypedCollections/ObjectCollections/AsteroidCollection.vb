' Typed list of Asteroid objects that can mirror its contents into shared drawable and movable
' collections. Add and Remove update whichever of those collections the constructor received,
' keeping them in step with this list. The two flags record which shared collections are present.
Option Strict On
Option Explicit On 
Namespace TypedCollections.ObjectCollections
Public NotInheritable Class AsteroidCollection
    Inherits System.Collections.CollectionBase

    Private _iDrawableCollection As Asteroids_Net.TypedCollections.InterfaceCollections.iDrawableCollection
    Private _iMovableCollection As iMovableCollection
    Private _HasDrawCol As Boolean = False
    Private _HasMoveCol As Boolean = False

  Public Sub New()
  End Sub
  Public Sub New(ByVal iDrawableCollection As Asteroids_Net.TypedCollections.InterfaceCollections.iDrawableCollection)
    _iDrawableCollection = iDrawableCollection
    _HasMoveCol = False
    _HasDrawCol = True
  End Sub
  Public Sub New(ByVal iMovable As iMovableCollection)
    _iMovableCollection = iMovable
    _HasMoveCol = True
    _HasDrawCol = False
  End Sub
  ''' <summary>
  ''' Either argument may be Nothing; that flag then stays False and the matching collection is
  ''' skipped.
  ''' </summary>
  Public Sub New(ByVal iDrawableCollection As Asteroids_Net.TypedCollections.InterfaceCollections.iDrawableCollection, ByVal iMovable As iMovableCollection)
    _iDrawableCollection = iDrawableCollection
    _iMovableCollection = iMovable
    If Not _iDrawableCollection Is Nothing Then
      _HasDrawCol = True
    End If
    If Not _iMovableCollection Is Nothing Then
      _HasMoveCol = True
    End If

  End Sub

    ''' <summary>
    ''' Setting by index changes only this list; the shared collections keep the old asteroid.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Int32) As Asteroid
        Get
            Return DirectCast(List(index), Asteroid)
        End Get

        Set(ByVal value As Asteroid)
            List(index) = value
        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal Asteroid As Asteroid) As Asteroid
        Get
            Return Me.Item(IndexOf(Asteroid))
        End Get
    End Property

    ''' <summary>
    ''' A Nothing asteroid adds nothing, and the function returns the default 0. The shared
    ''' collections are filled before this list.
    ''' </summary>
    Public Function Add(ByVal Asteroid As Asteroid) As Int32
        If Asteroid Is Nothing Then
            'return nothing
        Else
      If _HasDrawCol Then
        _iDrawableCollection.Add(Asteroid)
      End If
      If _HasMoveCol Then
        _iMovableCollection.Add(Asteroid)
      End If

            Return List.Add(Asteroid)
        End If
    End Function

    Public Function Contains(ByVal Asteroid As Asteroid) As Boolean
        Return List.Contains(Asteroid)
    End Function

    Public Function IndexOf(ByVal Asteroid As Asteroid) As Int32
        Return List.IndexOf(Asteroid)
    End Function

    ''' <summary>
    ''' Each removal is guarded by Contains, so an asteroid missing from one list is still removed
    ''' from the others. Any exception is swallowed, and the method returns quietly.
    ''' </summary>
    Public Sub Remove(ByVal Asteroid As Asteroid)
        Try
      If _HasDrawCol Then
        If _iDrawableCollection.Contains(Asteroid) Then
          _iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(Asteroid))
        End If
      End If
      If _HasMoveCol Then
        If _iMovableCollection.Contains(Asteroid) Then
          _iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(Asteroid))
        End If
      End If
            If Contains(Asteroid) Then
                RemoveAt(IndexOf(Asteroid))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Sort()
        Me.InnerList.Sort()
    End Sub

    Protected Overrides Sub OnValidate(ByVal Asteroid As Object)
        If Not TypeOf Asteroid Is Asteroid Then
            Throw New System.ArgumentException("Wrong type of object in asteroid collection")
        End If
    End Sub
End Class
End Namespace
