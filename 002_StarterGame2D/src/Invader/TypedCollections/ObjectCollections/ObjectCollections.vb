' Typed collections of asteroids and saucers that keep two shared collections in step with their
' own contents. Depending on the constructor used, Add also registers the object with the shared
' drawable collection, the shared movable collection, or both. Remove takes the object out of each
' shared collection before dropping it from its own list. OnValidate, which CollectionBase calls
' on inserts and sets, rejects objects of any other type.
Imports Invader.TypedCollections.InterfaceCollections

Namespace Invader.TypedCollections.ObjectCollections

#Region " Movable "

    Public NotInheritable Class AsteroidCollection
        Inherits CollectionBase

		''' <summary>
		''' With no shared collections, only this list is maintained.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(ByVal iDrawableCollection As iDrawableCollection)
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
		''' Each shared collection is used only if it was passed in.
		''' </summary>
		Public Sub New(ByVal iDrawableCollection As iDrawableCollection, ByVal iMovable As iMovableCollection)
			_iDrawableCollection = iDrawableCollection
			_iMovableCollection = iMovable
			If (_iDrawableCollection Is Nothing = False) Then _HasDrawCol = True
			If (_iMovableCollection Is Nothing = False) Then _HasMoveCol = True
		End Sub

        Private _iDrawableCollection As iDrawableCollection
		Private _iMovableCollection As iMovableCollection
		Private _HasDrawCol As Boolean = False
		Private _HasMoveCol As Boolean = False

		''' <summary>
		''' Setting by index replaces the entry in this list only; the shared collections are not
		''' updated.
		''' </summary>
		Default Public Property Item(ByVal index As Integer) As Asteroid
			Get
				Return CType(List(index), Asteroid)
			End Get
			Set(ByVal Value As Asteroid)
				List(index) = Value
			End Set
		End Property

		Default Public ReadOnly Property Item(ByVal Asteroid As Asteroid) As Asteroid
			Get
				' Finds the object through IndexOf; an absent asteroid gives -1, which
				' CollectionBase rejects with ArgumentOutOfRangeException.
				Return Item(IndexOf(Asteroid))
			End Get
		End Property

		Public Function Add(ByVal Asteroid As Asteroid) As Integer
			' A Nothing asteroid is not added to any collection.
			If Asteroid Is Nothing Then
			Else
				' The shared collections are updated before this list, and this list's new index
				' is the return value.
				If _HasDrawCol = True Then _iDrawableCollection.Add(Asteroid)
				If _HasMoveCol = True Then _iMovableCollection.Add(Asteroid)
				Return List.Add(Asteroid)
			End If
		End Function

		Public Function Contains(ByVal Asteroid As Asteroid) As Boolean
			Return List.Contains(Asteroid)
		End Function

		Public Function IndexOf(ByVal Asteroid As Asteroid) As Integer
			Return List.IndexOf(Asteroid)
		End Function

		Public Sub Remove(ByVal Asteroid As Asteroid)
			' Each collection is checked separately, so a missing asteroid is skipped; any
			' exception raised during removal is swallowed.
			Try
				If _HasDrawCol = True Then
					If _iDrawableCollection.Contains(Asteroid) = True Then
						_iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(Asteroid))
					End If
				End If
				If _HasMoveCol = True Then
					If _iMovableCollection.Contains(Asteroid) Then
						_iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(Asteroid))
					End If
				End If
				If Contains(Asteroid) = True Then
					RemoveAt(IndexOf(Asteroid))
				End If
			Catch ex As Exception
			End Try
		End Sub

		Public Sub Sort()
			' Orders the inner ArrayList with the elements' default comparer.
			Me.InnerList.Sort()
		End Sub

		Protected Overrides Sub OnValidate(ByVal Asteroid As Object)
			' Also rejects Nothing, because TypeOf Nothing Is Asteroid is False.
			If Not TypeOf Asteroid Is Asteroid Then
				Throw New ArgumentException("Wrong type of object in asteroid collection")
			End If
		End Sub
	End Class


	Public NotInheritable Class SaucerCollection
		Inherits CollectionBase

		Public Sub New()
		End Sub

		Public Sub New(ByVal iDrawableCollection As iDrawableCollection)
			_iDrawableCollection = iDrawableCollection
			_HasMoveCol = False
			_HasDrawCol = True
		End Sub

		Public Sub New(ByVal iMovable As iMovableCollection)
			_iMovableCollection = iMovable
			_HasMoveCol = True
			_HasDrawCol = False
		End Sub

		Public Sub New(ByVal iDrawableCollection As iDrawableCollection, ByVal iMovable As iMovableCollection)
			_iDrawableCollection = iDrawableCollection
			_iMovableCollection = iMovable
			If (_iDrawableCollection Is Nothing = False) Then _HasDrawCol = True
			If (_iMovableCollection Is Nothing = False) Then _HasMoveCol = True
		End Sub

        Private _iDrawableCollection As iDrawableCollection
		Private _iMovableCollection As iMovableCollection
		Private _HasDrawCol As Boolean = False
		Private _HasMoveCol As Boolean = False

		Default Public Property Item(ByVal index As Integer) As Saucer
			Get
				Return CType(List(index), Saucer)
			End Get
			Set(ByVal Value As Saucer)
				List(index) = Value
			End Set
		End Property

		Default Public ReadOnly Property Item(ByVal Saucer As Saucer) As Saucer
			Get
				Return Item(IndexOf(Saucer))
			End Get
		End Property

		Public Function Add(ByVal Saucer As Saucer) As Integer
			' Unlike AsteroidCollection.Add, this has no Nothing check; the shared collections are
			' updated before this list.
			If _HasDrawCol = True Then _iDrawableCollection.Add(Saucer)
			If _HasMoveCol = True Then _iMovableCollection.Add(Saucer)
			Return List.Add(Saucer)
		End Function

		Public Function Contains(ByVal Saucer As Saucer) As Boolean
			Return List.Contains(Saucer)
		End Function

		Public Function IndexOf(ByVal Saucer As Saucer) As Integer
			Return List.IndexOf(Saucer)
		End Function

		''' <summary>
		''' Each list is checked on its own, so removing a saucer that is absent does nothing.
		''' </summary>
		Public Sub Remove(ByVal Saucer As Saucer)
			If _HasDrawCol = True AndAlso _iDrawableCollection.Contains(Saucer) Then _iDrawableCollection.RemoveAt(_iDrawableCollection.IndexOf(Saucer))
			If _HasMoveCol = True AndAlso _iMovableCollection.Contains(Saucer) Then _iMovableCollection.RemoveAt(_iMovableCollection.IndexOf(Saucer))
			' Unlike AsteroidCollection.Remove, exceptions raised here reach the caller.
			If Contains(Saucer) Then RemoveAt(IndexOf(Saucer))
		End Sub

		Public Sub Sort()
			Me.InnerList.Sort()
		End Sub

		Protected Overrides Sub OnValidate(ByVal Saucer As Object)
			If Not TypeOf Saucer Is Saucer Then
				Throw New ArgumentException("Wrong type of object in Saucer collection")
			End If
		End Sub
	End Class

#End Region

End Namespace
