Option Strict On

''' <summary>
''' Router interface identified by Name, which is TypeName followed directly by Number; lists of
''' these are counted, searched, cloned and compared by value.
''' </summary>
<Serializable(), ComClass(InterfaceZ.ClassId, InterfaceZ.InterfaceId, InterfaceZ.EventsId)> Public Class InterfaceZ
    Implements ICloneable
    #Region "COM GUIDs"
    Public Const ClassId As String = "25cce854-2947-4c6d-9940-a6aeabb9c93b"
    Public Const InterfaceId As String = "fab2a81f-6dcf-45f1-9a70-b54dd9a78b37"
    Public Const EventsId As String = "c02389f1-dc14-48cb-828f-c8255e1569c5"
    #End Region

#Region "Public Properties"

    Private NumberObj As String = ""
    Public ReadOnly Property Name() As String
        Get
            ' For example, TypeName "FastEthernet" and Number "0/1" give "FastEthernet0/1". There
            ' is no separator, and the value is rebuilt on every read.
            Return Me.TypeName & Me.NumberObj
        End Get
    End Property

    Public Property TypeName() As String
        Get
            Return TypeNameObj
        End Get

        Set(ByVal Value As String)
            Me.TypeNameObj = Value
        End Set
    End Property

    Public Property Number() As String
        Get
            Return Me.NumberObj
        End Get
        Set(ByVal Value As String)
            Me.NumberObj = Value
        End Set
    End Property

    Private TypeNameObj As String = ""
    Private TypeObj As IInterfaceType

    Public Property Type() As IInterfaceType
        Get
            Return Me.TypeObj
        End Get
        Set(ByVal Value As IInterfaceType)
            ' Setting Type also overwrites TypeName, so the two agree only until TypeName is set
            ' on its own. Value must not be Nothing, because its TypeName is read first.
            Me.TypeNameObj = Value.TypeName
            Me.TypeObj = Value
        End Set
    End Property

    Private IPAddressObj As New IPAddress
    Public Property IPAddress() As IPAddress
        Get
            Return Me.IPAddressObj
        End Get
        Set(ByVal Value As IPAddress)
            Me.IPAddressObj = Value
        End Set
    End Property

    Private ShutdownObj As Boolean
    Public Property IsShut() As Boolean
        Get
            Return Me.ShutdownObj
        End Get
        Set(ByVal Value As Boolean)
            Me.ShutdownObj = Value
        End Set
    End Property

    Private SetObj As Boolean
    Public ReadOnly Property IsSet() As Boolean
        Get

            Return Me.SetObj
        End Get
    End Property

    Private DescriptionObj As String = ""
    Public Property Description() As String
        Get
            Return Me.DescriptionObj
        End Get
        Set(ByVal Value As String)
            Me.DescriptionObj = Value
        End Set
    End Property

    Private AccessRuleInObj As New AccessList
    Public Property AccessRuleIn() As AccessList
        Get
            Return Me.AccessRuleInObj
        End Get
        Set(ByVal Value As AccessList)
            Me.AccessRuleInObj = Value
        End Set
    End Property

    Private AccessRuleOutObj As New AccessList
    Public Property AccessRuleOut() As AccessList
        Get
            Return Me.AccessRuleOutObj
        End Get
        Set(ByVal Value As AccessList)
            Me.AccessRuleOutObj = Value
        End Set
    End Property

    Private CryptoMapObj As New CryptoStaticMap
    Public Property CryptoMap() As CryptoStaticMap
        Get
            Return Me.CryptoMapObj
        End Get
        Set(ByVal Value As CryptoStaticMap)
            Me.CryptoMapObj = Value
        End Set
    End Property

    Private LineStatusObj As String = "down"
    ''' <summary>
    ''' Line status of this interface
    ''' </summary>
    ''' <value>String value. Should be up or down</value>
    ''' <remarks>For physical interfaces, this property indicates the physical state of the interface itself. If the interface is up, networking problems may exist beyond the interface. The line status for a logical interface is always the same as the physical interface on which it is configured.
    'If the interface is down, it typically indicates a problem with the interface itself (spoofing).
    '<br></br>
    'This property supersedes IsUp() method</remarks>
    Public Property LineStatus() As String
        Get
            Return Me.LineStatusObj
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Throw New ArgumentNullException("The line status must be up or down.")
            Else
                ' Stored values are always lowercase "up" or "down". "UP" becomes "up", and
                ' anything else, including "", becomes "down". IsUp and the counting methods
                ' compare against these exact lowercase strings.
                If Value.ToLower = "up" Then
                    Me.LineStatusObj = "up"
                Else
                    Me.LineStatusObj = "down"
                End If
            End If

        End Set
    End Property

    Private ProtocolStatusObj As String = "down"
    ''' <summary>
    ''' Protocol status of this interface
    ''' </summary>
    ''' <value>String value. Should be up or down</value>
    ''' <remarks>This line protocol status property shows the state of the line protocol or protocol configured on the interface. The line protocol status is based on the protocol's receipt of keepalives. If the interface is up, networking problems may exist beyond the interface. The line protocol status for a logical interface is always the same as the physical interface on which it is configured. <br></br>
    '''If the interface is down, it typically indicates a problem with the physical layer, such as the cable, hardware or both. <br></br>
    ''' This property supersedes IsUp() method</remarks>
    Public Property ProtocolStatus() As String
        Get
            Return Me.ProtocolStatusObj
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Throw New ArgumentNullException("The line status must be up or down.")
            Else
                ' Normalised the same way as LineStatus.
                If Value.ToLower = "up" Then
                    Me.ProtocolStatusObj = "up"
                Else
                    Me.ProtocolStatusObj = "down"
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Composite status of the interface
    ''' </summary>
    ''' <value>Read only string up or down</value>
    ''' <remarks>Interface status is up if Line and Protocol status are up.
    '''Interface status is down in all other scenarios. </remarks>
    Public ReadOnly Property Status() As String
        Get

            ' Returns capitalised "Up" or "Down", unlike LineStatus and ProtocolStatus, so callers
            ' must compare it against these exact strings.
            If Me.IsUp Then
                Return "Up"
            Else
                Return "Down"
            End If

        End Get
    End Property

    ''' <summary>
    ''' Prevents address spoofing with broad array of malformed packets, selective blockage of specified addresses, and protection from Denial of Service (DoS) attacks.
    ''' </summary>
    ''' <remarks>The Cisco IOS Intrusion Prevention System (IPS) provides alternate library of packet signatures to detect and filter out packets from undesired addresses, referred to as ACL-Filter. It identifies malformed packets using an array of signatures create to meet the RFC 791 IP standard, malformed packet signatures (e.g. CERT/CC Advisory CA-97.28 IP Denial of Service) and selective Windows security signatures</remarks>
    Private AppSecPolicyInObj As New AppSec.Policy
    Public Property AppSecPolicyIn() As AppSec.Policy
        Get
            Return Me.AppSecPolicyInObj
        End Get
        Set(ByVal Value As AppSec.Policy)
            Me.AppSecPolicyInObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Prevents address spoofing with broad array of malformed packets, selective blockage of specified addresses, and protection from Denial of Service (DoS) attacks.
    ''' </summary>
    ''' <remarks>The Cisco IOS Intrusion Prevention System (IPS) provides alternate library of packet signatures to detect and filter out packets from undesired addresses, referred to as ACL-Filter. It identifies malformed packets using an array of signatures create to meet the RFC 791 IP standard, malformed packet signatures (e.g. CERT/CC Advisory CA-97.28 IP Denial of Service) and selective Windows security signatures</remarks>
    Private AppSecPolicyOutObj As New AppSec.Policy
    Public Property AppSecPolicyOut() As AppSec.Policy
        Get
            Return Me.AppSecPolicyOutObj
        End Get
        Set(ByVal Value As AppSec.Policy)
            Me.AppSecPolicyOutObj = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Indicates if the interface is up.
    ''' </summary>
    ''' <remarks>For interface to be up, both line and protocol status need to be up. </remarks>
    Public Function IsUp() As Boolean
        Dim Up As Boolean

        ' Both statuses are already lowercase from their setters, so plain equality is enough
        ' here.
        If (Me.LineStatus = "up" And Me.ProtocolStatus = "up") Then
            Up = True
        Else
            Up = False
        End If
        Return Up
    End Function

    ''' <summary>
    ''' Provides a count of interfaces that are up
    ''' </summary>
    ''' <param name="theList">List of interfaces to be evaluated</param>
    ''' <returns>Count of interfaces that are up</returns>
    ''' <remarks>
    ''' Given a list of interfaces, the function returns the total number up of the interfaces the list
    ''' 1. Iterate through list of interfaces and check line and protocol status for each interface.
    '''If both are up then increment a counter
    '''Return the count
    '''</remarks>
    Public Shared Function GetTotalUp(ByRef theList As List(Of InterfaceZ)) As Integer

        ' Every item must be non-null. The up test repeats IsUp inline, so the two must be kept in
        ' step if the rule changes.
        If theList Is Nothing Then
            Throw New ArgumentNullException("There are no interfaces in a null collection.")
        End If

        Dim anIface As InterfaceZ
        Dim i As Integer = 0
        Dim upCount As Integer = 0

        For i = 0 To theList.Count - 1
            anIface = theList.Item(i)

            If anIface.LineStatus = "up" And anIface.ProtocolStatus = "up" Then
                upCount = upCount + 1
            Else
                'do nothing
            End If
        Next

        Return upCount

    End Function

    ''' <summary>
    ''' Gets a count of total interfaces that are down in a list of interfaces
    ''' </summary>
    ''' <param name="theList">A list of interfaces to be checked</param>
    ''' <returns>Count of down interfaces in the list</returns>
    Public Shared Function GetTotalDown(ByRef theList As List(Of InterfaceZ)) As Integer

        If theList Is Nothing Then
            Throw New ArgumentNullException("There are no interfaces in a null collection.")
        End If

        ' Anything not up counts as down, including an interface with only one of its two statuses
        ' up. For example, five interfaces with two up gives three.
        Dim totalUp As Integer = GetTotalUp(theList)

        Return theList.Count - totalUp
    End Function

    'Given a list of interfaces, the function returns the total number of LAN type interfaces in the list
    ' 1. Iterate through list of interfaces and read the TypeName property 
    ' 2. If it is Ethernet or FastEthernet, increment a counter
    '3. Return the count
    ''' <summary>
    ''' Given a list of interfaces, retrieves total count of lan interfaces
    ''' </summary>
    ''' <param name="theList">A listing of interfaces to be evaluated. The list cannot be Nothing.</param>
    ''' <returns>Count of LAN interfaces</returns>
    Public Shared Function GetTotalLan(ByRef theList As List(Of InterfaceZ)) As Integer

        If theList Is Nothing Then
            Throw New ArgumentNullException("There are no interfaces in a null collection.")
        End If
        Dim anIface As InterfaceZ
        Dim total As Integer = 0

        For Each anIface In theList
            ' Only these two TypeName values count; other names, such as GigabitEthernet, fall
            ' outside both the LAN and the WAN totals.
            If anIface.TypeName = "Ethernet" Or anIface.TypeName = "FastEthernet" Then total = total + 1
        Next

        Return total
    End Function

    ''' <summary>
    ''' Given a list of interfaces, the function returns the total number of WAN type interfaces
    ''' </summary>
    ''' <param name="theList">A list of interfaces to be evaluated. The list cannot be Nothing.</param>
    ''' <returns>Count of WAN interfaces</returns>
    ''' 1. Iterate through list of interfaces and read the TypeName property
    ''' 2. If it is Serial or Bri, increment a counter
    '''3. Return the count
    Public Shared Function GetTotalWan(ByRef theList As List(Of InterfaceZ)) As Integer

        If theList Is Nothing Then
            Throw New ArgumentNullException("There are no interfaces in a null collection.")
        End If
        Dim anIface As InterfaceZ
        Dim total As Integer = 0

        For Each anIface In theList
            ' Only "Serial" and "Bri" count, so an interface can be in neither this total nor the
            ' LAN total.
            If anIface.TypeName = "Serial" Or anIface.TypeName = "Bri" Then total = total + 1
        Next

        Return total

    End Function

    ''' <summary>
    ''' Given an IP address and a list of interfaces, return the interface to which this IP is assigned
    ''' </summary>
    ''' <param name="inList">A list of interfaces that will be searched</param>
    ''' <returns>An interface that is assigned the specified IP address.</returns>
    Public Shared Function GetIFaceByIP(ByVal inList As List(Of InterfaceZ), ByVal theIP As String) As InterfaceZ

        If inList Is Nothing Then
            Throw New ArgumentNullException("There are no IP addresses in a null collection.")
        End If
        Dim anIFace As InterfaceZ
        For Each anIFace In inList
            ' Returns the first match, or Nothing when no interface carries theIP. Each item's
            ' IPAddress must be non-null.
            If anIFace.IPAddress.IP = theIP Then Return anIFace
        Next
        Return Nothing
    End Function

    'Generates a duplicate of this Object
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim newObj As New InterfaceZ

        With newObj

            'Copying properties
            .Number = Number
            ' The Type setter overwrites TypeName from Type, so TypeName is copied after it. The
            ' IInterfaceType object itself is shared, not duplicated, and a Nothing Type makes Clone
            ' throw.
            .Type = Type
            .TypeName = TypeName
            ' IPAddress, both access lists and the crypto map are replaced with their own clones,
            ' so edits to them on the copy do not reach this interface.
            .IPAddress = CType(Me.IPAddress.Clone(), IPAddress)
            .IsShut = IsShut
            .Description = Description
            .AccessRuleIn = CType(AccessRuleIn.Clone, AccessList)
            .AccessRuleOut = CType(AccessRuleOut.Clone, AccessList)
            .CryptoMap = CType(CryptoMap.Clone, CryptoStaticMap)
            ' Goes through the setter, which normalises the already lowercase value again.
            .LineStatus = LineStatus
            .ProtocolStatus = ProtocolStatus
            ' The copy keeps the Policy created by its own field initialiser and fills it, so it
            ' stays a separate object. A Nothing policy on the source becomes Nothing on the copy.
            If Me.AppSecPolicyIn IsNot Nothing Then
                .AppSecPolicyIn.CopyPolicy(AppSecPolicyIn)
                .AppSecPolicyIn.Name = AppSecPolicyIn.Name
            Else
                .AppSecPolicyIn = Nothing
            End If

            If Me.AppSecPolicyOut IsNot Nothing Then
                .AppSecPolicyOut.CopyPolicy(AppSecPolicyOut)
                .AppSecPolicyOut.Name = AppSecPolicyOut.Name
            Else
                .AppSecPolicyOut = Nothing
            End If

        End With
        Return newObj
    End Function

    ''' <summary>
    ''' Multiset comparison under InterfaceZEqualityComparer: order is ignored but repeat counts
    ''' must match. Two Nothing lists are equal through the reference check.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As IList(Of InterfaceZ), ByVal listB As IList(Of InterfaceZ)) As Boolean

        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If

        Dim d As Dictionary(Of InterfaceZ, Integer) = New Dictionary(Of InterfaceZ, Integer)(New EqualityComparers.InterfaceZEqualityComparer())
        Dim intValue As Integer

        For Each interfaceZA As InterfaceZ In listA
            If d.TryGetValue(interfaceZA, intValue) Then
                d.Item(interfaceZA) = intValue + 1
            Else
                d.Add(interfaceZA, 1)
            End If
        Next

        For Each interfaceZB As InterfaceZ In listB
            If d.TryGetValue(interfaceZB, intValue) Then
                If intValue = 0 Then
                    Return False
                End If
                d.Item(interfaceZB) = intValue - 1
            Else
                Return False
            End If
        Next

        For Each count As Integer In d.Values
            If count <> 0 Then
                Return False
            End If
        Next

        Return True

    End Function

    Public Function ValueEquals(ByVal obj As InterfaceZ) As Boolean

        If obj Is Nothing Then
            Return False
        End If

        ' Name covers both TypeName and Number. On this instance, Type, IPAddress, both access
        ' lists, the crypto map and both AppSec policies must be non-null, since ValueEquals is
        ' called on each of them.
        If Name.Equals(obj.Name) Then
            If IsShut.Equals(obj.IsShut) Then
                If IsSet.Equals(obj.IsSet) Then
                    If Description.Equals(obj.Description) Then
                        If Type.ValueEquals(obj.Type) Then
                            If IPAddress.ValueEquals(obj.IPAddress) Then
                                If AccessRuleIn.ValueEquals(obj.AccessRuleIn) Then
                                    If AccessRuleOut.ValueEquals(obj.AccessRuleOut) Then
                                        If CryptoMap.ValueEquals(obj.CryptoMap) Then
                                            If LineStatus.Equals(obj.LineStatus) Then
                                                If ProtocolStatus.Equals(obj.ProtocolStatus) Then
                                                    If AppSecPolicyIn.ValueEquals(obj.AppSecPolicyIn) Then
                                                        If AppSecPolicyOut.ValueEquals(obj.AppSecPolicyOut) Then
                                                        Else
                                                            Return False
                                                        End If
                                                    Else
                                                        Return False
                                                    End If
                                                Else
                                                    Return False
                                                End If
                                            Else
                                                Return False
                                            End If
                                        Else
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return True
    End Function
#End Region
End Class
