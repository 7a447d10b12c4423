' Pings a host and records its last round-trip time in a field that both properties read. Results
' come from TryPing through its shared reply field, so that field is read right after each call.
Imports System 'namespace
Imports System.Collections.Generic 'collections
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports ServerWatch.Examples.System.Net.NetworkInformation.PingTest.PingExample

Public Class clsServerWatch
    Dim _milisecondPing As Integer


    ''' <summary>
    ''' Indexer form: pings with a default 500 ms timeout, then returns the time that call recorded.
    ''' </summary>
    Default Public ReadOnly Property RefreshPingTime(ByVal IPAddress As String, Optional ByVal TimeOut As Integer = 500) As Integer
        Get
            isOnline(IPAddress, TimeOut)
            Return _milisecondPing
        End Get
    End Property

    Public ReadOnly Property PingTime()
        Get
            Return _milisecondPing
        End Get
    End Property


    Public Function isOnline(ByVal IPAddy As String, ByVal Timeout As Integer)
        Dim Success As Boolean = TryPing(IPAddy, Timeout)
        Dim TryCount As Integer = 0
        ' Makes up to two attempts. For example, with Timeout 500, if the first fails and the
        ' second answers in 20 ms, it returns True with 20.
        Do
            Success = TryPing(IPAddy, Timeout)
            ' An address that does not resolve leaves no reply and counts as offline.
            If reply Is Nothing Then Exit Do
            _milisecondPing = reply.RoundtripTime

            ' A reply slower than Timeout returns False at once, keeping the measured time rather
            ' than 99000.
            If _milisecondPing > Timeout Then
                Success = False

                Return False

            End If
            If Success = True Then
                Exit Do

            End If
            TryCount = TryCount + 1

        Loop While TryCount <= 1

        ' Every other failure, including an unresolved address, sets the time to 99000.
        If Success = False Then
            'Not online
            _milisecondPing = 99000
            Return False

        ElseIf Success = True Then
            Return True

        End If
    End Function

End Class
