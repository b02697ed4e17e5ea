' Stand-in for the Windows receive-all raw socket (the capture device) that L3Sniffer opens, compiled in
' only off Windows, where Mono rejects SIO_RCVALL. It takes the name Socket in the L3Sniffer namespace,
' so Main.vb uses it in place of System.Net.Sockets.Socket, and offers just the members Main.vb calls.
' It receives the IP packets of the bound address's interface, sent and received, through a Linux AF_PACKET socket.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Public Class Socket
    Private Const AF_PACKET As Integer = 17
    Private Const SOCK_DGRAM As Integer = 2
    Private Const ETH_P_ALL As Short = &H300 ' 0x0003 in network byte order
    Private Const ETH_P_IP As Short = &H8 ' 0x0800 in network byte order
    Private Const ARPHRD_LOOPBACK As Short = 772
    Private Const PACKET_OUTGOING As Byte = 4
    Private Const SOL_PACKET As Integer = 263
    Private Const PACKET_ADD_MEMBERSHIP As Integer = 1
    Private Const PACKET_MR_PROMISC As Short = 1
    Private Const SIO_RCVALL As Integer = -1744830463

    <DllImport("libc", SetLastError:=True)> Private Shared Function socket(ByVal domain As Integer, ByVal type As Integer, ByVal protocol As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function bind(ByVal fd As Integer, ByVal addr As Byte(), ByVal len As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function setsockopt(ByVal fd As Integer, ByVal level As Integer, ByVal name As Integer, ByVal value As Byte(), ByVal len As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function recvfrom(ByVal fd As Integer, ByVal buf As Byte(), ByVal len As IntPtr, ByVal flags As Integer, ByVal addr As Byte(), ByRef addrlen As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function if_nametoindex(ByVal name As String) As Integer
    End Function

    Private ReadOnly fd As Integer
    Private ifindex As Integer
    Public Blocking As Boolean = True

    Public Sub New(ByVal family As AddressFamily, ByVal type As SocketType, ByVal protocol As ProtocolType)
        ' SOCK_DGRAM delivers each packet without its link-layer header, starting at the IP header.
        fd = socket(AF_PACKET, SOCK_DGRAM, ETH_P_ALL)
        If fd < 0 Then Throw New SocketException(LastError())
    End Sub

    ' The Windows error for the last libc error; EPERM and EACCES (not root) read as for a non-administrator.
    Private Shared Function LastError() As SocketError
        Select Case Marshal.GetLastWin32Error()
            Case 1, 13 : Return SocketError.AccessDenied ' EPERM, EACCES
            Case 12, 105 : Return SocketError.NoBufferSpaceAvailable ' ENOMEM, ENOBUFS
            Case 19, 100 : Return SocketError.NetworkDown ' ENODEV, ENETDOWN
            Case 23, 24 : Return SocketError.TooManyOpenSockets ' ENFILE, EMFILE
            Case 97 : Return SocketError.AddressFamilyNotSupported ' EAFNOSUPPORT
        End Select
        Return SocketError.SocketError
    End Function

    ' Binds to the interface that holds the address, as a receive-all socket applies to it.
    Public Sub Bind(ByVal localEP As IPEndPoint)
        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            For Each ua As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                If ua.Address.Equals(localEP.Address) Then ifindex = if_nametoindex(ni.Name)
            Next
        Next
        If ifindex = 0 Then Throw New SocketException(SocketError.AddressNotAvailable)
        Dim sll(19) As Byte ' struct sockaddr_ll
        BitConverter.GetBytes(CShort(AF_PACKET)).CopyTo(sll, 0)
        BitConverter.GetBytes(ETH_P_ALL).CopyTo(sll, 2)
        BitConverter.GetBytes(ifindex).CopyTo(sll, 4)
        If bind(fd, sll, sll.Length) < 0 Then Throw New SocketException(LastError())
    End Sub

    ' Packets of this socket always start with their IP header, so IP_HDRINCL changes nothing here.
    Public Sub SetSocketOption(ByVal level As SocketOptionLevel, ByVal name As SocketOptionName, ByVal value As Integer)
    End Sub

    ' SIO_RCVALL with 1 puts the bound interface in promiscuous mode.
    Public Function IOControl(ByVal ioControlCode As Integer, ByVal optionInValue As Byte(), ByVal optionOutValue As Byte()) As Integer
        If ioControlCode <> SIO_RCVALL Then Throw New SocketException(SocketError.OperationNotSupported)
        If optionInValue(0) = 1 Then
            Dim mreq(15) As Byte ' struct packet_mreq
            BitConverter.GetBytes(ifindex).CopyTo(mreq, 0)
            BitConverter.GetBytes(PACKET_MR_PROMISC).CopyTo(mreq, 4)
            If setsockopt(fd, SOL_PACKET, PACKET_ADD_MEMBERSHIP, mreq, mreq.Length) < 0 Then Throw New SocketException(LastError())
        End If
        Return 0
    End Function

    Public Function BeginReceive(ByVal buffer As Byte(), ByVal offset As Integer, ByVal size As Integer, ByVal socketFlags As SocketFlags,
                                 ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        ' Main ends each receive at once with EndReceive, so the packet is read here; no pool thread
        ' is left that Mono's shutdown would wait for.
        Dim packet(size - 1) As Byte
        Dim received As Integer, sll(19) As Byte ' struct sockaddr_ll of the frame
        ' Only IPv4 frames; loopback shows each packet going out and coming in: keep the outgoing copy.
        Do
            received = CInt(recvfrom(fd, packet, New IntPtr(size), 0, sll, sll.Length))
            If received < 0 Then Throw New SocketException(LastError())
        Loop Until BitConverter.ToInt16(sll, 2) = ETH_P_IP AndAlso (BitConverter.ToInt16(sll, 8) <> ARPHRD_LOOPBACK OrElse sll(10) = PACKET_OUTGOING)
        Array.Copy(packet, 0, buffer, offset, received)
        Return Task.FromResult(received)
    End Function

    Public Function EndReceive(ByVal asyncResult As IAsyncResult) As Integer
        Return DirectCast(asyncResult, Task(Of Integer)).GetAwaiter().GetResult()
    End Function
End Class
