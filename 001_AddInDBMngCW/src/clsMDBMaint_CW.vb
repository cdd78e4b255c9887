' Compacts an Access database in place through DAO. The engine writes a compacted copy into a
' temporary folder, that copy is copied over the original, and the COM engine is released whether
' or not this succeeds.
Imports System.IO
Imports DAO

Public Class clsMDBMaint_CW
    Public Shared Sub CompactDatabase(ByVal strMDB As String, ByVal strPWD As String)
        Dim dbeng As DAO.DBEngine = Nothing
        Try
            Using tmpFolder As New clsUtil_CW.TempFolder
                Dim strTmpMDB As String = Path.Combine(tmpFolder.GetTempFolder, "db.bak")
                ' DAO's CompactDatabase fails when its destination already exists, so any leftover
                ' copy is removed first.
                If File.Exists(strTmpMDB) Then
                    Call clsUtil_CW.DeleteFile(strTmpMDB, True)
                End If

                dbeng = New DAO.DBEngine
                If strPWD = "" Then
                    dbeng.CompactDatabase(strMDB, strTmpMDB)
                Else
                    ' The password goes in the connect-string argument so that the source database
                    ' can be opened.
                    dbeng.CompactDatabase(strMDB, strTmpMDB,,, ";pwd=" & strPWD)
                End If

                ' The original is overwritten only after compaction succeeded, and the temporary
                ' folder is disposed when the Using block ends.
                File.Copy(strTmpMDB, strMDB, True)
            End Using
        Finally
            If dbeng IsNot Nothing Then
                If Runtime.InteropServices.Marshal.IsComObject(dbeng) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(dbeng)
                End If
                dbeng = Nothing
            End If
        End Try
    End Sub
End Class
