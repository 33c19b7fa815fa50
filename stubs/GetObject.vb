''' <summary>
''' Stand-in for the WMI moniker "winmgmts:" that Kankyo reaches through GetObject; Mono has no
''' COM, so its GetObject cannot create the object. Kankyo's unqualified call reaches this module
''' first. ExecQuery lists this machine's network adapters that have a MAC address, read from
''' System.Net.NetworkInformation, each with MACAddress (six upper-case hex pairs joined by
''' colons) and Name.
''' </summary>
Public Module WmiStub

    Public Function GetObject(ByVal PathName As String) As Object
        Return New WmiService()
    End Function

    Public Class WmiService
        Public Function ExecQuery(ByVal strQuery As String) As List(Of WmiNetworkAdapter)
            Dim wlist As New List(Of WmiNetworkAdapter)
            For Each wni In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                Dim wbytes As Byte() = wni.GetPhysicalAddress().GetAddressBytes()
                If wbytes.Length = 6 Then
                    wlist.Add(New WmiNetworkAdapter(String.Join(":", Array.ConvertAll(wbytes, Function(b) b.ToString("X2"))), wni.Name))
                End If
            Next
            Return wlist
        End Function
    End Class

    Public Class WmiNetworkAdapter
        Public ReadOnly MACAddress As String
        Public ReadOnly Name As String

        Public Sub New(ByVal imac As String, ByVal iname As String)
            MACAddress = imac
            Name = iname
        End Sub
    End Class
End Module
