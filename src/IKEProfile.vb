' IKEProfile holds the settings of one ISAKMP profile and turns the differences between two lists
' of profiles into CLI command lines. The list overload of GetCommands sends each new profile
' through the per-profile overload against the old list, then emits a "no" line for each old
' profile missing from the new list. Profiles are matched by Name alone through Exists, while
' ValueEquals compares all eight properties to decide whether a matched profile needs any lines at
' all. Copy and Clone duplicate the same eight properties, and UnorderedEquals compares two lists
' as multisets through an external equality comparer.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices

<Serializable(), ComClass(IKEProfile.ClassId, IKEProfile.InterfaceId, IKEProfile.EventsId)> Public Class IKEProfile
    Implements ICopy(Of IKEProfile)
    Implements ICommandBuilder(Of IKEProfile)
    Implements ICloneable
    #Region "COM GUIDs"
    ''' <summary>
    ''' These constants are the identities the ComClass attribute publishes to COM, so changing them
    ''' changes the registered class, interface and events identity.
    ''' </summary>
    Public Const ClassId As String = "aa28c726-f6ed-4c55-a177-971c0ae69464"
    Public Const InterfaceId As String = "2aa66209-3011-48e7-ad81-6cb16f191fb2"
    Public Const EventsId As String = "7d9a0dcb-f35a-4058-ad42-02f6ff4ac637"
    #End Region

    'Default constructor with default values
    Public Sub New()
        MyBase.New()
    End Sub

    #Region "Public Properties"
    ''' <summary>
    ''' Name is the only key Exists uses to pair a profile with one in another list.
    ''' </summary>
    Private NameObj As String = ""
    Public Property Name() As String
        Get
            Return NameObj
        End Get
        Set(ByVal value As String)
            NameObj = value
        End Set
    End Property

    ''' <summary>
    ''' GetCommands never writes this value, so a profile that differs only here still gets its
    ''' header and " exit" line with nothing between them.
    ''' </summary>
    Private MatchIdentityTypeObj As String = ""
    Public Property MatchIdentityType() As String
        Get
            Return MatchIdentityTypeObj
        End Get
        Set(ByVal value As String)
            MatchIdentityTypeObj = value
        End Set
    End Property

    Private MatchGroupObj As String = ""
    Public Property MatchGroup() As String
        Get
            Return MatchGroupObj
        End Get
        Set(ByVal value As String)
            MatchGroupObj = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, which a new profile still emits as " virtual-template 0".
    ''' </summary>
    Private VirtualTunnelInterfaceObj As Integer
    Public Property VirtualTunnelInterface() As Integer
        Get
            Return VirtualTunnelInterfaceObj
        End Get
        Set(ByVal value As Integer)
            VirtualTunnelInterfaceObj = value
        End Set
    End Property

    ''' <summary>
    ''' Only whether this value changed matters; its text is never emitted, and any change produces
    ''' the fixed " client configuration address respond" line.
    ''' </summary>
    Private ModeConfigurationObj As String = ""
    Public Property ModeConfiguration() As String
        Get
            Return ModeConfigurationObj
        End Get
        Set(ByVal value As String)
            ModeConfigurationObj = value
        End Set
    End Property

    Private GroupPolicyAaaAuthObj As String = ""
    Public Property GroupPolicyAaaAuth() As String
        Get
            Return GroupPolicyAaaAuthObj
        End Get
        Set(ByVal value As String)
            GroupPolicyAaaAuthObj = value
        End Set
    End Property

    ''' <summary>
    ''' Like DeadPeerDetection below, this is compared and copied but never turned into a command
    ''' line.
    ''' </summary>
    Private PerUsePolicyFromAaaServerObj As Boolean
    Public Property PerUsePolicyFromAaaServer() As Boolean
        Get
            Return PerUsePolicyFromAaaServerObj
        End Get
        Set(ByVal value As Boolean)
            PerUsePolicyFromAaaServerObj = value
        End Set
    End Property

    Private DeadPeerDetectionObj As Boolean
    Public Property DeadPeerDetection() As Boolean
        Get
            Return DeadPeerDetectionObj
        End Get
        Set(ByVal value As Boolean)
            DeadPeerDetectionObj = value
        End Set
    End Property
    #End Region

    #Region "Public Methods"

    'Generate a list of commands from a list of profiles
    Public Function GetCommands(ByVal newList As List(Of IKEProfile), ByVal oldList As List(Of IKEProfile)) As ArrayList Implements ICommandBuilder(Of IKEProfile).GetCommands

        ' Me is not read here; the result depends only on the two lists, and neither list may be
        ' Nothing because .Count is read on both.
        Dim Builder As New ArrayList
        Dim newProfile As IKEProfile
        Dim stringTemp As String

        Dim index As Integer
        ' The first pass emits create or modify blocks for every profile in the new list, in list
        ' order.
        For index = 0 To newList.Count - 1
            newProfile = newList.Item(index)
            Builder.AddRange(newProfile.GetCommands(newProfile, oldList))
        Next

        ' The second pass runs after all additions so that removals come last in the output.
        For index = 0 To oldList.Count - 1
            newProfile = oldList.Item(index)
            If newProfile.Exists(newList) < 0 Then
                ' The profile is absent from newList, so the per-profile overload takes its
                ' full-block branch, whose first line is the header; for an old profile "VPN1"
                ' this yields "no crypto isakmp profile VPN1".
                stringTemp = "no " & newProfile.GetCommands(newProfile, newList).Item(0).ToString
                Builder.Add(stringTemp)
            End If
        Next

        Return Builder
    End Function

    'Generates commands to change from a value of profile in old profile to a value in new profile
    Public Function GetCommands(ByVal thisProfile As IKEProfile, ByVal thisList As List(Of IKEProfile)) As ArrayList Implements ICommandBuilder(Of IKEProfile).GetCommands

        Dim Builder As New ArrayList
        ' The result is the position of the first profile in thisList with the same Name, or -1.
        Dim index As Integer = thisProfile.Exists(thisList)

        'If policy is found in the list and it is different, then record changes in corresponding modified collection
        If index >= 0 Then
            Dim oldProfile As IKEProfile = thisList.Item(index)
            ' Identical profiles produce an empty list, so unchanged profiles add nothing to the
            ' output.
            If Not oldProfile.ValueEquals(thisProfile) Then

                ' Only the changed settings follow the header; for example, old
                ' VirtualTunnelInterface 1 and new 2 with all else equal gives "crypto isakmp
                ' profile P", " virtual-template 2", " exit".
                Builder.Add("crypto isakmp profile " & thisProfile.Name)
                If oldProfile.GroupPolicyAaaAuth <> thisProfile.GroupPolicyAaaAuth Then _
                Builder.Add(" isakmp authorization list " & thisProfile.GroupPolicyAaaAuth)
                If oldProfile.MatchGroup <> thisProfile.MatchGroup Then _
                Builder.Add(" match identity group " & thisProfile.MatchGroup)
                If oldProfile.ModeConfiguration <> thisProfile.ModeConfiguration Then Builder.Add(" client configuration address respond")
                If oldProfile.VirtualTunnelInterface <> thisProfile.VirtualTunnelInterface Then Builder.Add(" virtual-template " & thisProfile.VirtualTunnelInterface.ToString)
                Builder.Add(" exit")

            End If

        Else
            ' An unmatched profile gets all six lines whatever its values, so an empty MatchGroup
            ' still emits " match identity group " with nothing after it.
            Builder.Add("crypto isakmp profile " & thisProfile.Name)
            Builder.Add(" isakmp authorization list " & thisProfile.GroupPolicyAaaAuth)
            Builder.Add(" match identity group " & thisProfile.MatchGroup)
            Builder.Add(" client configuration address respond")
            Builder.Add(" virtual-template " & thisProfile.VirtualTunnelInterface.ToString)
            Builder.Add(" exit")

        End If

        Return Builder
    End Function

    'Generates commands to remove a segment of IKE POLICY configuration
    Public Function GetCommands(ByVal thisItem As IKEProfile) As ArrayList Implements ICommandBuilder(Of IKEProfile).GetCommands

        'Generate all CLI configuration statements for current profile against an empty list
        Return GetCommands(thisItem, New List(Of IKEProfile))

    End Function

    'Check to see if this Profile exists
    Public Function Exists(ByVal thisList As List(Of IKEProfile)) As Integer Implements ICommandBuilder(Of IKEProfile).Exists

        ' A Nothing list means no match, so -1.
        If Not thisList Is Nothing Then
            Dim index As Integer
            Dim thisProfile As IKEProfile
            For index = 0 To (thisList.Count - 1)
                thisProfile = thisList.Item(index)
                ' Exit For leaves index at the first match; without a match the loop ends with
                ' index equal to Count.
                If Name = thisProfile.Name Then Exit For
            Next

            ' For a list of three with no matching Name, index ends at 3 and -1 is returned; an
            ' empty list never enters the loop and also returns -1.
            If index < thisList.Count And thisList.Count > 0 Then
                Return index
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    'Copy members from sent object to this object
    Public Sub Copy(ByVal sO As IKEProfile) Implements ICopy(Of IKEProfile).Copy
        ' Every one of the eight properties on Me is overwritten; a Nothing source throws
        ' ArgumentException instead of leaving Me unchanged.
        If Not sO Is Nothing Then

            'Copying properties
            Name = sO.Name
            MatchIdentityType = sO.MatchIdentityType
            MatchGroup = sO.MatchGroup
            VirtualTunnelInterface = sO.VirtualTunnelInterface
            ModeConfiguration = sO.ModeConfiguration
            GroupPolicyAaaAuth = sO.GroupPolicyAaaAuth
            PerUsePolicyFromAaaServer = sO.PerUsePolicyFromAaaServer
            DeadPeerDetection = sO.DeadPeerDetection

        Else
            Throw New ArgumentException("Cannot copy a null value.")
        End If

    End Sub

    'Generates a duplicate of this Object
    Public Function Clone() As Object Implements ICloneable.Clone

        ' The copy is a new instance that gets the same eight values; it is returned as Object, so
        ' callers must cast it back to IKEProfile.
        Dim new_IKEProfile As New IKEProfile

        With new_IKEProfile

            'Copying properties
            .Name = Name
            .MatchIdentityType = MatchIdentityType
            .MatchGroup = MatchGroup
            .VirtualTunnelInterface = VirtualTunnelInterface
            .ModeConfiguration = ModeConfiguration
            .GroupPolicyAaaAuth = GroupPolicyAaaAuth
            .PerUsePolicyFromAaaServer = PerUsePolicyFromAaaServer
            .DeadPeerDetection = DeadPeerDetection

        End With

        Return new_IKEProfile

    End Function

    Public Shared Function UnorderedEquals(ByVal listA As IList(Of IKEProfile), ByVal listB As IList(Of IKEProfile)) As Boolean

        ' This also covers both lists being Nothing, which counts as equal.
        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        ' Different lengths cannot hold the same multiset, so the counting is skipped.
        If listA.Count <> listB.Count Then
            Return False
        End If

        ' Keys are matched by IkeProfileEqualityComparer rather than by reference, so separate
        ' instances it considers equal share one count.
        Dim d As Dictionary(Of IKEProfile, Integer) = New Dictionary(Of IKEProfile, Integer)(New EqualityComparers.IkeProfileEqualityComparer())
        Dim intValue As Integer

        For Each ikeProfile As IKEProfile In listA
            If d.TryGetValue(ikeProfile, intValue) Then
                d.Item(ikeProfile) = intValue + 1
            Else
                d.Add(ikeProfile, 1)
            End If
        Next

        ' Each item of listB uses up one occurrence from listA; with A=[p,p,q] and B=[p,q,q], the
        ' counts go p2 q1, then p1, q0, and the second q finds 0 and returns False.
        For Each objectIkeProfile As IKEProfile In listB
            If d.TryGetValue(objectIkeProfile, intValue) Then
                If intValue = 0 Then
                    Return False
                End If
                d.Item(objectIkeProfile) = intValue - 1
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

    Public Function ValueEquals(ByVal obj As IKEProfile) As Boolean

        ' Nothing is never equal to an existing profile.
        If obj Is Nothing Then
            Return False
        End If

        ' String comparisons use String.Equals, which is ordinal and case-sensitive; the first
        ' property that differs returns False.
        If Name.Equals(obj.Name) Then
            If MatchIdentityType.Equals(obj.MatchIdentityType) Then
                If MatchGroup.Equals(obj.MatchGroup) Then
                    If VirtualTunnelInterface.Equals(obj.VirtualTunnelInterface) Then
                        If ModeConfiguration.Equals(obj.ModeConfiguration) Then
                            If GroupPolicyAaaAuth.Equals(obj.GroupPolicyAaaAuth) Then
                                If PerUsePolicyFromAaaServer.Equals(obj.PerUsePolicyFromAaaServer) Then
                                    If DeadPeerDetection.Equals(obj.DeadPeerDetection) Then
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

        ' Reached only when all eight properties matched.
        Return True
    End Function

    #End Region

End Class
