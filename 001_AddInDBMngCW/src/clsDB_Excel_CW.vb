' Wraps one OleDb connection to a workbook file, opened through the Jet 4.0 provider, together
' with at most one tracked transaction. DBConnect must run first: it opens the connection that
' BeginTransaction, the query methods and GetDbSchema all use, and DBDisConnect releases the
' transaction and the connection. While a transaction is held, every command built by
' ExecuteNonQuery, GetDataSet, GetDataTable and GetDataReader is enlisted in it. Commit and
' Rollback end it, dispose it and clear the field. Query failures are logged with the SQL text
' through clsLog_CW and then rethrown.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Data.OleDb


Public Class clsDB_Excel_CW

    ''---------------------------------------------------------------------------
    ''    Common Var
    ''---------------------------------------------------------------------------
    Private m_objDbConnection As IDbConnection  ''    DB Connection
    ''' <summary>
    ''' Set only by BeginTransaction and cleared by Commit, Rollback and DBDisConnect; while it is
    ''' non-Nothing, each command built by this class is attached to it.
    ''' </summary>
    Private m_objDbTransaction As IDbTransaction    ''    Transaction Control

    Private m_strExcelFile As String = ""    ''    Connected DB Path

    ''---------------------------------------------------------------------------
    ''    Property for Tuning-Tips
    ''---------------------------------------------------------------------------
    Public ReadOnly Property ConnectionTimeout() As Integer
        Get
            ' Reports 0 before DBConnect and after DBDisConnect, because the connection field is
            ' Nothing then.
            If Not IsNothing(m_objDbConnection) = True Then
                ConnectionTimeout = m_objDbConnection.ConnectionTimeout
            Else
                ConnectionTimeout = 0
            End If
        End Get
    End Property

    Public ReadOnly Property State() As String
        Get
            ' An empty string means no connection object exists; otherwise this is the
            ' ConnectionState name, such as Open or Closed.
            State = ""
            If Not IsNothing(m_objDbConnection) = True Then
                State = m_objDbConnection.State.ToString
            End If
        End Get
    End Property

    ''---------------------------------------------------------------------------
    ''    DB Connect/DisConnect
    ''---------------------------------------------------------------------------
    Public Function DBConnect(ByVal strExcelFile As String, Optional ByVal blnImport As Boolean = True) As IDbConnection
        Dim strTemp As String = ""
        ' A missing path throws before any connection object is created, so the fields are left as
        ' they were.
        If File.Exists(strExcelFile) = False Then
            Throw New clsPatStory_Exception_CW.ExcelNotFoundException(clsUtil_CW.GetStringFormat("未发现文件。" & vbCrLf & "（{0}）", strExcelFile))
        End If

        m_objDbConnection = New OleDbConnection
        ' IMEX=1 puts the provider in import mode, where columns with mixed cell types are read as
        ' text; passing False omits it.
        If blnImport = True Then
            strTemp = "IMEX=1;"
        End If
        ' HDR=YES makes the first sheet row supply the column names. For example, with blnImport
        ' True the extended properties become "Excel 8.0;HDR=YES;IMEX=1;".
        m_objDbConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strExcelFile & ";Extended Properties=""Excel 8.0;HDR=YES;" & strTemp & """"
        Try
            m_objDbConnection.Open()
        Catch ex As Exception
            ' The full exception text goes only to the log; the caller gets
            ' ExcelNotAvailableException carrying the path, with no inner exception.
            clsLog_CW.WriteLog("clsDB_Excel_CW.DBConnect", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            ' Disconnecting before the throw disposes the half-built connection and clears the
            ' field, so State returns "" afterwards.
            DBDisConnect() : Throw New clsPatStory_Exception_CW.ExcelNotAvailableException(clsUtil_CW.GetStringFormat("文件格式不正确。" & vbCrLf & "（{0}）", strExcelFile))
        End Try

        DBConnect = m_objDbConnection
    End Function

    Public Sub DBDisConnect()
        Try
            ' The transaction is disposed before the connection closes, and errors from that
            ' dispose are swallowed so that the close still runs.
            If Not IsNothing(m_objDbTransaction) = True Then
                Try
                    m_objDbTransaction.Dispose()
                Catch ex As Exception
                End Try
                m_objDbTransaction = Nothing
            End If

            If Not IsNothing(m_objDbConnection) = True Then
                m_objDbConnection.Close()
                m_objDbConnection.Dispose()
                m_objDbConnection = Nothing
            End If
        Catch ex As Exception
            ' Any failure while closing still clears both fields so a later DBConnect starts
            ' fresh; the exception is not rethrown.
            m_objDbConnection = Nothing
            m_objDbTransaction = Nothing
        End Try
    End Sub

    ''---------------------------------------------------------------------------
    ''    Transaction Control
    ''---------------------------------------------------------------------------
    Public Function BeginTransaction() As IDbTransaction
        ' Requires the open connection from DBConnect; the returned object is also kept so later
        ' commands join it.
        m_objDbTransaction = m_objDbConnection.BeginTransaction()
        BeginTransaction = m_objDbTransaction
    End Function

    Public Sub Commit()
        Try
            ' The commit sits in Try so that Finally always disposes and clears the transaction,
            ' even when the commit throws; that exception still reaches the caller.
            m_objDbTransaction.Commit()
        Finally
            If Not m_objDbTransaction Is Nothing Then
                Try
                    m_objDbTransaction.Dispose()
                Catch ex As Exception
                End Try
                m_objDbTransaction = Nothing
            End If
        End Try
    End Sub

    Public Sub Rollback()
        Try
            ' With no transaction held, Rollback does nothing.
            If Not m_objDbTransaction Is Nothing Then
                m_objDbTransaction.Rollback()
            End If
        Finally
            If Not m_objDbTransaction Is Nothing Then
                Try
                    m_objDbTransaction.Dispose()
                Catch ex As Exception
                End Try
                m_objDbTransaction = Nothing
            End If
        End Try
    End Sub

    ''---------------------------------------------------------------------------
    ''   Exec SQL (without return)
    ''     -> Ret : Excuted Record Num
    ''---------------------------------------------------------------------------
    Public Function ExecuteNonQuery(ByVal strSQL As String) As Integer
        Try
            ' The cast requires the connection made by DBConnect; the command runs on the
            ' connection that is already open.
            Dim objOleDbCommand As New OleDb.OleDbCommand(strSQL, CType(m_objDbConnection, OleDb.OleDbConnection))
            If Not IsNothing(m_objDbTransaction) = True Then
                objOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If

            ' Returns the number of affected rows; on failure only the SQL text is logged before
            ' the rethrow.
            ExecuteNonQuery = objOleDbCommand.ExecuteNonQuery()
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_Excel_CW.ExecuteNonQuery", clsLog_CW.ERR_LEVEL.ERR, strSQL)
            Throw ex
        End Try
    End Function

    ''---------------------------------------------------------------------------
    ''   Get Record Set 
    '' 　　(Memo) Use only when get a few record.
    ''---------------------------------------------------------------------------
    Public Function GetDataSet(ByVal strSQL As String) As DataSet
        Try
            Dim objDataSet As New DataSet
            Dim objOleDbCommand As New OleDb.OleDbCommand(strSQL, CType(m_objDbConnection, OleDb.OleDbConnection))
            If Not IsNothing(m_objDbTransaction) = True Then
                objOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If

            Dim objDataAdapter As New OleDb.OleDbDataAdapter(objOleDbCommand)
            ' Fill adds one table to the DataSet for each result set, and leaves the already open
            ' connection open.
            objDataAdapter.Fill(objDataSet)

            Return objDataSet
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_Excel_CW.GetDataSet", clsLog_CW.ERR_LEVEL.ERR, strSQL)
            Throw ex
        End Try
    End Function

    Public Function GetDataTable(ByVal strSQL As String) As DataTable
        Try
            Dim objDatatable As New DataTable
            Dim objOleDbCommand As New OleDb.OleDbCommand(strSQL, CType(m_objDbConnection, OleDb.OleDbConnection))
            If Not IsNothing(m_objDbTransaction) = True Then
                objOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If

            Dim objDataAdapter As New OleDb.OleDbDataAdapter(objOleDbCommand)
            ' Fill loads the rows of the first result set into this single table.
            objDataAdapter.Fill(objDatatable)

            Return objDatatable
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_Excel_CW.GetDataTable", clsLog_CW.ERR_LEVEL.ERR, strSQL)
            Throw ex
        End Try
    End Function

    ''---------------------------------------------------------------------------
    ''    Get Data Reader
    ''  (Memo) When caller functioin finished, Reader is alve!
    ''          So, MUST close this reader when used
    ''---------------------------------------------------------------------------
    Public Function GetDataReader(ByVal strSQL As String) As OleDbDataReader
        Try
            Dim objTempOleDbCommand As OleDbCommand
            Dim objOleDbDataReader As OleDbDataReader

            ' The command is created from the shared connection. The reader is returned still
            ' open, and while it stays open the connection cannot run other commands, so the
            ' caller must close it.
            objTempOleDbCommand = CType(m_objDbConnection.CreateCommand(), OleDbCommand)
            objTempOleDbCommand.CommandText = strSQL
            If Not IsNothing(m_objDbTransaction) = True Then
                objTempOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If
            objOleDbDataReader = objTempOleDbCommand.ExecuteReader()
            Return objOleDbDataReader
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_Excel_CW.GetDataReader", clsLog_CW.ERR_LEVEL.ERR, strSQL)
            Throw ex
        End Try
    End Function

    ''---------------------------------------------------------------------------
    ''    Get Database Schema
    ''---------------------------------------------------------------------------
    Public Function GetDbSchema(gidSchema As Guid) As DataTable
        GetDbSchema = New DataTable
        Dim objOleDbConnection = New OleDbConnection()
        objOleDbConnection = CType(m_objDbConnection, OleDb.OleDbConnection)
        ' Queries the provider's schema rowset for the given Guid with no restrictions. For
        ' example, OleDbSchemaGuid.Tables yields one row per worksheet or named range.
        GetDbSchema = objOleDbConnection.GetOleDbSchemaTable(gidSchema, Nothing)
    End Function

End Class
