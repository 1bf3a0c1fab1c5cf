Imports JobStart_BAL.JobStart.BLC
Imports System.ComponentModel
Imports Database_DAL.JobStart.DAL

''' <summary>
''' A read-only view of one account that adds the job, server and database names. There is no Save
''' here. Every ID, name, security and password setter marks the object dirty, while the three name
''' setters do not.
''' </summary>
Public Class DBUserAccountDisplay


#Region " Class Member Declarations "
    ''' <summary>
    ''' Friend, so other code in this assembly can assign these fields directly, which skips the
    ''' change checks in the property setters and leaves IsDirty as it was.
    ''' </summary>
    Friend _DBUserAccountID, _JobId, _ServerID, _DatabaseId As Int32
    Friend _JobName As String
    Friend _ServerName As String
    Friend _DatabaseName As String
    ''' <summary>
    ''' Starts as an empty string, so the Trim in DBAccountName's getter and the Length check in
    ''' Validate work before Load has run.
    ''' </summary>
    Friend _DBAccountName As String = ""
    Friend _Security_1, _Security_2, _Security_3 As Byte()
    Friend _Security_4 As Integer
    Friend _DBAccountPassword As String = ""

    ''' <summary>
    ''' Each instance creates its own data-access object, and only Load uses it.
    ''' </summary>
    Protected _DalDBUserAccountDisplay As New Database_DAL.JobStart.DAL.DBUserAccountDisplays
    Protected _IsDirty As Boolean
    ''' <summary>
    ''' Stays True until Load reads a row, so True after Load means no row came back or the read
    ''' failed.
    ''' </summary>
    Protected _IsNew As Boolean = True
    Protected _IsRemoved As Boolean
    Private _Parent As Object

    ''' <summary>
    ''' Load never sets the active pair, so callers must set both.
    ''' </summary>
    Private _IsActive As Boolean
    Private _OriginalActive As Boolean
#End Region

#Region " Properties "
    Public Property DBUserAccountID() As Int32

        Get
            Return _DBUserAccountID
        End Get
        Set(ByVal value As Int32)
            ' Setting the same value leaves IsDirty unchanged, and no ID setter ever sets it back
            ' to False.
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

    Public Overridable Property JobName() As String
        Get
            Return _JobName
        End Get
        Set(ByVal value As String)
            _JobName = value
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

    Public Overridable Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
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

    Public Overridable Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get
        Set(ByVal value As String)
            _DatabaseName = value
        End Set
    End Property

    Public Overridable Property DBAccountName() As String
        Get
            ' Only the returned value is trimmed, while the stored field keeps any spaces it was
            ' given.
            Return _DBAccountName.Trim
        End Get
        Set(ByVal value As String)
            ' The trimmed stored value is compared with the untrimmed input. If "sa" is stored,
            ' setting "sa " counts as a change, stores "sa " and marks the object dirty, yet the
            ' getter still returns "sa".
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
            ' Object.Equals compares array references, so a different array with the same bytes
            ' counts as a change.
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

    Public Overridable Property DBAccountPassword() As String
        Get
            Return _DBAccountPassword.Trim
        End Get
        Set(ByVal value As String)
            ' Same trimmed-against-untrimmed comparison as DBAccountName, so trailing spaces alone
            ' mark the object dirty.
            If Me.DBAccountPassword <> value Then
                _DBAccountPassword = value
                _IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared As Object, but the setter accepts only a list or Nothing.
    ''' </summary>
    Friend Property Parent() As Object
        Get
            Return _Parent
        End Get
        Set(ByVal value As Object)
            ' The value must be a DBUserAccountDisplayList or Nothing. Other types throw
            ' InvalidCastException.
            _Parent = CType(value, DBUserAccountDisplayList)
        End Set
    End Property


#Region " Flags "

    <Browsable(False)> _
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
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
            ' Apart from a successful Load, this setter is the only way to clear the dirty flag.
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
            ' Unlike OriginalActive, a change here marks the object dirty.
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
            ' Assigned without any change check and without touching IsDirty.
            _OriginalActive = value
        End Set
    End Property

#End Region
#End Region

#Region " Methods "
    ''' <summary>
    ''' Only the account name is checked here. The IDs are not.
    ''' </summary>
    Public Function Validate() As Boolean

        ' Checks the raw field, not the trimmed property. "   " has length 3, so it passes,
        ' although DBAccountName then returns "". The message box makes this call depend on a user
        ' interface.
        If _DBAccountName.Length = 0 Then
            MsgBox("DB user name is required.", MsgBoxStyle.Information, "Invalid DB user name")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Takes no key and reads only the first row returned. The 12 columns put each name straight
    ''' after its ID.
    ''' </summary>
    Public Sub Load()
        Dim rdr As IDataReader = Nothing
        Try
            ' No key is passed, so which rows come back is decided entirely by the data-access
            ' object.
            rdr = _DalDBUserAccountDisplay.GetDataReader()
            ' With no row, every field and flag keeps its earlier value.
            If rdr.Read() Then
                _DBUserAccountID = rdr.GetInt32(0)
                _JobId = rdr.GetInt32(1)
                ' GetString throws on a null column, which ends loading in the Catch with the
                ' earlier fields already set and IsNew not yet cleared.
                _JobName = Trim(rdr.GetString(2))
                _ServerID = rdr.GetInt32(3)
                _ServerName = Trim(rdr.GetString(4))
                _DatabaseId = rdr.GetInt32(5)
                _DatabaseName = Trim(rdr.GetString(6))
                _DBAccountName = Trim(rdr.GetString(7))
                ' GetValue returns Object, and the assignment converts it to Byte() implicitly. A
                ' database null in columns 8 to 10 fails that conversion and drops into the Catch.
                _Security_1 = rdr.GetValue(8)
                _Security_2 = rdr.GetValue(9)
                _Security_3 = rdr.GetValue(10)
                _Security_4 = rdr.GetInt32(11)
                ' DBAccountPassword is not read by Load and keeps its prior value.
                _IsDirty = False
                _IsNew = False
            End If
        Catch ex As Exception
            ' The exception is not rethrown, so the caller gets no error. The only sign of a
            ' failure is IsNew still being True on an object that started new.
            MsgBox("Unable to load database information for DB user account displays.", MsgBoxStyle.Information, "Database error")
        Finally
            ' The reader stays Nothing if GetDataReader throws. The check prevents a second
            ' exception in the Finally, and Close runs on both the success and the failure path.
            If Not rdr Is Nothing Then
                rdr.Close()
            End If
        End Try
    End Sub

#End Region

End Class
