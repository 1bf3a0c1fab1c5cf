' Holds DBUserAccountDisplay rows in a one-based, string-keyed VB Collection and exposes them to
' data binding as a zero-based IBindingList. Load gets a reader from the DBUserAccountDisplays
' data layer. PopulateList then clears the list and builds one row per record through PopulateRow,
' which maps the columns and sets DBAccountPassword from three stored byte columns plus a length.
' Each row is keyed "K" plus its DBUserAccountID, so IDs must be unique within the list. AddNew
' hands out negative IDs for unsaved rows, and RemoveAt flags rows instead of dropping them.
Option Strict On
Imports Database_DAL.JobStart.DAL

Public Class DBUserAccountDisplayList
	Implements System.ComponentModel.IBindingList

#Region "Base Code"

	''' <summary>
	''' Data-layer object whose GetDataReader supplies the rows for Load.
	''' </summary>
	Protected _DalDBUserAccountDisplay As New DBUserAccountDisplays
	''' <summary>
	''' A Microsoft.VisualBasic.Collection: positions run from 1 to Count, every item carries a
	''' string key, and adding an existing key throws, which is why every public index is shifted by
	''' one.
	''' </summary>
	Protected _DBUserAccountDisplayList As New Collection
	''' <summary>
	''' Prefix for every key, e.g. ID 42 becomes "K42" and ID -1 becomes "K-1"; the indexer by ID
	''' applies the same prefix.
	''' </summary>
	Protected Const k_KEY As String = "K"

	Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

	''' <summary>
	''' Starts at 0 and is only ever decremented in AddNew, so unsaved rows get -1, -2, -3 and no
	''' value repeats within this instance.
	''' </summary>
	Private _NewID As Integer
#End Region

	'internally set to identify that private stored procedures will be called
	'to work with only one record within this list
	Friend IsSingleItemList As Boolean

#Region "Methods"
	''' <summary>
	''' Clears first, raising one Reset, then adds each record straight to the collection with no
	''' per-row ListChanged. The flags are reset after PopulateRow so freshly read rows count as
	''' stored and unchanged, and Parent links each row back to this list. A duplicate
	''' DBUserAccountID in the reader throws on the keyed Add.
	''' </summary>
	Protected Sub PopulateList(ByVal oRdr As IDataReader)
		Clear()
		Do While oRdr.Read
			Dim oDBUserAccountDisplay As New DBUserAccountDisplay
			PopulateRow(oDBUserAccountDisplay, oRdr)
			With oDBUserAccountDisplay
				.Parent = Me
				.IsDirty = False
				.IsNew = False
			End With
			_DBUserAccountDisplayList.Add(oDBUserAccountDisplay, k_KEY & oDBUserAccountDisplay.DBUserAccountID)
		Loop
	End Sub
	''' <summary>
	''' Any failure, from the data layer or from PopulateRow, is shown in a message box and
	''' swallowed; since PopulateList cleared the list first, only the rows read before the failure
	''' remain. The reader is closed in Finally either way.
	''' </summary>
	Public Sub Load()
		Dim oRdr As IDataReader = Nothing
		Try
			oRdr = _DalDBUserAccountDisplay.GetDataReader()
			PopulateList(oRdr)
		Catch ex As Exception
			MsgBox("Can't load DBUserAccountDisplays." & ControlChars.CrLf & ex.Message, MsgBoxStyle.Information, "Database error")
		Finally
			If oRdr IsNot Nothing Then
				oRdr.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Reads by ordinal, so the reader must return columns 0 to 11 in this order; a DBNull in a
	''' string or integer column throws.
	''' </summary>
	Protected Overridable Sub PopulateRow(ByRef DBUserAccountDisplay As DBUserAccountDisplay, ByVal Rdr As IDataReader)
		With DBUserAccountDisplay
			._DBUserAccountID = Rdr.GetInt32(0)
			._JobId = Rdr.GetInt32(1)
			._JobName = Trim(Rdr.GetString(2))
			._ServerID = Rdr.GetInt32(3)
			._ServerName = Trim(Rdr.GetString(4))
			._DatabaseId = Rdr.GetInt32(5)
			._DatabaseName = Trim(Rdr.GetString(6))
			._DBAccountName = Trim(Rdr.GetString(7))
			' Columns 8 to 10 are cast straight to byte arrays; column 11 says how many leading
			' bytes of the first array are used.
			._Security_1 = CType(Rdr.GetValue(8), Byte())
			._Security_2 = CType(Rdr.GetValue(9), Byte())
			._Security_3 = CType(Rdr.GetValue(10), Byte())
			._Security_4 = Rdr.GetInt32(11)

			Dim oSecurity As New BusAppsClasses.Security.Encyrption
			' Buffer of exactly Security_4 bytes; with 0 the upper bound is -1, giving an empty
			' array and a loop that never runs. Security_1 must hold at least Security_4 bytes or
			' the copy throws, and that exception reaches Load's catch.
			Dim Password((._Security_4) - 1) As Byte
			oSecurity.TextToDecrypt = Password
			For i As Integer = 0 To ((._Security_4) - 1)
				oSecurity.TextToDecrypt(i) = ._Security_1(i)
			Next

			' Key and IV are set from the second and third columns so all three inputs are in
			' place before Decrypt runs.
			oSecurity.Key.Key = ._Security_2
			oSecurity.Key.IV = ._Security_3
			.DBAccountPassword = oSecurity.Decrypt
		End With
	End Sub

	''' <summary>
	''' Removes position 1 repeatedly; the loop bound is read once at the start, so it runs exactly
	''' the original Count times and empties the list even as positions shift.
	''' </summary>
	Public Sub Clear() Implements System.Collections.IList.Clear
		For i As Integer = 1 To _DBUserAccountDisplayList.Count
			_DBUserAccountDisplayList.Remove(1)
		Next
		RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.Reset, 0))
	End Sub

	''' <summary>
	''' Returns the zero-based position of the new item, e.g. the third item added to an empty list
	''' returns 2. value must be a DBUserAccountDisplay whose ID is not already in the list, or the
	''' cast or the keyed Add throws.
	''' </summary>
	Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
		_DBUserAccountDisplayList.Add(value, k_KEY & CType(value, DBUserAccountDisplay).DBUserAccountID)
		RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemAdded, Count - 1))
		Return _DBUserAccountDisplayList.Count - 1
	End Function

	Public Default Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
		Get
			' Zero-based index mapped to the collection's one-based position: index 0 reads item
			' 1.
			Return _DBUserAccountDisplayList(index + 1)
		End Get
		Set(ByVal Value As Object)
			' The replacement goes back in at the given index, or at the end when it replaced the
			' last item. No ListChanged is raised.
			_DBUserAccountDisplayList.Remove(index + 1)
			If index < _DBUserAccountDisplayList.Count Then
				_DBUserAccountDisplayList.Add(Value, k_KEY & CType(Value, DBUserAccountDisplay).DBUserAccountID, index + 1)
			Else
				_DBUserAccountDisplayList.Add(Value, k_KEY & CType(Value, DBUserAccountDisplay).DBUserAccountID)
			End If
		End Set
	End Property

	''' <summary>
	''' Looks up by ID rather than position, e.g. Item("42") reads key "K42"; an ID not in the list
	''' throws.
	''' </summary>
	Public Default ReadOnly Property Item(ByVal ID As String) As DBUserAccountDisplay
		Get
			Return CType(_DBUserAccountDisplayList.Item(k_KEY & ID), DBUserAccountDisplay)
		End Get
	End Property

	''' <summary>
	''' At most one unsaved row is kept at the end: if the last row has a negative ID it is dropped
	''' before the next one is created. Example: the first call adds ID -1; a second call, with that
	''' row still last, removes "K-1" and adds ID -2.
	''' </summary>
	Public Overridable Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
		Dim OldDBUserAccountDisplay As DBUserAccountDisplay = New DBUserAccountDisplay
		Dim NewDBUserAccountDisplay As DBUserAccountDisplay
		If _DBUserAccountDisplayList.Count > 0 Then
			OldDBUserAccountDisplay = CType(_DBUserAccountDisplayList.Item(_DBUserAccountDisplayList.Count), DBUserAccountDisplay)
			If OldDBUserAccountDisplay.DBUserAccountID < 0 Then
				_DBUserAccountDisplayList.Remove(k_KEY & OldDBUserAccountDisplay.DBUserAccountID)
			End If
		End If

		NewDBUserAccountDisplay = New DBUserAccountDisplay
		_NewID -= 1
		NewDBUserAccountDisplay._DBUserAccountID = _NewID
		_DBUserAccountDisplayList.Add(NewDBUserAccountDisplay, k_KEY & NewDBUserAccountDisplay.DBUserAccountID)

		' Drops the row that sat at position 1 before the new row went in.
		If IsSingleItemList And _DBUserAccountDisplayList.Count > 1 Then
			_DBUserAccountDisplayList.Remove(1)
		End If

		RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemAdded, _DBUserAccountDisplayList.Count - 1))
		Return NewDBUserAccountDisplay
	End Function

	''' <summary>
	''' Linear scan returning the zero-based position of the first row for which Equals is true, or
	''' -1 when none matches; a value that is not a DBUserAccountDisplay throws on the cast.
	''' </summary>
	Public Overloads Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
		Dim Index As Integer
		Dim ReturnIndex As Integer = -1
		For Each DBUserAccountDisplay As DBUserAccountDisplay In _DBUserAccountDisplayList
			Index += 1
			If DBUserAccountDisplay.Equals(CType(value, DBUserAccountDisplay)) Then
				ReturnIndex = Index - 1
				Exit For
			End If
		Next
		Return ReturnIndex
	End Function

	Public ReadOnly Property Count() As Integer Implements System.Collections.IList.Count
		Get
			Return _DBUserAccountDisplayList.Count
		End Get
	End Property

	Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Add, AddNew, RemoveAt and Clear raise ListChanged.
	''' </summary>
	Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Goes through RemoveAt, so the row is flagged and moved, not taken out; a value not found
	''' does nothing.
	''' </summary>
	Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
		Dim Index As Integer = IndexOf(value)
		If Index > -1 Then RemoveAt(Index)
	End Sub

	Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
		Dim OldDBUserAccountDisplay As DBUserAccountDisplay
		OldDBUserAccountDisplay = CType(_DBUserAccountDisplayList(index + 1), DBUserAccountDisplay)
		' The row is not dropped. It is flagged, then taken out by position (its ID may have been
		' edited since it was keyed) and added back under its ID, which moves it to the end. Count
		' does not change and enumeration still yields it, so bound controls are told of a move.
		' The removal must come first, or the re-add hits a duplicate key.
		OldDBUserAccountDisplay.IsRemoved = True
		_DBUserAccountDisplayList.Remove(index + 1)
		_DBUserAccountDisplayList.Add(OldDBUserAccountDisplay, k_KEY & OldDBUserAccountDisplay.DBUserAccountID)
		RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemMoved, _DBUserAccountDisplayList.Count - 1, index))
	End Sub

	''' <summary>
	''' Enumerates in collection order, including rows flagged by RemoveAt, so consumers see those
	''' rows and need IsRemoved to tell them apart.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _DBUserAccountDisplayList.GetEnumerator
	End Function

	Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' From here on, indexing, sorting, searching, Contains, Insert, CopyTo, synchronization and
	''' IsFixedSize all throw NotSupportedException; SupportsSorting and SupportsSearching return
	''' False to match.
	''' </summary>
	Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
		Throw New NotSupportedException
	End Sub

	Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
		Get
			Throw New NotSupportedException
		End Get
	End Property

	Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		Throw New NotSupportedException
	End Sub

	Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
		Get
			Throw New NotSupportedException
		End Get
	End Property

	Public Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
		Throw New NotSupportedException

	End Function

	Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
		Throw New NotSupportedException
	End Sub

	Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
		Throw New NotSupportedException
	End Function

	Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
		Get
			Throw New NotSupportedException
		End Get
	End Property

	Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
		Throw New NotSupportedException
	End Sub

	Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
		Throw New NotSupportedException
	End Sub

	Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
		Get
			Throw New NotSupportedException
		End Get
	End Property

	Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
		Get
			Throw New NotSupportedException
		End Get
	End Property

	Public Sub ApplySort(ByVal [property] As ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
		Throw New NotSupportedException
	End Sub

	Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
		Get
			Throw New NotSupportedException
		End Get
	End Property

#End Region

End Class
