''' <summary>
''' Wraps a Collection of account display objects so that a grid can bind to it through IListSource.
''' PopulateList walks a data reader and has PopulateRow copy each row's columns by position into a
''' new object and decrypt its password. It then clears that object's dirty and new flags and adds
''' it under a key built from its ID. GetList returns that same Collection as the bound rows.
''' </summary>
Public Class DUDList
	Implements System.ComponentModel.IListSource
	Protected _DalDBUserAccountDisplay As Database_DAL.JobStart.DAL.DBUserAccountDisplays
    Protected _DBUserAccountDisplayList As Collection
	''' <summary>
	''' Prefix for collection keys, so account ID 42 is stored under "K42".
	''' </summary>
	Protected Const k_KEY As String = "K"
	Public Sub New()
		_DalDBUserAccountDisplay = New Database_DAL.JobStart.DAL.DBUserAccountDisplays
        _DBUserAccountDisplayList = New Collection
	End Sub
    ''' <summary>
    ''' PopulateRow reads columns by these ordinals, so the procedure must return its columns in
    ''' exactly this order.
    ''' </summary>
    Friend Enum DBUserAccountDisplaysColumn
        DBUserAccountID
        JobId
        JobName
        ServerId
        ServerName
        DatabaseId
        DatabaseName
        DBAccountName
        Security_1
        Security_2
        Security_3
        Security_4
    End Enum

    ''' <summary>
    ''' What a grid bound to this list shows: the accounts read by PopulateList.
    ''' </summary>
    Public Function GetList() As IList Implements System.ComponentModel.IListSource.GetList
        Return _DBUserAccountDisplayList
    End Function

    ''' <summary>
    ''' False tells data binding that GetList returns the rows themselves rather than a list of
    ''' lists.
    ''' </summary>
    Public ReadOnly Property ContainsListCollection() As Boolean Implements System.ComponentModel.IListSource.ContainsListCollection
        Get
            Return False
        End Get
    End Property

    Public Sub PopulateList(ByVal oRdr As IDataReader)
		While oRdr.Read
            Dim DBUserAccountDisplay As New JobStart_BAL.DBUserAccountDisplay
            PopulateRow(DBUserAccountDisplay, oRdr)
            With DBUserAccountDisplay
                .IsDirty = False
                .IsNew = False
            End With
            ' Collection.Add throws when the key already exists, so two rows with the same
            ' DBUserAccountID stop the load at the second.
            _DBUserAccountDisplayList.Add(DBUserAccountDisplay, k_KEY & DBUserAccountDisplay.DBUserAccountID)
		End While
	End Sub

    ''' <summary>
    ''' A null in any of these columns makes GetInt32, GetString or the Byte() cast fail; Trim
    ''' strips padding from the text columns.
    ''' </summary>
    Public Sub PopulateRow(ByRef DBUserAccountDisplay As JobStart_BAL.DBUserAccountDisplay, ByVal Rdr As System.Data.IDataReader)
        With DBUserAccountDisplay
            .DBUserAccountID = Rdr.GetInt32(DBUserAccountDisplaysColumn.DBUserAccountID)
            .JobId = Rdr.GetInt32(DBUserAccountDisplaysColumn.JobId)
            .JobName = Trim(Rdr.GetString(DBUserAccountDisplaysColumn.JobName))
            .ServerId = Rdr.GetInt32(DBUserAccountDisplaysColumn.ServerId)
            .ServerName = Trim(Rdr.GetString(DBUserAccountDisplaysColumn.ServerName))
            .DatabaseId = Rdr.GetInt32(DBUserAccountDisplaysColumn.DatabaseId)
            .DatabaseName = Trim(Rdr.GetString(DBUserAccountDisplaysColumn.DatabaseName))
            .DBAccountName = Trim(Rdr.GetString(DBUserAccountDisplaysColumn.DBAccountName))
            .Security_1 = CType(Rdr.GetValue(DBUserAccountDisplaysColumn.Security_1), Byte())
            .Security_2 = CType(Rdr.GetValue(DBUserAccountDisplaysColumn.Security_2), Byte())
            .Security_3 = CType(Rdr.GetValue(DBUserAccountDisplaysColumn.Security_3), Byte())
            .Security_4 = Rdr.GetInt32(DBUserAccountDisplaysColumn.Security_4)
            ' Bespoke code to decrypt the password
            Dim lEncrypter As New BusAppsClasses.Security.Encyrption()
            ' Security_4 is the number of bytes of Security_1 that are decrypted. With 5, ReDim
            ' sets upper bound 4 and the loop copies Security_1(0) through Security_1(4). With 0
            ' the array is empty, and a count above Security_1's length throws
            ' IndexOutOfRangeException.
            ReDim lEncrypter.TextToDecrypt(.Security_4 - 1)
            For i As Integer = 0 To .Security_4 - 1
                lEncrypter.TextToDecrypt(i) = .Security_1(i)
            Next
            ' Security_2 and Security_3 become the decrypter's key and IV, and Decrypt's result is
            ' stored as the account password.
            lEncrypter.Key.Key = .Security_2
            lEncrypter.Key.IV = .Security_3
            .DBAccountPassword = lEncrypter.Decrypt()
        End With
    End Sub
End Class
