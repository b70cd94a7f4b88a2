' Replacement of FitsVBUtility's serial-port helpers. Here a port is reached over TCP: the INI's
' [PORT] section maps a port name to host:port on this machine (e.g. COM6=127.0.0.1:7006), where
' the device (or its stand-in) listens. Baud rate, parity and data bits do not apply to TCP.
Namespace FitsVBUtility

    Partial Module bmBase

        Private Class PortConn
            Public Sock As Net.Sockets.Socket
            Public TimeOut As Integer
        End Class

        Private ReadOnly moPorts As New Dictionary(Of Integer, PortConn)
        Private miLastPort As Integer = 0

        Private Function GetPort(ByVal piPtr As IntPtr) As PortConn
            Dim p As PortConn = Nothing
            SyncLock moPorts
                moPorts.TryGetValue(piPtr.ToInt32(), p)
            End SyncLock
            Return p
        End Function

        ''' <summary>Opens the port named in [PORT]; False when it has no entry or nobody answers there.</summary>
        Public Function PortOpen(ByVal psPort As String, ByRef piPtr As IntPtr, ByVal piBaud As Integer, ByVal piParity As Integer,
                                 ByVal piTimeOut As Integer, ByVal piDataBits As Integer) As Boolean
            piPtr = IntPtr.Zero
            Dim lsAddr = getIni(gINIFile, "PORT", psPort)
            Dim k = InStrRev(lsAddr, ":")
            If k = 0 Then
                WriteLog("PortOpen " & psPort & ": no [PORT] entry")
                Return False
            End If
            Try
                Dim c As New Net.Sockets.TcpClient
                c.Connect(Left(lsAddr, k - 1), CInt(Mid(lsAddr, k + 1)))
                c.NoDelay = True
                SyncLock moPorts
                    miLastPort += 1
                    moPorts(miLastPort) = New PortConn With {.Sock = c.Client, .TimeOut = piTimeOut}
                    piPtr = New IntPtr(miLastPort)
                End SyncLock
                Return True
            Catch ex As Exception
                WriteLog("PortOpen " & psPort & "(" & lsAddr & "): " & ex.Message)
                Return False
            End Try
        End Function

        Public Function PortPut(ByVal piPtr As IntPtr, ByVal pBytes As Byte()) As Boolean
            Dim p = GetPort(piPtr)
            If p Is Nothing Then Return False
            Try
                p.Sock.Send(pBytes)
                Return True
            Catch ex As Exception
                WriteLog("PortPut: " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Sends the text in the printers' code page (Big5).</summary>
        Public Function PortPut(ByVal piPtr As IntPtr, ByVal psText As String) As Boolean
            Return PortPut(piPtr, Text.Encoding.GetEncoding(950).GetBytes(psText))
        End Function

        ''' <summary>Reads up to piLen bytes into pBuf, waiting at most the open's timeout; piGot tells how many came.</summary>
        Public Function PortRead(ByVal piPtr As IntPtr, ByRef pBuf As Byte(), ByVal piLen As Integer, ByRef piGot As Integer) As Boolean
            piGot = 0
            Dim p = GetPort(piPtr)
            If p Is Nothing Then Return False
            Dim sw = Diagnostics.Stopwatch.StartNew()
            Try
                Do While piGot < piLen
                    Dim liLeft = p.TimeOut - CInt(sw.ElapsedMilliseconds)
                    If liLeft <= 0 OrElse Not p.Sock.Poll(liLeft * 1000, Net.Sockets.SelectMode.SelectRead) Then Exit Do
                    Dim n = p.Sock.Receive(pBuf, piGot, piLen - piGot, Net.Sockets.SocketFlags.None)
                    If n = 0 Then Return False      'the other end closed
                    piGot += n
                Loop
                Return True
            Catch ex As Exception
                WriteLog("PortRead: " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Closes the port; True also for a handle that was never opened.</summary>
        Public Function PortClose(ByVal piPtr As IntPtr) As Boolean
            Dim p As PortConn = Nothing
            SyncLock moPorts
                If moPorts.TryGetValue(piPtr.ToInt32(), p) Then moPorts.Remove(piPtr.ToInt32())
            End SyncLock
            If p IsNot Nothing Then p.Sock.Close()
            Return True
        End Function

    End Module

End Namespace
