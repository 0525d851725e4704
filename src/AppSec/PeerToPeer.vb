Imports System.Runtime.InteropServices


Namespace AppSec


<Serializable()>
<ComClass(PeerToPeer.classId, PeerToPeer.interfaceId, PeerToPeer.eventId)> _
Public Class PeerToPeer
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const classId As String = "641586A2-E688-4daf-8737-134FB6407941"
    Public Const interfaceId As String = "6964338A-2E2C-4148-AF08-4A1EAB4D6796"
    Public Const eventId As String = "0F985220-82DB-439e-A0C4-96B87812FCAF"

    Private lstPeerToPeer As List(Of Application)
    Public Property Protocols As List(Of Application)
        Get
            Return lstPeerToPeer
        End Get
        Set(ByVal value As List(Of Application))
            ' The given list itself is kept, so later changes the caller makes to it show up here.
            lstPeerToPeer = value
        End Set
    End Property

#Region "Public Functions"

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    Public Sub New()
        ' The list is created empty here, so Protocols is not Nothing unless the setter assigns
        ' Nothing.
        lstPeerToPeer = New List(Of Application)
    End Sub

    ''' <summary>
    ''' Initializes the P2P Attributes Model
    ''' </summary>
    Public Sub Initialize()
        ' Initialize appends to the existing list, so a second call adds all four applications
        ' again. Until it is called, the list stays empty.
        Dim objApp As Application

        ' BitTorrent
        objApp = New Application()
        ' Every entry starts unselected and blocked, with default alert and audit.
        With objApp
            .IsChecked = False
            .Name = "BitTorrent"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With
        lstPeerToPeer.Add(objApp)

        ' KaZaA
        objApp = New Application()
        With objApp
            .IsChecked = False
            .Name = "KaZaA"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With
        lstPeerToPeer.Add(objApp)

        ' Gnutella
        objApp = New Application()
        With objApp
            .IsChecked = False
            .Name = "Gnutella"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With
        lstPeerToPeer.Add(objApp)

        ' eDonkey
        objApp = New Application()
        With objApp
            .IsChecked = False
            .Name = "eDonkey"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With
        lstPeerToPeer.Add(objApp)
    End Sub

    ''' <summary>
    ''' Checks to see if the user has selected any of the applications.
    ''' </summary>
    Public Function hasCheckedApplications() As Boolean
        ' If Protocols was set to Nothing, this loop throws rather than returning False.
        For Each app As Application In Me.Protocols
            If app.IsChecked Then
                Return True
            End If
        Next

        ' An empty list counts as nothing selected.
        Return False
    End Function

#End Region

End Class

End Namespace
