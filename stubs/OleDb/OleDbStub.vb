' 代替部品（スタンドイン）: Jet / OLE DB（System.Data.OleDb）
'   Mono の System.Data.OleDb は実装されていないため、本プログラムが呼ぶメンバーだけを
'   同じ名前空間のソースとして組み込み、処理を SQLite（Microsoft.Data.Sqlite）へ渡す。
'   ・データベース（*.dbf / PatStory.tmp）は SQLite のファイル。パスワードは使わない。
'   ・Excel（Extended Properties="Excel 8.0;..."）は ExcelDataReader で読み、
'     シートごとに「シート名$」のテーブルをメモリ上の SQLite に作る（全列 TEXT、HDR=YES で先頭行が列名）。
'   ・Jet の SQL のうち、本コードが送るものだけを SQLite 用に置き換える（JetSql）。
'     外部データベース指定 [file;pwd=...].table（1.7 より古い Jet ファイルの変換）は扱わない。
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Supplies the System.Data.OleDb members the program calls and runs them all on SQLite.
    ''' OleDbConnection.Open opens the Data Source file as a SQLite database or, when Extended
    ''' Properties mention Excel, loads each worksheet into an in-memory SQLite table named after
    ''' the sheet plus $. OleDbCommand rewrites its text through JetSql.ToSqlite, runs it on the
    ''' connection's SqliteConnection and wraps results in OleDbDataReader, which narrows 64-bit
    ''' integers to Int32 where they fit. OleDbDataAdapter.Fill buffers every row from that reader
    ''' before building columns. BeginTransaction records a pending transaction on the connection
    ''' that commands pick up. SqliteException from opening a database file or executing a command
    ''' is rethrown as OleDbException.
    ''' </summary>
    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Private Shared m_blnInit As Boolean = False
        Private m_strConnectionString As String = ""
        Private m_con As SqliteConnection
        Private m_lstSheet As New List(Of String)
        Friend m_trnPending As OleDbTransaction

        Public Sub New()
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return m_strConnectionString
            End Get
            Set(value As String)
                m_strConnectionString = value
            End Set
        End Property

        Friend ReadOnly Property SqliteCon As SqliteConnection
            Get
                Return m_con
            End Get
        End Property

        ' 接続文字列の項目（Data Source、Extended Properties）
        Private Function GetPara(strKey As String) As String
            Dim m = Regex.Match(m_strConnectionString, "(?:^|;)\s*" & Regex.Escape(strKey) & "\s*=\s*(""[^""]*""|[^;]*)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return ""
            Return m.Groups(1).Value.Trim(""""c).Trim()
        End Function

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return GetPara("Data Source")
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return If(m_con Is Nothing, "", m_con.ServerVersion)
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(m_con Is Nothing, ConnectionState.Closed, m_con.State)
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Friend Shared Sub InitProvider()
            If Not m_blnInit Then
                ' Debian の libsqlite3 を使う（Mono では dllmap で libsqlite3.so.0 を指す）
                SQLitePCL.raw.SetProvider(New SQLitePCL.SQLite3Provider_sqlite3())
                m_blnInit = True
            End If
        End Sub

        ' SQLite は MONO_IOMAP の外で開くため、Windows 以外ではパスの \ を / にして渡す
        Friend Shared Function NativePath(strFile As String) As String
            Return If(Path.DirectorySeparatorChar = "\"c, strFile, strFile.Replace("\"c, "/"c))
        End Function

        Public Overrides Sub Open()
            InitProvider()
            Dim strFile As String = DataSource
            If Not File.Exists(strFile) Then
                Throw New OleDbException("Could not find file '" & strFile & "'.")
            End If

            ' Unlike Jet, which guesses column types from the sheet's rows and can write to the
            ' workbook, sheets become TEXT columns in memory, so changes never reach the file.
            If GetPara("Extended Properties").IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                m_con = New SqliteConnection("Data Source=:memory:")
                m_con.Open()
                LoadExcel(strFile, GetPara("Extended Properties").IndexOf("HDR=NO", StringComparison.OrdinalIgnoreCase) < 0)
            Else
                ' Only Data Source and Extended Properties are read, so a database password in the
                ' connection string is never checked as Jet would.
                m_con = New SqliteConnection(New SqliteConnectionStringBuilder() With {.DataSource = NativePath(strFile), .Mode = SqliteOpenMode.ReadWrite, .Pooling = False}.ToString())
                Try
                    m_con.Open()
                    ' Jet は開いた時点で形式の誤りを返すため、ここで確かめる
                    Using cmd = m_con.CreateCommand()
                        cmd.CommandText = "PRAGMA schema_version"
                        cmd.ExecuteScalar()
                    End Using
                Catch ex As SqliteException
                    m_con.Dispose()
                    m_con = Nothing
                    Throw New OleDbException("Unrecognized database format '" & strFile & "'.", ex)
                End Try
            End If
        End Sub

        ' ブックの各シートを「シート名$」テーブルとして読み込む
        Private Sub LoadExcel(strFile As String, blnHeader As Boolean)
            Using stm As New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim rdr As ExcelDataReader.IExcelDataReader
                Try
                    rdr = ExcelDataReader.ExcelReaderFactory.CreateReader(stm)
                Catch ex As Exception
                    Throw New OleDbException("External table is not in the expected format.", ex)
                End Try
                Using rdr
                    Do
                        Dim strTable As String = rdr.Name & "$"
                        Dim lstCol As New List(Of String)
                        Dim lstRows As New List(Of Object())
                        Dim blnFirst As Boolean = True
                        While rdr.Read()
                            Dim objVals(rdr.FieldCount - 1) As Object
                            For i = 0 To rdr.FieldCount - 1
                                objVals(i) = rdr.GetValue(i)
                            Next
                            If blnFirst AndAlso blnHeader Then
                                For i = 0 To objVals.Length - 1
                                    Dim strName As String = If(objVals(i) Is Nothing, "", objVals(i).ToString().Trim())
                                    If strName = "" OrElse lstCol.Contains(strName, StringComparer.OrdinalIgnoreCase) Then strName = "F" & (i + 1)
                                    lstCol.Add(strName)
                                Next
                            Else
                                lstRows.Add(objVals)
                            End If
                            blnFirst = False
                        End While
                        Dim intCols As Integer = Math.Max(lstCol.Count, If(lstRows.Count = 0, 0, lstRows.Max(Function(r) r.Length)))
                        For i = lstCol.Count To intCols - 1
                            lstCol.Add("F" & (i + 1))
                        Next
                        If intCols = 0 Then lstCol.Add("F1")
                        Using cmd = m_con.CreateCommand()
                            cmd.CommandText = "CREATE TABLE " & QuoteName(strTable) & " (" & String.Join(",", lstCol.Select(Function(c) QuoteName(c) & " TEXT")) & ")"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "INSERT INTO " & QuoteName(strTable) & " VALUES (" & String.Join(",", lstCol.Select(Function(c, i) "@p" & i)) & ")"
                            For Each objRow In lstRows
                                cmd.Parameters.Clear()
                                For i = 0 To lstCol.Count - 1
                                    Dim objVal As Object = If(i < objRow.Length, objRow(i), Nothing)
                                    cmd.Parameters.AddWithValue("@p" & i, If(objVal Is Nothing, CObj(DBNull.Value), Convert.ToString(objVal, Globalization.CultureInfo.InvariantCulture)))
                                Next
                                cmd.ExecuteNonQuery()
                            Next
                        End Using
                        m_lstSheet.Add(strTable)
                    Loop While rdr.NextResult()
                End Using
            End Using
        End Sub

        Private Shared Function QuoteName(strName As String) As String
            Return """" & strName.Replace("""", """""") & """"
        End Function

        Public Overrides Sub Close()
            If m_con IsNot Nothing Then
                m_con.Dispose()
                m_con = Nothing
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return CType(BeginDbTransaction(IsolationLevel.Unspecified), OleDbTransaction)
        End Function

        ''' <summary>
        ''' The isolationLevel argument is ignored and the SQLite transaction starts at its default
        ''' level.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            m_trnPending = New OleDbTransaction(Me, m_con.BeginTransaction())
            Return m_trnPending
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ' スキーマ（Tables のみ）：Excel はシート、データベースはテーブルの一覧
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' Only the Tables schema is served and restrictions are ignored; every row says TABLE,
            ' whereas Jet also lists views and system tables, and catalog, GUID and date columns
            ' stay empty.
            If schema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException(schema.ToString())
            Dim dt As New DataTable("Tables")
            For Each strCol In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                dt.Columns.Add(strCol, GetType(String))
            Next
            dt.Columns.Add("TABLE_GUID", GetType(Guid))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            dt.Columns.Add("TABLE_PROPID", GetType(Long))
            dt.Columns.Add("DATE_CREATED", GetType(Date))
            dt.Columns.Add("DATE_MODIFIED", GetType(Date))
            Dim lstName As New List(Of String)(m_lstSheet)
            If lstName.Count = 0 Then
                Using cmd = m_con.CreateCommand()
                    cmd.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite[_]%' ESCAPE '\' ORDER BY name"
                    Using rdr = cmd.ExecuteReader()
                        While rdr.Read()
                            lstName.Add(rdr.GetString(0))
                        End While
                    End Using
                End Using
            End If
            For Each strName In lstName.OrderBy(Function(s) s, StringComparer.Ordinal)
                Dim dr = dt.NewRow()
                dr("TABLE_NAME") = strName
                dr("TABLE_TYPE") = "TABLE"
                dt.Rows.Add(dr)
            Next
            Return dt
        End Function

    End Class

    Public Class OleDbTransaction
        Inherits DbTransaction

        Private m_con As OleDbConnection
        Friend m_trn As SqliteTransaction

        Friend Sub New(con As OleDbConnection, trn As SqliteTransaction)
            m_con = con
            m_trn = trn
        End Sub

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return m_trn.IsolationLevel
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_con
            End Get
        End Property

        Public Overrides Sub Commit()
            m_trn.Commit()
            Release()
        End Sub

        Public Overrides Sub Rollback()
            m_trn.Rollback()
            Release()
        End Sub

        Private Sub Release()
            If m_con IsNot Nothing AndAlso m_con.m_trnPending Is Me Then m_con.m_trnPending = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                m_trn.Dispose()
                Release()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private m_con As OleDbConnection
        Private m_trn As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            m_con = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        ''' <summary>
        ''' CommandType is stored but never read, so TableDirect and StoredProcedure text runs as
        ''' plain SQL; CommandTimeout is never applied either.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Shadows Property Connection As OleDbConnection
            Get
                Return m_con
            End Get
            Set(value As OleDbConnection)
                m_con = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_con
            End Get
            Set(value As DbConnection)
                m_con = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return m_trn
            End Get
            Set(value As OleDbTransaction)
                m_trn = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return m_trn
            End Get
            Set(value As DbTransaction)
                m_trn = CType(value, OleDbTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                ' Unlike OleDbCommand, there is no parameter collection, so Parameters throws
                ' NotSupportedException.
                Throw New NotSupportedException()
            End Get
        End Property

        ''' <summary>
        ''' Cancel and Prepare do nothing here, whereas OleDb asks the provider to cancel or
        ''' prepare.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Throw New NotSupportedException()
        End Function

        ' SQLite のコマンドを作る。Jet は接続中のトランザクションを暗黙に使うので、未指定ならそれを付ける
        Private Function MakeCommand() As SqliteCommand
            Dim cmd = m_con.SqliteCon.CreateCommand()
            cmd.CommandText = JetSql.ToSqlite(CommandText)
            ' OleDb throws InvalidOperationException when a command without Transaction runs
            ' during a pending local transaction; here that transaction is attached silently.
            Dim trn = If(m_trn, m_con.m_trnPending)
            If trn IsNot Nothing AndAlso trn.m_trn.Connection IsNot Nothing Then cmd.Transaction = trn.m_trn
            Return cmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd = MakeCommand()
                Try
                    Return cmd.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using rdr = ExecuteReader()
                Return If(rdr.Read(), rdr.GetValue(0), Nothing)
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return CType(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Dim cmd = MakeCommand()
            Try
                Return New OleDbDataReader(cmd, cmd.ExecuteReader(behavior))
            Catch ex As SqliteException
                cmd.Dispose()
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' SQLite の結果を Jet の型で返す（整数は Jet の長整数 = Int32）
    ''' </summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private m_cmd As SqliteCommand
        Private m_rdr As SqliteDataReader

        Friend Sub New(cmd As SqliteCommand, rdr As SqliteDataReader)
            m_cmd = cmd
            m_rdr = rdr
        End Sub

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Dim typ = m_rdr.GetFieldType(ordinal)
            Return If(typ Is GetType(Long), GetType(Integer), typ)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim obj = m_rdr.GetValue(ordinal)
            If TypeOf obj Is Long AndAlso CLng(obj) >= Integer.MinValue AndAlso CLng(obj) <= Integer.MaxValue Then Return CInt(obj)
            Return obj
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n = Math.Min(values.Length, FieldCount)
            For i = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return m_rdr.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return m_rdr.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return m_rdr.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return m_rdr.RecordsAffected
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Return m_rdr.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return m_rdr.NextResult()
        End Function
        Public Overrides Sub Close()
            m_rdr.Close()
            m_cmd.Dispose()
        End Sub
        Public Overrides Function GetName(ordinal As Integer) As String
            Return m_rdr.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return m_rdr.GetOrdinal(name)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return m_rdr.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return m_rdr.IsDBNull(ordinal)
        End Function
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return m_rdr.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return m_rdr.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return m_rdr.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return m_rdr.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return m_rdr.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return m_rdr.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return m_rdr.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return m_rdr.GetDouble(ordinal)
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return m_rdr.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return m_rdr.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return m_rdr.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return m_rdr.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return m_rdr.GetInt64(ordinal)
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return m_rdr.GetString(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

    End Class

    ''' <summary>
    ''' Fill は Jet と同じく、結果の列名と型で表を作り、全行を入れる（主キー等は付けない）
    ''' </summary>
    Public Class OleDbDataAdapter

        ''' <summary>
        ''' Unlike OleDbDataAdapter, this class does not derive from DbDataAdapter, so
        ''' TableMappings, MissingSchemaAction and Update are absent.
        ''' </summary>
        Private m_cmd As OleDbCommand

        Public Sub New(selectCommand As OleDbCommand)
            m_cmd = selectCommand
        End Sub

        Public Function Fill(dataSet As DataSet) As Integer
            Dim dt As DataTable = If(dataSet.Tables.Contains("Table"), dataSet.Tables("Table"), dataSet.Tables.Add("Table"))
            Return Fill(dt)
        End Function

        Public Function Fill(dataTable As DataTable) As Integer
            Dim lstRows As New List(Of Object())
            Using rdr = m_cmd.ExecuteReader()
                While rdr.Read()
                    Dim objVals(rdr.FieldCount - 1) As Object
                    rdr.GetValues(objVals)
                    lstRows.Add(objVals)
                End While
                ' 列の型は最初の NULL でない値の型（無ければ宣言の型）
                Dim intIdx(rdr.FieldCount - 1) As Integer
                For i = 0 To rdr.FieldCount - 1
                    Dim strName As String = rdr.GetName(i)
                    If Not dataTable.Columns.Contains(strName) OrElse intIdx.Take(i).Contains(dataTable.Columns.IndexOf(strName)) Then
                        Dim strNew As String = strName
                        Dim n As Integer = 1
                        While dataTable.Columns.Contains(strNew)
                            strNew = strName & n
                            n += 1
                        End While
                        Dim objFirst = lstRows.Select(Function(r) r(i)).FirstOrDefault(Function(v) Not TypeOf v Is DBNull)
                        Dim typ As Type = If(objFirst IsNot Nothing, objFirst.GetType(), rdr.GetFieldType(i))
                        If typ Is GetType(Long) Then typ = GetType(Integer)
                        If typ Is GetType(Byte()) AndAlso objFirst Is Nothing Then typ = If(rdr.GetDataTypeName(i).ToUpper().Contains("CHAR") OrElse rdr.GetDataTypeName(i).ToUpper().Contains("TEXT"), GetType(String), GetType(Integer))
                        dataTable.Columns.Add(strNew, typ)
                        strName = strNew
                    End If
                    intIdx(i) = dataTable.Columns.IndexOf(strName)
                Next
                dataTable.BeginLoadData()
                For Each objVals In lstRows
                    Dim dr = dataTable.NewRow()
                    For i = 0 To objVals.Length - 1
                        dr(intIdx(i)) = objVals(i)
                    Next
                    dataTable.Rows.Add(dr)
                Next
                dataTable.EndLoadData()
                dataTable.AcceptChanges()
            End Using
            Return lstRows.Count
        End Function

    End Class

    Public Class OleDbException
        Inherits DbException

        ''' <summary>
        ''' The library's OleDbException has no public constructor and carries an Errors collection;
        ''' this one holds only a message and inner exception.
        ''' </summary>
        Public Sub New(message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub

    End Class

    ''' <summary>
    ''' 本コードが送る Jet SQL を SQLite の SQL へ置き換える
    ''' </summary>
    Friend Module JetSql

        ' 文字列リテラル・[名前]・その他に分ける
        Private ReadOnly m_rgxToken As New Regex("'(?:[^']|'')*'|""(?:[^""]|"""")*""|\[[^\]]*\]|[^'""\[]+|.", RegexOptions.Compiled)

        ''' <summary>
        ''' Only double-quoted strings, LIKE patterns, WITH COMPRESSION, Counter(1,1) keys and
        ''' CREATE INDEX names are rewritten; other Jet syntax reaches SQLite unchanged.
        ''' </summary>
        Public Function ToSqlite(strSQL As String) As String
            Dim sb As New StringBuilder
            Dim blnLike As Boolean = False
            For Each m As Match In m_rgxToken.Matches(strSQL)
                Dim strTok As String = m.Value
                If strTok.StartsWith("""") Then
                    ' Jet の "…" は文字列
                    strTok = "'" & strTok.Substring(1, strTok.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
                End If
                If strTok.StartsWith("'") Then
                    If blnLike Then
                        ' Jet の [%] [_] [[] []] を ESCAPE '\' 形式に
                        Dim strPtn As String = strTok.Substring(1, strTok.Length - 2).Replace("\", "\\")
                        ' For example LIKE 'a[%]b[x]' becomes LIKE 'a\%bx' ESCAPE '\'.
                        strPtn = Regex.Replace(strPtn, "\[(.)\]", Function(c) If(c.Groups(1).Value = "%" OrElse c.Groups(1).Value = "_", "\" & c.Groups(1).Value, c.Groups(1).Value))
                        strTok = "'" & strPtn & "' ESCAPE '\'"
                    End If
                    blnLike = False
                ElseIf Not strTok.StartsWith("[") Then
                    blnLike = Regex.IsMatch(strTok, "\bLIKE\s*$", RegexOptions.IgnoreCase)
                Else
                    blnLike = False
                End If
                sb.Append(strTok)
            Next
            Dim strRet As String = sb.ToString()

            ' DDL（1.10 への更新）: WITH COMPRESSION、Counter 主キー、表ごとの索引名
            strRet = Regex.Replace(strRet, "\s+WITH\s+COMPRESSION", "", RegexOptions.IgnoreCase)
            If Regex.IsMatch(strRet, "\bCounter\s*\(\s*1\s*,\s*1\s*\)", RegexOptions.IgnoreCase) Then
                strRet = Regex.Replace(strRet, "\s*,\s*CONSTRAINT\s+PrimaryKey\s+PRIMARY\s+KEY\s*\(\s*\w+\s*\)", "", RegexOptions.IgnoreCase)
                strRet = Regex.Replace(strRet, "\bCounter\s*\(\s*1\s*,\s*1\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
            End If
            ' For example CREATE INDEX Idx ON Pat becomes CREATE INDEX Pat_Idx ON Pat, since
            ' SQLite index names share one namespace across the database.
            strRet = Regex.Replace(strRet, "^(\s*CREATE\s+(?:UNIQUE\s+)?INDEX\s+)(\w+)(\s+ON\s+)(\w+)", "$1$4_$2$3$4", RegexOptions.IgnoreCase)
            Return strRet
        End Function

    End Module

End Namespace
