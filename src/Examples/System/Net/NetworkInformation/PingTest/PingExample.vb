Imports System.Net.NetworkInformation
Imports System.Text

Namespace Examples.System.Net.NetworkInformation.PingTest
Public Class PingExample

    ''' <summary>
    ''' Shared, so every caller sees one last reply, overwritten by each TryPing.
    ''' </summary>
    Public Shared reply As PingReply

    Shared Function TryPing(ByVal IP As String, ByVal Timeout As Integer)
        ' create the ping object
        On Error Resume Next
        Dim pingSender As Ping = New Ping

        ' create a wrapper for our actual data
        Dim wrapper As PingOptions = New PingOptions
        ' The four ASCII bytes of "PING" keep the packet far below a 1500-byte MTU.
        wrapper.DontFragment = True 'so we cant send over lower bound transmission mediums

        ' create a sample string for our ping data
        Dim data As String = "PING"
        'lets encode this string as ASCII we can encode the other way, UTF8 ect
        Dim actualdata As Byte() = Encoding.ASCII.GetBytes(data)

        '// Send the Ping... we are making it of the data into our wrapper MTU of 1500 EQ 1500bytes
        Application.DoEvents()
        ' Send blocks for up to Timeout ms; DoEvents on each side lets the form handle pending
        ' messages. It throws for an address that does not resolve, which leaves no reply.
        reply = Nothing
        reply = pingSender.Send(IP, Timeout, actualdata, wrapper)
        pingSender.Dispose()
        Application.DoEvents()
        If reply Is Nothing Then Return False


        ' Select Case Statement.
        Select Case reply.Status

            Case IPStatus.Success

                ' Only Success counts as reachable; every other status returns False.
                Return True

            ' These statuses print one line; all others print address, time and status.
            Case IPStatus.DestinationHostUnreachable, _
             IPStatus.BadDestination, _
             IPStatus.BadRoute, _
             IPStatus.Unknown


                Console.WriteLine("Address does not resolve")
                Return False

            Case Else

                '// Output Error
                Console.WriteLine("------------------------------------------------")
                Console.WriteLine("Address: {0}", IP)
                Console.WriteLine("RoundTrip time: {0}", reply.RoundtripTime)
                Console.WriteLine("Error Reason: {0}", reply.Status.ToString())
                Console.WriteLine("------------------------------------------------")

                Return False

        End Select

    End Function

End Class
End Namespace
