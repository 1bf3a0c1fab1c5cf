' Keeps JobFile objects in a one-based Visual Basic Collection keyed by "K" plus JobId, and offers
' them to data binding through IBindingList with zero-based positions. Either Load overload gets a
' data reader from the JobFiles data access object. PopulateList then clears the list and turns
' each row into a JobFile through PopulateRow, marking it clean, not new and owned by this list.
' Add, AddNew, the item setter, RemoveAt and Clear each raise ListChanged so bound controls stay
' in step. Sorting, searching, indexing, Insert, Contains, CopyTo and the synchronization members
' throw NotSupportedException.
Imports Database_DAL.JobStart.DAL
Imports JobStart_BAL.JobStart.BLC
Imports System.ComponentModel

Public Class JobFileList
    Implements IBindingList

    ''' <summary>
    ''' Data access source for both Load overloads; only its GetDataReader calls are used here.
    ''' </summary>
    Protected _DalJobFile As New JobFiles
    ''' <summary>
    ''' One-based store, so every public position is shifted by one when reaching into it. Each
    ''' entry's key is k_KEY followed by its JobId, so two entries with the same JobId cannot
    ''' coexist and the second Add throws.
    ''' </summary>
    Protected _JobFileList As New Collection

    ''' <summary>
    ''' Prefix for every key. PopulateList, Add, AddNew, the item setter, RemoveAt and Item(ID) all
    ''' build keys the same way, so changing it in one place breaks lookups by ID.
    ''' </summary>
    Protected Const k_KEY As String = "K"

    Public Event ListChanged(ByVal sender As Object, _
                             ByVal e As System.ComponentModel.ListChangedEventArgs) _
                             Implements System.ComponentModel.IBindingList.ListChanged

    ''' <summary>
    ''' Starts at 0 and only decreases, in AddNew, giving temporary JobIds -1, -2, -3 and so on for
    ''' the life of this list; Clear and Load do not reset it.
    ''' </summary>
    Private _NewID As Integer
    Event DataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)
    ''' <summary>
    ''' Lets derived classes raise DataChanged with an ID and a change type.
    ''' </summary>
    Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As DataChangedEventsArgs.ChangeType)
        RaiseEvent DataChanged(ID, Change)
    End Sub

    ''' <summary>
    ''' When True, AddNew keeps the list down to the item just created by dropping whatever sits at
    ''' position 1; Load is not limited by it.
    ''' </summary>
    Friend IsSingleItemList As Boolean

#Region "Population Routines"

    ''' <summary>
    ''' Clear runs first and raises Reset; rows are then added without ListChanged events of their
    ''' own. A JobId repeated in the reader makes the Collection throw on the duplicate key, leaving
    ''' the rows read so far in place for the calling Load to handle.
    ''' </summary>
    Protected Sub PopulateList(ByVal oRdr As IDataReader)
        Clear()

        While oRdr.Read()
            Dim nJobFile As New JobFile
            PopulateRow(nJobFile, oRdr)

            With nJobFile
                .Parent = Me
                .IsDirty = False
                .IsNew = False
            End With

            ' Add the job file using the job id as the key.
            _JobFileList.Add(nJobFile, k_KEY & nJobFile.JobId)
        End While
    End Sub
#End Region

#Region "Special Loading Methods"

    ''' <summary>
    ''' Any failure while reading or mapping is caught and shown in a message box instead of being
    ''' rethrown, so the method returns normally either way. The reader is closed in Finally whether
    ''' or not reading succeeded.
    ''' </summary>
    Public Overloads Sub Load()
        Dim oRdr As IDataReader = Nothing
        Try
            oRdr = _DalJobFile.GetDataReader()
            PopulateList(oRdr)
        Catch ex As Exception
            MsgBox("Can't load JobFiles.", MsgBoxStyle.Information, "Database error")
        Finally
            If Not oRdr Is Nothing Then
                oRdr.Close()
            End If
        End Try
    End Sub

    Public Overloads Sub Load(ByVal JobFileId As Integer, _
                              ByVal JobId As Integer, _
                              ByVal ServerId As Integer, _
                              ByVal DatabaseId As Integer, _
                              ByVal FileId As Integer, _
                              ByVal FTPServerId As Integer)

        Dim oRdr As IDataReader = Nothing
        Try
            ' JobId, ServerId, DatabaseId, FileId and FTPServerId go to the data access call in
            ' that order; errors are handled as in the parameterless Load.
            oRdr = _DalJobFile.GetDataReader(JobId, ServerId, DatabaseId, FileId, FTPServerId)
            PopulateList(oRdr)
        Catch ex As Exception
            MsgBox("Can't load JobFile.", MsgBoxStyle.Information, "Database error")
        Finally
            If Not oRdr Is Nothing Then
                oRdr.Close()
            End If
        End Try
    End Sub

#End Region

#Region "Save, Delete & Data Access Methods"

    ''' <summary>
    ''' Column indexes come from JobFilesColumn, so JobId is read at 0 and FTPServerId at 4, and the
    ''' reader's columns must come in that order. It is Overridable so a derived list can map other
    ''' columns.
    ''' </summary>
    Protected Overridable Sub PopulateRow(ByRef JobFile As JobFile, ByVal Rdr As IDataReader)
        With JobFile
            ._JobId = Rdr.GetInt32(JobFilesColumn.JobId)
            ._ServerID = Rdr.GetInt32(JobFilesColumn.ServerId)
            ._DatabaseId = Rdr.GetInt32(JobFilesColumn.DatabaseId)
            ' FileId arrives as text and is converted with CType, which throws for text that is
            ' not a whole number.
            ._FileID = CType(Rdr.GetString(JobFilesColumn.FileId), Integer)
            ' GetValue with CType accepts any numeric column type, but a DBNull value throws an
            ' InvalidCastException.
            ._FTPServerId = CType(Rdr.GetValue(JobFilesColumn.FTPServerId), Integer)
        End With
    End Sub

#End Region

#Region "CollectionBase Implementation"

    Public Sub Clear() Implements System.Collections.IList.Clear
        Dim i As Integer
        With _JobFileList
            ' The upper bound is read once before the loop, and position 1 is removed each time
            ' because the remaining items shift down. For 3 items it removes item 1 three times,
            ' leaving none.
            For i = 1 To .Count
                .Remove(1)
            Next
        End With
        ' Reset is raised even when the list was already empty.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        ' Value must be a JobFile or CType throws; a duplicate JobId key makes Add throw before
        ' any event is raised.
        With CType(value, JobFile)
            _JobFileList.Add(value, k_KEY & .JobId)
        End With
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, Count - 1))
        ' The zero-based position of the new last item: with 3 items before the call, Count
        ' becomes 4 and 3 is returned.
        Return _JobFileList.Count - 1
    End Function

    Default Public Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            ' Position 0 maps to Collection item 1; an index outside 0 to Count-1 throws.
            Return _JobFileList.Item(index + 1)
        End Get
        Set(ByVal Value As Object)
            ' The replacement is put back at index, or at the end when it replaced the last item.
            ' Deleted and Added are raised for that index.
            _JobFileList.Remove(index + 1)
            With CType(Value, JobFile)
                ' Count has already dropped by one here. With 3 items and index 1, item 2 goes,
                ' Count is 2, 1 < 2 holds, and the value is inserted before Collection item 2.
                ' With index 2, Count is 2 and the value is appended.
                If index < _JobFileList.Count Then
                    _JobFileList.Add(Value, k_KEY & .JobId, index + 1)
                Else
                    _JobFileList.Add(Value, k_KEY & .JobId)
                End If
            End With
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal ID As String) As JobFile
        Get
            ' ID "42" looks up key "K42"; a missing key throws rather than returning Nothing.
            Return _JobFileList.Item(k_KEY & ID)
        End Get
    End Property

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        ' Create a new job file and add it to the collection. It takes the next negative job id,
        ' so each new row has a key of its own until a real JobId is set.
        Dim nJobFile As New JobFile
        _NewID -= 1
        nJobFile._JobId = _NewID
        _JobFileList.Add(nJobFile, k_KEY & nJobFile.JobId)

        ' In single-item mode the entry that was at position 1 before the add is dropped.
        If Me.IsSingleItemList And _JobFileList.Count > 1 Then
            _JobFileList.Remove(1)
        End If

        ' Raise the ListChanged event.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, _JobFileList.Count - 1))

        Return nJobFile
    End Function

    ''' <summary>
    ''' The position is found by JobFile.Equals. With no match the function yields -1.
    ''' </summary>
    Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Dim i As Integer
        Dim oJobFile As JobFile
        ' Positions are counted from 1 during the walk, and items flagged IsRemoved are counted
        ' too. A value that is not a JobFile makes CType throw.
        For Each oJobFile In _JobFileList
            i += 1
            If oJobFile.Equals(CType(value, JobFile)) Then
                Return i - 1
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Includes items that RemoveAt has flagged IsRemoved, since they stay in the Collection.
    ''' </summary>
    ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _JobFileList.Count
        End Get
    End Property

    ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly

        Get
            Return False
        End Get

    End Property

    ''' <summary>
    ''' Matches the ListChanged events raised by Clear, Add, the item setter, AddNew and RemoveAt.
    ''' </summary>
    ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' False, so binding code should not call Find, which throws.
    ''' </summary>
    ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' False, so binding code should not call ApplySort or read the sort properties, which throw.
    ''' </summary>
    ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A value that IndexOf does not find is ignored without error.
    ''' </summary>
    Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        Dim i As Integer = Me.IndexOf(value)
        If i > -1 Then RemoveAt(i)
    End Sub

    ''' <summary>
    ''' The item is flagged IsRemoved, then removed by position (its JobId may have been edited
    ''' since it was keyed) and re-added under its JobId. It stays in the collection at the end, so
    ''' Count does not drop, and bound controls are told it moved there.
    ''' </summary>
    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Dim oJobFile As JobFile = _JobFileList.Item(index + 1)
        oJobFile.IsRemoved = True
        _JobFileList.Remove(index + 1)
        _JobFileList.Add(oJobFile, k_KEY & oJobFile.JobId)
        ' ItemMoved carries the new position first, then the old: removing index 0 of 3 items
        ' reports a move from 0 to 2.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemMoved, _JobFileList.Count - 1, index))
    End Sub

    ''' <summary>
    ''' Items flagged IsRemoved are enumerated too.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Just let the inner collection handle this.
        Return _JobFileList.GetEnumerator
    End Function

    ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True, so bound grids may call AddNew, which gives each new row a negative temporary JobId.
    ''' </summary>
    ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' This member and the remaining ones below throw NotSupportedException; only the Supports
    ''' flags tell binding code which features to avoid.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        Throw New NotSupportedException
    End Sub

    ReadOnly Property IsSynchronized() As Boolean Implements System.ComponentModel.IBindingList.IsSynchronized
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.ComponentModel.IBindingList.CopyTo
        Throw New NotSupportedException
    End Sub

    ReadOnly Property SyncRoot() As Object Implements System.ComponentModel.IBindingList.SyncRoot
        Get
            Throw New NotSupportedException
        End Get
    End Property

    ''' <summary>
    ''' Contains throws; IndexOf(value) &gt; -1 gives the same answer.
    ''' </summary>
    Public Function Contains(ByVal value As Object) As Boolean Implements System.ComponentModel.IBindingList.Contains
        Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' Throws, so new items can only go on the end through Add or AddNew.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.ComponentModel.IBindingList.Insert
        Throw New NotSupportedException
    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New NotSupportedException
    End Function

    ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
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

    ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Throw New NotSupportedException
        End Get
    End Property

    ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' Throws, so code that checks IsFixedSize before adding gets an exception rather than False.
    ''' </summary>
    ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Throw New NotSupportedException
        End Get
    End Property

#End Region

End Class
