' Stand-in for a hotel SIP phone (CTM/CL or LS series), used to run and test CynoRel on this machine.
' HTTP on 80 / HTTPS on 443: one request per connection, Basic challenge, LS login cookie, multipart uploads.
Imports System.Net.Security
Imports System.Security.Authentication

Public Class Req
    Public Method, Path, Query, Body As String   ' Body: bytes as Latin-1 text
    Public Https As Boolean
    Public H As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Q As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Function Hd(k As String) As String
        Return If(H.ContainsKey(k), H(k), "")
    End Function
    Function Qs(k As String) As String
        Return If(Q.ContainsKey(k), Q(k), "")
    End Function
    ' Form fields: value as sent (CynoRel sends some raw) and percent-decoded.
    Function Form() As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        For Each kv In Body.Split("&"c)
            Dim i = kv.IndexOf("="c)
            If i > 0 Then d(kv.Substring(0, i)) = {kv.Substring(i + 1), Uri.UnescapeDataString(kv.Substring(i + 1).Replace("+", " "))}
        Next
        Return d
    End Function
    ' multipart/form-data: field name -> {filename, data}
    Function Parts() As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Dim ct = Hd("Content-Type"), bi = ct.IndexOf("boundary=")
        If bi < 0 Then Return d
        Dim sep = "--" & ct.Substring(bi + 9).Trim(""""c)
        For Each p In Body.Split({sep}, StringSplitOptions.None)
            Dim he = p.IndexOf(vbCrLf & vbCrLf)
            If he < 0 Then Continue For
            Dim head = p.Substring(0, he), data = p.Substring(he + 4)
            If data.EndsWith(vbCrLf) Then data = data.Substring(0, data.Length - 2)
            Dim m = Text.RegularExpressions.Regex.Match(head, "name=""([^""]*)""(; *filename=""([^""]*)"")?")
            If m.Success Then d(m.Groups(1).Value) = {m.Groups(3).Value, data}
        Next
        Return d
    End Function
End Class

Public Module Web
    Public ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)
    Public Sessions As New HashSet(Of String)
    ReadOnly Reason As New Dictionary(Of Integer, String) From {{200, "OK"}, {302, "Found"}, {401, "Unauthorized"}, {404, "Not Found"}}

    Sub Serve(c As TcpClient, https As Boolean)
        c.ReceiveTimeout = 120000 : c.SendTimeout = 120000
        Dim s As Stream = c.GetStream()
        If https Then
            Dim ssl As New SslStream(s, False)
            ssl.AuthenticateAsServer(Cert, False, SslProtocols.Tls12 Or SslProtocols.Tls11 Or SslProtocols.Tls, False)
            s = ssl
        End If
        Dim r = Read(s, https)
        If r Is Nothing Then Return
        Dim code = 200, body = "", extra = ""
        Handle(r, code, body, extra)
        If O("debug") = "1" Then Log(r.Method & " " & r.Path & "?" & r.Query & " -> " & code)
        Dim b = Encoding.UTF8.GetBytes(body)
        Dim head = "HTTP/1.1 " & code & " " & Reason(code) & vbCrLf & "Server: phone-stand-in" & vbCrLf &
                   "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & b.Length & vbCrLf &
                   "Cache-Control: no-cache" & vbCrLf & "Connection: close" & vbCrLf & extra & vbCrLf
        Dim hb = Latin1.GetBytes(head)
        s.Write(hb, 0, hb.Length) : s.Write(b, 0, b.Length) : s.Flush()
        If https Then CType(s, SslStream).Close()
    End Sub

    ' Reads one request: headers, then (after "100 Continue" if asked) Content-Length bytes of body.
    Function Read(s As Stream, https As Boolean) As Req
        Dim buf(65535) As Byte, ms As New MemoryStream, he = -1
        Do While he < 0
            Dim n = s.Read(buf, 0, buf.Length)
            If n <= 0 Then Return Nothing
            ms.Write(buf, 0, n)
            he = Latin1.GetString(ms.ToArray()).IndexOf(vbCrLf & vbCrLf)
            If ms.Length > 1000000 AndAlso he < 0 Then Return Nothing
        Loop
        Dim all = Latin1.GetString(ms.ToArray())
        Dim lines = all.Substring(0, he).Split({vbCrLf}, StringSplitOptions.None)
        Dim first = lines(0).Split(" "c)
        Dim r As New Req With {.Method = first(0), .Https = https}
        Dim url = first(1), qi = url.IndexOf("?"c)
        r.Path = If(qi < 0, url, url.Substring(0, qi))
        r.Query = If(qi < 0, "", url.Substring(qi + 1))
        For Each kv In r.Query.Split("&"c)
            Dim i = kv.IndexOf("="c)
            If i > 0 Then r.Q(kv.Substring(0, i)) = Uri.UnescapeDataString(kv.Substring(i + 1)) Else If kv <> "" Then r.Q(kv) = ""
        Next
        For Each ln In lines.Skip(1)
            Dim i = ln.IndexOf(":"c)
            If i > 0 Then r.H(ln.Substring(0, i).Trim) = ln.Substring(i + 1).Trim
        Next
        Dim body As New MemoryStream
        body.Write(ms.ToArray(), he + 4, CInt(ms.Length) - he - 4)
        Dim len = If(r.Hd("Content-Length") = "", 0L, CLng(r.Hd("Content-Length")))
        If len > body.Length AndAlso r.Hd("Expect").ToLower.Contains("100-continue") Then
            Dim cb = Latin1.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            s.Write(cb, 0, cb.Length) : s.Flush()
        End If
        Do While body.Length < len
            Dim n = s.Read(buf, 0, CInt(Math.Min(buf.Length, len - body.Length)))
            If n <= 0 Then Exit Do
            body.Write(buf, 0, n)
        Loop
        r.Body = Latin1.GetString(body.ToArray())
        Return r
    End Function

    Function Authorized(r As Req) As Boolean
        Dim ck = r.Hd("Cookie")
        SyncLock Sessions
            For Each part In ck.Split(";"c)
                Dim kv = part.Trim.Split("="c)
                If kv(0) = "sid" AndAlso kv.Length > 1 AndAlso Sessions.Contains(kv(1)) Then Return True
            Next
        End SyncLock
        Dim a = r.Hd("Authorization")
        If Not a.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim up = Encoding.UTF8.GetString(Convert.FromBase64String(a.Substring(6).Trim))
        Dim i = up.IndexOf(":"c)
        SyncLock L
            Return i >= 0 AndAlso up.Substring(0, i) = User AndAlso up.Substring(i + 1) = Pwd
        End SyncLock
    End Function
End Module
