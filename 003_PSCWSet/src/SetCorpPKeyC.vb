' Reads an encoded ".pk" file beside the application and decodes it into a 30-character text. If
' that text splits into an app name, a product ID and a 16-character key, it writes the ID and the
' key under a per-application subkey of the current user's registry, with the key formatted as
' four dash-separated groups. A missing file, short file or malformed content ends the work with
' nothing written.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Public Class SetCorpPKeyC
	
	Const PRODUCT_ID As String = "Product_ID"
	Const PRODUCT_KEY As String = "Product_Key"
	Const REG_KEY_ROOT As String = "SoftWare\TorneTix"
	
    Public Shared Sub SetCorporatePKey(strAppID As String)
		' The byte pair at file position j is decoded into character slot b(j), so b must hold
		' each index from 0 to 29 exactly once.
		Dim b = New Integer() {21, 8, 10, 13, 28, 20, 23, 11, 16, 3, 17, 0, 12, 7, 24, 15, 5, 22, 29, 18, 19, 14, 9, 2, 1, 4, 6, 27, 26, 25}
		Dim iLen = b.Length
		Dim c(iLen - 1) As Char
		
		Dim strPkeyPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strAppID & ".pk")
		If Not File.Exists(strPkeyPath) Then
			Return
		End If
		
		Dim bytPkey As Byte()
		Using fs As New FileStream(strPkeyPath, FileMode.Open, FileAccess.Read)
			ReDim bytPkey(CInt(fs.Length - 1))
			fs.Read(bytPkey, 0, bytPkey.Length)
		End Using
		
		' Each character takes two bytes, so at least 60 bytes are needed; any bytes beyond those
		' are ignored.
		If bytPkey.Length < (iLen * 2) Then
			Return
		End If
		
		Dim iLastNum As Integer = 0, iCharNum As Integer, iCode As Integer
		' Decoding runs backward because the last pair yields iLastNum, which every earlier pair
		' subtracts before dividing.
		For j = (iLen - 1) To 0 Step -1
			iCode = Get2ByteNum(bytPkey(j * 2), bytPkey(j * 2 + 1))
			If j = (iLen - 1) Then
				iCharNum = CInt((iCode - 1) / 194)
				iLastNum = iCharNum
			Else
				iCharNum = CInt((iCode - iLastNum - 1) / 193)
			End If
			
			' Values below 32 would be control characters and end decoding without any registry
			' change.
			If iCharNum < 32 Then
				Return
			End If
			
			c(b(j)) = Chr(iCharNum)
		Next
		Dim strConfig As String = ""
		For j = 0 To (iLen - 1)
			strConfig = strConfig & c(j)
		Next
		
		' Puts a single space after a leading app name of any case, then turns each whitespace run
		' into one line feed, so exactly three fields must remain.
		strConfig = Regex.Replace("" & strConfig, "^" & Regex.Escape("" & strAppID) & "\s*", strAppID & " ", RegexOptions.IgnoreCase)
		strConfig = Regex.Replace("" & strConfig, "\s+", vbLf)
		
		Dim lines() As String = Split(strConfig, vbLf)
		If lines.Length <> 3 Then
			Return
		End If
		
		Dim strPName As String = lines(0)
		Dim strProductID As String = lines(1)
		Dim strKeyHex As String = lines(2)
		' The pattern is unanchored, so a longer key still matches and only its first 16
		' characters are kept.
		If Regex.IsMatch("" & strKeyHex, "[\dA-Z]{16}", RegexOptions.IgnoreCase) Then
			Dim strProduct As String = Mid(strKeyHex, 1, 4) & "-" & Mid(strKeyHex, 5, 4) & "-" & Mid(strKeyHex, 9, 4) & "-" & Mid(strKeyHex, 13, 4)
			SetRegProductKey(strAppID, strProductID, strProduct)
		End If
    End Sub
	
	Private Shared Function Get2ByteNum(bytUpp As Byte, bytLow As Byte) As Integer
		' bytUpp supplies the low byte and bytLow the high byte.
		Return CInt(bytUpp) + (CInt(bytLow) << 8)
	End Function
	
	Private Shared Sub SetRegProductKey(strAppID As String, strProductID As String, strPkey As String)
		Dim strSubKey As String = REG_KEY_ROOT & "\" & strAppID
        ' CreateSubKey opens the subkey or creates it if absent, and SetValue replaces any
        ' existing values.
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strSubKey)
            regKey.SetValue(PRODUCT_ID, strProductID)
            regKey.SetValue(PRODUCT_KEY, strPkey)
            regKey.Close()
        End Using

    End Sub
	
End Class
