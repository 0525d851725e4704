' Holds a set of HTTP inspection settings as flat fields, exposed as plain read/write properties
' for serialization and COM. Most detection features are stored as a checked flag, an action
' string and an alarm flag; alongside them sit a URI length, a timeout, an audit-trail choice and
' an access list. Initialize gives the three action strings and the audit-trail choice their
' starting values; without it they stay String.Empty. getCheckedSettings turns the flags into up
' to three Application entries. ValueEquals compares every property with another instance and
' hands the access list to its own ValueEquals.
Imports System.Xml.Serialization
Imports BosonSerialization


Namespace AppSec
<Serializable()> _
<ComClass(HTTP.classId, HTTP.interfaceId, HTTP.eventId)> _
Public Class HTTP

    ''' <summary>
    ''' The three GUIDs passed to ComClass fix the COM identity of the class, its default interface
    ''' and its event interface, so editing any of them gives COM clients a different identity to
    ''' look up.
    ''' </summary>
    Public Const classId As String = "318BAACA-E504-412b-B4EA-FE5B7A2F6255"
    Public Const interfaceId As String = "D2DCB206-94E6-4b90-AA76-35884AA2B544"
    Public Const eventId As String = "731026EB-8E2D-43ab-BF53-FFA3CB1B3228"

    ''' <summary>
    ''' getCheckedSettings reads only the IsChecked flags of these groups; the action and alarm
    ''' values matter to ValueEquals and to callers.
    ''' </summary>
    Private _DetectNoncompliantTraffic_IsChecked As Boolean
    ''' <summary>
    ''' Action strings start as String.Empty rather than Nothing because ValueEquals calls Equals on
    ''' them; Initialize then replaces them with "Permit".
    ''' </summary>
    Private _DetectNoncompliantTraffic_Action As String = String.Empty
    Private _DetectNoncompliantTraffic_IsAlarmed As Boolean
    Private _DetectTunnelingApps_IsChecked As Boolean
    Private _DetectTunnelingApps_Action As String = String.Empty
    Private _DetectTunnelingApps_IsAlarmed As Boolean
    Private _MaxUriLengthInspection_IsChecked As Boolean
    Private _MaxUriLengthInspection_Action As String = String.Empty
    Private _MaxUriLengthInspection_IsAlarmed As Boolean
    ''' <summary>
    ''' No setter checks range, so a zero or negative length is stored unchanged; it defaults to 0.
    ''' </summary>
    Private _MaxUriLengthInspection_MaxLength As Integer
    Private _EnableHttpInspection_IsChecked As Boolean
    ''' <summary>
    ''' Created with the instance so EnableHttpInspection_ACL has an object to return before
    ''' anything is assigned; ValueEquals calls ValueEquals on it, so it must not be Nothing on the
    ''' instance doing the comparing.
    ''' </summary>
    Private _EnableHttpInspection_BlockingAcl As New AccessList
    Private _HttpsInspectionIsChecked As Boolean
    Private _SetTimeoutValue_IsChecked As Boolean
    ''' <summary>
    ''' Like the URI length, the timeout is stored as given and defaults to 0.
    ''' </summary>
    Private _SetTimeoutValue_TimeoutValue As Integer
    ''' <summary>
    ''' getCheckedSettings compares this with "Default". Any other value, including the String.Empty
    ''' it starts with, counts as a changed setting.
    ''' </summary>
    Private _EnableAuditTrail As String = String.Empty

    Public Property DetectNoncompliantTraffic_IsChecked() As Boolean
        Get
            Return Me._DetectNoncompliantTraffic_IsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._DetectNoncompliantTraffic_IsChecked = value
        End Set
    End Property

    Public Property DetectNoncompliantTraffic_Action() As String
        Get
            Return Me._DetectNoncompliantTraffic_Action
        End Get
        Set(ByVal value As String)
            Me._DetectNoncompliantTraffic_Action = value
        End Set
    End Property

    Public Property DetectNoncompliantTraffic_IsAlarmed() As Boolean
        Get
            Return Me._DetectNoncompliantTraffic_IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            Me._DetectNoncompliantTraffic_IsAlarmed = value
        End Set
    End Property

    Public Property DetectTunnelingApps_IsChecked() As Boolean
        Get
            Return Me._DetectTunnelingApps_IsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._DetectTunnelingApps_IsChecked = value
        End Set
    End Property

    Public Property DetectTunnelingApps_Action() As String
        Get
            Return Me._DetectTunnelingApps_Action
        End Get
        Set(ByVal value As String)
            Me._DetectTunnelingApps_Action = value
        End Set
    End Property

    Public Property DetectTunnelingApps_IsAlarmed() As Boolean
        Get
            Return Me._DetectTunnelingApps_IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            Me._DetectTunnelingApps_IsAlarmed = value
        End Set
    End Property

    Public Property MaxUriLengthInspection_IsChecked() As Boolean
        Get
            Return Me._MaxUriLengthInspection_IsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._MaxUriLengthInspection_IsChecked = value
        End Set
    End Property

    Public Property MaxUriLengthInspection_Action() As String
        Get
            Return Me._MaxUriLengthInspection_Action
        End Get
        Set(ByVal value As String)
            Me._MaxUriLengthInspection_Action = value
        End Set
    End Property

    Public Property MaxUriLengthInspection_IsAlarmed() As Boolean
        Get
            Return Me._MaxUriLengthInspection_IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            Me._MaxUriLengthInspection_IsAlarmed = value
        End Set
    End Property

    Public Property MaxUriLengthInspection_MaxLength() As Integer
        Get
            Return Me._MaxUriLengthInspection_MaxLength
        End Get
        Set(ByVal value As Integer)
            Me._MaxUriLengthInspection_MaxLength = value
        End Set
    End Property

    Public Property EnableHttpInspection_IsChecked() As Boolean
        Get
            Return Me._EnableHttpInspection_IsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._EnableHttpInspection_IsChecked = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the blocking-list field under a different name. The getter hands out the stored
    ''' object itself and the setter keeps the reference it is given, so changes made through either
    ''' side show in this instance.
    ''' </summary>
    Public Property EnableHttpInspection_ACL() As AccessList
        Get
            Return Me._EnableHttpInspection_BlockingAcl
        End Get
        Set(ByVal value As AccessList)
            Me._EnableHttpInspection_BlockingAcl = value
        End Set
    End Property

    Public Property HTTPSInspectionIsChecked() As Boolean
        Get
            Return Me._HttpsInspectionIsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._HttpsInspectionIsChecked = value
        End Set
    End Property

    Public Property SetTimeoutValue_IsChecked() As Boolean
        Get
            Return Me._SetTimeoutValue_IsChecked
        End Get
        Set(ByVal value As Boolean)
            Me._SetTimeoutValue_IsChecked = value
        End Set
    End Property

    Public Property SetTimeoutValue_TimeoutValue() As Integer
        Get
            Return Me._SetTimeoutValue_TimeoutValue
        End Get
        Set(ByVal value As Integer)
            Me._SetTimeoutValue_TimeoutValue = value
        End Set
    End Property

    Public Property EnableAuditTrail() As String
        Get
            Return Me._EnableAuditTrail
        End Get
        Set(ByVal value As String)
            Me._EnableAuditTrail = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh list on each call in a fixed order: http, then https, then one Application
    ''' Security entry, so it holds zero to three items. For example, with only
    ''' HTTPSInspectionIsChecked set and Initialize called, the result is just the https entry. If
    ''' Initialize was never called, EnableAuditTrail is String.Empty, so the Application Security
    ''' entry is added as well.
    ''' </summary>
    Public Function getCheckedSettings() As List(Of Application)
        Dim lst As New List(Of Application)
        Dim http As Application
        Dim https As Application
        Dim appSec As Application

        'http or https have been selected
        If Me.EnableHttpInspection_IsChecked = True Then
            http = New Application()
            With http
                .IsChecked = True
                .Name = "http"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Options = ""
                .Action = ""
                .Description = "HTTP Protocol"
            End With
            lst.Add(http)
        End If

        ' Independent of the HTTP check, so https can be listed without http.
        If Me.HTTPSInspectionIsChecked = True Then
            https = New Application()
            With https
                .IsChecked = True
                .Name = "https"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Options = ""
                .Action = ""
                .Description = "HTTPS Protocol"
            End With
            lst.Add(https)
        End If

        ' Any one of these five tests adds a single Application Security entry, never more. VB's =
        ' treats a Nothing string like an empty one, so a Nothing audit-trail value also passes
        ' the third test.
        If Me.DetectNoncompliantTraffic_IsChecked OrElse
            Me.DetectTunnelingApps_IsChecked OrElse
            Not Me.EnableAuditTrail = "Default" OrElse
            Me.MaxUriLengthInspection_IsChecked OrElse
            Me.SetTimeoutValue_IsChecked Then
            appSec = New Application()
            With appSec
                ' Unlike the http and https entries, this one is marked unchecked; its fields
                ' match the entry HeaderOptions.getCheckedSettings builds.
                .IsChecked = False
                .Name = "Application Security"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Action = ""
                .Options = ""
                .Description = "View/Edit Application Security"
            End With
            lst.Add(appSec)
        End If

        Return lst

    End Function

    ''' <summary>
    ''' Sets only the three action strings and the audit-trail choice. Flags, lengths, the timeout
    ''' and the access list keep their current values, so calling it on a used instance overwrites
    ''' just those four properties.
    ''' </summary>
    Public Sub Initialize()
        Me.DetectNoncompliantTraffic_Action = "Permit"
        Me.DetectTunnelingApps_Action = "Permit"
        Me.MaxUriLengthInspection_Action = "Permit"
        Me.EnableAuditTrail = "Default"
    End Sub

    ''' <summary>
    ''' Returns False for Nothing and stops at the first property that differs. Strings go through
    ''' String.Equals, which is ordinal and case-sensitive, so "Permit" and "permit" differ. Equals
    ''' is called on this instance's values, so its strings must not be Nothing, while the other
    ''' instance's strings may be.
    ''' </summary>
    Public Function ValueEquals(obj As HTTP) As Boolean
        If obj Is Nothing Then Return False
        If Not Me.DetectNoncompliantTraffic_Action.Equals(obj.DetectNoncompliantTraffic_Action) Then Return False
        If Not Me.DetectNoncompliantTraffic_IsAlarmed.Equals(obj.DetectNoncompliantTraffic_IsAlarmed) Then Return False
        If Not Me.DetectNoncompliantTraffic_IsChecked.Equals(obj.DetectNoncompliantTraffic_IsChecked) Then Return False
        If Not Me.DetectTunnelingApps_Action.Equals(obj.DetectTunnelingApps_Action) Then Return False
        If Not Me.DetectTunnelingApps_IsAlarmed.Equals(obj.DetectTunnelingApps_IsAlarmed) Then Return False
        If Not Me.DetectTunnelingApps_IsChecked.Equals(obj.DetectTunnelingApps_IsChecked) Then Return False
        If Not Me.EnableAuditTrail.Equals(obj.EnableAuditTrail) Then Return False
        ' Access lists are compared by their own ValueEquals rather than by reference.
        If Not Me.EnableHttpInspection_ACL.ValueEquals(obj.EnableHttpInspection_ACL) Then Return False
        If Not Me.EnableHttpInspection_IsChecked.Equals(obj.EnableHttpInspection_IsChecked) Then Return False
        If Not Me.HTTPSInspectionIsChecked.Equals(obj.HTTPSInspectionIsChecked) Then Return False
        If Not Me.MaxUriLengthInspection_Action.Equals(obj.MaxUriLengthInspection_Action) Then Return False
        If Not Me.MaxUriLengthInspection_IsAlarmed.Equals(obj.MaxUriLengthInspection_IsAlarmed) Then Return False
        If Not Me.MaxUriLengthInspection_IsChecked.Equals(obj.MaxUriLengthInspection_IsChecked) Then Return False
        If Not Me.MaxUriLengthInspection_MaxLength.Equals(obj.MaxUriLengthInspection_MaxLength) Then Return False
        If Not Me.SetTimeoutValue_IsChecked.Equals(obj.SetTimeoutValue_IsChecked) Then Return False
        If Not Me.SetTimeoutValue_TimeoutValue.Equals(obj.SetTimeoutValue_TimeoutValue) Then Return False
        Return True
    End Function

End Class
End Namespace
