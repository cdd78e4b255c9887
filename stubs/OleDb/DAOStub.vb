' 代替部品（スタンドイン）: DAO（Microsoft DAO の DBEngine.CompactDatabase）
'   データベースは SQLite のファイルなので、VACUUM INTO で圧縮した複写を作る。
Imports Microsoft.Data.Sqlite

Namespace Global.DAO

    ''' <summary>
    ''' Compacts a SQLite database by VACUUM INTO a new file; unlike DAO, locale, options and
    ''' password are ignored.
    ''' </summary>
    Public Class DBEngine

        ''' <summary>
        ''' strSrc を圧縮して strDst へ書く（strDst は存在してはならない）。ロケール・オプション・パスワードは使わない
        ''' </summary>
        Public Sub CompactDatabase(strSrc As String, strDst As String, Optional objLocale As Object = Nothing,
                                   Optional objOptions As Object = Nothing, Optional objPwd As Object = Nothing)
            Global.System.Data.OleDb.OleDbConnection.InitProvider()
            If IO.File.Exists(strDst) Then Throw New IO.IOException("Database already exists: " & strDst)
            Using con As New SqliteConnection(New SqliteConnectionStringBuilder() With {.DataSource = Global.System.Data.OleDb.OleDbConnection.NativePath(strSrc), .Mode = SqliteOpenMode.ReadWrite, .Pooling = False}.ToString())
                con.Open()
                Using cmd = con.CreateCommand()
                    cmd.CommandText = "VACUUM INTO @dst"
                    cmd.Parameters.AddWithValue("@dst", Global.System.Data.OleDb.OleDbConnection.NativePath(strDst))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
