Imports System.Runtime.InteropServices

Namespace AppSec
''' <summary>
''' Holds the catalogue of predefined applications and protocols, one list per category, plus a
''' UserDefined list that only callers fill. ComClass exposes the class to COM under the three GUIDs
''' declared below, which give it its GUID and class interface. Serializable lets the whole
''' object, lists included, go through runtime serialization,
''' which also requires every Application held in the lists to be serializable.
''' </summary>
<Serializable(), ComClass(ApplicationsAndProtocols.classId, ApplicationsAndProtocols.interfaceId, ApplicationsAndProtocols.eventId)> _
Public Class ApplicationsAndProtocols

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const classId As String = "919D53EF-7AD0-4e29-97E5-A04E3E94C299"
    ''' <summary>
    ''' interfaceId and eventId, like classId, are Const because the ComClass attribute on the class
    ''' reads them, and attribute arguments must be compile-time constants. Being Public, they can
    ''' also be read by other .NET code.
    ''' </summary>
    Public Const interfaceId As String = "578B59C3-0064-4848-9904-994C7F891038"
    ''' <summary>
    ''' eventId fills the third ComClass slot although the class declares no Event members. The
    ''' three strings together make up the class's COM identity, so each must stay unique to this
    ''' class.
    ''' </summary>
    Public Const eventId As String = "8B590C96-1244-46f2-B432-284F422002F2"
#End Region

#Region "Private variables"
    ''' <summary>
    ''' One list per category. Each is created empty when the instance is constructed, so every
    ''' category is non-Nothing until a setter replaces it. Initialize fills all of them except
    ''' lstUserDefined.
    ''' </summary>
    Private lstGeneral As New List(Of Application)
    ''' <summary>
    ''' Initialize appends pptp, l2tp, gtpv0 and gtpv1 here in that order, so on a fresh instance
    ''' index 0 is pptp and index 3 is gtpv1. getCheckedApplications scans this list nineteenth, not
    ''' second as its place among the fields suggests.
    ''' </summary>
    Private lstTunneling As New List(Of Application)
    ''' <summary>
    ''' Receives 8 entries from Initialize, from ddns-v3 to wins, with dns at index 1 on a fresh
    ''' instance. It is the eleventh list scanned by getCheckedApplications.
    ''' </summary>
    Private lstNamingServices As New List(Of Application)
    ''' <summary>
    ''' Receives daytime, ntp, time and timed. Scanned eighteenth, just before Tunneling.
    ''' </summary>
    Private lstTimeProtocols As New List(Of Application)
    ''' <summary>
    ''' Receives bgp, hsrp and router. Scanned sixteenth of the 22 lists, after RemoteAccess and
    ''' before SecurityServer.
    ''' </summary>
    Private lstRouting As New List(Of Application)
    ''' <summary>
    ''' Receives 6 entries: icmp and fragment first, then snmp, snmptrap, syslog and syslog-conn.
    ''' Scanned twelfth, right after NamingServices.
    ''' </summary>
    Private lstNetworkManagement As New List(Of Application)
    ''' <summary>
    ''' Receives 6 entries from tacacs to ace-svr. Though declared seventh, it is the first list
    ''' scanned by getCheckedApplications, so its checked entries head the result.
    ''' </summary>
    Private lstAuthentication As New List(Of Application)
    ''' <summary>
    ''' Receives 14 entries from bootpc to vqp, the most of any list except Others. Scanned ninth,
    ''' between Microsoft and Multimedia.
    ''' </summary>
    Private lstMisc As New List(Of Application)
    ''' <summary>
    ''' Receives 10 entries, microsoft-ds through r-winsock, including ms-sql, ms-sql-m, netbios-dgm
    ''' and netbios-ssn. Scanned eighth.
    ''' </summary>
    Private lstMicrosoft As New List(Of Application)
    ''' <summary>
    ''' Receives 9 entries: clp, six names that begin with cisco-, then stun and tr-rsrb. Scanned
    ''' second, right after Authentication.
    ''' </summary>
    Private lstCisco As New List(Of Application)
    ''' <summary>
    ''' Receives 11 entries from dbcontrol-agent to ttc. Those two are the only predefined entries
    ''' in the whole catalogue whose Description is set to an empty string. Scanned thirteenth.
    ''' </summary>
    Private lstOracle As New List(Of Application)
    ''' <summary>
    ''' Receives citrix, citriximaclient, ica and icabrowser, in that order. Scanned third.
    ''' </summary>
    Private lstCitrix As New List(Of Application)
    ''' <summary>
    ''' Receives 6 entries in the order cddbp, dbase, mysql, sqlsrv, sqlserv, sqlnet. Lists are
    ''' appended and never sorted, so sqlnet stays last even though by name it sorts before sqlserv
    ''' and sqlsrv. Scanned fourth.
    ''' </summary>
    Private lstDatabase As New List(Of Application)
    ''' <summary>
    ''' Receives ftp, ftps, kermit, uucp, tftp and nfs. Scanned fifth, just before General.
    ''' </summary>
    Private lstFileTransfer As New List(Of Application)
    ''' <summary>
    ''' Receives 13 entries, exec first and xdmcp last, with ssh at index 6 on a fresh instance.
    ''' Scanned fifteenth.
    ''' </summary>
    Private lstRemoteAccess As New List(Of Application)
    ''' <summary>
    ''' Receives entrust-svcs, n2h2server and realsecure. Scanned seventeenth, between Routing and
    ''' TimeProtocols.
    ''' </summary>
    Private lstSecurityServer As New List(Of Application)
    ''' <summary>
    ''' The largest predefined list, receiving 20 entries from creativeserver to who. Scanned
    ''' fourteenth, between Oracle and RemoteAccess.
    ''' </summary>
    Private lstOthers As New List(Of Application)
    ''' <summary>
    ''' Receives 6 entries, h323 first and sip last. Scanned twenty-first, after UserDefined.
    ''' </summary>
    Private lstVoice As New List(Of Application)
    ''' <summary>
    ''' Receives 7 entries from appleqtc to vdolive. Scanned tenth, between Misc and NamingServices.
    ''' </summary>
    Private lstMultimedia As New List(Of Application)
    ''' <summary>
    ''' Receives gdoi, isakmp, ipsec-msft and ssp. Scanned seventh, between General and Microsoft.
    ''' </summary>
    Private lstIPSec As New List(Of Application)
    ''' <summary>
    ''' Receives one predefined entry. It is the last of the 22 lists scanned, so its checked
    ''' entries close the result.
    ''' </summary>
    Private lstWireless As New List(Of Application)
    ''' <summary>
    ''' Starts empty. Callers fill it either by adding to the list that the UserDefined getter
    ''' returns or by assigning a list of their own through the setter.
    ''' </summary>
    Private lstUserDefined As New List(Of Application)
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Every getter returns the stored list itself, not a copy, and every setter stores the list
    ''' reference it is given. Changes made to that list from outside therefore show up in this
    ''' object and in getCheckedApplications. A setter also accepts Nothing. In that case
    ''' getCheckedApplications throws NullReferenceException when its For Each reaches that
    ''' category.
    ''' </summary>
    Public Property General() As List(Of Application)
        Get
            ' Callers tick an entry by setting IsChecked on an element of the returned list, and
            ' no setter call is needed. For example, on a fresh instance after Initialize,
            ' General(1).IsChecked = True makes the next getCheckedApplications call return a
            ' one-element list holding udp.
            Return lstGeneral
        End Get
        Set(ByVal Value As List(Of Application))
            ' Assigning a new list after Initialize removes tcp and udp from this object's view
            ' unless the new list holds them. The replaced list keeps its entries for any code
            ' still holding it.
            lstGeneral = Value
        End Set
    End Property
    Public Property Tunneling() As List(Of Application)
        Get
            ' Two instances end up sharing one list if the list read here is passed to the other
            ' instance's Tunneling setter. Checking pptp in that list then changes the result of
            ' getCheckedApplications on both instances.
            Return lstTunneling
        End Get
        Set(ByVal Value As List(Of Application))
            ' Assigning an empty list here leaves the tunneling loop in getCheckedApplications
            ' with nothing to scan, so pptp, l2tp, gtpv0 and gtpv1 drop out of the result whatever
            ' their IsChecked values were.
            lstTunneling = Value
        End Set
    End Property
    Public Property NamingServices() As List(Of Application)
        Get
            ' With only dns checked, the result is the single entry dns. With dns and tcp checked,
            ' tcp comes first, because General is scanned sixth and NamingServices eleventh.
            Return lstNamingServices
        End Get
        Set(ByVal Value As List(Of Application))
            ' Handing the same list object to two setters, say NamingServices and Misc, makes
            ' getCheckedApplications scan it twice, so each checked entry in it appears twice in
            ' the result.
            lstNamingServices = Value
        End Set
    End Property
    Public Property TimeProtocols() As List(Of Application)
        Get
            ' Code that reads entries by index relies on Initialize's order: index 0 is daytime
            ' and index 3 is timed. Adding an entry in the middle of that block in Initialize
            ' shifts every later index.
            Return lstTimeProtocols
        End Get
        Set(ByVal Value As List(Of Application))
            ' A list set here before Initialize gets daytime, ntp, time and timed appended after
            ' whatever it already held, so their indices start at the list's old Count rather than
            ' at 0.
            lstTimeProtocols = Value
        End Set
    End Property
    Public Property Routing() As List(Of Application)
        Get
            ' With bgp and ssh both checked, ssh comes first, because RemoteAccess is scanned
            ' fifteenth and Routing sixteenth.
            Return lstRouting
        End Get
        Set(ByVal Value As List(Of Application))
            lstRouting = Value
        End Set
    End Property
    Public Property NetworkManagement() As List(Of Application)
        Get
            ' On a fresh instance NetworkManagement(0) is icmp, whereas General(0) is tcp. Code
            ' that expects icmp in General will not find it.
            Return lstNetworkManagement
        End Get
        Set(ByVal Value As List(Of Application))
            lstNetworkManagement = Value
        End Set
    End Property
    Public Property Authentication() As List(Of Application)
        Get
            ' Checked entries in this list open the result. With tacacs and ace-svr checked, the
            ' result begins tacacs, ace-svr, in list order, since tacacs is at index 0 and ace-svr
            ' at index 5.
            Return lstAuthentication
        End Get
        Set(ByVal Value As List(Of Application))
            lstAuthentication = Value
        End Set
    End Property
    Public Property Misc() As List(Of Application)
        Get
            ' Misc holds 14 entries after one Initialize and 28 after two. Each duplicate is a
            ' separate object, so checking the first bootpc leaves the second one, at index 14,
            ' unchecked.
            Return lstMisc
        End Get
        Set(ByVal Value As List(Of Application))
            lstMisc = Value
        End Set
    End Property
    Public Property Microsoft() As List(Of Application)
        Get
            ' On a fresh instance microsoft-ds is at index 0, ms-sql at 4 and r-winsock at 9.
            Return lstMicrosoft
        End Get
        Set(ByVal Value As List(Of Application))
            lstMicrosoft = Value
        End Set
    End Property
    Public Property Cisco() As List(Of Application)
        Get
            ' Cisco is scanned right after Authentication, so a checked clp comes before every
            ' checked entry from the other lists except Authentication.
            Return lstCisco
        End Get
        Set(ByVal Value As List(Of Application))
            lstCisco = Value
        End Set
    End Property
    Public Property Oracle() As List(Of Application)
        Get
            ' Code that reads Description gets an empty string for dbcontrol-agent at index 0 and
            ' ttc at index 10, so Name is the only starting value that tells those two apart.
            Return lstOracle
        End Get
        Set(ByVal Value As List(Of Application))
            lstOracle = Value
        End Set
    End Property
    Public Property Citrix() As List(Of Application)
        Get
            ' citrix and citriximaclient share a prefix. A lookup that tests Name with
            ' StartsWith("citrix") matches both, so picking one needs an exact comparison.
            Return lstCitrix
        End Get
        Set(ByVal Value As List(Of Application))
            lstCitrix = Value
        End Set
    End Property
    Public Property Database() As List(Of Application)
        Get
            ' sqlsrv is at index 3 and sqlserv at index 4 on a fresh instance. Only an exact Name
            ' comparison tells them apart, since their Alert, Audit, Timeout, Options and Action
            ' start out equal.
            Return lstDatabase
        End Get
        Set(ByVal Value As List(Of Application))
            lstDatabase = Value
        End Set
    End Property
    Public Property FileTransfer() As List(Of Application)
        Get
            ' On a fresh instance ftp is at index 0 and nfs at index 5.
            Return lstFileTransfer
        End Get
        Set(ByVal Value As List(Of Application))
            lstFileTransfer = Value
        End Set
    End Property
    Public Property RemoteAccess() As List(Of Application)
        Get
            ' The 13 entries here include telnet, telnets and rtelnet, and also ssh, shell and
            ' sshell. A search by Contains("telnet") or Contains("sh") returns several entries, so
            ' lookups must compare Name exactly.
            Return lstRemoteAccess
        End Get
        Set(ByVal Value As List(Of Application))
            lstRemoteAccess = Value
        End Set
    End Property
    Public Property SecurityServer() As List(Of Application)
        Get
            ' realsecure is at index 2, the last of the three entries on a fresh instance.
            Return lstSecurityServer
        End Get
        Set(ByVal Value As List(Of Application))
            lstSecurityServer = Value
        End Set
    End Property
    Public Property Others() As List(Of Application)
        Get
            ' iscsi-target comes before iscsi here, at index 15 and 16, because Initialize adds
            ' them in that order.
            Return lstOthers
        End Get
        Set(ByVal Value As List(Of Application))
            lstOthers = Value
        End Set
    End Property
    Public Property Voice() As List(Of Application)
        Get
            ' sip-tls is at index 4 and sip at index 5 on a fresh instance, so sip is the last
            ' voice entry.
            Return lstVoice
        End Get
        Set(ByVal Value As List(Of Application))
            lstVoice = Value
        End Set
    End Property
    Public Property Multimedia() As List(Of Application)
        Get
            ' netshow is at index 2 here on a fresh instance, and the Microsoft list does not
            ' contain it.
            Return lstMultimedia
        End Get
        Set(ByVal Value As List(Of Application))
            lstMultimedia = Value
        End Set
    End Property
    Public Property IPSec() As List(Of Application)
        Get
            ' ipsec-msft sits here at index 2, although its Description mentions Microsoft.
            Return lstIPSec
        End Get
        Set(ByVal Value As List(Of Application))
            lstIPSec = Value
        End Set
    End Property
    Public Property Wireless() As List(Of Application)
        Get
            ' Wireless holds a single entry after one Initialize, so Wireless(0) is 802-11-iapp.
            ' After a second call, Wireless(1) is a separate 802-11-iapp object.
            Return lstWireless
        End Get
        Set(ByVal Value As List(Of Application))
            lstWireless = Value
        End Set
    End Property
    ''' <summary>
    ''' Initialize adds nothing to this list, so it holds only what callers put in. Its checked
    ''' entries are still returned by getCheckedApplications.
    ''' </summary>
    Public Property UserDefined() As List(Of Application)
        Get
            ' An entry added here with IsChecked already True is returned by the next
            ' getCheckedApplications call with no further step.
            Return lstUserDefined
        End Get
        Set(ByVal Value As List(Of Application))
            ' Because Initialize leaves this list alone, a list assigned here before or after
            ' Initialize keeps exactly the entries the caller placed in it.
            lstUserDefined = Value
        End Set
    End Property

#End Region

    ' Gets all the CHECKED applications
    Public Function getCheckedApplications() As List(Of Application)
        ' Collects every entry whose IsChecked is True across all category lists. A new list is
        ' built on each call, so adding to or removing from the result leaves the category lists
        ' unchanged.
        Dim lstChecked As New List(Of Application)

        ' Categories are scanned in alphabetical order of their property names, not in declaration
        ' order or Initialize order. Within a category, entries keep their list order. For
        ' example, with ssh and dns checked after Initialize, the result is dns then ssh, because
        ' NamingServices is scanned before RemoteAccess. A category only contributes to the result
        ' if it has a loop here, so a new category needs a field, a property and a loop.
        For Each app As Application In Authentication
            ' Entries go into the result by reference, so the result and the category lists hold
            ' the same objects. Clearing IsChecked on a returned entry unchecks it in its category
            ' as well, and the next call leaves it out.
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Each loop reads its category through the property rather than the private field. Both
        ' give the same list, since every getter returns its field unchanged.
        For Each app As Application In Cisco
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Citrix is scanned third, so a checked citrix entry is preceded in the result only by
        ' checked Authentication and Cisco entries.
        For Each app As Application In Citrix
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' IsChecked is read at the moment of the scan. An entry checked after this call returns is
        ' absent from the list already handed back, so callers must call again to see it.
        For Each app As Application In Database
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' FileTransfer is scanned fifth. With ftp and tcp checked, ftp comes first, because
        ' FileTransfer precedes General.
        For Each app As Application In FileTransfer
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' General is scanned sixth, so with tcp and mysql both checked the result is mysql then
        ' tcp, since Database is scanned fourth.
        For Each app As Application In General
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' IPSec is scanned seventh, before Microsoft, so a checked ipsec-msft comes before a
        ' checked microsoft-ds.
        For Each app As Application In IPSec
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' With ms-sql and sqlnet both checked, sqlnet comes first because Database is scanned
        ' fourth and Microsoft eighth. This holds even though Initialize adds the Microsoft
        ' entries before the Database ones.
        For Each app As Application In Microsoft
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Misc is scanned ninth. After two Initialize calls both bootpc objects sit in it, and
        ' each one is tested on its own.
        For Each app As Application In Misc
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Multimedia is scanned tenth, so a checked netshow comes after any checked Microsoft
        ' entry.
        For Each app As Application In Multimedia
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' A checked netbios-ns is returned from this loop, while checked netbios-dgm and
        ' netbios-ssn come earlier from the Microsoft loop, so the three are not adjacent in the
        ' result.
        For Each app As Application In NamingServices
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' NetworkManagement is scanned twelfth, after NamingServices, so a checked dns precedes a
        ' checked icmp.
        For Each app As Application In NetworkManagement
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Oracle is scanned thirteenth. Oracle entries with an empty Description are still
        ' returned when checked, since only IsChecked is tested.
        For Each app As Application In Oracle
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Others is scanned fourteenth. With twenty predefined entries, it can contribute more
        ' entries than any other single predefined list.
        For Each app As Application In Others
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' If a category list is changed by Add or Remove while its loop is running, the List
        ' enumerator throws InvalidOperationException, so the lists must not be altered during
        ' this call.
        For Each app As Application In RemoteAccess
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Routing is scanned sixteenth, right after RemoteAccess.
        For Each app As Application In Routing
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' SecurityServer is scanned seventeenth. With realsecure and bgp checked, bgp comes first.
        For Each app As Application In SecurityServer
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' TimeProtocols is scanned eighteenth. With ntp and pptp checked, ntp comes first, even
        ' though Initialize adds the Tunneling entries before the TimeProtocols ones.
        For Each app As Application In TimeProtocols
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Tunneling is second both in declaration and in Initialize, but nineteenth in this scan.
        For Each app As Application In Tunneling
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' UserDefined is scanned like the predefined categories, so checked caller-added entries
        ' appear after TimeProtocols and Tunneling and before Voice.
        For Each app As Application In UserDefined
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' Moving this loop above the UserDefined loop would put checked Voice entries before
        ' checked caller-added ones, because the loop order alone fixes the result order.
        For Each app As Application In Voice
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' After two Initialize calls, checking only the first ssh in RemoteAccess yields a
        ' one-element result. Checking both ssh objects yields two, since each is its own object.
        For Each app As Application In Wireless
            If app.IsChecked Then lstChecked.Add(app)
        Next

        ' The result is never Nothing. When no entry is checked, or every list is empty, the
        ' result is an empty list. A checked entry that sits in two lists, or twice in one, is
        ' returned once for each place it occupies.
        Return lstChecked
    End Function

    ' Initializes the PredefinedApplications
    Public Sub Initialize()
        ' Appends 147 predefined entries to the category lists: General 2, Tunneling 4,
        ' NamingServices 8, TimeProtocols 4, Routing 3, NetworkManagement 6, Authentication 6,
        ' Misc 14, Microsoft 10, Cisco 9, Oracle 11, Citrix 4, Database 6, FileTransfer 6,
        ' RemoteAccess 13, SecurityServer 3, Others 20, Voice 6, Multimedia 7, IPSec 4, Wireless
        ' 1. Nothing is cleared first. A second call on the same instance therefore adds every
        ' entry again, giving 294 in all, with each name present twice in its list. UserDefined
        ' receives nothing here.
        Dim app As New Application
        ' All predefined entries carry the same starting values: Alert and Audit "default",
        ' Timeout 0, and empty Options and Action. Only Name and Description differ from entry to
        ' entry.
        With app ' general
            ' Every entry starts unchecked. Right after Initialize, getCheckedApplications returns
            ' an empty list until a caller sets IsChecked on some entry.
            .IsChecked = False
            ' tcp is added first, so it sits at index 0 of General on a fresh instance.
            .Name = "tcp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Transmission Control Protocol"
            .Action = ""
        End With
        ' Add goes to whatever list the field holds at this moment. A list handed in through a
        ' setter before Initialize receives the predefined entries, and a field set to Nothing
        ' makes Add throw here.
        lstGeneral.Add(app)

        ' A fresh instance for every entry keeps the entries independent, so changing IsChecked or
        ' Timeout on one entry never alters another.
        app = New Application
        ' The same With block repeats for every entry: a new Application, eight property
        ' assignments and one Add. A further predefined entry needs all three steps, placed in the
        ' block of the list it belongs to.
        With app
            .IsChecked = False
            .Name = "udp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "User Datagram Protocol"
            .Action = ""
        End With
        lstGeneral.Add(app)

        app = New Application
        ' Tunneling entries start here. gtpv0 and gtpv1 differ only in their last character, so
        ' matching by Name must compare the whole string.
        With app ' tunneling
            .IsChecked = False
            .Name = "pptp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Point to Point Tunneling Protocol"
            .Action = ""
        End With
        lstTunneling.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "l2tp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "L2 Tunneling Protocol/L2 Forwarding"
            .Action = ""
        End With
        lstTunneling.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "gtpv0"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "GPRS Tunneling Protocol Version 0"
            .Action = ""
        End With
        lstTunneling.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "gtpv1"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "GPRS Tunneling Protocol Version 1"
            .Action = ""
        End With
        lstTunneling.Add(app)

        app = New Application
        ' NamingServices entries start here. ldap-admin, ldap and ldaps are three separate entries
        ' added one after another, at index 3, 4 and 5.
        With app ' naming services
            .IsChecked = False
            .Name = "ddns-v3"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Dynamic DNS Version 3"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "dns"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Domain Name Server"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "dnsix"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "DNSIX Security Attribute Token Map"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ldap-admin"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "LDAP admin server port"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ldap"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Lightweight Directory Access Protocol"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ldaps"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "LDAP over TLS/SSL"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' netbios-ns is filed under NamingServices, while netbios-dgm and netbios-ssn are in
            ' the Microsoft list.
            .Name = "netbios-ns"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "NETBIOS name service"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "wins"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft WINS"
            .Action = ""
        End With
        lstNamingServices.Add(app)

        app = New Application
        ' TimeProtocols entries start here. daytime, time and timed all contain "time", so a
        ' lookup by Contains on Name would match three of the four entries.
        With app ' time protocols
            .IsChecked = False
            .Name = "daytime"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Daytime (RFC 867)"
            .Action = ""
        End With
        lstTimeProtocols.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ntp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Network Time Protocol"
            .Action = ""
        End With
        lstTimeProtocols.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "time"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Time"
            .Action = ""
        End With
        lstTimeProtocols.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "timed"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Time server"
            .Action = ""
        End With
        lstTimeProtocols.Add(app)

        app = New Application
        ' Routing entries start here. router is the last of the three, at index 2.
        With app ' routing
            .IsChecked = False
            .Name = "bgp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Border Gateway Protocol"
            .Action = ""
        End With
        lstRouting.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "hsrp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Hot Standby Router Protocol"
            .Action = ""
        End With
        lstRouting.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "router"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Local Routing Access"
            .Action = ""
        End With
        lstRouting.Add(app)

        app = New Application
        ' NetworkManagement entries start here, six Add calls in all.
        With app ' network management
            .IsChecked = False
            ' icmp and fragment are filed under NetworkManagement, not General, which holds only
            ' tcp and udp.
            .Name = "icmp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "ICMP Protocol"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "fragment"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IP fragment inspection"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "snmp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Simple Network Management Protocol"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "snmptrap"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SNMP Trap"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "syslog"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SysLog Service"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' syslog-conn is added right after syslog, so on a fresh instance the two sit at index
            ' 4 and 5.
            .Name = "syslog-conn"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Reliable SysLog Service"
            .Action = ""
        End With
        lstNetworkManagement.Add(app)

        app = New Application
        ' Authentication entries start here. tacacs and tacacs-ds are separate entries in the same
        ' list, at index 0 and 3.
        With app ' authentication
            .IsChecked = False
            .Name = "tacacs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Login Host Protocol (TACACS)"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "kerberos"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Kerberos"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "radius"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "RADIUS & Accounting"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "tacacs-ds"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "TACACS Database Service"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ident"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Ident Authentication Service"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ace-svr"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "ACE Server/Propagation"
            .Action = ""
        End With
        lstAuthentication.Add(app)

        app = New Application
        ' Misc entries start here, fourteen of them through vqp. bootpc and bootps differ only by
        ' their last letter.
        With app ' miscellaneous
            .IsChecked = False
            .Name = "bootpc"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Bootstrap Protocol Client"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "bootps"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Bootstrap Protocol Server"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "dhcp-failover"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "DHCP Failover"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "discard"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Discard port"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "echo"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Echo port"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "finger"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Finger port"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "gopher"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Gopher"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "igmpv3lite"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IGMP over UDP for SSM"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ipx"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IPX"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "pwdgen"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Password Generator Protocol"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' rsvp_encap and rsvp_tunnel use an underscore, while the other multi-part names in
            ' the catalogue use a hyphen. Code that builds or matches these names must keep the
            ' underscore.
            .Name = "rsvp_encap"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "RSVP Encapsulation-1/2"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rsvp_tunnel"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "RSVP Tunnel"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "socks"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Socks"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "vqp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "VQP"
            .Action = ""
        End With
        lstMisc.Add(app)

        app = New Application
        ' Microsoft entries start here. Ten are added, through r-winsock.
        With app ' microsoft
            .IsChecked = False
            .Name = "microsoft-ds"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft-DS"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ms-cluster-net"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "MS Cluster Net"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ms-dotnetster"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft .NETster Port"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ms-sna"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft SNA Server/Base"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        ' ms-sql and ms-sql-m are filed under Microsoft, not Database. A lookup of SQL entries by
        ' category has to cover both lists.
        app = New Application
        With app
            .IsChecked = False
            .Name = "ms-sql"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft SQL"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ms-sql-m"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft SQL Monitor"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "msexch-routing"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft Exchange Routing"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "netbios-dgm"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "NETBIOS Datagram Service"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "netbios-ssn"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "NETBIOS Session Service"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "r-winsock"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "remote-winsock"
            .Action = ""
        End With
        lstMicrosoft.Add(app)

        app = New Application
        ' Cisco entries start here. The nine Add calls run through tr-rsrb.
        With app ' cisco
            .IsChecked = False
            .Name = "clp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco Line Protocol"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-net-mgmt"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            ' cisco-net-mgmt is given the same string as both its Name and its Description.
            .Description = "cisco-net-mgmt"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-sys"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco SYSMAINT"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-tna"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco TNATIVE"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-fna"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco FNATIVE"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-tdp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco TDP"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cisco-svcs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco license/perf/GDP/X.25/ident svcs"
            .Action = ""
        End With
        lstCisco.Add(app)

        ' stun and tr-rsrb have no cisco- prefix but belong to the Cisco list. The list an entry
        ' is added to decides its category, not its name.
        app = New Application
        With app
            .IsChecked = False
            .Name = "stun"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco STUN"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "tr-rsrb"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Cisco RSRB"
            .Action = ""
        End With
        lstCisco.Add(app)

        app = New Application
        ' Oracle entries start here. dbcontrol-agent is given an empty Description.
        With app ' oracle
            .IsChecked = False
            .Name = "dbcontrol-agent"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "giop"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle GIOP/SSL"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "net8-cman"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle Net8 Cman/Admin"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "orasrv"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle SQL*Net v1/v2"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "oem-agent"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle OEM Agent"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "oracle"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "oraclenames"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle Names"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "oracle-em-vp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle EM/VP"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rdb-dbs-disp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle RDB"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rtc-pm-port"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Oracle RTC-PM port"
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ttc"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            ' ttc, the last Oracle entry, is also given an empty Description.
            .Description = ""
            .Action = ""
        End With
        lstOracle.Add(app)

        app = New Application
        ' Citrix entries start here, four Add calls through icabrowser.
        With app ' citrix
            .IsChecked = False
            .Name = "citrix"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Citrix IMA/ADMIN/RTMP"
            .Action = ""
        End With
        lstCitrix.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "citriximaclient"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Citrix IMA Client"
            .Action = ""
        End With
        lstCitrix.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ica"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Citrix ICA"
            .Action = ""
        End With
        lstCitrix.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "icabrowser"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Citrix ICA browser"
            .Action = ""
        End With
        lstCitrix.Add(app)

        app = New Application
        ' Database entries start here, six Add calls through sqlnet.
        With app ' database
            .IsChecked = False
            .Name = "cddbp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "CD Database Protocol"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "dbase"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "dBASE Unix"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "mysql"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "MySQL"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' sqlsrv and sqlserv are two separate entries whose names differ by one letter, and
            ' each carries its own settings.
            .Name = "sqlsrv"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SQL Service"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "sqlserv"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SQL Services"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "sqlnet"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SQL Net Protocol"
            .Action = ""
        End With
        lstDatabase.Add(app)

        app = New Application
        ' FileTransfer entries start here, six Add calls through nfs.
        With app ' file transfer
            .IsChecked = False
            .Name = "ftp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "File Transfer Protocol"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ftps"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "FTP over TLS/SSL"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "kermit"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Kermit Protocol"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "uucp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "UUCPD/UUCP-RLOGIN"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "tftp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "TFTP Protocol"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "nfs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Network File System"
            .Action = ""
        End With
        lstFileTransfer.Add(app)

        app = New Application
        ' RemoteAccess entries start here. Thirteen Add calls follow, through xdmcp.
        With app ' remote access
            .IsChecked = False
            .Name = "exec"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Remote Process Execution"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "telnet"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Telnet"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "telnets"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Telnet over TLS/SSL"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rtelnet"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Remote Telnet Service"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "login"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Remote login"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rcmd"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "R Commands (r-exec, r-sh)"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ssh"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SSH Remote Login Protocol"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "shell"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Remote Command"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' sshell, ssh and shell are three separate entries, at index 8, 6 and 7 of
            ' RemoteAccess.
            .Name = "sshell"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SSL shell"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "pcanywheredata"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "pcANYWHERE data"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "pcanywherestat"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "pcANYWHERE stat"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "x11"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "X Windowing System"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "xdmcp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "XDM Control Protocol"
            .Action = ""
        End With
        lstRemoteAccess.Add(app)

        app = New Application
        ' SecurityServer entries start here, three Add calls through realsecure.
        With app ' security server
            .IsChecked = False
            .Name = "entrust-svcs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Entrust sps/aaas/aams"
            .Action = ""
        End With
        lstSecurityServer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "n2h2server"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "N2H2 Filter Service Port"
            .Action = ""
        End With
        lstSecurityServer.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "realsecure"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "ISS Real Secure Console Service Port"
            .Action = ""
        End With
        lstSecurityServer.Add(app)

        app = New Application
        ' Others entries start here. Twenty Add calls follow, through who, more than for any other
        ' list.
        With app ' others
            .IsChecked = False
            .Name = "creativeserver"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Creative Server"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "creativepartnr"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Creative Partnr"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cifs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "CIFS"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "fcip-port"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "FCIP"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "hp-alarm-mgr"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "HP Performance data alarm manager"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "hp-collector"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "HP Performance data collector"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "hp-managed-node"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "HP Performance data managed node"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' irc, irc-serv, ircs and ircu are four separate entries, at index 7 to 10 of Others.
            .Name = "irc"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Internet Relay Chat Protocol"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "irc-serv"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IRC-SERV"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ircs"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IRC over TLS/SSL"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ircu"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IRCU"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ipass"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IPASS"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "netstat"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Variant of systat"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "nntp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Network News Transport Protocol"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "tarantella"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Tarantella"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "iscsi-target"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "iSCSI port"
            .Action = ""
        End With
        lstOthers.Add(app)

        ' iscsi and iscsi-target are two separate entries, and each carries its own settings.
        app = New Application
        With app
            .IsChecked = False
            .Name = "iscsi"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "iSCSI"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "sms"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SMS RCINFO/XFER/CHAT"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "webster"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Network Dictionary"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "who"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Who's Service"
            .Action = ""
        End With
        lstOthers.Add(app)

        app = New Application
        ' Voice entries start here. h323, h323callsigalt and h323gatestat all begin with h323, so
        ' a prefix match on Name returns all three.
        With app ' voice
            .IsChecked = False
            .Name = "h323"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "H.323 Protocol (e.g. MSNetmeeting, Intel Video Phone)"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "h323callsigalt"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "h323 Call Signal Alternative"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "h323gatestat"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "h323 gatestat"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "skinny"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Skinny Client Control Protocol"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "sip-tls"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SIP-TLS"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "sip"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "SIP Protocol"
            .Action = ""
        End With
        lstVoice.Add(app)

        app = New Application
        ' Multimedia entries start here, seven Add calls through vdolive.
        With app ' multimedia
            .IsChecked = False
            .Name = "appleqtc"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Apple QuickTime"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "cuseeme"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "CUSeeMe Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            ' netshow is filed under Multimedia, not Microsoft.
            .Name = "netshow"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft NetShow Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "realaudio"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Real Audio Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "rtsp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Real Time Streaming Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "streamworks"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "StreamWorks Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "vdolive"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "VDOLive Protocol"
            .Action = ""
        End With
        lstMultimedia.Add(app)

        app = New Application
        ' IPSec entries start here, four Add calls through ssp.
        With app ' ipsec
            .IsChecked = False
            .Name = "gdoi"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "GDOI"
            .Action = ""
        End With
        lstIPSec.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "isakmp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "ISAKMP"
            .Action = ""
        End With
        lstIPSec.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ipsec-msft"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Microsoft IPSec NAT-T"
            .Action = ""
        End With
        lstIPSec.Add(app)

        app = New Application
        With app
            .IsChecked = False
            .Name = "ssp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "State Sync Protocol"
            .Action = ""
        End With
        lstIPSec.Add(app)

        app = New Application
        With app ' wireless
            .IsChecked = False
            ' This is the only predefined entry in Wireless.
            .Name = "802-11-iapp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IEEE 802.11 WLANs WG IAPP"
            .Action = ""
        End With
        ' Wireless is scanned last, so a checked 802-11-iapp is the final element of the result
        ' unless callers have appended further checked entries to Wireless.
        lstWireless.Add(app)
    End Sub
End Class
End Namespace
