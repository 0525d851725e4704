' Holds one named application-security policy as a set of section objects (email, IM,
' peer-to-peer, URL filtering and filter servers, HTTP, header and content options, and grouped
' applications and protocols) and turns them into configuration command lines. getCommands walks
' the sections in a fixed order: first an application-firewall block for checked IM protocols,
' then inspect lines for checked protocols, then URL-filter lines. getDifferences gathers those
' commands for policies that newly appear in a dictionary. getCheckedApplications flattens the
' checked entries into one deduplicated binding list. CopyPolicy, ValueEquals and UnorderedEquals
' copy and compare policies section by section, and isAssociated checks by name whether any
' interface uses the policy.
Imports System.Runtime.InteropServices
Imports SDMClasses.AppSec
Namespace AppSec
''' <summary>
''' The ComClass attribute exposes the class to COM using the three GUID constants below.
''' Serializable marks instances for .NET serialization.
''' </summary>
<ComClass(Policy.classId, Policy.interfaceId, Policy.eventsId), _
Serializable()> _
Public Class Policy

#Region "COM GUIDs"
    ''' <summary>
    ''' COM clients identify the class, its interface and its event interface by these three values,
    ''' so changing any one of them makes the type look new to those clients.
    ''' </summary>
    Public Const classId As String = "68243FCB-1015-42e0-921D-84D43D3DC5FB"
    Public Const interfaceId As String = "7F444CC9-E06E-4c44-9779-0087A3DD30B2"
    Public Const eventsId As String = "501E6916-08C3-49bc-8E27-3FB2F9E21DAA"
#End Region
    ' Name
    Public Property Name() As String
    ''' <summary>
    ''' Each section property is auto-implemented with a New initializer, so every Policy starts
    ''' with its own section objects rather than Nothing; CopyPolicy later replaces some of these
    ''' instances outright.
    ''' </summary>
    Public Property Email() As New Email()
    Public Property IM() As New InstantMessaging()
    Public Property P2P() As New PeerToPeer()
    Public Property UrlFiltering() As New UrlFiltering()
    Public Property UrlFilterServers() As New UrlFilterServers()
    Public Property Http() As New HTTP()
    Public Property HeaderOptions() As New HeaderOptions
    Public Property ContentOptions() As New ContentOptions
    ''' <summary>
    ''' This backing field for ApplicationsAndProtocols is also created at construction, and the
    ''' setter below swaps the whole group object rather than its contents.
    ''' </summary>
    Private _ApplicationsAndProtcols As New ApplicationsAndProtocols()

    Public Property ApplicationsAndProtocols() As ApplicationsAndProtocols
        Get
            Return _ApplicationsAndProtcols
        End Get
        Set(ByVal value As ApplicationsAndProtocols)
            _ApplicationsAndProtcols = value
        End Set
    End Property

    ''' <summary>
    ''' Collects checked entries from the email, application-group, HTTP, header and content
    ''' sections into one list and adds up to two synthetic rows. It then removes duplicates and
    ''' copies the result into a new binding list. IM and peer-to-peer protocols are never listed
    ''' one by one here; they only decide whether the summary row is added.
    ''' </summary>
    Public Function getCheckedApplications() As ApplicationBindingList
        Dim checkedApps As New List(Of Application)
        checkedApps.AddRange(Email.getCheckedApplications())
        checkedApps.AddRange(ApplicationsAndProtocols.getCheckedApplications())
        checkedApps.AddRange(Http.getCheckedSettings())
        checkedApps.AddRange(HeaderOptions.getCheckedSettings())
        checkedApps.AddRange(ContentOptions.getCheckedSettings())

        ' One placeholder row stands for both the IM and the peer-to-peer sections whenever either
        ' has a checked protocol. It is built unchecked, with "default" alert and audit values,
        ' zero timeout and empty action and options.
        If IM.hasCheckedApplications() OrElse P2P.hasCheckedApplications() Then
            Dim AppSecApp As New Application()
            With AppSecApp
                .IsChecked = False
                .Name = "Application Security"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Action = ""
                .Options = ""
                .Description = "View/Edit Application Security"
            End With
            checkedApps.Add(AppSecApp)
        End If

        ' With URL filtering enabled an unchecked "http" row is added, and it may overlap a row
        ' from another section; the duplicate pass below runs afterwards so it sees this row too.
        If UrlFiltering.FilteringEnabled() Then
            ' Add HTTP
            Dim httpApp As New Application
            With httpApp
                .IsChecked = False
                .Name = "http"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Action = ""
                .Options = ""
                .Description = "HTTP Protocol"
            End With
            checkedApps.Add(httpApp)
        End If

        ' Deduplication runs after every section and synthetic row has been added, and its return
        ' value replaces the working list.
        checkedApps = Application.removeDuplicates(checkedApps)

        ' A new ApplicationBindingList is built on every call and filled from the plain list
        ' through Copy.
        Dim returnList As New ApplicationBindingList
        returnList.Copy(checkedApps)

        Return returnList
    End Function

    ''' <summary>
    ''' Appends the full getCommands output of every policy whose key is in newDictionary but not in
    ''' oldDictionary. Keys present in both dictionaries are skipped without comparing their
    ''' policies, and keys found only in oldDictionary add nothing. For example, old {A} and new {A,
    ''' B} yield only B's commands, in newDictionary's enumeration order.
    ''' </summary>
    Public Shared Function getDifferences(ByVal newDictionary As Dictionary(Of String, Policy), ByVal oldDictionary As Dictionary(Of String, Policy)) As List(Of String)
        Dim returnList As New List(Of String)
        Dim oldValue As New Policy
        For Each kvp As KeyValuePair(Of String, Policy) In newDictionary
            ' Key lookup uses oldDictionary's own comparer, so only whether the key exists
            ' decides; a policy filed under a new key counts as new.
            If (Not oldDictionary.TryGetValue(kvp.Key, oldValue)) Then
                returnList.AddRange(kvp.Value.getCommands())
            End If
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Builds command lines in a fixed order: the IM application-firewall policy (header,
    ''' per-protocol blocks, an http block, then inspect bindings), email inspect lines, URL-filter
    ''' domains, filter servers, and finally one inspect line per checked entry in each application
    ''' group. Name is embedded in most lines, so it should be set before calling. With nothing
    ''' checked, filtering off and no filter servers, the result is an empty list.
    ''' </summary>
    Public Function getCommands() As List(Of String)
        Dim returnList As New List(Of String)

        ' Check to see if we have an im application enabled.
        For Each app As Application In IM.Protocols
            ' The policy header is written at most once, at the first checked IM protocol, so
            ' every protocol block below nests under that single header.
            If (app.IsChecked) Then
                returnList.Add("appfw policy-name " + Name)
                Exit For
            End If
        Next

        ' Protocols are matched by exact, case-sensitive Name. A checked entry whose name matches
        ' none of the three strings emits no block but still caused the header above. Each block
        ' reads its Action and Alert from IM.Protocols indexed by the matching IMTypes member, not
        ' from the loop variable.
        For Each protocol As Application In IM.Protocols
            If (protocol.IsChecked AndAlso protocol.Name = "Yahoo Messenger") Then
                returnList.Add(" application im yahoo")
                ' Action is lowercased and compared to "block"; any other value, empty included,
                ' means allow. For example, Action "Block" with Alert "TRUE" gives "  service
                ' default action reset alarm", and Action "Allow" with Alert "no" gives "  service
                ' default action allow". A Nothing Action or Alert throws on ToLower.
                returnList.Add("  service default action " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Alert.ToLower() = "true", " alarm", ""))
                returnList.Add("  service text-chat action " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Alert.ToLower() = "true", " alarm", ""))
                ' Every listed server gets the same verdict, deny when Action is block and permit
                ' otherwise, so the whole host list flips together.
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name scs.msg.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name scsa.msg.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name scsb.msg.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name scsc.msg.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name scsd.msg.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name messenger.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name cs16.msg.dcn.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name cs19.msg.dcn.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name cs42.msg.dcn.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name cs53.msg.dcn.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name cs54.msg.dcn.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name ads1.vip.scd.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name radio1.launch.vip.dal.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name in1.msg.vip.re2.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name data1.my.vip.sc5.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name address1.pim.vip.mud.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name edit.messenger.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name http.pager.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name privacy.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name csa.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name csb.yahoo.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Action.ToLower() = "block", "deny", "permit") + " name csc.yahoo.com")
                ' audit-trail is "on" only when Alert lowercases to exactly "true"; any other text
                ' turns it off.
                returnList.Add("  audit-trail " + IIf(IM.Protocols(Message.IM.IMTypes.Yahoo).Alert.ToLower() = "true", "on", "off"))

                ' The two-space "exit" closes this application sub-block. Leading spaces in these
                ' strings encode nesting depth: one space inside the policy, two inside an
                ' application.
                returnList.Add("  exit")
            End If

            ' The same pattern as the block above, with its own shorter server list and settings
            ' read from the MSN index of IM.Protocols.
            If (protocol.IsChecked AndAlso protocol.Name = "MSN Messenger") Then ' messenger
                returnList.Add(" application im msn")
                returnList.Add("  service default action " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Alert.ToLower() = "true", " alarm", ""))
                returnList.Add("  service text-chat action " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Alert.ToLower() = "true", " alarm", ""))
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Action.ToLower() = "block", "deny", "permit") + " name messenger.hotmail.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Action.ToLower() = "block", "deny", "permit") + " name gateway.messenger.hotmail.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Action.ToLower() = "block", "deny", "permit") + " name webmessenger.msn.com")
                returnList.Add("  audit-trail " + IIf(IM.Protocols(Message.IM.IMTypes.MSN).Alert.ToLower() = "true", "on", "off"))

                returnList.Add("  exit")
            End If

            ' The third and last IM block, reading its settings from the AIM index. Each block
            ' ends with its own "  exit" before the next one starts.
            If (protocol.IsChecked AndAlso protocol.Name = "AIM") Then
                returnList.Add(" application im aol")
                returnList.Add("  service default action " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Alert.ToLower() = "true", " alarm", ""))
                returnList.Add("  service text-chat action " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Action.ToLower() = "block", "reset", "allow") + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Alert.ToLower() = "true", " alarm", ""))
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Action.ToLower() = "block", "deny", "permit") + " name login.oscar.aol.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Action.ToLower() = "block", "deny", "permit") + " name toc.oscar.aol.com")
                returnList.Add("  server " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Action.ToLower() = "block", "deny", "permit") + " name oam-d09a.blue.aol.com")
                returnList.Add("  audit-trail " + IIf(IM.Protocols(Message.IM.IMTypes.AIM).Alert.ToLower() = "true", "on", "off"))

                returnList.Add("  exit")
            End If
        Next


        ' This block belongs to the appfw policy opened by the header above, so it runs only when
        ' that header was written, that is when an IM protocol is checked.
        If (returnList.Count > 0) Then
            ' The http sub-block resets and alarms on IM port misuse, and the one-space " exit"
            ' that follows closes the policy header written above.
            returnList.Add(" application http")
            returnList.Add("  port-misuse im action reset alarm")
            returnList.Add("  exit")
            returnList.Add(" exit")

            ' Dropped-packet logging is turned on when any of the three IM entries has Alert
            ' "true", whether or not that entry is checked.
            If (IM.Protocols(Message.IM.IMTypes.Yahoo).Alert.ToLower() = "true" OrElse IM.Protocols(Message.IM.IMTypes.MSN).Alert.ToLower() = "true" OrElse IM.Protocols(Message.IM.IMTypes.AIM).Alert.ToLower() = "true") Then
                returnList.Add("ip inspect log drop-pkt")
            End If

            ' Binds the application-firewall policy into the inspect rule named after the policy,
            ' then adds https and dns inspection to the same rule, all keyed by Name.
            returnList.Add("ip inspect name " + Name + " appfw " + Name)
            returnList.Add("ip inspect name " + Name + " https")
            returnList.Add("ip inspect name " + Name + " dns")
        End If

        ' Each checked email protocol's Name is written verbatim as the protocol keyword of the
        ' policy's inspect rule.
        For Each protocol As Application In Email.Protocols
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        ' An entry's Action must be exactly "permit" (case-sensitive) to produce a permit line.
        ' Any other value, such as "Permit" or an empty string, produces a deny line. For example,
        ' Action "permit" with Name x gives "ip urlfilter exclusive-domain permit x".
        If (UrlFiltering.FilteringEnabled) Then
            For Each app As Application In UrlFiltering.UrlFiltering()
                If (app.Action = "permit") Then
                    returnList.Add("ip urlfilter exclusive-domain permit " + app.Name)
                Else
                    returnList.Add("ip urlfilter exclusive-domain deny " + app.Name)
                End If
            Next
            ' This inspect line uses the fixed rule name "20" rather than the policy Name.
            returnList.Add("ip inspect name 20 http urlfilter")
        End If

        ' Filter servers are written whether or not filtering is enabled, one line per server,
        ' with the vendor before the IP address.
        For Each server As FilterServer In UrlFilterServers.Servers()
            returnList.Add("ip urlfilter server vendor " + server.Vendor + " " + server.IPAddress)
        Next

        ' Each application group below yields one inspect line per checked entry, in collection
        ' order. The order of the groups here fixes the order of the output lines, which
        ' getDifferences passes on unchanged.
        For Each protocol As Application In ApplicationsAndProtocols.Authentication()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Cisco()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Citrix()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Database()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.FileTransfer()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.General()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.IPSec()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next


        For Each protocol As Application In ApplicationsAndProtocols.Microsoft()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Misc()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Multimedia()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.NamingServices()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.NetworkManagement()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Oracle()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Others()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.RemoteAccess()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Routing()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.SecurityServer()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.TimeProtocols()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Tunneling()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        ' User-defined entries are emitted exactly like built-in ones, using their own Name as the
        ' protocol keyword.
        For Each protocol As Application In ApplicationsAndProtocols.UserDefined()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Voice()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        For Each protocol As Application In ApplicationsAndProtocols.Wireless()
            If (protocol.IsChecked) Then
                returnList.Add("ip inspect name " + Name + " " + protocol.Name)
            End If
        Next

        Return returnList
    End Function

    'Initialize returns nothing 
    Public Sub Initialize()
        ' Seven sections are reset through their own Initialize methods. UrlFiltering and
        ' UrlFilterServers are not among them, so they keep their current state.
        ApplicationsAndProtocols.Initialize()
        ContentOptions.Initialize()
        Email.Initialize()
        HeaderOptions.Initialize()
        Http.Initialize()
        IM.Initialize()
        P2P.Initialize()
    End Sub

    ''' <summary>
    ''' Matches by Name against both the inbound and the outbound policy of each interface,
    ''' returning at the first hit. A different Policy object with the same name also counts.
    ''' Interfaces with no policy on a side are skipped on that side, and an empty list gives False.
    ''' </summary>
    Public Function isAssociated(ByRef allInterfaces As List(Of InterfaceZ)) As Boolean
        For Each intz As InterfaceZ In allInterfaces
            If (Not intz.AppSecPolicyIn Is Nothing AndAlso intz.AppSecPolicyIn.Name = Me.Name) OrElse (Not intz.AppSecPolicyOut Is Nothing AndAlso intz.AppSecPolicyOut.Name = Me.Name) Then
                Return True
            End If
        Next
        Return False
    End Function


    'CopyPolicy returns nothing 
    'ByVal PolicyToCopy  As Policy [in]
    Public Sub CopyPolicy(ByVal PolicyToCopy As Policy)
        ' Each CopyApps call passes this policy's list first and the source policy's list second.
        ' All 22 application groups are handled this way, and Name is not copied, so the target
        ' keeps its own name.
        Application.CopyApps(ApplicationsAndProtocols.Authentication, PolicyToCopy.ApplicationsAndProtocols.Authentication())
        Application.CopyApps(ApplicationsAndProtocols.Cisco, PolicyToCopy.ApplicationsAndProtocols.Cisco())
        Application.CopyApps(ApplicationsAndProtocols.Citrix, PolicyToCopy.ApplicationsAndProtocols.Citrix())
        Application.CopyApps(ApplicationsAndProtocols.Database, PolicyToCopy.ApplicationsAndProtocols.Database())
        Application.CopyApps(ApplicationsAndProtocols.FileTransfer, PolicyToCopy.ApplicationsAndProtocols.FileTransfer())
        Application.CopyApps(ApplicationsAndProtocols.General, PolicyToCopy.ApplicationsAndProtocols.General())
        Application.CopyApps(ApplicationsAndProtocols.IPSec, PolicyToCopy.ApplicationsAndProtocols.IPSec())
        Application.CopyApps(ApplicationsAndProtocols.Microsoft, PolicyToCopy.ApplicationsAndProtocols.Microsoft())
        Application.CopyApps(ApplicationsAndProtocols.Misc, PolicyToCopy.ApplicationsAndProtocols.Misc())
        Application.CopyApps(ApplicationsAndProtocols.Multimedia, PolicyToCopy.ApplicationsAndProtocols.Multimedia())
        Application.CopyApps(ApplicationsAndProtocols.NamingServices, PolicyToCopy.ApplicationsAndProtocols.NamingServices())
        Application.CopyApps(ApplicationsAndProtocols.NetworkManagement, PolicyToCopy.ApplicationsAndProtocols.NetworkManagement())
        Application.CopyApps(ApplicationsAndProtocols.Oracle, PolicyToCopy.ApplicationsAndProtocols.Oracle())
        Application.CopyApps(ApplicationsAndProtocols.Others, PolicyToCopy.ApplicationsAndProtocols.Others())
        Application.CopyApps(ApplicationsAndProtocols.RemoteAccess, PolicyToCopy.ApplicationsAndProtocols.RemoteAccess())
        Application.CopyApps(ApplicationsAndProtocols.Routing, PolicyToCopy.ApplicationsAndProtocols.Routing())
        Application.CopyApps(ApplicationsAndProtocols.SecurityServer, PolicyToCopy.ApplicationsAndProtocols.SecurityServer())
        Application.CopyApps(ApplicationsAndProtocols.TimeProtocols, PolicyToCopy.ApplicationsAndProtocols.TimeProtocols())
        Application.CopyApps(ApplicationsAndProtocols.Tunneling, PolicyToCopy.ApplicationsAndProtocols.Tunneling())
        Application.CopyApps(ApplicationsAndProtocols.UserDefined, PolicyToCopy.ApplicationsAndProtocols.UserDefined())
        Application.CopyApps(ApplicationsAndProtocols.Wireless, PolicyToCopy.ApplicationsAndProtocols.Wireless())
        Application.CopyApps(ApplicationsAndProtocols.Voice, PolicyToCopy.ApplicationsAndProtocols.Voice())
        ' Email, IM and peer-to-peer protocol lists go through the same CopyApps path as the
        ' application groups, not through the serializer below.
        Application.CopyApps(Email.Protocols, PolicyToCopy.Email.Protocols())
        Application.CopyApps(IM.Protocols, PolicyToCopy.IM.Protocols())
        Application.CopyApps(P2P.Protocols, PolicyToCopy.P2P.Protocols())
        ' The other sections are copied through a serializer round trip, so the two policies share
        ' no objects.
        Dim thisSerializer As New BosonSerialization.Serializer
        ' DeserializeObject's result is assigned through implicit conversion, so the serializer
        ' must give back an object of each property's own type.
        Http = thisSerializer.DeserializeObject(thisSerializer.SerializeObject(PolicyToCopy.Http))
        UrlFiltering = thisSerializer.DeserializeObject(thisSerializer.SerializeObject(PolicyToCopy.UrlFiltering))
        UrlFilterServers = thisSerializer.DeserializeObject(thisSerializer.SerializeObject(PolicyToCopy.UrlFilterServers))
        HeaderOptions = thisSerializer.DeserializeObject(thisSerializer.SerializeObject(PolicyToCopy.HeaderOptions))
        ContentOptions = thisSerializer.DeserializeObject(thisSerializer.SerializeObject(PolicyToCopy.ContentOptions))
    End Sub

    ''' Compares two objects' values for equality
    ''' without considering their order in the collection
    ''' For big collections (length > (about) 20) it should be preferred to ValueEquals, being O(n), but memory-eager!
    ''' <param name="collA">Expected value</param>
    ''' <param name="collB">Actual value</param>
    Public Shared Function UnorderedEquals(ByVal collA As IDictionary(Of String, Policy), ByVal collB As IDictionary(Of String, Policy)) As Boolean
        ' The same instance, or Nothing on both sides, is equal before any other check runs.
        If Object.ReferenceEquals(collA, collB) Then
            Return True
        End If
        ' Reaching this point with exactly one side Nothing means the two cannot match.
        If collA Is Nothing OrElse collB Is Nothing Then
            Return False
        End If
        ' Unequal sizes fail immediately. Equal sizes are also what let the final loop reach zero
        ' whenever every decrement succeeds.
        If collA.Count <> collB.Count Then
            Return False
        End If
        ' Counts collA's policy values, ignoring the keys of both dictionaries. Whether two
        ' policies are "the same" is decided by PolicyEqualityComparer. For example, values {p1,
        ' p1, p2} give counts p1:2 and p2:1.
        Dim dict As IDictionary(Of Policy, Integer) = New Dictionary(Of Policy, Integer)(New SDMClasses.EqualityComparers.PolicyEqualityComparer)
        For Each P As Policy In collA.Values
            Dim aux As Integer
            If dict.TryGetValue(P, aux) Then
                dict(P) = aux + 1
            Else
                dict.Add(P, 1)
            End If
        Next
        ' Each value in collB must find a positive count to decrement. Continuing the example,
        ' collB {p1, p2, p2} takes p1 to 1 and p2 to 0, and the second p2 finds 0 and returns
        ' False.
        For Each P As Policy In collB.Values
            Dim aux As Integer
            If dict.TryGetValue(P, aux) Then
                If aux = 0 Then
                    Return False
                Else
                    dict(P) = aux - 1
                End If
            Else
                Return False
            End If
        Next
        ' With equal sizes and every decrement successful, the counts already sum to zero and none
        ' is negative, so this loop only confirms that all are zero.
        For Each count As Integer In dict.Values
            If count <> 0 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares Name (exact and case-sensitive), then every protocol list without regard to order,
    ''' then the single option settings, HTTP and filter servers. It returns False at the first
    ''' difference, and a Nothing argument gives False.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As Policy) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If Name <> obj.Name Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.General(), obj.ApplicationsAndProtocols.General()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Authentication(), obj.ApplicationsAndProtocols.Authentication()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Cisco(), obj.ApplicationsAndProtocols.Cisco()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Citrix(), obj.ApplicationsAndProtocols.Citrix()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Database(), obj.ApplicationsAndProtocols.Database()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(Email.Protocols(), obj.Email.Protocols()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.FileTransfer(), obj.ApplicationsAndProtocols.FileTransfer()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(IM.Protocols(), obj.IM.Protocols()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.IPSec(), obj.ApplicationsAndProtocols.IPSec()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Microsoft(), obj.ApplicationsAndProtocols.Microsoft()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Misc(), obj.ApplicationsAndProtocols.Misc()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Multimedia(), obj.ApplicationsAndProtocols.Multimedia()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.NamingServices(), obj.ApplicationsAndProtocols.NamingServices()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.NetworkManagement(), obj.ApplicationsAndProtocols.NetworkManagement()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Oracle(), obj.ApplicationsAndProtocols.Oracle()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Others(), obj.ApplicationsAndProtocols.Others()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(P2P.Protocols(), obj.P2P.Protocols()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.RemoteAccess(), obj.ApplicationsAndProtocols.RemoteAccess()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Routing(), obj.ApplicationsAndProtocols.Routing()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.SecurityServer(), obj.ApplicationsAndProtocols.SecurityServer()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.TimeProtocols(), obj.ApplicationsAndProtocols.TimeProtocols()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Tunneling(), obj.ApplicationsAndProtocols.Tunneling()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.UserDefined(), obj.ApplicationsAndProtocols.UserDefined()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Voice(), obj.ApplicationsAndProtocols.Voice()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(ApplicationsAndProtocols.Wireless(), obj.ApplicationsAndProtocols.Wireless()) Then
            Return False
        End If
        ' Header, content and URL-filter entries are held as Application lists, so they use the
        ' same order-insensitive comparison as the protocol groups.
        If Not Application.UnorderedEquals(ContentOptions.HttpContentOption(), obj.ContentOptions.HttpContentOption()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(HeaderOptions.HttpHeaderOptionEXT(), obj.HeaderOptions.HttpHeaderOptionEXT()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(HeaderOptions.HttpHeaderOptionRFC(), obj.HeaderOptions.HttpHeaderOptionRFC()) Then
            Return False
        End If
        If Not Application.UnorderedEquals(UrlFiltering.UrlFiltering(), obj.UrlFiltering.UrlFiltering()) Then
            Return False
        End If
        ' Single option settings are compared through their own ValueEquals rather than by
        ' reference.
        If Not ContentOptions.SetContentLength.ValueEquals(obj.ContentOptions.SetContentLength()) Then
            Return False
        End If
        If Not ContentOptions.VerifyContentType.ValueEquals(obj.ContentOptions.VerifyContentType()) Then
            Return False
        End If
        If Not HeaderOptions.SetMaxHeaderLength.ValueEquals(obj.HeaderOptions.SetMaxHeaderLength()) Then
            Return False
        End If
        If Not Http.ValueEquals(obj.Http()) Then
            Return False
        End If
        ' The count check is a cheap early exit before the order-insensitive server comparison.
        If UrlFilterServers.Servers.Count <> obj.UrlFilterServers.Servers.Count Then
            Return False
        End If
        If Not FilterServer.UnorderedEquals(UrlFilterServers.Servers(), obj.UrlFilterServers.Servers()) Then
            Return False
        End If

        Return True
    End Function

End Class
End Namespace
