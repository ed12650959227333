' FtpStub: a small stand-in for the update FTP server read by ClassMyAutoUpdate (passive mode only).
' Any user and password log in. NLST/LIST of a directory lists "<user>.ini" and "update.ini";
' RETR of x.ini returns an ini text made from the file name and the user; RETR of other names
' returns a text naming the file. Nothing is stored.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class FtpStub
    Private ReadOnly server As TcpListener
    Public ReadOnly Property Port As Integer

    Private Sub New(port As Integer)
        Me.Port = port
        server = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public Shared Function Start(port As Integer) As FtpStub
        Dim f As New FtpStub(port)
        f.server.Start()
        Dim t As New Thread(AddressOf f.AcceptLoop) With {.IsBackground = True, .Name = "FtpStub"}
        t.Start()
        Return f
    End Function

    Public Sub [Stop]()
        Try
            server.Stop()
        Catch
        End Try
    End Sub

    Private Sub AcceptLoop()
        While True
            Dim c As TcpClient
            Try
                c = server.AcceptTcpClient()
            Catch
                Exit While
            End Try
            Dim t As New Thread(Sub() Session(c)) With {.IsBackground = True}
            t.Start()
        End While
    End Sub

    ''' <summary>The file text RETR returns, made from the path and the user.</summary>
    Public Shared Function FileText(path As String, user As String) As String
        Dim name = path.Split("/"c).Last()
        If name.EndsWith(".ini", StringComparison.OrdinalIgnoreCase) Then
            Return String.Format("[update]{0}name={1}{0}user={2}{0}version=1.0.{3}{0}", vbCrLf, name.Substring(0, name.Length - 4), user, name.Length)
        End If
        Return "file " & name & " for " & user
    End Function

    Private Sub Session(c As TcpClient)
        Dim user As String = ""
        Dim cwd As String = "/"
        Dim pasv As TcpListener = Nothing
        Try
            Using c
                Dim ns = c.GetStream()
                Dim rd As New StreamReader(ns, Encoding.UTF8)
                Dim wr As New StreamWriter(ns, New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
                wr.WriteLine("220 FtpStub ready")
                While True
                    Dim line = rd.ReadLine()
                    If line Is Nothing Then Exit While
                    Dim sp = line.IndexOf(" "c)
                    Dim cmd = If(sp < 0, line, line.Substring(0, sp)).ToUpperInvariant()
                    Dim arg = If(sp < 0, "", line.Substring(sp + 1))
                    Select Case cmd
                        Case "USER" : user = arg : wr.WriteLine("331 password please")
                        Case "PASS" : wr.WriteLine("230 logged in")
                        Case "SYST" : wr.WriteLine("215 UNIX Type: L8")
                        Case "FEAT" : wr.WriteLine("211 no features")
                        Case "OPTS", "TYPE", "MODE", "STRU", "NOOP" : wr.WriteLine("200 ok")
                        Case "PWD", "XPWD" : wr.WriteLine("257 """ & cwd & """")
                        ' CWD accepts any path without checking that it exists and keeps ".." as
                        ' written, where a real FTP server answers 550 for a missing directory.
                        Case "CWD" : cwd = If(arg.StartsWith("/"), arg, cwd.TrimEnd("/"c) & "/" & arg) : wr.WriteLine("250 ok")
                        ' CDUP goes back to the root here, unlike RFC 959, where it moves to the
                        ' parent directory.
                        Case "CDUP" : cwd = "/" : wr.WriteLine("250 ok")
                        Case "PASV", "EPSV"
                            pasv = New TcpListener(IPAddress.Loopback, 0)
                            pasv.Start()
                            Dim p = CType(pasv.LocalEndpoint, IPEndPoint).Port
                            If cmd = "PASV" Then
                                wr.WriteLine(String.Format("227 Entering Passive Mode (127,0,0,1,{0},{1})", p \ 256, p Mod 256))
                            Else
                                wr.WriteLine(String.Format("229 Entering Extended Passive Mode (|||{0}|)", p))
                            End If
                        ' SIZE answers for any name and never gives 550, and MDTM gives one fixed
                        ' time for every file.
                        Case "SIZE" : wr.WriteLine("213 " & Encoding.UTF8.GetByteCount(FileText(arg, user)))
                        Case "MDTM" : wr.WriteLine("213 20200101000000")
                        Case "NLST", "LIST", "RETR"
                            If pasv Is Nothing Then
                                wr.WriteLine("425 use PASV first")
                            Else
                                Dim text As String
                                If cmd = "RETR" Then
                                    text = FileText(arg, user)
                                Else
                                    ' The listing ignores the path argument and cwd, and LIST
                                    ' gives bare names rather than the long form most servers
                                    ' send.
                                    text = user & ".ini" & vbCrLf & "update.ini" & vbCrLf
                                End If
                                wr.WriteLine("150 opening data connection")
                                Using dc = pasv.AcceptTcpClient()
                                    Dim b = Encoding.UTF8.GetBytes(text)
                                    dc.GetStream().Write(b, 0, b.Length)
                                End Using
                                pasv.Stop()
                                pasv = Nothing
                                wr.WriteLine("226 transfer complete")
                            End If
                        Case "QUIT" : wr.WriteLine("221 bye") : Exit While
                        Case Else : wr.WriteLine("502 not implemented")
                    End Select
                End While
            End Using
        Catch
        Finally
            If pasv IsNot Nothing Then pasv.Stop()
        End Try
    End Sub
End Class
