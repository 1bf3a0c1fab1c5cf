' Holds one FTP server record, loads it by ID through the FTPServers data layer and writes it back
' with Save. Property setters mark the record dirty only when the value differs, and the IsNew,
' IsRemoved and IsDirty flags together choose whether Save inserts, deletes or updates. Validate
' runs before each write and reports problems in message boxes, and Save raises DataChanged with
' the record's ID after a successful write. The three security byte arrays and their length are
' carried through unchanged, while the password and Combined fields are neither loaded nor saved
' here.
Option Strict On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Database_DAL.JobStart.DAL

Public Class FTPServer

#Region " Base Code "
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Friend fields can be written within the assembly without going through the setters, so such
	''' writes do not mark the record dirty.
	''' </summary>
	Friend _FTPServerID As Integer
	Friend _AppId As Integer
	Friend _ServerID As Integer
	Friend _FTPHostCommonName As String = ""
	Friend _FTPHostFullName As String = ""
	Friend _FTPHostSuffix As String = ""
	Friend _FTPUserName As String = ""
	Friend _FTPSecurity_1 As Byte()
	Friend _FTPSecurity_2 As Byte()
	Friend _FTPSecurity_3 As Byte()
	Friend _FTPSecurity_4 As Integer
	Friend _FTPLocationSubDirectory As String = ""
	Friend _FTPUserPassword As String = ""
	Friend _Combined As String = ""
	Protected _DalFTPServer As New FTPServers()

	Protected _IsDirty As Boolean
	''' <summary>
	''' New by default, so a freshly constructed record is inserted on its first Save unless Load
	''' finds a row.
	''' </summary>
	Protected _IsNew As Boolean = True
	Protected _IsRemoved As Boolean
	Private _Parent As Object
	Private _IsActive As Boolean
	Private _OriginalActive As Boolean
#End Region

#Region " Properties "
	Public Property FTPServerID() As Integer
		Get
			Return _FTPServerID
		End Get
		Set(ByVal Value As Integer)
			If FTPServerID <> Value Then
				_FTPServerID = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property AppId() As Integer
		Get
			Return _AppId
		End Get
		Set(ByVal Value As Integer)
			If AppId <> Value Then
				_AppId = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property ServerId() As Integer
		Get
			Return _ServerID
		End Get
		Set(ByVal Value As Integer)
			If ServerId <> Value Then
				_ServerID = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPHostCommonName() As String
		Get
			Return _FTPHostCommonName.Trim()
		End Get
		Set(ByVal Value As String)
			' Compares against the trimmed value: setting "abc" when " abc" is stored counts as no
			' change and keeps the padded text, while setting " abc" over "abc" is stored and
			' marks the record dirty. The other string setters behave the same way.
			If FTPHostCommonName <> value Then
				_FTPHostCommonName = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPHostFullName() As String
		Get
			Return _FTPHostFullName.Trim()
		End Get
		Set(ByVal Value As String)
			If FTPHostFullName <> value Then
				_FTPHostFullName = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPHostSuffix() As String
		Get
			Return _FTPHostSuffix.Trim()
		End Get
		Set(ByVal Value As String)
			If FTPHostSuffix <> value Then
				_FTPHostSuffix = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPUserName() As String
		Get
			Return _FTPUserName.Trim()
		End Get
		Set(ByVal Value As String)
			If FTPUserName <> value Then
				_FTPUserName = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPSecurity_1() As Byte()
		Get
			Return _FTPSecurity_1
		End Get
		Set(ByVal Value As Byte())
			' Object.Equals on arrays compares references, so assigning a new array with identical
			' bytes still marks the record dirty.
			If Not Object.Equals(FTPSecurity_1, value) Then
				_FTPSecurity_1 = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPSecurity_2() As Byte()
		Get
			Return _FTPSecurity_2
		End Get
		Set(ByVal Value As Byte())
			If Not Object.Equals(FTPSecurity_2, value) Then
				_FTPSecurity_2 = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPSecurity_3() As Byte()
		Get
			Return _FTPSecurity_3
		End Get
		Set(ByVal Value As Byte())
			If Not Object.Equals(FTPSecurity_3, value) Then
				_FTPSecurity_3 = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPSecurity_4() As Integer
		Get
			Return _FTPSecurity_4
		End Get
		Set(ByVal Value As Integer)
			If FTPSecurity_4 <> value Then
				_FTPSecurity_4 = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPLocationSubDirectory() As String
		Get
			Return _FTPLocationSubDirectory.Trim()
		End Get
		Set(ByVal Value As String)
			If FTPLocationSubDirectory <> value Then
				_FTPLocationSubDirectory = value
				_IsDirty = True
			End If
		End Set
	End Property

	Public Overridable Property FTPUserPassword() As String
		Get
			Return _FTPUserPassword.Trim()
		End Get
		Set(ByVal Value As String)
			If FTPUserPassword <> value Then
				_FTPUserPassword = value
				_IsDirty = True
			End If
		End Set
	End Property

	Friend Overridable Property Combined() As String
		Get
			Return _Combined.Trim()
		End Get
		Set(ByVal Value As String)
			' Unlike the other setters, a change here does not mark the record dirty.
			If Combined <> value Then
				_Combined = value
			End If
		End Set
	End Property

	Friend Property Parent() As Object
		Get
			Return _Parent
		End Get
		Set(ByVal Value As Object)
			' The cast means only an FTPServerList or Nothing can be assigned; anything else
			' throws InvalidCastException.
			_Parent = CType(Value, FTPServerList)
		End Set
	End Property
	<ComponentModel.Browsable(False)>
	Public Property IsNew() As Boolean
		Get
			Return _IsNew
		End Get
		Set(ByVal Value As Boolean)
			_IsNew = Value
		End Set
	End Property
	<ComponentModel.Browsable(False)>
	Public Property IsRemoved() As Boolean
		Get
			Return _IsRemoved
		End Get
		Set(ByVal Value As Boolean)
			_IsRemoved = value
		End Set
	End Property

	<ComponentModel.Browsable(False)>
	Public Property IsDirty() As Boolean
		Get
			Return _IsDirty
		End Get
		Set(ByVal value As Boolean)
			If value <> _IsDirty Then
				_IsDirty = value
			End If
		End Set
	End Property

	<ComponentModel.Browsable(False)>
	Public Property IsActive() As Boolean
		Get
			Return _IsActive
		End Get
		Set(ByVal value As Boolean)
			' Changing IsActive marks the record dirty; OriginalActive below is plain storage and
			' leaves IsDirty alone.
			If _IsActive <> value Then
				_IsActive = value
				_IsDirty = True
			End If
		End Set
	End Property

	<ComponentModel.Browsable(False)>
	Public Property OriginalActive() As Boolean
		Get
			Return _OriginalActive
		End Get
		Set(ByVal value As Boolean)
			_OriginalActive = value
		End Set
	End Property
#End Region

#Region " Methods "
	''' <summary>
	''' Returns False when Validate fails or the data layer throws. On a throw the error is shown
	''' and IsDirty, IsNew and IsRemoved keep their values, so a later Save takes the same branch
	''' again. trn is handed to every data-layer call so the write can join a caller's transaction.
	''' </summary>
	Public Function Save(Optional ByVal trn As IDbTransaction = Nothing) As Boolean
		Dim ret As Boolean = True
		Try
			If Validate() Then
				' Only one of insert, delete and update runs. Removed wins over new and dirty, and a
				' new record removed before it was ever stored is not written at all. The raw,
				' untrimmed fields go to the database.
				If _IsNew And Not _IsRemoved Then
					_DalFTPServer.Insert(trn, _FTPServerID, _AppId, _ServerID, _FTPHostCommonName, _FTPHostFullName, _FTPHostSuffix, _FTPUserName, _FTPSecurity_1, _FTPSecurity_2, _FTPSecurity_3, _FTPSecurity_4, _FTPLocationSubDirectory)
					' The event fires only after the data-layer call returned, and IsNew is
					' cleared so the next Save updates instead of inserting again.
					OnDataChanged(_FTPServerID, JobStart.BLC.DataChangedEventsArgs.ChangeType.Inserted)
					_IsNew = False
				ElseIf _IsRemoved And Not _IsNew Then
					_DalFTPServer.Delete(trn, _FTPServerID)
					OnDataChanged(_FTPServerID, JobStart.BLC.DataChangedEventsArgs.ChangeType.Deleted)
				ElseIf _IsDirty And Not _IsRemoved Then
					_DalFTPServer.Update(trn, _FTPServerID, _AppId, _ServerID, _FTPHostCommonName, _FTPHostFullName, _FTPHostSuffix, _FTPUserName, _FTPSecurity_1, _FTPSecurity_2, _FTPSecurity_3, _FTPSecurity_4, _FTPLocationSubDirectory)
					OnDataChanged(_FTPServerID, JobStart.BLC.DataChangedEventsArgs.ChangeType.Updated)
				End If
				' Cleared after any valid Save, including one where no branch ran.
				_IsDirty = False
			Else
				ret = False
			End If
			Return ret
		Catch ex As Exception
			MsgBox("Failed to save changes to FTPServers.", MsgBoxStyle.Information, "database error")
		End Try
		Return False
	End Function

	Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)
		' NoChange is filtered out so listeners only hear about real inserts, deletes and updates.
		If Change <> JobStart.BLC.DataChangedEventsArgs.ChangeType.NoChange Then
			RaiseEvent DataChanged(ID, Change)
		End If
	End Sub
	Delegate Sub DataChangedEventHandler(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)

	Public Event DataChanged As DataChangedEventHandler

	''' <summary>
	''' The ID must be 1 or more and comes from the caller, since Insert sends it to the data layer.
	''' Both checks always run, so one call can show two message boxes. Lengths are taken on the raw
	''' fields, so a name of only spaces passes here even though its property getter returns an
	''' empty string.
	''' </summary>
	Public Function Validate() As Boolean
		Dim ret As Boolean = True

		If _FTPServerID < 1 Then
			MsgBox("FTP server ID is missing." & ControlChars.CrLf &
			       "Please ensure this information is entered & is a positive number.",
			       MsgBoxStyle.Information, "Invalid FTP Server information")
			ret = False
		End If

		If _FTPHostCommonName.Length = 0 Or _FTPHostFullName.Length = 0 Then
			MsgBox("Both 'Common name ' & 'Full name' are required." & ControlChars.CrLf &
			       "Ensure both are present.", MsgBoxStyle.Information, "Invalid FTP Server information")
			ret = False
		End If

		If ret Then
			Return True
		Else
			Return False
		End If

	End Function

	Public Sub Load(ByVal FTPServerID As Integer)
		Dim Rdr As IDataReader = Nothing
		Try
			Rdr = _DalFTPServer.GetDataReader(FTPServerID)
			' When no row matches, every field and flag keeps its prior value.
			If Rdr.Read Then
				' IsNew is cleared only after every column has been read, so a failure partway
				' through leaves it as it was and Save does not update with partly loaded fields.
				_FTPServerID = Rdr.GetInt32(0)
				' 1 is App ID
				_AppId = Rdr.GetInt32(1)
				' 2 is server ID
				_ServerID = Rdr.GetInt32(2)
				_FTPHostCommonName = Rdr.GetString(3)
				_FTPHostFullName = Rdr.GetString(4)
				_FTPHostSuffix = Rdr.GetString(5)
				_FTPUserName = Rdr.GetString(6)
				' Columns 7 to 9 are cast directly to byte arrays and column 10 is stored as read,
				' with no decryption.
				_FTPSecurity_1 = CType(Rdr.GetValue(7), Byte())
				_FTPSecurity_2 = CType(Rdr.GetValue(8), Byte())
				_FTPSecurity_3 = CType(Rdr.GetValue(9), Byte())
				_FTPSecurity_4 = Rdr.GetInt32(10)
				_FTPLocationSubDirectory = Rdr.GetString(11)
				_IsNew = False
			End If
		Catch ex As Exception
			' Errors are shown and swallowed, so the caller cannot tell a failed load from a
			' missing row except through IsNew, which stays as it was.
			MsgBox("Unable to load database information for FTP Servers.", MsgBoxStyle.Information, "Database error")
		Finally
			If Rdr IsNot Nothing Then Rdr.Close()
		End Try
	End Sub
#End Region

End Class
