''' <summary>
''' Pings a host with a one-second timeout, returning 0 on reply and -1 on no reply or any error.
''' </summary>
Module KSPPing

    Public Function KSPPing2(ByVal sIPorName As String) As Integer
        Dim intRet As Integer = -1
        Try
            Dim intTimeOut As Integer = 1000
            If My.Computer.Network.Ping(sIPorName, intTimeOut) Then
                intRet = 0
            End If
        Catch ex As Exception
        End Try
        Return intRet
    End Function

End Module
