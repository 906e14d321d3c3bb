Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Public Class ConfigHelper

	Public Shared Function LoadConfig(path As String) As Object
		' 初始化
		Dim r = New Dictionary(Of String, Object)()
		Try
			Dim DecryStr As String
			Dim ConfigObj As Object
			Dim sr As StreamReader = New StreamReader(path, Encoding.Default)
			Dim content As String = sr.ReadToEnd()
			sr.Close()
			DecryStr = DESDecrypt(content, "ChangeMe")
			ConfigObj = JsonConvert.DeserializeObject(DecryStr)
			For Each item As Object In ConfigObj
				r(item.Name.ToString()) = item.Value
			Next
		Catch ex As Exception
			' 加载失败
		End Try
		Return r
	End Function

	Public Shared Function SaveConfig(conf As Object) As Boolean
		Try
			Dim sw As StreamWriter = New StreamWriter(ConfigPath, False)
			sw.Write(DESEncrypt(JsonConvert.SerializeObject(conf), "ChangeMe"))
			sw.Flush()
			sw.Close()
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Shared Function DESEncrypt(SourceStr As String, myKey As String) As String
		Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()
		des.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
		des.IV = System.Text.Encoding.UTF8.GetBytes(DESIV)
		Dim ms As MemoryStream = New MemoryStream()
		Dim crptostm As CryptoStream = New CryptoStream(ms, des.CreateEncryptor(), CryptoStreamMode.Write)
		Dim sw As StreamWriter = New StreamWriter(crptostm)
		sw.Write(SourceStr)
		sw.Flush()
		crptostm.FlushFinalBlock()
		ms.Flush()
		Return Convert.ToBase64String(ms.GetBuffer(), 0, CInt(ms.Length))
	End Function

	Public Shared Function DESDecrypt(SourceStr As String, myKey As String) As String
		Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()
		des.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
		des.IV = System.Text.Encoding.UTF8.GetBytes(DESIV)
		Dim inputbyteArr As Byte() = Convert.FromBase64String(SourceStr)
		Dim ms As MemoryStream = New MemoryStream(inputbyteArr)
		Dim crptostm As CryptoStream = New CryptoStream(ms, des.CreateDecryptor(), CryptoStreamMode.Read)
		Dim sr As StreamReader = New StreamReader(crptostm)
		Return sr.ReadToEnd()
	End Function
End Class
