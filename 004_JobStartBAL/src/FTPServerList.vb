Imports BusAppsClasses

''' <summary>
''' Bindable list of FTPServer objects held in a 1-based VB Collection keyed by "K" plus the server
''' ID. Zero-based positions from IBindingList callers are shifted up by one before they reach the
''' collection.
''' </summary>
Public Class FTPServerList
    Implements System.ComponentModel.IBindingList
    'My reference to the ftp server list!'
    Protected _DalFTPServer As New Database_DAL.JobStart.DAL.FTPServers
    ''' <summary>
    ''' Keys are k_KEY followed by the ID, and Collection.Add throws on a duplicate key, so each ID
    ''' can be in the list only once.
    ''' </summary>
    Protected _FTPServerList As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Only DataChanged events from the FTPServer held in this field are forwarded. Adding an item
    ''' to the list does not hook up its events.
    ''' </summary>
    Private WithEvents _FtpServer As FTPServer
    Protected Const k_KEY As String = "K"
    Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged
    ''' <summary>
    ''' Starts at 0 and is only ever decreased by AddNew, so new items get -1, -2, -3 and so on, and
    ''' each is distinct within this instance.
    ''' </summary>
    Private _NewID As Int32


    Public Event DataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)
    ''' <summary>
    ''' When True, AddNew drops the item at position 1 after adding, so the list keeps a single
    ''' entry.
    ''' </summary>
    Friend IsSingleItemList As Boolean
    ''' <summary>
    ''' Captures the change that has happened in the underlying BLC class and raises an event.
    ''' </summary>
    ''' <param name="ID">The primary key field that has changed.</param>
    ''' <param name="Change">The type of change that has occurred. This will be classified as a 'BLC.DataChangedEventArgs.ChangeType'.</param>
    ''' <remarks></remarks>
    Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)
        RaiseEvent DataChanged(ID, Change)
    End Sub
    ''' <summary>
    ''' The follwoing event listens for a change in the 'FTPServer' class and captures it for raising an event.
    ''' </summary>
    ''' <param name="ID">The primary key fields that have changed.</param>
    ''' <param name="Change">The type of change that has occurred. This will be classified as a 'BLC.DataChangedEventArgs.ChangeType'.'</param>
    ''' <remarks></remarks>
    Private Sub _ftpserver_DataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType) Handles _FtpServer.DataChanged
        ' Passed on unchanged as this list's own DataChanged event.
        Me.OnDataChanged(ID, Change)
    End Sub

    ''' <summary>
    ''' Places all the rows that the Data Reader contains into a list to be read.
    ''' </summary>
    ''' <param name="oRdr">The Daa Reader that will contain the rows to be placed into the list.</param>
    ''' <remarks></remarks>
    Protected Sub PopulateList(ByVal oRdr As System.Data.IDataReader)
        ' Clearing here rather than in Load means a failed GetDataReader leaves the previous
        ' contents in place. A failure part way through reading leaves only the rows read so far.
        Clear()
        Dim oFTPSrvr As FTPServer
        While oRdr.Read()
            'Creating a new instance of the FTPServer class'
            ' Each row gets a fresh object, and the Add below uses its ID as the key, so two rows
            ' with the same ID make the load fail at the second one.
            oFTPSrvr = New FTPServer
            'Populating the row'
            PopulateRow(oFTPSrvr, oRdr)
            'Setting other variables'
            With oFTPSrvr
                ' These are set after PopulateRow so a row loaded from the database starts as
                ' existing and unchanged, whatever that method assigned.
                .Parent = Me
                .IsDirty = False
                .IsNew = False
            End With
            'Adding items into the collection'
            _FTPServerList.Add(oFTPSrvr, k_KEY & oFTPSrvr.FTPServerID)
        End While
    End Sub
    ''' <summary>
    ''' Obtains all the FTP Servers in the database and loads them into a list.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load()
        Dim oRdr As System.Data.IDataReader = Nothing
        ' Any error is shown in a message box and swallowed. Callers get no exception and must
        ' check Count to see what loaded.
        Try
            'Create a new instance of the Database DAL JobStart FTPservers class'
            oRdr = _DalFTPServer.GetDataReader()
            'Populating the list'
            PopulateList(oRdr)
        Catch ex As Exception
            'If it has not got it a messagebox telling them that it cant get anything.'
            MsgBox("Can't load FTPServers.", MsgBoxStyle.Information, "Database error")
        Finally
            'Closing the datareader'
            If oRdr IsNot Nothing Then
                ' This runs on success and on failure. oRdr is still Nothing if GetDataReader
                ' itself threw.
                oRdr.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Obtains a singular FTP Server in the database and loads it into the list.
    ''' </summary>
    ''' <param name="FTPServerId">The ID that matches the ftp server.</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal FTPServerId As Int32)
        ' This replaces the whole list with the rows returned for this ID. With no match the list
        ' ends up empty and a Reset is still raised.
        Dim oRdr As System.Data.IDataReader = Nothing
        Try
            'Create a new instance of the Database DAL JobStart FTPservers class'
            oRdr = _DalFTPServer.GetDataReader(FTPServerId)
            'Call the subroutine populate list and pass on the data reader variable'
            PopulateList(oRdr)
        Catch ex As Exception
            'If no information can be found.
            MsgBox("Can't load FTPServer.", MsgBoxStyle.Information, "Database error")

        Finally
            'Closing the datareader'
            If oRdr IsNot Nothing Then
                oRdr.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' When called it steps through the supplied data reader and places the data into the FTPServer object.
    ''' </summary>
    ''' <param name="FTPSrvr">The instance of the FTPServer that this data is for.</param>
    ''' <param name="Rdr">The IDataReader that data is being read from.</param>
    ''' <remarks></remarks>
    Protected Overridable Sub PopulateRow(ByRef FTPSrvr As FTPServer, ByVal Rdr As System.Data.IDataReader)
        'Declaring the encryption class'
        Dim oEncyrption As Security.Encyrption
        ' Columns are read by position, so the reader must return them in this order: 0 to 2 and
        ' 10 as integers, 3 to 6 and 11 as strings, and 7 to 9 as the values used below as cipher
        ' bytes, key and IV.
        With FTPSrvr
            'Set the duplicated variables to the values inside the database.'
            ._FTPServerID = Rdr.GetInt32(0)
            ._AppId = Rdr.GetInt32(1)
            ._ServerID = Rdr.GetInt32(2)
            ._FTPHostCommonName = Rdr.GetString(3)
            ._FTPHostFullName = Rdr.GetString(4)
            ._FTPHostSuffix = Rdr.GetString(5)
            ._FTPUserName = Rdr.GetString(6)
            ._FTPSecurity_1 = Rdr.GetValue(7)
            ._FTPSecurity_2 = Rdr.GetValue(8)
            ._FTPSecurity_3 = Rdr.GetValue(9)
            ._FTPSecurity_4 = Rdr.GetInt32(10)
            ._FTPLocationSubDirectory = Rdr.GetString(11)


            'Put the password into the right format!'
            'Now seeing if we can decrypt the password!'
            oEncyrption = New Security.Encyrption
            'Defining the text to decrypt to the length from the class'
            Dim acByteConversion(._FTPSecurity_4 - 1) As Byte
            ' The buffer length comes from column 10, not from the length of column 7. For
            ' example, if column 10 holds 16, bytes 0 to 15 of column 7 are copied and any further
            ' bytes are ignored. Column 7 must hold at least that many bytes or the copy throws
            ' and the load stops in the caller's Catch. A length of 0 gives an empty buffer and
            ' the loop does not run.
            oEncyrption.TextToDecrypt = acByteConversion
            'Transfer the Byte arrays
            For iCounter As Integer = 0 To (._FTPSecurity_4 - 1)
                oEncyrption.TextToDecrypt(iCounter) = ._FTPSecurity_1(iCounter)
            Next
            oEncyrption.Key.Key = ._FTPSecurity_2
            oEncyrption.Key.IV = ._FTPSecurity_3
            'Placing the decrpted text into the password.
            .FTPUserPassword = oEncyrption.Decrypt
        End With

    End Sub
    ''' <summary>
    ''' Clears all the items that preceed inside the list.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear() Implements System.Collections.IList.Clear
        ' The upper bound is evaluated once, and removing position 1 each time shifts the rest
        ' down, so this empties the collection. A single Reset is raised even when the list was
        ' already empty.
        For iCount As Integer = 1 To _FTPServerList.Count
            _FTPServerList.Remove(1)
        Next
        'Defining the ListChanged Event
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, 0))
    End Sub
    ''' <summary>
    ''' Adds a FTPserver object into an arraylist
    ''' </summary>
    ''' <param name="value">The Value that is going to be in the list.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        'Add the value to the list of FTP Servers.
        _FTPServerList.Add(value, k_KEY & DirectCast(value, FTPServer).FTPServerID)
        ' The new item always goes to the end, so its zero-based index is Count - 1. A duplicate
        ' ID throws before this event is raised.
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemAdded, Count - 1))
        Return _FTPServerList.Count - 1
    End Function
    ''' <summary>
    ''' Gets an item from a particualr index in the FTP servers list.
    ''' </summary>
    ''' <param name="index">The index to find where the user desires.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return _FTPServerList(index + 1) ' Collections start at 1, not 0
        End Get
        Set(ByVal Value As Object)
            ' The replacement is put back at index, or at the end when it replaced the last item.
            ' The two events report that delete and add.
            _FTPServerList.Remove(index + 1) 'Collections start at 1, not 0
            If index < _FTPServerList.Count Then
                _FTPServerList.Add(Value, k_KEY & DirectCast(Value, FTPServer).FTPServerID, index + 1)
            Else
                _FTPServerList.Add(Value, k_KEY & DirectCast(Value, FTPServer).FTPServerID)
            End If
            RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemDeleted, index))
            RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemAdded, index))
        End Set
    End Property
    ''' <summary>
    ''' Defines the item inside the list that can be found at the given ID.
    ''' </summary>
    ''' <param name="ID">This ID found in the list</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Item(ByVal ID As String) As FTPServer
        Get
            ' This looks up by key, not by position. An ID not in the list makes the Collection
            ' throw.
            Return _FTPServerList(k_KEY & ID)
        End Get
    End Property
    ''' <summary>
    ''' Adds a new FTP Server object into an arraylist.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        'Defining the OldFTPServer and NewFTPServer as instances of the FTPserver class and checking to see if an ID can be found.
        Dim OldFTPServer As New FTPServer
        Dim NewFTPServer As FTPServer
        'Taking the last object inside the list, when there is one.
        If _FTPServerList.Count > 0 Then
            OldFTPServer = _FTPServerList(_FTPServerList.Count)
            'Checking to see if the ID is below 0.
            If OldFTPServer.FTPServerID < 0 Then
                ' If the last item has a negative ID, as given by AddNew, it is dropped before
                ' another is added, so at most one such item sits at the end.
                _FTPServerList.Remove(k_KEY & OldFTPServer.FTPServerID)
            End If
        End If
        NewFTPServer = New FTPServer
        'Defines the new ID to be imediatly one less than the one found and then will be available in the database.
        _NewID -= 1
        NewFTPServer._FTPServerID = _NewID
        'Add it back in the list'
        _FTPServerList.Add(NewFTPServer, k_KEY & NewFTPServer.FTPServerID)
        If Me.IsSingleItemList And _FTPServerList.Count > 1 Then
            _FTPServerList.Remove(1)
        End If
        'Defining the ListChanged Event
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemAdded, _FTPServerList.Count - 1))
        Return NewFTPServer
    End Function
    ''' <summary>
    ''' Finds the specific index that is required inside the list.
    ''' </summary>
    ''' <param name="value">The Object is being used to search the list.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Dim lCount As Int32
        Dim oFTPServer As FTPServer
        'Look through every item in the list
        For Each oFTPServer In _FTPServerList
            ' Positions are counted from 1 while walking the collection, then shifted down, so the
            ' result is the zero-based index of the first item that Equals value.
            lCount += 1
            If oFTPServer.Equals(CType(value, FTPServer)) Then
                Return lCount - 1
            End If
        Next
        ' Not in the list.
        Return -1
    End Function
    ''' <summary>
    ''' The count of items inside the list that is being used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer Implements System.ComponentModel.IBindingList.Count
        Get
            Return _FTPServerList.Count
        End Get
    End Property
    ''' <summary>
    ''' Dictates if the list is readonly.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsReadOnly() As Boolean Implements System.ComponentModel.IBindingList.IsReadOnly
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Used as representation to say the list will notify the data entry when it changes occur.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            ' Indcipates if notifications are avialable with the collection.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Returns a value which determines wether the list has a functionality to search for a value.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            'Does this list provide an abilty to find an item'
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Return value which determines wether IBindingList Object suports sorting of the contianer.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            'Sort of IBindingList object is avaialble on the underlying container.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Removes a certain value from the FTPServer list.
    ''' </summary>
    ''' <param name="value">The value to remove</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        ' Removal goes through RemoveAt, so it behaves the same way as that method. A value that is
        ' not in the list leaves the list as it is.
        Dim lIndex As Int32 = IndexOf(value)
        If lIndex > -1 Then RemoveAt(lIndex)
    End Sub
    ''' <summary>
    ''' Removes an item at a certain index within the list.
    ''' </summary>
    ''' <param name="index">The index to remove.</param>
    ''' <remarks></remarks>
    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Dim oFTPSrvr As FTPServer
        oFTPSrvr = _FTPServerList(index + 1) ' Collections start at 1, not 0
        ' Items are not taken out. The item is flagged IsRemoved and moved to the end, so code
        ' that saves the list can still reach it. Count therefore still includes removed items.
        ' It is taken out by position, since its ID may have been edited since it was keyed.
        oFTPSrvr.IsRemoved = True
        _FTPServerList.Remove(index + 1)
        _FTPServerList.Add(oFTPSrvr, k_KEY & oFTPSrvr.FTPServerID)
        ' ItemMoved tells bound controls the row left its old index for the end, where the object
        ' is still held.
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemMoved, _FTPServerList.Count - 1, index))
    End Sub
    ''' <summary>
    ''' Returns an enumarator that can iteratre this collection.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _FTPServerList.GetEnumerator
    End Function
    ''' <summary>
    ''' Return value which determines wether the collection can be edited.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            'Is editing of the list allowed.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Return value which determines if new FTP servers can be added the list.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            'Is adding to the list allowed.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Return value which determines wether we can remove an item form the collection.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            'Is removing from the list allowed.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="property"></param>
    ''' <remarks></remarks>
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        ' Sorting, searching and indexing are not offered. SupportsSorting and SupportsSearching
        ' return False so binding code does not call these.
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="array"></param>
    ''' <param name="index"></param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Throw New NotSupportedException()
    End Function
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="property"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New NotSupportedException()
    End Function
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="property"></param>
    ''' <remarks></remarks>
    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <param name="property"></param>
    ''' <param name="direction"></param>
    ''' <remarks></remarks>
    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private Sub FTPServerList_DataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType) Handles Me.DataChanged
        MsgBox("here")
    End Sub
End Class
