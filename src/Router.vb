' Holds a router's configuration as collections and settings on top of the inherited Device data,
' and compares or copies whole configurations. List-valued sections are read-only properties that
' return the live lists, so callers and the Add methods change them in place. Each Add method
' takes a serialized string, deserializes it with the BosonSerialization Serializer, and appends
' the result only when its runtime type name matches the expected class exactly. ValueEquals
' checks each section with order-insensitive list comparisons. Clone makes a deep copy through a
' binary serialization round trip.
Imports System.Collections.Generic
Imports System.Collections
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports BosonSerialization.Serializer
Imports SDMClasses.EqualityComparers

<ComClass(Router.ClassId2, Router.InterfaceId2, Router.EventsId2), Serializable(), Xml.Serialization.XmlRoot(Namespace:="SDMRouter")> Public Class Router
    Inherits Device
    Implements ICloneable
    ' *** ATTENTION ***
    ' DO NOT add event declarations through the interface definition. Instead, add them directly to the class.
    ' DO NOT add event procedures (Sub XXX_EventName) through the "Implements" drop-down list. Instead, add them
    ' directly to the class.
    Public Const ClassId2 As String = "0f808492-19d6-4d99-8e1d-9bd747a51d25"
    Public Const InterfaceId2 As String = "94f38381-8754-4ce1-82fa-cc667bc4aff5"
    Public Const EventsId2 As String = "77738b69-b5c6-479c-9508-1fa34cddaadb"
    ' *******************

    Private _AppSecPolicies As New Dictionary(Of String, SDMClasses.AppSec.Policy)
    Private AccessListsObj As New List(Of AccessList)
    Private CryptoObj As New Crypto
    Private DHCPServerConfiguredObj As Boolean
    Private GlobalTimeoutsObj As New GlobalTimeouts
    Private InterfacesObj As New List(Of InterfaceZ)
    Private LocalPoolsObj As New List(Of LocalPool)
    ''' <summary>
    ''' Stored count only; it is set on its own, and nothing here derives it from any route list.
    ''' </summary>
    Private NumStaticRoutesObj As Integer
    Private PolicyMapsObj As New List(Of PolicyMap)
    Private RoutingProtocolsObj As New List(Of IRoutingProtocol)
    Private DhcpPoolsObj As New List(Of DhcpPool)


    'Protocol settings
    Public Property TimeoutsAndThresholds() As GlobalTimeouts
        Get
            Return GlobalTimeoutsObj
        End Get
        Set(ByVal value As GlobalTimeouts)
            GlobalTimeoutsObj = value
        End Set
    End Property

    ''' <summary>
    ''' Always equals Interfaces.Count, so it reflects additions made through AddInterface or by
    ''' editing the list directly.
    ''' </summary>
    Public ReadOnly Property NumberOfTotalInterfaces() As Integer
        Get
            Return InterfacesObj.Count
        End Get
    End Property

    ''' <summary>
    ''' XmlSerializer writes each list item as a repeated "Interface" element, and on reading it
    ''' fills the list through the getter because the property has no setter.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute(ElementName:="Interface")> _
    Public ReadOnly Property Interfaces() As List(Of InterfaceZ)
        Get
            Return InterfacesObj
        End Get
    End Property
    Public ReadOnly Property AccessLists() As List(Of AccessList)
        Get
            Return AccessListsObj
        End Get
    End Property

    Public ReadOnly Property LocalPools() As List(Of LocalPool)
        Get
            Return LocalPoolsObj
        End Get
    End Property

    Public ReadOnly Property PolicyMap() As List(Of PolicyMap)
        Get
            Return PolicyMapsObj
        End Get
    End Property

    Public Property Crypto() As Crypto
        Get
            Return CryptoObj
        End Get
        Set(ByVal value As Crypto)
            CryptoObj = value
        End Set
    End Property

    Public Property NumStaticRoutes() As Integer
        Get
            Return NumStaticRoutesObj
        End Get
        Set(ByVal Value As Integer)
            NumStaticRoutesObj = Value
        End Set
    End Property
    Public Property DHCPServerConfigured() As Boolean
        Get
            Return DHCPServerConfiguredObj
        End Get
        Set(ByVal value As Boolean)
            DHCPServerConfiguredObj = value

        End Set
    End Property
    Public ReadOnly Property RoutingProtocols() As List(Of IRoutingProtocol)
        Get
            Return RoutingProtocolsObj
        End Get
    End Property

    Public Property AppSecPolicies() As Dictionary(Of String, SDMClasses.AppSec.Policy)
        Get
            Return _AppSecPolicies
        End Get
        Set(ByVal value As Dictionary(Of String, SDMClasses.AppSec.Policy))
            _AppSecPolicies = value
        End Set
    End Property

    Public ReadOnly Property DhcpPools() As List(Of DhcpPool)
        Get
            Return DhcpPoolsObj
        End Get
    End Property

    ''' <summary>
    ''' Returns the first interface whose Name equals interfaceName. When none matches, it returns a
    ''' fresh InterfaceZ that is not added to Interfaces, so changes made to it are not kept on the
    ''' router.
    ''' </summary>
    Public Function GetInterface(ByVal interfaceName As String) As InterfaceZ
        Dim thisInterface As InterfaceZ
        For Each thisInterface In Me.InterfacesObj
            If thisInterface.Name = interfaceName Then
                Return thisInterface
            End If
        Next

        Return New InterfaceZ

    End Function

    ''' <summary>
    ''' Names come back in the order of Interfaces, with duplicates kept.
    ''' </summary>
    Public Function GetAllInterfacesNames() As ArrayList
        Dim names As New ArrayList
        Dim thisInterface As InterfaceZ
        For Each thisInterface In Me.InterfacesObj
            names.Add(thisInterface.Name)
        Next
        Return names

    End Function

    ''' <summary>
    ''' Every object reachable from this router, including nested lists and the AppSec dictionary,
    ''' must be marked Serializable, or Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim NewRouter As Router
        Dim GenericSerializerObj As New BinaryFormatter
        Dim streamObj As New MemoryStream
        GenericSerializerObj.Serialize(streamObj, Me)
        ' Serialize leaves the stream positioned at its end, so the stream must be rewound for
        ' Deserialize to read from the start.
        streamObj.Seek(0, SeekOrigin.Begin)
        NewRouter = CType(GenericSerializerObj.Deserialize(streamObj), Router)
        Return NewRouter
    End Function

    ''' <summary>
    ''' Returns -1 for a Nothing or empty name, or when no pool matches. Otherwise it returns the
    ''' index of the first pool whose Name equals the argument.
    ''' </summary>
    Public Function GetIndexOfDhcpPoolByName(ByVal pDhcpPoolName As String) As Integer
        If Not String.IsNullOrEmpty(pDhcpPoolName) AndAlso Not DhcpPoolsObj Is Nothing Then
            For Index As Integer = 0 To DhcpPoolsObj.Count - 1
                If pDhcpPoolName = DhcpPoolsObj(Index).Name Then
                    Return Index
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Compares two lists as multisets using RoutingProtocolEqualityComparer, so order does not
    ''' matter but duplicate counts do. Two references to the same list, including both being
    ''' Nothing, count as equal; a single Nothing does not.
    ''' </summary>
    Public Shared Function RoutingProtocolUnorderedEquals(ByVal listA As IList(Of IRoutingProtocol), ByVal listB As IList(Of IRoutingProtocol)) As Boolean
        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If

        ' Tallies listA items per comparer-equal key. Example: A = [p, q, p] gives p:2 and q:1. B
        ' = [p, p, q] brings both tallies to 0 and returns True, while B = [p, q, q] finds q
        ' already at 0 and returns False.
        Dim counts As New Dictionary(Of IRoutingProtocol, Integer)(New RoutingProtocolEqualityComparer)

        For Each aListItem As IRoutingProtocol In listA
            Dim count As Integer
            If counts.TryGetValue(aListItem, count) Then
                counts(aListItem) = count + 1
            Else
                counts.Add(aListItem, 1)
            End If
        Next

        For Each aListItem As IRoutingProtocol In listB
            Dim count As Integer
            If counts.TryGetValue(aListItem, count) Then
                If count = 0 Then
                    Return False
                Else
                    counts(aListItem) = count - 1
                End If
            Else
                Return False
            End If
        Next

        ' Confirms that every tally reached zero after listB consumed them.
        For Each count As Integer In counts.Values
            If count <> 0 Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Stops at the first section that differs. Only the sections held in this class are compared;
    ''' DhcpPools and inherited Device values such as the host name are not examined.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As Router) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If Not AppSec.Policy.UnorderedEquals(Me.AppSecPolicies, obj.AppSecPolicies) Then
            Return False
        End If
        If Not AccessList.UnorderedEquals(Me.AccessLists, obj.AccessLists) Then
            Return False
        End If

        If Not Me.Crypto.ValueEquals(obj.Crypto) Then
            Return False
        End If

        If Me.DHCPServerConfigured <> obj.DHCPServerConfigured Then
            Return False
        End If

        If Not Me.TimeoutsAndThresholds.ValueEquals(obj.TimeoutsAndThresholds) Then
            Return False
        End If

        If Not InterfaceZ.UnorderedEquals(Me.Interfaces, obj.Interfaces) Then
            Return False
        End If

        If Not LocalPool.UnorderedEquals(Me.LocalPools, obj.LocalPools) Then
            Return False
        End If

        If Me.NumStaticRoutes <> obj.NumStaticRoutes Then
            Return False
        End If

        If Not SDMClasses.PolicyMap.UnorderedEquals(Me.PolicyMap, obj.PolicyMap) Then
            Return False
        End If

        If Not Router.RoutingProtocolUnorderedEquals(Me.RoutingProtocols, obj.RoutingProtocols) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Each Set method below assigns one inherited Device property directly, without validation.
    ''' </summary>
    Public Sub SetDomainName(ByVal domainName As String)
        Me.DomainName = domainName
    End Sub

    Public Sub SetEnableLevel(ByVal enableLevel As Integer)
        Me.EnableLevel = enableLevel
    End Sub

    Public Sub SetEnablePassword(ByVal enablePass As String)
        Me.EnablePassword = enablePass
    End Sub

    Public Sub SetEnableSecret(ByVal enableSecret As String)
        Me.EnableSecret = enableSecret
    End Sub

    Public Sub SetHostname(ByVal hostname As String)
        Me.Hostname = hostname
    End Sub

    Public Sub SetIOSVersion(ByVal version As String)
        Me.IOSVersion = version
    End Sub

    Public Sub SetModelType(ByVal modelType As String)
        Me.ModelType = modelType
    End Sub

    Public Sub SetSDMVersion(ByVal sdmVersion As String)
        Me.SDMVersion = sdmVersion
    End Sub

    Public Sub SetTotalFlashCapacity(ByVal capacity As String)
        Me.TotalFlashCapacity = capacity
    End Sub

    Public Sub SetTotalMem(ByVal totalMem As String)
        Me.TotalMem = totalMem
    End Sub

    ''' <summary>
    ''' Types are compared by full type name, so only an exact InterfaceZ is added; any other type,
    ''' including a subclass, is dropped without notice. The preallocated toAdd only supplies that
    ''' type name. A Nothing result from deserialization would throw at GetType.
    ''' </summary>
    Public Sub AddInterface(ByVal thisInterface As String)
        Dim tempObj As New BosonSerialization.Serializer
        Dim toAdd As New InterfaceZ
        Dim tempInterface As Object = tempObj.DeserializeObject(thisInterface)
        If toAdd.GetType.ToString = tempInterface.GetType.ToString Then
            toAdd = CType(tempInterface, InterfaceZ)
            Me.InterfacesObj.Add(toAdd)
        End If
    End Sub

    Public Sub AddAccessList(ByVal thisACL As String)
        Dim tempObj As New BosonSerialization.Serializer
        Dim toAdd As New AccessList
        Dim tempACL As Object = tempObj.DeserializeObject(thisACL)
        If toAdd.GetType.ToString = tempACL.GetType.ToString Then
            toAdd = CType(tempACL, AccessList)
            Me.AccessListsObj.Add(toAdd)
        End If
    End Sub

    Public Sub AddLocalPool(ByVal thisPool As String)
        Dim tempObj As New BosonSerialization.Serializer
        Dim tempPool As Object
        Dim toAdd As New LocalPool
        tempPool = tempObj.DeserializeObject(thisPool)
        If toAdd.GetType.ToString = tempPool.GetType.ToString Then
            toAdd = CType(tempPool, LocalPool)
            Me.LocalPoolsObj.Add(toAdd)
        End If

    End Sub

    ''' <summary>
    ''' Appends to the PolicyMap list and follows the same exact-type rule as AddInterface.
    ''' </summary>
    Public Sub AddQoSPolicy(ByVal thisPolicy As String)
        Dim tempObj As New BosonSerialization.Serializer
        Dim tempPolicy As Object
        Dim toAdd As New PolicyMap
        tempPolicy = tempObj.DeserializeObject(thisPolicy)
        If toAdd.GetType.ToString = tempPolicy.GetType.ToString Then
            toAdd = CType(tempPolicy, PolicyMap)
            Me.PolicyMapsObj.Add(toAdd)
        End If
    End Sub

    Public Sub AddDhcpPool(ByVal pDhcpPool As String)
        Dim ser As New BosonSerialization.Serializer
        Dim tempPool As Object = ser.DeserializeObject(pDhcpPool)
        ' Follows the same exact-type rule as the other Add methods, but takes the expected name
        ' from GetType(DhcpPool) instead of a throwaway instance.
        If GetType(DhcpPool).ToString = tempPool.GetType.ToString Then
            Dim dhcpPool As DhcpPool = CType(tempPool, DhcpPool)
            DhcpPoolsObj.Add(dhcpPool)
        End If
    End Sub

End Class
