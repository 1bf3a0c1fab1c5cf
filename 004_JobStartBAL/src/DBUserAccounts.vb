' Keeps one database user account row in memory, tracks whether it is new, changed or removed, and
' writes it through a data-access object. A bindable list reads many such rows from a data reader
' and fills each item's fields directly. It then clears each item's new and dirty flags and stores
' the item under a key made of a prefix plus its ID. Edits through an item's setters mark it
' dirty. Removing from the list only marks the item and moves it to the end. When an item is saved
' and passes Validate, its flags decide whether it is inserted, deleted, updated or left alone.
Imports JobStart_BAL.JobStart.BLC
Imports System.ComponentModel
Imports Database_DAL.JobStart.DAL

''' <summary>
''' A row is identified by four IDs together: account, job, server and database. Validate requires
''' all four, and single-row Load and Delete pass all four to the data layer.
''' </summary>
Public Class DBUserAccount

#Region " Class Member Declarations "
    ''' <summary>
    ''' These fields are Friend so the list's PopulateRow and AddNew can set them without the
    ''' setters, which leaves IsDirty untouched.
    ''' </summary>
    Friend _DBUserAccountID, _JobId, _ServerID, _DatabaseId As Int32
    Friend _DBAccountName As String = ""
    Friend _Security_1, _Security_2, _Security_3 As Byte()
    Friend _Security_4 As Integer

    Friend _Combined As String = ""


    ''' <summary>
    ''' Each item holds its own data-access object, used by Save and Load.
    ''' </summary>
    Protected _DalDBUserAccount As New Database_DAL.JobStart.DAL.DBUserAccounts
    Protected _IsDirty As Boolean
    ''' <summary>
    ''' Starts True, so a fresh item is inserted on its first Save. Load and PopulateList clear it.
    ''' </summary>
    Protected _IsNew As Boolean = True
    Protected _IsRemoved As Boolean
    ''' <summary>
    ''' Holds the owning list. The Parent setter casts to DBUserAccountList, so assigning an object
    ''' of any other type throws.
    ''' </summary>
    Private _Parent As Object

    ''' <summary>
    ''' Changing IsActive marks the item dirty and changing OriginalActive does not. Save passes
    ''' neither of them to the data layer.
    ''' </summary>
    Private _IsActive As Boolean
    Private _OriginalActive As Boolean
#End Region

    Public Property DBUserAccountID() As Int32
        Get
            Return _DBUserAccountID
        End Get
        Set(ByVal value As Int32)
            ' Comparing before assigning keeps IsDirty False when a binding writes back the value
            ' already held.
            If Me.DBUserAccountID <> value Then
                _DBUserAccountID = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property JobId() As Int32
        Get
            Return _JobId
        End Get
        Set(ByVal value As Int32)
            If Me.JobId <> value Then
                _JobId = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property ServerId() As Int32
        Get
            Return _ServerID
        End Get
        Set(ByVal value As Int32)
            If Me.ServerId <> value Then
                _ServerID = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property DatabaseId() As Int32
        Get
            Return _DatabaseId
        End Get
        Set(ByVal value As Int32)
            If Me.DatabaseId <> value Then
                _DatabaseId = value
                _IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the ID setters, the name and security setters mark the account dirty when the value
    ''' changes. Save only sends an update when IsDirty is True.
    ''' </summary>
    Public Overridable Property DBAccountName() As String
        Get
            Return _DBAccountName.Trim
        End Get
        Set(ByVal value As String)
            ' The comparison uses the trimmed getter. Setting "sa" over a stored "sa " counts as
            ' no change and keeps the padded value. Setting "sa " over "sa" stores the new value
            ' and marks the item dirty.
            If Me.DBAccountName <> value Then
                _DBAccountName = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property Security_1() As Byte()
        Get
            Return _Security_1
        End Get
        Set(ByVal value As Byte())
            ' Object.Equals on two arrays compares references, so assigning a new array with the
            ' same bytes still counts as a change and marks the item dirty.
            If Not Object.Equals(Me.Security_1, value) Then
                _Security_1 = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property Security_2() As Byte()
        Get
            Return _Security_2
        End Get
        Set(ByVal value As Byte())
            If Not Object.Equals(Me.Security_2, value) Then
                _Security_2 = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property Security_3() As Byte()
        Get
            Return _Security_3
        End Get
        Set(ByVal value As Byte())
            If Not Object.Equals(Me.Security_3, value) Then
                _Security_3 = value
                _IsDirty = True
            End If
        End Set
    End Property

    Public Overridable Property Security_4() As Integer
        Get
            Return _Security_4
        End Get
        Set(ByVal value As Integer)
            If Me.Security_4 <> value Then
                _Security_4 = value
                _IsDirty = True
            End If
        End Set
    End Property

     ''' <summary>
     ''' Save never writes Combined, and its setter leaves IsDirty alone.
     ''' </summary>
     Friend Overridable Property Combined() As String
        Get
            Return _Combined.Trim
        End Get
        Set(ByVal Value As String)
            ' As with the name, the old value is trimmed before comparing, so a value that differs
            ' only by trailing spaces from a trimmed match is not stored.
            If Combined <> value Then
                _Combined = Value
            End If
        End Set
    End Property

    Friend Property Parent as Object
        Get
            Return _Parent
        End Get
        Set(value as Object)
            _Parent = CType(value, DBUserAccountList)
        End Set
    End Property


#Region " Flags "

    ''' <summary>
    ''' Browsable(False) keeps these bookkeeping flags out of designer and property-grid views of
    ''' the item.
    ''' </summary>
    <Browsable(False)> _
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            ' Setting IsNew does not touch IsDirty. PopulateList and Load set it False for rows
            ' that came from the database.
            _IsNew = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property IsRemoved() As Boolean
        Get
            Return _IsRemoved
        End Get
        Set(ByVal value As Boolean)
            _IsRemoved = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
        Set(ByVal value As Boolean)
            ' Callers and PopulateList set this to False to reset change tracking after loading.
            If value <> _IsDirty Then
                _IsDirty = value
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            If _IsActive <> value Then
                _IsActive = value
                _IsDirty = True
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property OriginalActive() As Boolean
        Get
            Return _OriginalActive
        End Get
        Set(ByVal value As Boolean)
            ' OriginalActive is a plain store with no dirty marking.
            _OriginalActive = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns False when Validate fails; then nothing is written and IsDirty keeps its value. The
    ''' optional transaction goes unchanged to Insert, Delete or Update.
    ''' </summary>
    Public Function Save(Optional ByVal trn As IDbTransaction = Nothing) As Boolean
        Dim blnRtnValue As Boolean = True
        Try
            If Me.Validate Then
                ' Only one action runs per call. Removed wins over new and dirty, and a new row
                ' that was removed before it was ever stored is not written at all.
                If _IsNew And Not _IsRemoved Then
                    _DalDBUserAccount.Insert(trn, _DBUserAccountID, _JobId, _ServerID, _DatabaseId, _DBAccountName, _Security_1, _Security_2, _Security_3, _Security_4)
                    OnDataChanged(_DBUserAccountID, DataChangedEventsArgs.ChangeType.Inserted)
                    ' IsNew is cleared only after Insert returns. If Insert throws, the item is
                    ' still new and the next Save tries the insert again.
                    _IsNew = False
                ElseIf _IsRemoved And Not _IsNew Then
                    _DalDBUserAccount.Delete(trn, _DBUserAccountID, _JobId, _ServerID, _DatabaseId)
                    OnDataChanged(_DBUserAccountID, DataChangedEventsArgs.ChangeType.Deleted)
                ElseIf _IsDirty And Not _IsRemoved Then
                    _DalDBUserAccount.Update(trn, _DBUserAccountID, _JobId, _ServerID, _DatabaseId, _DBAccountName, _Security_1, _Security_2, _Security_3, _Security_4)
                    OnDataChanged(_DBUserAccountID, DataChangedEventsArgs.ChangeType.Updated)
                End If
                ' IsDirty is cleared whenever validation passed, even if no branch ran. IsRemoved
                ' stays set after a delete, so a later Save on the same item calls Delete again.
                _IsDirty = False
            Else
                blnRtnValue = False
            End If
            Return blnRtnValue
        Catch ex As Exception
            ' On any exception the message is shown and the function ends without a Return, giving
            ' False. The flags keep the values they had before the failing call.
            MsgBox("Failed to save changes to DBUserAccounts.", MsgBoxStyle.Information, "database error")
        End Try
    End Function

    ''' <summary>
    ''' The handler on this class's own event is empty, so only outside subscribers react to
    ''' DataChanged.
    ''' </summary>
    Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)
        RaiseEvent DataChanged(ID, Change)
    End Sub

    ''' <summary>
    ''' The event carries only the ID and the change kind, not a DataChangedEventsArgs instance.
    ''' </summary>
    Public Event DataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)

    ''' <summary>
    ''' Shows a message box for the first rule that fails and returns False. An item from AddNew has
    ''' ID -1, -2 and so on, so it fails here until a real ID is assigned.
    ''' </summary>
    Public Function Validate() As Boolean
        ' Or evaluates all four tests. For example, ID 7 with ServerID 0 fails on the server test.
        If _DBUserAccountID < 1 Or _JobId < 1 Or _ServerID < 1 Or _DatabaseId < 1 Then
            MsgBox("Some data is missing." & vbNewLine & "Please check that all fields are filled in.", MsgBoxStyle.Information, "Invalid DB user name")
            Return False
        End If

        ' This tests the raw field, not the trimmed property, so a name made only of spaces has a
        ' length above zero and passes.
        If _DBAccountName.Length = 0 Then
            MsgBox("DB user name is required.", MsgBoxStyle.Information, "Invalid DB user name")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sets the fields directly and never touches IsDirty, so a dirty flag set before Load is still
    ''' set afterwards.
    ''' </summary>
    Public Sub Load(ByVal ID As Int32, ByVal JobID As Int32, ByVal ServerID As Int32, ByVal DatabaseID As Int32)
        Dim rdr As IDataReader = Nothing
        Try
            rdr = _DalDBUserAccount.GetDataReader(ID, JobID, ServerID, DatabaseID)
            ' Only the first row is read. If no row matches, the fields are unchanged and IsNew
            ' stays True, so a later Save inserts.
            If rdr.Read() Then
                _DBUserAccountID = rdr.GetInt32(0)
                _JobId = rdr.GetInt32(1)
                _ServerID = rdr.GetInt32(2)
                _DatabaseId = rdr.GetInt32(3)
                _DBAccountName = rdr.GetString(4)
                ' A column that fails to convert throws into the Catch. The fields read before it
                ' stay set, but IsNew is cleared only once the whole row has been read.
                _Security_1 = rdr.GetValue(5)
                _Security_2 = rdr.GetValue(6)
                _Security_3 = rdr.GetValue(7)
                _Security_4 = rdr.GetInt32(8)
                _IsNew = False
            End If
        Catch ex As Exception
            MsgBox("Unalbe to load database information for DB user accounts.", MsgBoxStyle.Information, "Database error")
        Finally
            ' rdr is Nothing when GetDataReader itself threw. Otherwise the reader is closed
            ' whether reading succeeded or failed.
            If Not rdr Is Nothing Then
                rdr.Close()
            End If
        End Try
    End Sub
#End Region

#Region " Event Handlers "

    Private Sub DBUserAccount_DataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType) Handles Me.DataChanged

    End Sub

#End Region

End Class

''' <summary>
''' Binding list over a VB Collection. Positions taken in and reported are 0-based and become the
''' Collection's 1-based positions by adding 1. Items are keyed by prefix plus ID, and the
''' Collection throws on a duplicate key, so two items with the same ID cannot both be stored.
''' </summary>
Public Class DBUserAccountList
	Implements IBindingList

#Region " Class Member Declarations "
	Protected _DalDBUserAccount As New Database_DAL.JobStart.DAL.DBUserAccounts
	Protected _DBUserAccountList As New Collection() 'store the list
	''' <summary>
	''' Key example: ID 42 gives "K42", and the first item from AddNew gives "K-1".
	''' </summary>
	Protected Const k_KEY = "K" 'Key prefix for the collection
	Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged
	''' <summary>
	''' Starts at 0 and drops by one on each AddNew. New items get -1, -2, and so on, which never
	''' collide with each other in this list.
	''' </summary>
	Dim _NewID As Integer
#End Region

	Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)
		RaiseEvent DataChanged(ID, Change)
	End Sub

	Public Event DataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)

	''' <summary>
	''' When True, AddNew keeps one item. With one item present, adding makes two, then position 1
	''' is removed and only the new item is left.
	''' </summary>
	Friend IsSingleItemList As Boolean

	''' <summary>
	''' Clear raises Reset before any row is added, and no event follows the additions. A row whose
	''' ID is already present makes the keyed Add throw, which ends the load in the caller's Catch.
	''' </summary>
	Protected Sub PopulateList(ByVal oRdr As IDataReader)
		Me.Clear()
		Dim oDBUserAccount As DBUserAccount 'This will point to our object
		While oRdr.Read
			'Create a new object to store data
			oDBUserAccount = New DBUserAccount()
			PopulateRow(oDBUserAccount, oRdr)
			With oDBUserAccount
                ' PopulateRow writes fields directly, so the item is not dirty from it. IsNew
                ' starts True, though, and must be cleared for rows that came from the database.
                .Parent = Me
				.IsDirty = False
				.IsNew = False
			End With

			'Add the object to our internal collection
			_DBUserAccountList.Add(oDBUserAccount, k_KEY & oDBUserAccount.DBUserAccountID)
		End While
    End Sub

	''' <summary>
	''' If loading throws, Clear has already run, so the list keeps only the rows added before the
	''' failure.
	''' </summary>
	Public Sub Load()
		Dim rdr As IDataReader = Nothing
		Try
			rdr = _DalDBUserAccount.GetDataReader()
			PopulateList(rdr)
		Catch ex As Exception
			MsgBox("Can't load DBUserAccounts.", MsgBoxStyle.Information, "Database error")
		Finally
			If Not rdr Is Nothing Then
				rdr.Close()
			End If
		End Try
	End Sub

    ''' <summary>
    ''' Same flow as Load(), with the filter text passed unchanged to the data layer.
    ''' </summary>
    Public Sub Load(ByVal WhereClause As String)
		Dim rdr As IDataReader = Nothing
		Try
			rdr = _DalDBUserAccount.GetDataReader(WhereClause)
			PopulateList(rdr)
		Catch ex As Exception
			MsgBox("435. Can't load DBUserAccount.", MsgBoxStyle.Information, "Database error")
		Finally
			If Not rdr Is Nothing Then
				rdr.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Fills the list with the rows matching all four IDs, using the same column layout as the
	''' item's own Load.
	''' </summary>
	Public Sub Load(ByVal DBUserAccountId As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32)
		Dim rdr As IDataReader = Nothing
		Try
			rdr = _DalDBUserAccount.GetDataReader(DBUserAccountId, JobId, ServerId, DatabaseId)
			PopulateList(rdr)
		Catch ex As Exception
			MsgBox("Can't load DBUserAccount.", MsgBoxStyle.Information, "Database error")
		Finally
			If Not rdr Is Nothing Then
				rdr.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Column positions 0 to 8 match those in DBUserAccount.Load, so a change to the column order
	''' must be made in both places.
	''' </summary>
	Protected Overridable Sub PopulateRow(ByRef DBUserAccount As DBUserAccount, ByVal Rdr As IDataReader)
		With DBUserAccount
			._DBUserAccountID = Rdr.GetInt32(0)
			._JobId = Rdr.GetInt32(1)
			._ServerID = Rdr.GetInt32(2)
			._DatabaseId = Rdr.GetInt32(3)
			._DBAccountName = Rdr.GetString(4)
            ._Security_1 = Rdr.GetValue(5)
            ._Security_2 = Rdr.GetValue(6)
            ._Security_3 = Rdr.GetValue(7)
            ._Security_4 = Rdr.GetInt32(8)

		End With
	End Sub

	''' <summary>
	''' The For bound is evaluated once. With 3 items, position 1 is removed three times. Unlike
	''' RemoveAt, Clear drops items for good, including ones marked removed that were never saved.
	''' </summary>
	Public Sub Clear() Implements System.Collections.IList.Clear
		Dim i As Integer
		For i = 1 To _DBUserAccountList.Count
			_DBUserAccountList.Remove(1)
		Next
		RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
	End Sub

	Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
		' The item is keyed by its current ID. ItemAdded reports the last 0-based position, for
		' example 4 when the list now holds 5 items.
		_DBUserAccountList.Add(value, k_KEY & CType(value, DBUserAccount).DBUserAccountID)
		RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, Me.Count - 1))
		Return _DBUserAccountList.Count - 1
	End Function

	Default Public Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
		Get
			' Index 0 maps to Collection position 1.
			Return _DBUserAccountList.Item(index + 1)
		End Get
		Set(ByVal Value As Object)
			' The replacement is put back at index: before the item that moved up into its place,
			' or at the end when it replaced the last. The events report a delete and an add there.
			_DBUserAccountList.Remove(index + 1)
			If index < _DBUserAccountList.Count Then
				_DBUserAccountList.Add(Value, k_KEY & CType(Value, DBUserAccount).DBUserAccountID, index + 1)
			Else
				_DBUserAccountList.Add(Value, k_KEY & CType(Value, DBUserAccount).DBUserAccountID)
			End If
			RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
			RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
		End Set
	End Property

	''' <summary>
	''' Looks up by key, so "42" finds "K42". The key is the ID at the time of adding, so an item
	''' whose ID changed since is not found by its new ID, and the Collection throws on a missing
	''' key.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal [ID] As String) As DBUserAccount
		Get
			Return _DBUserAccountList.Item(k_KEY & [ID])
		End Get
	End Property

	Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
		Dim oDBUserAccount As New DBUserAccount
		' Example: after two AddNew calls, _NewID is -2 and the second item's ID is -2.
		_NewID = _NewID - 1
		oDBUserAccount._DBUserAccountID = _NewID
		_DBUserAccountList.Add(oDBUserAccount, k_KEY & oDBUserAccount.DBUserAccountID)
		If Me.IsSingleItemList And _DBUserAccountList.Count > 1 Then
			' This removes position 1, the item that was there before the new one.
			_DBUserAccountList.Remove(1) 'remove the 'blank' item
		End If
		' Reports the new item's 0-based position, which is the last one.
		RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, _DBUserAccountList.Count - 1))
		Return oDBUserAccount
	End Function

	''' <summary>
	''' When value is not found, the function gives -1, and Remove leaves the list as it is.
	''' </summary>
	Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
		' Equals is not overridden on DBUserAccount, so matching is by reference. A value of
		' another type makes the CType throw.
		Dim i As Integer
		Dim objDBUserAccount As DBUserAccount
		For Each objDBUserAccount In _DBUserAccountList
			i = i + 1
			If objDBUserAccount.Equals(CType(value, DBUserAccount)) Then
				Return i - 1
			End If
		Next
		Return -1
	End Function

	''' <summary>
	''' Items marked removed by RemoveAt are still counted until the list is cleared or reloaded.
	''' </summary>
	Public ReadOnly Property Count() As Integer Implements System.Collections.IList.Count
		Get
			Return _DBUserAccountList.Count
		End Get
	End Property

	Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
		Get
			Return False
		End Get
	End Property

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

	Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
		Dim index As Integer = IndexOf(value)
		' Removing a value leads to RemoveAt, so the item is marked and moved, not dropped.
		If index > -1 Then RemoveAt(index)
	End Sub

	Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
		Dim objDBUserAccount As DBUserAccount
		' The item is not dropped. It is moved to the end with IsRemoved set, so Count and
		' enumeration still include it and a later Save can delete it. It is taken out by
		' position, since its ID may have been edited since it was keyed, and bound controls are
		' told of the move.
		objDBUserAccount = _DBUserAccountList.Item(index + 1)
		objDBUserAccount.IsRemoved = True
		_DBUserAccountList.Remove(index + 1)
		_DBUserAccountList.Add(objDBUserAccount, k_KEY & objDBUserAccount.DBUserAccountID)
		' ItemMoved reports the new position and then the old one. With 5 items, RemoveAt(1)
		' reports 4 and 1.
		RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemMoved, _DBUserAccountList.Count - 1, index))
	End Sub

	''' <summary>
	''' Enumerates in position order, including items marked removed at the end.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _DBUserAccountList.GetEnumerator()
	End Function

	''' <summary>
	''' Editing, adding and removing are allowed, while SupportsSearching and SupportsSorting report
	''' False to binding clients.
	''' </summary>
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
	''' From here on, the indexing, sorting, searching, synchronization and copy members throw
	''' NotSupportedException when called.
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

	''' <summary>
	''' Contains throws. IndexOf returning -1 serves as the membership test.
	''' </summary>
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

	Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
		Throw New NotSupportedException
	End Sub

	''' <summary>
	''' Even reading IsFixedSize throws, as IsSynchronized, SyncRoot, IsSorted and the sort
	''' properties do.
	''' </summary>
	Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
		Get
			Throw New NotSupportedException
		End Get
	End Property

End Class
