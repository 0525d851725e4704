' Describes one DHCP address pool and turns it into router configuration lines. These are a pool
' block with network, domain, DNS, default-router, NetBIOS, import and lease settings, followed by
' excluded-address lines that keep the host addresses outside StartingIP to EndingIP out of the
' pool. The two-list GetCommands compares a new list with an old one. It emits full blocks for new
' pools that have no equal pool in the old list, and "no ip dhcp pool" lines for old pools whose
' name is gone. Exists and ValueEquals supply the equality that this comparison uses.
<ComClass("e10daa4b-cb07-4f45-bbce-5c85b0d01961", "bfaddcfb-d24f-44b2-b3f7-a49eda2f8aca", "a52c32ea-9565-4dea-b4b5-071c22a47a71")> _
<Serializable()> _
Partial Public Class DhcpPool
    Implements ICopy(Of DhcpPool)
    Implements ICloneable
    Implements ICommandBuilder(Of DhcpPool)

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "e10daa4b-cb07-4f45-bbce-5c85b0d01961"
    Public Const InterfaceId As String = "bfaddcfb-d24f-44b2-b3f7-a49eda2f8aca"
    Public Const EventsId As String = "a52c32ea-9565-4dea-b4b5-071c22a47a71"
#End Region

    Sub New()
        MyBase.New()
        ' The IP-backed properties dereference mPoolNetwork, mStartingIP and mEndingIP, so these
        ' fields must hold objects before any of those properties is read or written.
        Me.Initialize()
    End Sub

    Private mName As String
    ''' <summary>
    ''' One IPAddress object carries both the pool's network and its mask; PoolNetwork and PoolMask
    ''' each work on a part of it.
    ''' </summary>
    Private mPoolNetwork As IPAddress
    Private mStartingIP As IPAddress
    Private mEndingIP As IPAddress
    Private mDnsServer1 As String
    Private mDnsServer2 As String
    Private mDomainName As String
    Private mWinsServer1 As String
    Private mWinsServer2 As String
    Private mDefaultRouter As String
    Private mImportEnabled As Boolean
    ''' <summary>
    ''' Lease length. Only Days, Hours and Minutes reach the generated lease line, so seconds are
    ''' dropped.
    ''' </summary>
    Private mLeaseData As TimeSpan
    ''' <summary>
    ''' Stored and exposed through IsLeaseDefined only; neither ValueEquals nor the command builders
    ''' read it.
    ''' </summary>
    Private mLeaseDefined As Boolean

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Public Property PoolNetwork() As String
        Get
            ' The setter assigns the object's IP, while this getter returns its Network member, so
            ' the value read back comes from the IPAddress class rather than straight from what
            ' was written.
            Return mPoolNetwork.Network
        End Get
        Set(ByVal value As String)
            mPoolNetwork.IP = value
        End Set
    End Property
    Public Property PoolMask() As String
        Get
            Return mPoolNetwork.SubnetMask
        End Get
        Set(ByVal value As String)
            'An exception is thrown by IPAddress.SubnetMask.
            If IPAddress.IsSubnetValid(value) Then
                ' A mask that fails IsSubnetValid is dropped without an error, and the previous
                ' mask stays in place.
                mPoolNetwork.SubnetMask = value
            End If
        End Set
    End Property
    Public Property StartingIP() As String
        Get
            Return mStartingIP.IP
        End Get
        Set(ByVal value As String)
            mStartingIP.IP = value
        End Set
    End Property
    Public Property EndingIP() As String
        Get
            Return mEndingIP.IP
        End Get
        Set(ByVal value As String)
            mEndingIP.IP = value
        End Set
    End Property
    Public Property DnsServer1() As String
        Get
            Return mDnsServer1
        End Get
        Set(ByVal value As String)
            mDnsServer1 = value
        End Set
    End Property
    Public Property DnsServer2() As String
        Get
            Return mDnsServer2
        End Get
        Set(ByVal value As String)
            mDnsServer2 = value
        End Set
    End Property
    Public Property DomainName() As String
        Get
            Return mDomainName
        End Get
        Set(ByVal value As String)
            mDomainName = value
        End Set
    End Property
    Public Property WinsServer1() As String
        Get
            Return mWinsServer1
        End Get
        Set(ByVal value As String)
            mWinsServer1 = value
        End Set
    End Property
    Public Property WinsServer2() As String
        Get
            Return mWinsServer2
        End Get
        Set(ByVal value As String)
            mWinsServer2 = value
        End Set
    End Property
    Public Property DefaultRouter() As String
        Get
            Return mDefaultRouter
        End Get
        Set(ByVal value As String)
            mDefaultRouter = value
        End Set
    End Property
    Public Property ImportEnabled() As Boolean
        Get
            Return mImportEnabled
        End Get
        Set(ByVal value As Boolean)
            mImportEnabled = value
        End Set
    End Property
    Public Property LeaseExpiration() As TimeSpan
        Get
            Return mLeaseData
        End Get
        Set(ByVal value As TimeSpan)
            mLeaseData = value
        End Set
    End Property
    Public Property IsLeaseDefined() As Boolean
        Get
            Return mLeaseDefined
        End Get
        Set(ByVal value As Boolean)
            mLeaseDefined = value
        End Set
    End Property

#Region "Commands Builder"

    ''' <summary>
    ''' Builds the lease sub-command from whole days, then hours, then minutes, as space-separated
    ''' numbers.
    ''' </summary>
    Private Function GetLeaseCommands() As String
        Dim tLease As String           'Main command.

        tLease = "lease " & LeaseExpiration.Days
        ' Hours are written whenever hours or minutes are non-zero, because minutes can only
        ' follow an hours field. For example, 3 days 0 h 30 min gives "lease 3 0 30", 1 day 4 h 0
        ' min gives "lease 1 4", and exactly 7 days gives "lease 7".
        If LeaseExpiration.Hours > 0 OrElse ((LeaseExpiration.Hours = 0) AndAlso (LeaseExpiration.Minutes > 0)) Then
            tLease &= " " & LeaseExpiration.Hours
            If LeaseExpiration.Minutes > 0 Then tLease &= " " & LeaseExpiration.Minutes
        End If

        Return tLease
    End Function

    ''' <summary>
    ''' Excludes every host address of the subnet that lies outside StartingIP to EndingIP. Network
    ''' and broadcast addresses are never listed, and a gap of one address produces a single-address
    ''' command instead of a range.
    ''' </summary>
    Private Function GetExcludedIPCommands() As ArrayList
        Dim tExcludedIPCommands As New ArrayList
        Dim pStart, pEnd, nwStart, nwEnd As Double

        ' If any of the four values is empty, the method returns an empty list and skips the range
        ' check.
        If Not String.IsNullOrEmpty(PoolNetwork) AndAlso Not String.IsNullOrEmpty(PoolMask) AndAlso Not String.IsNullOrEmpty(StartingIP) AndAlso Not String.IsNullOrEmpty(EndingIP) Then
            ' Addresses are turned into numbers so that neighbours can be reached by adding or
            ' subtracting 1, then turned back with DecimalToIPString.
            nwStart = IPAddress.IPToDecimal(IPAddress.GetNetwork(PoolMask, PoolNetwork))
            nwEnd = IPAddress.IPToDecimal(IPAddress.GetBroadcast(PoolMask, PoolNetwork))
            pStart = IPAddress.IPToDecimal(StartingIP)
            pEnd = IPAddress.IPToDecimal(EndingIP)
            ' The pool must run forward and lie inside network to broadcast. If not, the exception
            ' reaches the GetCommands caller.
            If pStart > pEnd OrElse pStart < nwStart OrElse pEnd > nwEnd Then Throw New Exception("Bad Starting and Ending IP for the given range.")

            If pStart = nwStart + 2 Then
                tExcludedIPCommands.Add("ip dhcp excluded-address " & IPAddress.DecimalToIPString(nwStart + 1))
            ElseIf pStart <> nwStart + 1 And pStart <> nwStart Then
                tExcludedIPCommands.Add("ip dhcp excluded-address " & IPAddress.DecimalToIPString(nwStart + 1) & " " & IPAddress.DecimalToIPString(pStart - 1))
            End If

            ' This mirrors the low side. On the same /24, an end of .253 excludes .254, and an end
            ' of .200 excludes .201 to .254. An end of .254 or .255 adds nothing.
            If pEnd = nwEnd - 2 Then
                tExcludedIPCommands.Add("ip dhcp excluded-address " & IPAddress.DecimalToIPString(nwEnd - 1))
            ElseIf pEnd <> nwEnd - 1 And pEnd <> nwEnd Then
                tExcludedIPCommands.Add("ip dhcp excluded-address " & IPAddress.DecimalToIPString(pEnd + 1) & " " & IPAddress.DecimalToIPString(nwEnd - 1))
            End If
        End If

        Return tExcludedIPCommands
    End Function
#End Region

#Region "IO Lists management"
    ''' <summary>
    ''' Returns the index of the first pool in thisList that is value-equal to this one, or -1 when
    ''' the list is Nothing or holds no match.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of DhcpPool)) As Integer Implements ICommandBuilder(Of DhcpPool).Exists
        Dim tReturn As Integer = -1
        Dim i As Integer
        Dim tDhcp As DhcpPool

        If thisList Is Nothing Then Return tReturn

        For i = 0 To thisList.Count - 1
            tDhcp = thisList.Item(i)
            If Me.ValueEquals(tDhcp) Then Exit For
        Next

        ' When no match is found, the For loop leaves i equal to Count, so i < Count tells a hit
        ' from a full pass. An empty list ends with i = 0 and Count = 0, which gives -1.
        If i < thisList.Count And thisList.Count > 0 Then
            tReturn = i
        End If

        Return tReturn
    End Function


    ''' <summary>
    ''' Compares field by field and stops at the first difference. VB string operators treat Nothing
    ''' and "" as equal, so an unset server counts the same as an empty one.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal pObj As DhcpPool) As Boolean
        If pObj Is Nothing Then Return False

        If Me.mName <> pObj.mName Then Return False
        If Me.mDefaultRouter <> pObj.mDefaultRouter Then Return False
        If Me.mDnsServer1 <> pObj.mDnsServer1 Then Return False
        If Me.mDnsServer2 <> pObj.mDnsServer2 Then Return False
        If Me.mDomainName <> pObj.mDomainName Then Return False
        If Not Me.mEndingIP.Equals(pObj.mEndingIP) Then Return False
        If Not Me.mStartingIP.Equals(pObj.mStartingIP) Then Return False
        If Me.mLeaseData <> pObj.mLeaseData Then Return False
        If Me.mImportEnabled <> pObj.mImportEnabled Then Return False
        If Not Me.mPoolNetwork.Equals(pObj.mPoolNetwork) Then Return False
        If Me.mWinsServer1 <> pObj.mWinsServer1 Then Return False
        If Me.mWinsServer2 <> pObj.mWinsServer2 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Both lists must be non-null, because each one is walked by Count. The output has all
    ''' additions first and all removals after them, in list order.
    ''' </summary>
    Public Overloads Function GetCommands(ByVal newList As List(Of DhcpPool), ByVal oldList As List(Of DhcpPool)) As ArrayList Implements ICommandBuilder(Of DhcpPool).GetCommands
        Dim tCommands As New ArrayList
        Dim i As Integer
        Dim tSrc As DhcpPool
        Dim tStr As String

        For i = 0 To newList.Count - 1
            tSrc = newList.Item(i)
            ' The per-item overload returns nothing when an equal pool is already in oldList. A
            ' pool that changed under an existing name therefore gets its whole block written
            ' again.
            tCommands.AddRange(tSrc.GetCommands(tSrc, oldList))
        Next

        For i = 0 To oldList.Count - 1
            tSrc = oldList.Item(i)
            ' An old pool is removed only when no new pool equals it and no new pool shares its
            ' name. This keeps a renamed-in-place edit from being deleted right after the first
            ' loop rewrote it.
            If tSrc.Exists(newList) < 0 AndAlso Not newList.Exists(Function(p) p.Name = tSrc.Name) Then
                ' No pool of newList has tSrc's name, so this call returns the full block and Item(0)
                ' is "ip dhcp pool <Name>". The removal therefore reads "no ip dhcp pool <Name>".
                tStr = "no " & tSrc.GetCommands(tSrc, newList).Item(0).ToString
                tCommands.Add(tStr)
            End If
        Next

        Return tCommands
    End Function


    Public Overloads Function GetCommands(ByVal thisItem As DhcpPool) As ArrayList Implements ICommandBuilder(Of DhcpPool).GetCommands
        ' An empty comparison list never matches, so this always returns the full block for
        ' thisItem.
        Return GetCommands(thisItem, New List(Of DhcpPool))
    End Function


    ''' <summary>
    ''' Returns an empty list when an equal pool is already in thisList. Every line is read from
    ''' thisItem.
    ''' </summary>
    Public Overloads Function GetCommands(ByVal thisItem As DhcpPool, ByVal thisList As List(Of DhcpPool)) As ArrayList Implements ICommandBuilder(Of DhcpPool).GetCommands
        Dim tCommands As New ArrayList
        Dim pos As Integer

        pos = thisItem.Exists(thisList)
        If pos >= 0 Then Return tCommands    'As the item already exists.

        ' Sub-commands carry a leading space to indent them under the pool header.
        tCommands.Add("ip dhcp pool " & thisItem.Name)
        tCommands.Add(" network " & thisItem.PoolNetwork & " " & thisItem.PoolMask)
        If Not String.IsNullOrEmpty(thisItem.DomainName) Then tCommands.Add(" domain-name " & thisItem.DomainName)
        ' Both DNS servers go on one line. When only the second is set, it is written alone.
        ' NetBIOS servers below follow the same rule.
        If Not String.IsNullOrEmpty(thisItem.DnsServer1) Or Not String.IsNullOrEmpty(thisItem.DnsServer2) Then
            If Not String.IsNullOrEmpty(thisItem.DnsServer1) Then
                tCommands.Add(" dns-server " & thisItem.DnsServer1 & If(String.IsNullOrEmpty(thisItem.DnsServer2), "", " " & thisItem.DnsServer2))
            Else
                tCommands.Add(" dns-server " & thisItem.DnsServer2)
            End If
        End If
        If Not String.IsNullOrEmpty(thisItem.DefaultRouter) Then tCommands.Add(" default-router " & thisItem.DefaultRouter)
        If Not String.IsNullOrEmpty(thisItem.WinsServer1) Or Not String.IsNullOrEmpty(thisItem.WinsServer2) Then
            If Not String.IsNullOrEmpty(thisItem.WinsServer1) Then
                tCommands.Add(" netbios-name-server " & thisItem.WinsServer1 & If(String.IsNullOrEmpty(thisItem.WinsServer2), "", " " & thisItem.WinsServer2))
            Else
                tCommands.Add(" netbios-name-server " & thisItem.WinsServer2)
            End If
        End If
        If thisItem.ImportEnabled Then tCommands.Add(" import all")
        ' The lease line is always written, even for a zero TimeSpan, which gives "lease 0".
        tCommands.Add(" " & thisItem.GetLeaseCommands())
        tCommands.Add(" exit")
        ' The excluded-address lines come after " exit", so they sit outside the pool block. Any
        ' range exception from GetExcludedIPCommands is thrown only here, after the earlier lines
        ' were built.
        tCommands.AddRange(thisItem.GetExcludedIPCommands())

        Return tCommands
    End Function
#End Region

End Class
