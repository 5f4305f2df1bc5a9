' Stand-in for a hotel SIP phone (CTM/CL or LS series), used to run and test CynoRel on this machine.
' Telnet on 23: "(none) login:", "Password", "# " prompt; each reply (echo + output + prompt) in one write.
Public Module Telnet
    Private Class Reader
        Public S As Stream
        Private Buf(4095) As Byte, Pos, Len As Integer, LastCr As Boolean
        Function B() As Integer
            If Pos >= Len Then
                Len = S.Read(Buf, 0, Buf.Length) : Pos = 0
                If Len <= 0 Then Throw New IOException("closed")
            End If
            Pos += 1
            Return Buf(Pos - 1)
        End Function
        ' A line ends at CR (what CynoRel sends) or LF; CR LF counts once; telnet IAC options are skipped.
        Function Line() As String
            Dim sb As New StringBuilder
            Do
                Dim c = B()
                If c = 255 Then B() : B() : Continue Do
                If c = 10 AndAlso LastCr AndAlso sb.Length = 0 Then LastCr = False : Continue Do
                LastCr = (c = 13)
                If c = 13 OrElse c = 10 Then Return sb.ToString()
                If c >= 32 Then sb.Append(ChrW(c))
            Loop
        End Function
        Function UntilEot() As String
            Dim ms As New MemoryStream
            Do
                Dim c = B()
                If c = 4 Then Return Encoding.ASCII.GetString(ms.ToArray())
                ms.WriteByte(CByte(c))
            Loop
        End Function
    End Class

    Sub Send(s As Stream, text As String)
        Dim b = Encoding.ASCII.GetBytes(text)
        s.Write(b, 0, b.Length)
    End Sub

    Sub Serve(c As TcpClient)
        Dim s = c.GetStream()
        Dim r As New Reader With {.S = s}
        Dim ok = False
        Send(s, vbCrLf & "(none) login: ")
        For tries = 1 To 3
            Dim u = r.Line()
            Send(s, "Password: ")
            Dim p = r.Line()
            SyncLock L : ok = (p = Pwd) : End SyncLock
            If ok Then Exit For
            Thread.Sleep(300)
            Send(s, vbCrLf & "Login incorrect" & vbCrLf & "(none) login: ")
        Next
        If Not ok Then Return
        Send(s, vbCrLf & vbCrLf & "BusyBox built-in shell (ash)" & vbCrLf & vbCrLf & "# ")
        Dim cwd = "/"
        Do
            Dim cmd = r.Line()
            Dim a = cmd.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim op = If(a.Length > 0, a(0), "")
            Dim echo = cmd & vbCrLf
            Dim out As New StringBuilder
            Select Case op
                Case "exit"
                    Send(s, echo) : Return
                Case "reboot"
                    Send(s, echo & "The system is going down NOW!" & vbCrLf)
                    Reboot("telnet")
                    Return
                Case "passwd"
                    Send(s, echo & "Changing password for " & If(a.Length > 1, a(1), "root") & vbCrLf & "Enter new password: ")
                    Dim p1 = r.Line()
                    Send(s, vbCrLf & "Re-enter new password: ")
                    Dim p2 = r.Line()
                    If p1 <> p2 Then
                        Send(s, vbCrLf & "passwd: Passwords do not match" & vbCrLf & "# ")
                    Else
                        SyncLock L : Pwd = p1 : End SyncLock
                        Log("telnet passwd: new password set")
                        Send(s, vbCrLf & "passwd: password for root changed by root" & vbCrLf & "# ")
                    End If
                    Continue Do
                Case "cat"
                    If a.Length >= 3 AndAlso a(1) = ">" Then
                        Send(s, echo)
                        Dim data = r.UntilEot()
                        Dim path = Norm(cwd, a(2))
                        SyncLock L : PutFile(path, data) : End SyncLock
                        Log("telnet wrote " & path)
                        Send(s, vbCrLf & "# ")
                        Continue Do
                    End If
                    SyncLock L
                        For Each f In a.Skip(1)
                            Dim text As String = Nothing
                            If Fs.TryGetValue(Norm(cwd, f), text) Then
                                text = text.Replace(vbCr, "").Replace(vbLf, vbCrLf)
                                out.Append(text & If(text = "" OrElse text.EndsWith(vbLf), "", vbCrLf))
                            Else
                                out.Append("cat: " & f & ": No such file or directory" & vbCrLf)
                            End If
                        Next
                    End SyncLock
                Case "cd"
                    Dim d = Norm(cwd, If(a.Length > 1, a(1), "/"))
                    SyncLock L
                        If Dirs.Contains(d) Then cwd = d Else out.Append("-sh: cd: can't cd to " & a(1) & vbCrLf)
                    End SyncLock
                Case "ls"
                    Dim flags = String.Concat(a.Skip(1).Where(Function(x) x.StartsWith("-")))
                    Dim args = a.Skip(1).Where(Function(x) Not x.StartsWith("-")).ToList()
                    out.Append(List(Norm(cwd, If(args.Count > 0, args(0), ".")), flags))
                Case "touch"
                    SyncLock L
                        For Each f In a.Skip(1)
                            Dim p = Norm(cwd, f)
                            If Not Fs.ContainsKey(p) Then PutFile(p, "")
                        Next
                    End SyncLock
                Case "rm"
                    SyncLock L
                        For Each f In a.Skip(1).Where(Function(x) Not x.StartsWith("-"))
                            Fs.Remove(Norm(cwd, f))
                        Next
                    End SyncLock
                Case "kill", ""
                Case Else
                    out.Append("-sh: " & op & ": not found" & vbCrLf)
            End Select
            Send(s, echo & out.ToString() & "# ")
        Loop
    End Sub

    ' ls, ls -1, ls -al of a folder (or one file)
    Function List(path As String, flags As String) As String
        Dim items As New List(Of String)   ' full paths
        SyncLock L
            If Fs.ContainsKey(path) Then
                items.Add(path)
            ElseIf Dirs.Contains(path) Then
                Dim pre = If(path = "/", "/", path & "/")
                items.AddRange(Dirs.Concat(Fs.Keys).Where(Function(x) x.StartsWith(pre) AndAlso x.Length > pre.Length AndAlso x.IndexOf("/"c, pre.Length) < 0).OrderBy(Function(x) x, StringComparer.Ordinal))
            Else
                Return "ls: " & path & ": No such file or directory" & vbCrLf
            End If
            Dim names = items.Select(Function(x) x.Substring(x.LastIndexOf("/"c) + 1)).ToList()
            If names.Count = 0 Then Return ""
            If Not flags.Contains("l") Then Return String.Join(If(flags.Contains("1"), vbCrLf, "  "), names) & vbCrLf
            Dim sb As New StringBuilder("total " & names.Count & vbCrLf)
            For i = 0 To items.Count - 1
                Dim d = Dirs.Contains(items(i))
                sb.AppendFormat("{0}    1 root     root     {1,8} Jan  1 00:00 {2}" & vbCrLf, If(d, "drwxr-xr-x", "-rw-r--r--"), If(d, 0, Fs(items(i)).Length), names(i))
            Next
            Return sb.ToString()
        End SyncLock
    End Function
End Module
