' Stand-in for the licence manager DRALARAAddInMng.exe, which can't be had here.
' It reads the request file named on its command line and answers every request with
' AVAILABLE False (not authorised), then exits 0. It makes no key and authorises nothing.
Module LicenceMgr
    Function Main(ByVal args() As String) As Integer
        '要求ファイルを読む（読めなければ既定値）
        Dim strReqFile As String = ""
        If args.Length > 0 Then strReqFile = args(0)
        Dim objPara As New DRALARAAddin_BL.ParaInfo(strReqFile)

        '結果は常に「利用不可」
        Dim objUser As New DRALARAAddin_BL.UserInfo
        objUser.Available = False
        objUser.Series = objPara.Series
        If objPara.ResultPath <> "" Then objUser.SaveXml(objPara.ResultPath)

        Console.WriteLine("Licence manager stand-in: " & objPara.ReqType.ToString() & " request for '" & objPara.Series & "' refused.")
        Return DRALARAAddin_BL.MNG_RESULT_OK
    End Function
End Module
