''' <summary>
''' One link row tying a job to a server, a database, a file and an FTP server. The five IDs are
''' passed in full to insert, update and delete.
''' </summary>
Public Class JobFile
    Friend _JobId As Integer
    Friend _ServerID As Integer
    Friend _DatabaseId As Integer
    Friend _FileID As Integer
    Friend _FTPServerId As Integer
    Friend _Combined As String = ""
    'Instance of the JobFiles class in the Database_DAL, used to get to the save function.'
    Protected _DalJobFile As New Database_DAL.JobStart.DAL.JobFiles
    Protected _IsDirty As Boolean
    ''' <summary>
    ''' A new object counts as not yet stored until Load finds a row or Save inserts one.
    ''' </summary>
    Protected _IsNew As Boolean = True
    Protected _IsRemoved As Boolean

    Public Event DataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)
    Private _IsActive As Boolean
    Private _OriginalActive As Boolean

#Region "Properties"
    Public Overridable Property JobId() As Integer
        'This is the compound key of the JobStart_Job_Files Key Field'
        Get
            Return _JobId

        End Get
        Set(ByVal Value As Integer)
            ' Each ID setter marks the row dirty only when the value actually changes.
            If Me.JobId <> Value Then

                _JobId = Value
                Me._IsDirty = True

            End If
        End Set
    End Property
    Public Overridable Property ServerId() As Integer
        'This is the compound key of the JobStart_Job_Files Key Field'
        Get
            Return _ServerID

        End Get
        Set(ByVal Value As Integer)
            If Me.ServerId <> Value Then

                _ServerID = Value
                Me._IsDirty = True

            End If
        End Set
    End Property
    Public Overridable Property DatabaseId() As Integer
        'This is the compound key of the JobStart_Job_Files Key Field'
        Get
            Return _DatabaseId

        End Get
        Set(ByVal Value As Integer)
            If Me.DatabaseId <> Value Then

                _DatabaseId = Value
                Me._IsDirty = True

            End If
        End Set
    End Property
    Public Property FileID() As Integer
        'This is the compound key of the JobStart_Job_Files Key Field'
        Get
            Return _FileID
        End Get
        Set(ByVal Value As Integer)
            If Me.FileID <> Value Then
                _FileID = Value
                _IsDirty = True
            End If
        End Set
    End Property
    Public Property FTPServerID() As Integer
        'This is the compound key of the JobStart_Job_Files Key Field'
        Get
            Return _FTPServerId
        End Get
        Set(ByVal Value As Integer)
            If Me.FTPServerID <> Value Then
                _FTPServerId = Value
                _IsDirty = True
            End If
        End Set
    End Property
    Friend Overridable Property Combined() As String
        'A variable to place together the return key fields of the JobStart_Job_Files'
        Get
            ' The value is read trimmed, and the setter compares against this trimmed value.
            ' Setting it never marks the row dirty.
            Return _Combined.Trim
        End Get
        Set(ByVal Value As String)
            If Me.Combined <> Value Then
                _Combined = Value

            End If
        End Set
    End Property
    Friend Property Parent() As Object
        Get
            Return _Parent
        End Get
        Set(ByVal value As Object)
            ' Only a JobFileList or Nothing can be assigned. Any other type makes DirectCast
            ' throw.
            _Parent = DirectCast(value, JobFileList)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property IsRemoved() As Boolean
        Get
            Return _IsRemoved
        End Get
        Set(ByVal value As Boolean)
            _IsRemoved = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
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
    <System.ComponentModel.Browsable(False)> _
    Public Property IsActive() As Boolean
        Get
            Return Me._IsActive
        End Get
        Set(ByVal Value As Boolean)
            If Me._IsActive <> Value Then
                Me._IsActive = Value
                Me._IsDirty = True

            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property OriginalActive() As Boolean
        Get
            Return Me._OriginalActive
        End Get
        Set(ByVal value As Boolean)
            ' Unlike IsActive, setting this never marks the row dirty.
            Me._OriginalActive = value

        End Set
    End Property

    Private _Parent As Object
#End Region


    Public Function Save(Optional ByVal trn As System.Data.IDbTransaction = Nothing) As Boolean
        Dim ReturnSave As Boolean = True
        Try
            If Me.Validate Then

                ' Only one action runs per call: insert for a new row, delete for a removed row,
                ' update for a changed row. Removed wins, and a new row removed before it was ever
                ' stored is not written at all.
                If Me._IsNew And Not Me._IsRemoved Then
                    'Executing insert method and then pass on the data values to the DAL.
                    Me._DalJobFile.Insert(trn, Me._JobId, Me._ServerID, Me._DatabaseId, Me._FileID, Me._FTPServerId)
                    ' Once the row is inserted, later saves of this object go to the delete or
                    ' update branches.
                    Me._IsNew = False
                ElseIf Me._IsRemoved And Not Me._IsNew Then
                    'If the file has been removed form the database delete it.
                    Me._DalJobFile.Delete(trn, Me._JobId, Me._ServerID, Me._DatabaseId, Me._FileID, Me._FTPServerId)
                ElseIf Me._IsDirty And Not Me._IsRemoved Then
                    ' The dirty flag below is cleared only after the DAL call returns, so a failed
                    ' write leaves it set and leaves IsNew as it was.
                    Me._DalJobFile.Update(trn, Me._JobId, Me._ServerID, Me._DatabaseId, Me._FileID, Me._FTPServerId)
                End If
                'When checks have been made, set the flag back to false.
                'To prevent from constant updating.
                Me._IsDirty = False

            Else
                'If the save cannot go thrrough as the database values are wrong or invoked in some way.
                ReturnSave = False
            End If
            ' This is reached only when no exception occurred. After an exception the message box
            ' is shown and the function ends without a Return, so it yields False.
            Return ReturnSave

        Catch ex As Exception
            'If something has gone wrong, this will be invoked to catch the error.
            MsgBox("Failed to save changes to JobFiles.", MsgBoxStyle.Information, "database error")
        End Try
    End Function

    Protected Sub OnDataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType)
        RaiseEvent DataChanged(ID, Change)
    End Sub

    Function Validate() As Boolean
        ' Every ID must be 1 or more. A default 0 or a negative ID fails, and the user sees a
        ' message box rather than an exception.
        If (Me._JobId < 1 Or Me._ServerID < 1 Or Me._DatabaseId < 1 Or Me.FileID < 1 Or Me.FTPServerID < 1) Then
            MsgBox("Some data is missing." & vbNewLine & "Please check that all fields are filled in.", MsgBoxStyle.Information, "Invalid Job File data")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Provides the data to populate a single line item from the JobFiles section.
    ''' </summary>
    ''' <param name="JobID">The ID to refer to using a given ID.</param>
    ''' <param name="ServerID">The ID to refer to using existing a ServersID incoming infromation.</param>
    ''' <param name="DatabaseID">The ID to refer to using existing a DatabaseID incoming infromation.</param>
    ''' <param name="FileId">The file to refrence from existing incoming infromation.</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal JobID As Integer, ByVal ServerID As Integer, ByVal DatabaseID As Integer, ByVal FileId As Integer, ByVal FTPServerId As Integer)
        Dim oRdr As System.Data.IDataReader = Nothing
        Try
            'Providing an instance of the DAL and passing on the ID to call upon.'
            'One actual item.'
            oRdr = _DalJobFile.GetDataReader(JobID, ServerID, DatabaseID, FileId, FTPServerId)

            ' Only the first row is read. With no match the fields keep their values and IsNew
            ' stays as it was.
            If oRdr.Read Then
                'Setting tghe fields that are assoicated to the form.'
                Me._JobId = oRdr.GetInt32(0)
                Me._ServerID = oRdr.GetInt32(1)
                Me._DatabaseId = oRdr.GetInt32(2)
                ' Columns 3 and 4 go through GetValue and CType, so any value convertible to
                ' Integer is accepted. A value that cannot be converted ends the load in the Catch,
                ' and the fields already set keep their new values, but IsNew is only cleared
                ' once the whole row has been read.
                Me._FileID = CType(oRdr.GetValue(3), Integer)
                Me._FTPServerId = CType(oRdr.GetValue(4), Integer)
                Me._IsNew = False
            End If
        Catch ex As Exception
            MsgBox("Unalbe to load database information for Job Files.", MsgBoxStyle.Information, "Database error")
        Finally
            'Closing the datareader'
            If oRdr IsNot Nothing Then
                oRdr.Close()
            End If
        End Try
    End Sub

#Region "Events for the Entity"
    Private Sub JobFile_DataChanged(ByVal ID As Integer, ByVal Change As JobStart.BLC.DataChangedEventsArgs.ChangeType) Handles Me.DataChanged

    End Sub
#End Region


End Class
