' Stand-in for NATUPNPLib, Windows' NAT UPnP type library that maps ports on the router.
' There is no COM and no router here: the mappings are kept in memory and each change is
' written to the console.
Namespace Global.NATUPNPLib

    Public Interface IStaticPortMappingCollection
        Sub Add(ByVal ExternalPort As Integer, ByVal Protocol As String, ByVal InternalPort As Integer, ByVal InternalClient As String, ByVal Enabled As Boolean, ByVal Description As String)
        Sub Remove(ByVal ExternalPort As Integer, ByVal Protocol As String)
    End Interface

    Public Class UPnPNAT
        Public ReadOnly Property StaticPortMappingCollection As IStaticPortMappingCollection = New StaticPortMappings
    End Class

    Friend Class StaticPortMappings
        Implements IStaticPortMappingCollection

        Private ReadOnly Mappings As New Dictionary(Of String, String)

        Public Sub Add(ByVal ExternalPort As Integer, ByVal Protocol As String, ByVal InternalPort As Integer, ByVal InternalClient As String, ByVal Enabled As Boolean, ByVal Description As String) Implements IStaticPortMappingCollection.Add
            Mappings(ExternalPort & "/" & Protocol) = InternalClient & ":" & InternalPort
            Console.WriteLine("UPnP: mapped " & ExternalPort & "/" & Protocol & " to " & InternalClient & ":" & InternalPort & " (" & Description & ")")
        End Sub

        Public Sub Remove(ByVal ExternalPort As Integer, ByVal Protocol As String) Implements IStaticPortMappingCollection.Remove
            If Not Mappings.Remove(ExternalPort & "/" & Protocol) Then Throw New ArgumentException("No mapping for " & ExternalPort & "/" & Protocol)
            Console.WriteLine("UPnP: removed " & ExternalPort & "/" & Protocol)
        End Sub
    End Class

End Namespace
