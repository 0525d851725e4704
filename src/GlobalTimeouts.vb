' Holds global inspection settings (timeouts, incomplete-session thresholds, per-host TCP limits,
' and the alert and audit switches), each starting from a default value. getDifferences treats the
' current instance as the target and obj as the existing state, and returns the "ip inspect"
' command lines needed to move obj to the target in a fixed order. ValueEquals checks the same
' fourteen properties. For any non-Nothing obj it is therefore True exactly when getDifferences
' returns an empty list.
Imports System.Collections.Generic


<Serializable()> _
<ComClass(GlobalTimeouts.classId, GlobalTimeouts.interfaceId, GlobalTimeouts.eventsId)> _
Public Class GlobalTimeouts

    Public Const classId As String = "bba5844b-dd43-4a26-8398-cb714df79db3"
    Public Const interfaceId As String = "f76148c1-ba5d-447e-b32c-6d384212fc82"
    Public Const eventsId As String = "a2fae4f1-a66a-4255-aa4b-83f9663cdc19"


    ''' <summary>
    ''' Each backing field is initialised to a default, so comparing against a freshly constructed
    ''' instance lists only the settings that were changed from these defaults.
    ''' </summary>
    Private _SynWaitTimeout As Integer = 30

    Public Property SynWaitTimeout() As Integer
        Get
            Return _SynWaitTimeout
        End Get
        Set(value As Integer)
            _SynWaitTimeout = value
        End Set
    End Property

    Private _FinWaitTimeout As Integer = 5
    Public Property FinWaitTimeout() As Integer
        Get
            Return _FinWaitTimeout
        End Get
        Set(value As Integer)
            _FinWaitTimeout = value
        End Set
    End Property

    Private _TCPIdleTimeout As Integer = 3600
    Public Property TCPIdleTimeout() As Integer
        Get
            Return _TCPIdleTimeout
        End Get
        Set(value As Integer)
            _TCPIdleTimeout = value
        End Set
    End Property

    Private _UDPIdleTimeout As Integer = 30
    Public Property UDPIdleTimeout() As Integer
        Get
            Return _UDPIdleTimeout
        End Get
        Set(value As Integer)
            _UDPIdleTimeout = value
        End Set
    End Property

    Private _DNSIdleTimeout As Integer = 5
    Public Property DNSIdleTimeout() As Integer
        Get
            Return _DNSIdleTimeout
        End Get
        Set(value As Integer)
            _DNSIdleTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' The field is named differently from its public property
    ''' OneMinuteIncompleteSessionThreshold_Low, so search for the field name when tracing uses.
    ''' </summary>
    Private _MinuteIncompleteSessionThresholdLow As Integer = 400
    Public Property OneMinuteIncompleteSessionThreshold_Low() As Integer
        Get
            Return _MinuteIncompleteSessionThresholdLow
        End Get
        Set(value As Integer)
            _MinuteIncompleteSessionThresholdLow = value
        End Set
    End Property

    Private _MinuteIncompleteSessionThresholdHigh As Integer = 500
    Public Property OneMinuteIncompleteSessionThreshold_High() As Integer
        Get
            Return _MinuteIncompleteSessionThresholdHigh
        End Get
        Set(value As Integer)
            _MinuteIncompleteSessionThresholdHigh = value
        End Set
    End Property

    Private _MaxIncompleteSessionThresholdLow As Integer = 400
    Public Property MaxIncompleteSessionThreshold_Low() As Integer
        Get
            Return _MaxIncompleteSessionThresholdLow
        End Get
        Set(value As Integer)
            _MaxIncompleteSessionThresholdLow = value
        End Set
    End Property

    Private _MaxIncompleteSessionThresholdHigh As Integer = 500
    Public Property MaxIncompleteSessionThreshold_High() As Integer
        Get
            Return _MaxIncompleteSessionThresholdHigh
        End Get
        Set(value As Integer)
            _MaxIncompleteSessionThresholdHigh = value
        End Set
    End Property

    Private _TCPMaxSessionsPerHost As Integer = 50
    Public Property TCPMaxSessionsPerHost() As Integer
        Get
            Return _TCPMaxSessionsPerHost
        End Get
        Set(value As Integer)
            _TCPMaxSessionsPerHost = value
        End Set
    End Property

    Private _TCPSessionBlockingEnabled As Boolean = False
    Public Property TCPSessionBlockingEnabled() As Boolean
        Get
            Return _TCPSessionBlockingEnabled
        End Get
        Set(value As Boolean)
            _TCPSessionBlockingEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' When blocking is disabled, getDifferences writes block-time 0 no matter what this value
    ''' holds.
    ''' </summary>
    Private _TCPSessionBlockingTime As Integer = 0
    Public Property TCPSessionBlockingTime() As Integer
        Get
            Return _TCPSessionBlockingTime
        End Get
        Set(value As Integer)
            _TCPSessionBlockingTime = value
        End Set
    End Property

    ''' <summary>
    ''' Alert starts on (True) and audit starts off (False). getDifferences maps the two to opposite
    ''' command forms.
    ''' </summary>
    Private _GlobalAlert As Boolean = True
    Public Property GlobalAlert() As Boolean
        Get
            Return _GlobalAlert
        End Get
        Set(value As Boolean)
            _GlobalAlert = value
        End Set
    End Property

    Private _GlobalAudit As Boolean = False
    Public Property GlobalAudit() As Boolean
        Get
            Return _GlobalAudit
        End Get
        Set(value As Boolean)
            _GlobalAudit = value
        End Set
    End Property


    ''' <summary>
    ''' Every emitted line carries the value from Me, never from obj. The list is empty when all
    ''' fourteen properties match.
    ''' </summary>
    Public Function getDifferences(obj As GlobalTimeouts) As List(Of String)
        ' A Nothing argument throws instead of returning a full set of commands, unlike
        ' ValueEquals, which returns False.
        If obj Is Nothing Then Throw New ArgumentException("Cannot compare to a null value.")
        Dim ret As New List(Of String)
        If Me.SynWaitTimeout <> obj.SynWaitTimeout Then ret.Add("ip inspect tcp synwait-time " & Me.SynWaitTimeout.ToString)
        If Me.FinWaitTimeout <> obj.FinWaitTimeout Then ret.Add("ip inspect tcp finwait-time " & Me.FinWaitTimeout.ToString)
        If Me.TCPIdleTimeout <> obj.TCPIdleTimeout Then ret.Add("ip inspect tcp idle-time " & Me.TCPIdleTimeout)
        If Me.UDPIdleTimeout <> obj.UDPIdleTimeout Then ret.Add("ip inspect udp idle-time " & Me.UDPIdleTimeout.ToString)
        If Me.DNSIdleTimeout <> obj.DNSIdleTimeout Then ret.Add("ip inspect dns-timeout " & Me.DNSIdleTimeout)
        ' Within each pair, the high threshold is emitted before the low one.
        If Me.MaxIncompleteSessionThreshold_High <> obj.MaxIncompleteSessionThreshold_High Then ret.Add("ip inspect max-incomplete high " & Me.MaxIncompleteSessionThreshold_High.ToString)
        If Me.MaxIncompleteSessionThreshold_Low <> obj.MaxIncompleteSessionThreshold_Low Then ret.Add("ip inspect max-incomplete low " & Me.MaxIncompleteSessionThreshold_Low.ToString)
        If Me.OneMinuteIncompleteSessionThreshold_High <> obj.OneMinuteIncompleteSessionThreshold_High Then ret.Add("ip inspect one-minute high " & Me.OneMinuteIncompleteSessionThreshold_High.ToString)
        If Me.OneMinuteIncompleteSessionThreshold_Low <> obj.OneMinuteIncompleteSessionThreshold_Low Then ret.Add("ip inspect one-minute low " & Me.OneMinuteIncompleteSessionThreshold_Low.ToString)

        ' The three per-host settings share a single command, so a change to any one of them
        ' re-emits all three. For example, a host limit of 50 with blocking disabled and a time of
        ' 10 gives "ip inspect tcp max-incomplete host 50 block-time 0". This line appears even
        ' when only the unused block time differs.
        If Me.TCPMaxSessionsPerHost <> obj.TCPMaxSessionsPerHost OrElse Me.TCPSessionBlockingTime <> obj.TCPSessionBlockingTime OrElse Me.TCPSessionBlockingEnabled <> obj.TCPSessionBlockingEnabled Then
            Dim cmd As String = "ip inspect tcp max-incomplete host " & Me.TCPMaxSessionsPerHost.ToString & " block-time "
            If (Me.TCPSessionBlockingEnabled) Then
                cmd &= Me.TCPSessionBlockingTime.ToString
            Else
                cmd &= "0"
            End If
            ret.Add(cmd)
        End If

        ' The command turns alerts off, so enabling alerts means emitting its "no" form.
        If Me.GlobalAlert <> obj.GlobalAlert Then
            If (Me.GlobalAlert) Then
                ret.Add("no ip inspect alert-off")
            Else
                ret.Add("ip inspect alert-off")
            End If
        End If

        ' Audit maps directly: True emits the command, and False emits its "no" form.
        If Me.GlobalAudit <> obj.GlobalAudit Then
            If (Me.GlobalAudit) Then
                ret.Add("ip inspect audit-trail")
            Else
                ret.Add("no ip inspect audit-trail")
            End If
        End If


        Return ret
    End Function

    ''' <summary>
    ''' Compares the same properties getDifferences inspects. A Nothing argument gives False.
    ''' </summary>
    Public Function ValueEquals(obj As GlobalTimeouts) As Boolean
        If obj Is Nothing Then Return False

        If Me.SynWaitTimeout.Equals(obj.SynWaitTimeout) AndAlso
           Me.FinWaitTimeout.Equals(obj.FinWaitTimeout) AndAlso
           Me.TCPIdleTimeout.Equals(obj.TCPIdleTimeout) AndAlso
           Me.UDPIdleTimeout.Equals(obj.UDPIdleTimeout) AndAlso
           Me.DNSIdleTimeout.Equals(obj.DNSIdleTimeout) AndAlso
           Me.MaxIncompleteSessionThreshold_High.Equals(obj.MaxIncompleteSessionThreshold_High) AndAlso
           Me.MaxIncompleteSessionThreshold_Low.Equals(obj.MaxIncompleteSessionThreshold_Low) AndAlso
           Me.OneMinuteIncompleteSessionThreshold_High.Equals(obj.OneMinuteIncompleteSessionThreshold_High) AndAlso
           Me.OneMinuteIncompleteSessionThreshold_Low.Equals(obj.OneMinuteIncompleteSessionThreshold_Low) AndAlso
           Me.TCPMaxSessionsPerHost.Equals(obj.TCPMaxSessionsPerHost) AndAlso
           Me.TCPSessionBlockingEnabled.Equals(obj.TCPSessionBlockingEnabled) AndAlso
           Me.TCPSessionBlockingTime.Equals(obj.TCPSessionBlockingTime) AndAlso
           Me.GlobalAlert.Equals(obj.GlobalAlert) AndAlso
           Me.GlobalAudit.Equals(obj.GlobalAudit) Then

            Return True
        End If


        Return False
    End Function


End Class
