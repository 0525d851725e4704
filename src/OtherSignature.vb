' Holds the settings of a signature as plain properties. OtherSignature carries the
' ISignatureEngine members plus shared tuning fields. Each subclass overrides Engine with its own
' engine identifier and adds that engine's parameters. Nothing here validates or parses values, so
' thresholds, intervals, ports and lengths are kept as text.
Option Strict On

Public Class OtherSignature
    Implements ISignatureEngine

    Public Enum AlarmThrottleType
        FireAll
        GlobalSummarize
    End Enum
    ''' <summary>
    ''' These are tri-state flags whose zero value, Undefined, is the default for an unassigned
    ''' property, so unset can be told apart from false.
    ''' </summary>
    Public Enum FlipAddrType
        Undefined
        FFalse
        TTrue
    End Enum
    ''' <summary>
    ''' This has the same three names as FlipAddrType, but TTrue and FFalse swap positions, so their
    ''' numeric values differ. Converting between the two enums by casting would flip true and
    ''' false.
    ''' </summary>
    Public Enum WantFragType
        Undefined
        TTrue
        FFalse
    End Enum

    Public Property UniqueID As Integer Implements ISignatureEngine.UniqueID
    ''' <summary>
    ''' Each instance starts with its own new list holding only alarm, so signatures neither share
    ''' an action list nor start with an empty one.
    ''' </summary>
    Public Property EventAction As List(Of ISignatureEngine.EventActionType) = New List(Of ISignatureEngine.EventActionType) From {ISignatureEngine.EventActionType.alarm} Implements ISignatureEngine.EventAction
    Public Property Changed As Boolean Implements ISignatureEngine.Changed
    Public Property Enabled As Boolean Implements ISignatureEngine.Enabled
    ''' <summary>
    ''' Every subclass in this file overrides this to report its own engine identifier.
    ''' </summary>
    Public Overridable ReadOnly Property Engine As String Implements ISignatureEngine.Engine
        Get
            Return "Other"
        End Get
    End Property
    Public Property AlarmSeverity As ISignatureEngine.AlarmSeverityType = ISignatureEngine.AlarmSeverityType.high Implements ISignatureEngine.AlarmSeverity
    Public Property SigID As Integer Implements ISignatureEngine.SigID
    Public Property SigName As String = "" Implements ISignatureEngine.SigName
    Public Property SubSig As Integer Implements ISignatureEngine.SubSig

    'Begin Other
    Public Property AlarmInterval As String = ""
    Public Property AlarmThrottle As AlarmThrottleType = AlarmThrottleType.FireAll
    Public Property AlarmTraits As String = ""
    Public Property ChokeThreshold As String = ""
    ''' <summary>
    ''' This has no initializer, so it starts as Undefined.
    ''' </summary>
    Public Property FlipAddr As FlipAddrType
    Public Property MinHits As String = ""
    Public Overridable Property ProtocolChoices As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Unlike most string settings here, Protocol, StorageKey and SummaryKey have no initializer
    ''' and start as Nothing.
    ''' </summary>
    Public Property Protocol As String
    Public Property SigComment As String = ""
    Public Property SigStringInfo As String = ""
    Public Property SigVersion As String = ""
    Public Overridable Property StorageKeyChoices As List(Of String) = New List(Of String)
    Public Property StorageKey As String
    Public Overridable Property SummaryKeyChoices As List(Of String) = New List(Of String)
    Public Property SummaryKey As String
    Public Property ThrottleInterval As String = ""
    Public Property WantFrag As WantFragType
End Class


Public Class AtomicTCPSignature
    Inherits OtherSignature
    Public Overrides ReadOnly Property Engine As String
        Get
            Return "ATOMIC.TCP"
        End Get
    End Property
    Public Property DstPort As String = ""
    Public Property Mask As String = ""
    Public Property PortRange As String = ""
    Public Property PortRangeSource As String = ""
    Public Property SinglePacketRegex As String = ""
    Public Property SrcPort As String = ""
    Public Property TcpFlags As String = ""

End Class

Public Class StringTCPSignature
    Inherits OtherSignature
    Public Overrides ReadOnly Property Engine As String
        Get
            Return "STRING.TCP"
        End Get
    End Property
    Public Property Direction As String
    Public Property EndMatchOffset As String
    Public Property MaxInspectLength As String
    Public Property MinMatchLength As String
    Public Property RegexString As String
    Public Property ServicePorts As String
    ''' <summary>
    ''' Unlike the inherited Choices lists, this one is not Overridable, but it is likewise a fresh
    ''' empty list per instance.
    ''' </summary>
    Public Property StripTelnetOptionsChoices As List(Of String) = New List(Of String)
    Public Property StripTelnetOptions As String
End Class
Public Class AtomicL3IPSignature
    Inherits OtherSignature
    Public Overrides ReadOnly Property Engine As String
        Get
            Return "ATOMIC.L3.IP"
        End Get
    End Property
    ''' <summary>
    ''' WantFragType is reused here as a general tri-state, and each flag starts at Undefined.
    ''' </summary>
    Public Property isIcmp As WantFragType = WantFragType.Undefined
    Public Property isImpossiblePacket As WantFragType = WantFragType.Undefined
    Public Property isLocalhost As WantFragType = WantFragType.Undefined
    Public Property isOverrun As WantFragType = WantFragType.Undefined
    Public Property isRFC1918 As WantFragType = WantFragType.Undefined
    Public Property MaxDataLen As String = ""
    Public Property MaxProto As String = ""
    Public Property MinDataLen As String = ""
    Public Property MinProto As String = ""
    Public Property ProtoNum As String = ""
End Class
Public Class AtomicIPOPTIONSSignature
    Inherits OtherSignature
    Public Overrides ReadOnly Property Engine As String
        Get
            Return "ATOMIC.IPOPTIONS"
        End Get
    End Property
    ''' <summary>
    ''' This starts as Undefined, the enum's zero value, because it has no initializer.
    ''' </summary>
    Public Property HasBadOption As WantFragType
    Public Property IPOption As String
End Class
