Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Web.SessionState
Imports Passwordstate
Imports Xunit

''' <summary>The rules the sign-in rests on, called directly.</summary>
Public Class RuleTests

    <Fact>
    Public Sub IsIpAddressValidChecksAllowedRanges()
        ' A bare context with an in-process session lets Common read Session without serving the
        ' site.
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://127.0.0.1/", ""), New HttpResponse(IO.TextWriter.Null))
        SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, New HttpSessionStateContainer("test", New SessionStateItemCollection(), Nothing, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current.Session("AllowedIPRanges") = ""
        Assert.True(Common.IsIpAddressValid("203.0.113.9"))
        HttpContext.Current.Session("AllowedIPRanges") = "192.168.1.5; 10.0.0.10-10.0.1.20"
        Assert.True(Common.IsIpAddressValid("192.168.1.5"))
        Assert.True(Common.IsIpAddressValid("10.0.0.255"))
        Assert.False(Common.IsIpAddressValid("10.0.1.21"))
        Assert.False(Common.IsIpAddressValid("192.168.1.50"))
    End Sub

    <Fact>
    Public Sub ExtractPasswordValueNeedsItsOwnPlace()
        Dim stored As String = "UserAccounts|UserID|corp\bob|ScramblePadPin|2468"
        ' The prefix is compared without regard to case, so CORP\Bob finds the secret stored under
        ' corp\bob. A different key value or column yields "".
        Assert.Equal("2468", Password.ExtractPasswordValue("UserAccounts", "UserID", "CORP\Bob", "ScramblePadPin", stored))
        Assert.Equal("", Password.ExtractPasswordValue("UserAccounts", "UserID", "corp\alice", "ScramblePadPin", stored))
        Assert.Equal("", Password.ExtractPasswordValue("UserAccounts", "UserID", "corp\bob", "OtherSecret", stored))
    End Sub

    <Fact>
    Public Sub AesDecryptReadsWhatTheKeyEncrypted()
        Using aes As Aes = Aes.Create()
            aes.Key = Convert.FromBase64String(ConfigurationManager.AppSettings("AESKey"))
            Dim plain As Byte() = Encoding.UTF8.GetBytes("secret ✓")
            ' Aes.Create supplies a random IV, which is written as the first 16 bytes, the layout
            ' AES_Decrypt reads back.
            Dim encrypted As Byte() = aes.IV.Concat(aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)).ToArray()
            Assert.Equal("secret ✓", Crypto.AES_Decrypt(encrypted))
        End Using
        ' An empty input returns "" before the key is read.
        Assert.Equal("", Crypto.AES_Decrypt(New Byte() {}))
    End Sub
End Class
