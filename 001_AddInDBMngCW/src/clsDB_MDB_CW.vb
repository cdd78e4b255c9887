' Opens a password-protected Jet database file through OleDb and coordinates use with other users
' through a sidecar lock file, whose path is the database path plus ".loc". DBConnect calls
' LockMDB before opening. LockMDB waits while another user's lock exists, takes over a stale one,
' and writes the current user/machine name unless the connection is read-only. DBDisConnect closes
' the connection and always ends with UnLockMDB. ExecuteNonQuery rewrites the lock file after each
' successful statement, refreshing its write time so that other instances do not judge it stale.
' Query failures are logged with the SQL text and rethrown.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Data.OleDb

Public Class clsDB_MDB_CW

    ''---------------------------------------------------------------------------
    ''    Common Constant
    ''---------------------------------------------------------------------------
    Private Const LOCK_FILE_EXT As String = ".loc"

    ''---------------------------------------------------------------------------
    ''    Common Var
    ''---------------------------------------------------------------------------
    Private m_objDbConnection As IDbConnection  ''    DB Connection
    ''' <summary>
    ''' Only one transaction is tracked at a time. While it is set, commands from
    ''' ExecuteNonQuery, GetDataSet, GetDataTable and GetDataReader run inside it.
    ''' </summary>
    Private m_objDbTransaction As IDbTransaction    ''    Transaction Control

    ''' <summary>
    ''' Set only after Open succeeds and cleared by DBDisConnect; ExecuteNonQuery refreshes the lock
    ''' for this path.
    ''' </summary>
    Private m_strMDBFile As String = ""       ''    Connected DB Path
    ''' <summary>
    ''' Recomputed on each LockMDB call; for example "D:\data\a.mdb" gives "D:\data\a.mdb.loc".
    ''' UnLockMDB deletes this path.
    ''' </summary>
    Private m_strLockFile As String = ""        ''    Lock File path
    ''' <summary>
    ''' True once LockMDB returns normally, including the read-only case and the case where the file
    ''' already names this user/machine; UnLockMDB deletes the file only while it is True.
    ''' </summary>
    Private m_blnLock As Boolean = False
    ''' <summary>
    ''' Taken from DBConnect. Read-only instances still wait on another user's lock, but they never
    ''' write or delete the lock file.
    ''' </summary>
    Private m_blnReadOnly As Boolean = False

    ''---------------------------------------------------------------------------
    ''    Property for Tuning-Tips
    ''---------------------------------------------------------------------------
    Public ReadOnly Property ConnectionTimeout() As Integer
        Get
            If Not IsNothing(m_objDbConnection) = True Then
                ConnectionTimeout = m_objDbConnection.ConnectionTimeout
            Else
                ConnectionTimeout = 0
            End If
        End Get
    End Property

    Public ReadOnly Property State() As String
        Get
            State = ""
            If Not IsNothing(m_objDbConnection) = True Then
                State = m_objDbConnection.State.ToString
            End If
        End Get
    End Property

    Public ReadOnly Property MDBFile() As String
        Get
            ' Empty until DBConnect succeeds, and empty again after DBDisConnect.
            Return m_strMDBFile
        End Get
    End Property

    ''---------------------------------------------------------------------------
    ''    DB Connect/DisConnect
    ''---------------------------------------------------------------------------
    Public Function DBConnect(ByVal strMDBFile As String, ByVal strPWD As String, Optional ByVal blnReadOnly As Boolean = True) As IDbConnection
        ' A missing file throws before the read-only flag or the lock state changes.
        If File.Exists(strMDBFile) = False Then
            Throw New clsPatStory_Exception_CW.MDBNotFoundException(clsUtil_CW.GetStringFormat("未发现文件。" & vbCrLf & "（{0}）", strMDBFile))
        End If

        m_blnReadOnly = blnReadOnly
        ' The lock is taken before Open. If LockMDB throws MDBLockedException, no connection is
        ' created and that exception propagates.
        LockMDB(strMDBFile)

        m_objDbConnection = New OleDb.OleDbConnection
        m_objDbConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strMDBFile & ";Persist Security Info=True;Jet OLEDB:Database Password=" & strPWD & ";"

        Try
            m_objDbConnection.Open()
            ' The path is recorded only when Open succeeds.
            m_strMDBFile = strMDBFile
        Catch ex As Exception
            ' DBDisConnect deletes the lock file just written (in writable mode), and then the
            ' original exception is rethrown without logging.
            DBDisConnect() : Throw ex
        End Try

        DBConnect = m_objDbConnection
    End Function

    Public Sub DBDisConnect()
        Try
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
            m_objDbConnection = Nothing
            m_objDbTransaction = Nothing
        Finally
            m_strMDBFile = ""
            UnLockMDB()
        End Try
    End Sub

    ''---------------------------------------------------------------------------
    ''    Transaction Control
    ''---------------------------------------------------------------------------
    Public Function BeginTransaction() As IDbTransaction
        ' Requires the open connection from DBConnect; commands issued afterwards run inside this
        ' transaction.
        m_objDbTransaction = m_objDbConnection.BeginTransaction()
        BeginTransaction = m_objDbTransaction
    End Function

    Public Sub Commit()
        Try
            ' Finally disposes and clears the transaction even when the commit fails; that
            ' exception still propagates.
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
            Dim objOleDbCommand As New OleDb.OleDbCommand(strSQL, CType(m_objDbConnection, OleDb.OleDbConnection))
            If Not IsNothing(m_objDbTransaction) = True Then
                objOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If

            ExecuteNonQuery = objOleDbCommand.ExecuteNonQuery()

            ' Reached only if the statement succeeded. blnIgnoreLocked=True skips the wait loop,
            ' so the lock file is simply overwritten, which renews its last-write time. A
            ' read-only instance only sets the flag here.
            LockMDB(m_strMDBFile, True)
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_MDB_CW.ExecuteNonQuery", clsLog_CW.ERR_LEVEL.ERR, strSQL)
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
            objDataAdapter.Fill(objDataSet)

            Return objDataSet
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_MDB_CW.GetDataSet", clsLog_CW.ERR_LEVEL.ERR, strSQL)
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
            objDataAdapter.Fill(objDatatable)

            Return objDatatable
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_MDB_CW.GetDataTable", clsLog_CW.ERR_LEVEL.ERR, strSQL)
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

            objTempOleDbCommand = CType(m_objDbConnection.CreateCommand(), OleDbCommand)
            objTempOleDbCommand.CommandText = strSQL
            If Not IsNothing(m_objDbTransaction) = True Then
                objTempOleDbCommand.Transaction = CType(m_objDbTransaction, OleDb.OleDbTransaction)
            End If
            ' The reader is returned open, and the caller must close it before the connection can
            ' run another command.
            objOleDbDataReader = objTempOleDbCommand.ExecuteReader()
            Return objOleDbDataReader
        Catch ex As Exception
            clsLog_CW.WriteLog("clsDB_MDB_CW.GetDataReader", clsLog_CW.ERR_LEVEL.ERR, strSQL)
            Throw ex
        End Try
    End Function

    Public Sub LockMDB(ByVal strMDBFile As String, Optional ByVal blnIgnoreLocked As Boolean = False)
        Dim intRetry As Integer = 0
        Dim strTemp As String
        ' This value is both what a held lock is compared against and what gets written into a new
        ' one.
        Dim strUserMachine As String = clsUtil_CW.GetUserMachineName()
        m_strLockFile = strMDBFile & LOCK_FILE_EXT

        ' The loop runs only when waiting is wanted and a lock file exists. It ends early if the
        ' file disappears between retries.
        Do While blnIgnoreLocked = False AndAlso File.Exists(m_strLockFile) = True
            Using objStreamReader As New StreamReader(m_strLockFile, Encoding.GetEncoding("UTF-8"))
                strTemp = objStreamReader.ReadToEnd()
            End Using

            ' A lock already naming this user/machine is reused without rewriting it, and LockMDB
            ' returns at once.
            If strTemp = strUserMachine Then
                m_blnLock = True
                Exit Sub
            Else
                Dim dateLastWrite As Date = File.GetLastWriteTime(m_strLockFile)
                ' DateDiff counts minute boundaries crossed. For example, a write at 10:00:50 and
                ' a check at 10:04:10 give 4, which is greater than 3, so the lock is treated as
                ' abandoned and will be overwritten.
                If DateDiff(DateInterval.Minute, dateLastWrite, Now) > 3 Then
                    Exit Do
                End If

                ' intRetry goes from 0 to 6 through six one-second sleeps, and the seventh check
                ' throws, so a live lock held by someone else fails after about six seconds.
                If intRetry > 5 Then
                    Throw New clsPatStory_Exception_CW.MDBLockedException("数据库正在使用中。")
                Else
                    intRetry = intRetry + 1
                    Thread.Sleep(1000)
                End If
            End If
        Loop

        ' Read-only connections never create the lock file, even after a stale one has been passed
        ' over.
        If m_blnReadOnly = True Then
            m_blnLock = True
            Exit Sub
        End If

        Using objStreamWriter As New StreamWriter(m_strLockFile, False, Encoding.GetEncoding("UTF-8"))
            objStreamWriter.Write(clsUtil_CW.GetUserMachineName())
        End Using

        m_blnLock = True
    End Sub

    Public Sub UnLockMDB()
        ' A read-only instance never deletes the lock file, even one that names this user/machine.
        If m_blnReadOnly = True Then
            m_blnLock = False
            Exit Sub
        End If

        ' The file is deleted only if this instance marked the lock as held, so repeated calls do
        ' nothing after the first.
        If m_blnLock = True Then
            clsUtil_CW.DeleteFile(m_strLockFile, False)
            m_blnLock = False
        End If
    End Sub

End Class
