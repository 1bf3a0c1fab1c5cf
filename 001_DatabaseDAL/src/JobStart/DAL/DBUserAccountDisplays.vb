Option Strict On
Option Explicit On 

Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports Database_DAL.JobStart.DAL

Namespace JobStart.DAL

#Region " DBUserAccountDisplays Class "

Public Class DBUserAccountDisplays

    ''' <summary>
    ''' Gets the all records from the DBUserAccountDisplays table as an IDataReader.
    ''' </summary>
    ''' <returns>DBUserAccountDisplays</returns>
    Public Overridable Function GetDataReader() As IDataReader

        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_vwDBUserAccountDisplays_select), "DBUserAccountDisplays")

    End Function

End Class

#End Region

End Namespace
