' Holds the email protocol entries of the security options as a list of Application objects. The
' list is seeded by Initialize and filtered by getCheckedApplications. It starts empty at
' construction, and Initialize appends ten unchecked protocol entries with default alert and audit
' settings, a zero timeout and an empty action. getCheckedApplications returns a new list
' containing the checked entries themselves, so changes made through that result show up in
' Protocols. Protocols can be replaced wholesale through its setter, after which both methods work
' on the replacement.
Imports BosonSerialization
Namespace AppSec
'*************************************************************************************
'*  Node Where Located: SecurityServices.Options.Email.Protocols
'*  Relative XML path: Email.Protocols.Application
'*************************************************************************************
<Serializable()> _
<Microsoft.VisualBasic.ComClass("2975287B-31E6-4eb4-BD58-792E009CEE91", "336F4CF0-9A37-4a7f-88B4-35C5A4478DA5", _
    "D58A1944-45B8-47a4-B200-D07FD5C7E5B2")> _
Public Class Email
    ''' <summary>This is the CLSID for the SDMClasses.AppSec.EmailType.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = "2975287B-31E6-4eb4-BD58-792E009CEE91"
    '''<summary>This is the IID for the SDMClasses.AppSec.EmailType.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = "336F4CF0-9A37-4a7f-88B4-35C5A4478DA5"
    '''<summary>This is the EventId for the SDMClasses.AppSec.EmailType.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = "D58A1944-45B8-47a4-B200-D07FD5C7E5B2"

#Region "SDMClasses.AppSec.Email Fields/Properties - - - - - - - - - - - - - - - - - - - - - - - - Start"

    ''' <summary>
    ''' Starts empty at construction; Initialize appends to it and getCheckedApplications reads it.
    ''' The setter swaps the reference, so an assigned Nothing would make both methods throw.
    ''' </summary>
    Private lstEmail As New List(Of Application)
    ''' <summary>This property represents the "Email.Protocols" 
    ''' element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Protocols() As List(Of Application)
        Get
            Return lstEmail
        End Get
        Set(ByVal value As List(Of Application))
            lstEmail = value
        End Set
    End Property

#End Region '"SDMClasses.AppSec.Email Fields/Properties - - - - - - - - - - - - - - - - - - - - - - - End"

#Region "SDMClasses.AppSec.Email Methods - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - Start"

    ''' <summary>
    ''' Walks Protocols in order and copies the references of checked entries into a new list. For
    ''' example, with imap and pop3 checked after Initialize, the result holds those two objects in
    ''' that order. With nothing checked or an empty list, the result is empty. Because the same
    ''' objects are returned, editing them edits Protocols, while adding or removing items in the
    ''' result leaves Protocols unchanged.
    ''' </summary>
    Public Function getCheckedApplications() As List(Of Application)

        Dim lstchecked As New List(Of Application)

        For Each AppItem As Application In Me.Protocols
            If AppItem.IsChecked = True Then
                lstchecked.Add(AppItem)
            End If
        Next
        Return lstchecked
    End Function
    ''' <summary>
    ''' Appends ten unchecked entries, biff through pop3s, each with a readable description. The
    ''' list is not cleared first, so a second call leaves twenty entries, with every name appearing
    ''' twice.
    ''' </summary>
    Public Sub Initialize()
        Dim etmp As New Application
        With etmp
            .IsChecked = False
            .Name = "biff"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Biff mail notification"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        ' etmp is bound to a new instance before each block. Filling the previous object again
        ' would overwrite the entry already in the list, since Add stores the reference rather
        ' than a copy.
        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "esmtp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Extended SMTP"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "smtp"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Simple Mail Transfer Protocol"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "imap"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IMAP Protocol"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "imaps"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "IMAP over TLS/SSL"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "imap3"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Interactive Mail Access Protocol 3"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "lotusnote"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Lotus Note"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "lotusmtap"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "Lotus Mail Tracking Agent Protocol"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "pop3"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "POP3 Protocol"
            .Action = ""
        End With
        Me.lstEmail.Add(etmp)

        etmp = New Application
        With etmp
            .IsChecked = False
            .Name = "pop3s"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = "POP3 over TLS/SSL"
            .Action = ""
        End With
        ' Added last, so pop3s ends the list. The order of these Add calls is the order in which
        ' getCheckedApplications reports checked entries.
        Me.lstEmail.Add(etmp)
    End Sub

#End Region '"SDMClasses.AppSec.EmailType Methods - - - - - - - - - - - - - - - - - - - - - - - - - - End"
End Class
End Namespace
