' Wraps an IDataReader and forwards each IDataReader member to it, replacing database nulls with
' fixed defaults in the typed getters so callers need not test IsDBNull first. Each typed getter
' has a second overload that takes a column name, resolves it with GetOrdinal and calls the
' ordinal version, so the null handling for each type lives in one place. The wrapped reader is
' the only state: moving the cursor, closing and disposing all act on it directly. A caller still
' calls Read before touching any column, just as with the wrapped reader.
Imports System.Data.SqlClient
Imports System.Text

Namespace JobStart.DAL

    ''' <summary>
    ''' Declared Friend, so only code in the same assembly can build one; callers pass in a reader
    ''' and then use this object in its place.
    ''' </summary>
    Friend Class SafeDataReader

        Implements IDataReader

        ''' <summary>
        ''' The reader is stored as given and never replaced. Every member dereferences it, so it
        ''' must not be Nothing, and this wrapper shares ownership of it: Close and Dispose here
        ''' close and dispose that same reader.
        ''' </summary>
        Friend Sub New(ByVal DataReader As IDataReader)

            _DataReader = DataReader

        End Sub

        Private _DataReader As IDataReader

        Friend Overloads Function GetString( _
            ByVal i As Integer _
            ) As String Implements IDataRecord.GetString

            ' A null column yields an empty string rather than Nothing, so a null and a stored
            ' empty string look the same unless the caller asks IsDBNull first.
            If (_DataReader.IsDBNull(i)) Then
                Return ""
            Else
                Return _DataReader.GetString(i)
            End If

        End Function

        Friend Overloads Function GetString( _
           ByVal Name As String _
           ) As String

            ' Each name overload follows this pattern: the name goes through GetOrdinal below,
            ' which defers to the wrapped reader, so that reader decides what happens for an
            ' unknown or misspelled name.
            Return GetString(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetValue( _
            ByVal i As Integer _
            ) As Object Implements IDataRecord.GetValue

            ' Returns Nothing instead of DBNull.Value, so a caller testing the result against
            ' DBNull.Value will never see a match.
            If _DataReader.IsDBNull(i) Then
                Return Nothing
            Else
                Return _DataReader.GetValue(i)
            End If

        End Function

        Friend Overloads Function GetValue( _
           ByVal Name As String _
           ) As Object

            Return GetValue(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetInt32( _
            ByVal i As Integer _
            ) As Integer Implements IDataRecord.GetInt32

            If _DataReader.IsDBNull(i) Then
                ' Null reads as 0, so a null column and a stored zero give the same result;
                ' IsDBNull is the only way to tell them apart.
                Return 0
            Else
                Return _DataReader.GetInt32(i)
            End If

        End Function

        Friend Overloads Function GetInt32( _
           ByVal Name As String _
           ) As Integer

            Return GetInt32(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetDouble( _
            ByVal i As Integer _
            ) As Double Implements IDataRecord.GetDouble

            If _DataReader.IsDBNull(i) Then
                ' Null maps to 0.0, the same value a stored zero would give.
                Return 0
            Else
                Return _DataReader.GetDouble(i)
            End If

        End Function

        Friend Overloads Function GetDouble( _
           ByVal Name As String _
           ) As Double

            Return GetDouble(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetGuid( _
            ByVal i As Integer _
            ) As System.Guid Implements IDataRecord.GetGuid

            If _DataReader.IsDBNull(i) Then
                ' Null maps to Guid.Empty, the all-zero Guid, which is indistinguishable from a
                ' stored all-zero value.
                Return System.Guid.Empty
            Else
                Return _DataReader.GetGuid(i)
            End If

        End Function

        Friend Overloads Function GetGuid( _
           ByVal Name As String _
           ) As System.Guid

            Return GetGuid(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetBoolean( _
            ByVal i As Integer _
            ) As Boolean Implements IDataRecord.GetBoolean

            If _DataReader.IsDBNull(i) Then
                ' Null maps to False, so a null flag reads the same as a stored False.
                Return False
            Else
                Return _DataReader.GetBoolean(i)
            End If

        End Function

        Friend Overloads Function GetBoolean( _
           ByVal Name As String _
           ) As Boolean

            Return GetBoolean(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetByte( _
            ByVal i As Integer _
            ) As Byte Implements IDataRecord.GetByte

            If _DataReader.IsDBNull(i) Then
                Return 0
            Else
                Return _DataReader.GetByte(i)
            End If

        End Function

        Friend Overloads Function GetByte( _
           ByVal Name As String _
           ) As Byte

            Return GetByte(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetBytes( _
            ByVal i As Integer, _
            ByVal fieldOffset As Long, _
            ByVal buffer() As Byte, _
            ByVal bufferoffset As Integer, _
            ByVal length As Integer _
            ) As Long Implements IDataRecord.GetBytes

            ' For a null column no bytes are copied and the count is 0, leaving the buffer as it
            ' was. With a 10-byte buffer and length 10, a null column returns 0, so a loop that
            ' reads chunks until the count is 0 stops at once with nothing read.
            If _DataReader.IsDBNull(i) Then
                Return 0
            Else
                Return _DataReader.GetBytes(i, fieldOffset, buffer, _
                    bufferoffset, length)
            End If

        End Function

        Friend Overloads Function GetBytes( _
           ByVal Name As String, _
           ByVal fieldOffset As Long, _
           ByVal buffer() As Byte, _
           ByVal bufferoffset As Integer, _
           ByVal length As Integer _
           ) As Long

            Return GetBytes(GetOrdinal(Name), fieldOffset, buffer, _
                bufferoffset, length)

        End Function

        Friend Overloads Function GetChar( _
            ByVal i As Integer _
            ) As Char Implements IDataRecord.GetChar

            If _DataReader.IsDBNull(i) Then
                Return ""
            Else
                Return _DataReader.GetChar(i)
            End If

        End Function

        Friend Overloads Function GetChar( _
           ByVal Name As String _
           ) As Char

            Return GetChar(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetChars( _
            ByVal i As Integer, _
            ByVal fieldoffset As Long, _
            ByVal buffer() As Char, _
            ByVal bufferoffset As Integer, _
            ByVal length As Integer _
            ) As Long Implements IDataRecord.GetChars

            ' Same treatment as GetBytes: a null column reports 0 characters read and the buffer
            ' is left untouched.
            If _DataReader.IsDBNull(i) Then
                Return 0
            Else
                Return _DataReader.GetChars(i, fieldoffset, buffer, _
                    bufferoffset, length)
            End If

        End Function

        Friend Overloads Function GetChars( _
           ByVal Name As String, _
           ByVal fieldoffset As Long, _
           ByVal buffer() As Char, _
           ByVal bufferoffset As Integer, _
           ByVal length As Integer _
           ) As Long

            Return GetChars(GetOrdinal(Name), fieldoffset, buffer, _
                bufferoffset, length)

        End Function

        Friend Overloads Function GetData( _
            ByVal i As Integer _
            ) As IDataReader Implements IDataRecord.GetData

            ' Unlike the typed getters, this is not guarded for null; the call goes straight to
            ' the wrapped reader.
            Return _DataReader.GetData(i)

        End Function

        Friend Overloads Function GetData( _
           ByVal Name As String _
           ) As IDataReader

            Return GetData(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetDataTypeName( _
            ByVal i As Integer _
            ) As String Implements IDataRecord.GetDataTypeName

            ' Metadata calls such as this one describe the column rather than the current row's
            ' value, so no null check applies.
            Return _DataReader.GetDataTypeName(i)

        End Function

        Friend Overloads Function GetDataTypeName( _
           ByVal Name As String _
           ) As String

            Return GetDataTypeName(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetDateTime( _
            ByVal i As Integer _
            ) As DateTime Implements IDataRecord.GetDateTime

            If _DataReader.IsDBNull(i) Then
                ' A null date comes back as k_Empty_Date (1 February 0001), not DateTime.MinValue
                ' (1 January 0001). A caller that compares against MinValue will not recognise it as
                ' null.
                Return k_Empty_Date
            Else
                Return _DataReader.GetDateTime(i)
            End If

        End Function

        Friend Overloads Function GetDateTime( _
           ByVal Name As String _
           ) As DateTime

            Return GetDateTime(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetDecimal( _
            ByVal i As Integer _
            ) As Decimal Implements IDataRecord.GetDecimal

            If _DataReader.IsDBNull(i) Then
                ' Nothing converted to Decimal is 0D, so a null column reads as zero.
                Return Nothing
            Else
                Return _DataReader.GetDecimal(i)
            End If

        End Function

        Friend Overloads Function GetDecimal( _
           ByVal Name As String _
           ) As Decimal

            Return GetDecimal(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetFieldType( _
            ByVal i As Integer _
            ) As [Type] Implements IDataRecord.GetFieldType

            ' Reports the wrapped reader's field type; it is unaffected by the null defaults, so a
            ' null Guid column still reports Guid even though GetGuid returns Guid.Empty.
            Return _DataReader.GetFieldType(i)

        End Function

        Friend Overloads Function GetFieldType( _
           ByVal Name As String _
           ) As [Type]

            Return GetFieldType(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetFloat( _
            ByVal i As Integer _
            ) As Single Implements IDataRecord.GetFloat

            If _DataReader.IsDBNull(i) Then
                ' Null maps to 0 as a Single.
                Return 0
            Else
                Return _DataReader.GetFloat(i)
            End If

        End Function

        Friend Overloads Function GetFloat( _
           ByVal Name As String _
           ) As Single

            Return GetFloat(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetInt16( _
            ByVal i As Integer _
            ) As Short Implements IDataRecord.GetInt16

            If _DataReader.IsDBNull(i) Then
                ' Null maps to 0 as a Short.
                Return 0
            Else
                Return _DataReader.GetInt16(i)
            End If

        End Function

        Friend Overloads Function GetInt16( _
           ByVal Name As String _
           ) As Short

            Return GetInt16(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetInt64( _
            ByVal i As Integer _
            ) As Long Implements IDataRecord.GetInt64

            If _DataReader.IsDBNull(i) Then
                ' Null maps to 0 as a Long.
                Return 0
            Else
                Return _DataReader.GetInt64(i)
            End If

        End Function

        Friend Overloads Function GetInt64( _
           ByVal Name As String _
           ) As Long

            Return GetInt64(GetOrdinal(Name))

        End Function

        Friend Overloads Function GetName( _
            ByVal i As Integer _
            ) As String Implements IDataRecord.GetName

            Return _DataReader.GetName(i)

        End Function

        Friend Overloads Function GetOrdinal( _
            ByVal name As String _
            ) As Integer Implements IDataRecord.GetOrdinal

            ' Every name-based overload in this class routes through here, so column lookup
            ' follows the wrapped reader's rules for case and matching.
            Return _DataReader.GetOrdinal(name)

        End Function

        Friend Overloads Function GetSchemaTable( _
            ) As DataTable Implements IDataReader.GetSchemaTable

            Return _DataReader.GetSchemaTable

        End Function

        Friend Overloads Function GetValues( _
            ByVal values() As Object _
            ) As Integer Implements IDataRecord.GetValues

            ' Forwarded without any substitution, so null columns in the array are left as the
            ' wrapped reader writes them, unlike GetValue and Item, which turn them into Nothing.
            Return _DataReader.GetValues(values)

        End Function

        Friend ReadOnly Property IsClosed( _
            ) As Boolean Implements IDataReader.IsClosed

            Get
                Return _DataReader.IsClosed
            End Get

        End Property

        Friend Overloads Function IsDBNull( _
            ByVal i As Integer _
            ) As Boolean Implements IDataRecord.IsDBNull

            ' The only member that exposes nullness directly; callers needing to tell a null from
            ' the defaults above must call this before the typed getter.
            Return _DataReader.IsDBNull(i)

        End Function

        Friend Overloads Function IsDBNull( _
           ByVal Name As String _
           ) As Boolean

            Return IsDBNull(GetOrdinal(Name))

        End Function

        Friend ReadOnly Property Item( _
            ByVal i As Integer _
            ) As Object Implements IDataRecord.Item
            Get
                ' Tests the ordinal before reading it, so a null comes back as Nothing and the
                ' wrapped reader's Item is never asked for it.
                If _DataReader.IsDBNull(i) Then
                    Return Nothing
                Else
                    Return _DataReader.Item(i)
                End If
            End Get
        End Property

        Friend ReadOnly Property Item( _
            ByVal name As String _
            ) As Object Implements IDataRecord.Item
            Get
                ' Reads the value first and then compares it with DBNull.Value, a different route
                ' from the ordinal version with the same outcome: a null gives Nothing.
                Dim value As Object = _DataReader.Item(name)
                If System.DBNull.Value.Equals(value) Then
                    Return Nothing
                Else
                    Return value
                End If
            End Get
        End Property

        Friend ReadOnly Property RecordsAffected( _
            ) As Integer Implements IDataReader.RecordsAffected

            Get
                Return _DataReader.RecordsAffected
            End Get

        End Property

        Friend Overloads Function Read() As Boolean Implements IDataReader.Read

            ' Advances the wrapped reader. The wrapper caches no row data, so every getter always
            ' reflects the wrapped reader's current row.
            Return _DataReader.Read

        End Function

        Friend Overloads Function NextResult() As Boolean Implements IDataReader.NextResult

            ' Moves to the next result set of the wrapped reader; column ordinals and names from
            ' the previous set no longer apply afterwards.
            Return _DataReader.NextResult

        End Function

        Friend Overloads Sub Close() Implements IDataReader.Close

            ' Closes the wrapped reader itself, so any other code holding that reader sees it
            ' closed too.
            _DataReader.Close()

        End Sub

        Friend ReadOnly Property Depth() As Integer Implements IDataReader.Depth
            Get
                Return _DataReader.Depth
            End Get
        End Property

        Friend Overloads Sub Dispose() Implements IDisposable.Dispose

            ' Disposes the wrapped reader, so the wrapper cannot be used after this, and neither
            ' can the reader it was built from.
            _DataReader.Dispose()

        End Sub

        Friend ReadOnly Property FieldCount() As Integer Implements IDataRecord.FieldCount
            Get
                Return _DataReader.FieldCount
            End Get
        End Property

        ''' <summary>
        ''' With no columns this returns a fixed message. Otherwise it returns the header text
        ''' followed directly by each column name and a line break: for columns Id and Name the text
        ''' is the header, then "Id", CRLF, "Name", CRLF. FieldCount is read again on each loop pass
        ''' from the wrapped reader.
        ''' </summary>
        Friend ReadOnly Property ToString() As String
            Get

                If _DataReader.FieldCount = 0 Then
                    Return "SafeDataReader has no columns"
                End If

                Dim sb As New System.Text.StringBuilder()

                sb.Append("List of columns in SafeSataReader")

                For i As Integer = 0 To _DataReader.FieldCount - 1
                    sb.Append(_DataReader.GetName(i))
                    sb.Append(vbCrLf)
                Next

                Return sb.ToString

            End Get
        End Property

    End Class

End Namespace
