''' <summary>
''' Contract for one signature entry: identifiers, name, enable and changed flags, a list of event
''' actions, an alarm severity and a read-only engine label; enum members number upward from zero in
''' declared order.
''' </summary>
Public Interface ISignatureEngine

    Enum AlarmSeverityType
        high = 0
        informational
        low
        medium
    End Enum

    Enum EventActionType
        alarm = 0
        denyAttackerInline
        denyFlowInline
        drop
        reset
    End Enum

    Property UniqueID As Integer
    Property Enabled As Boolean
    Property Changed As Boolean
    Property SigID As Integer
    Property SigName As String
    Property SubSig As Integer
    Property EventAction As List(Of EventActionType)
    Property AlarmSeverity As AlarmSeverityType
    ReadOnly Property Engine As String

End Interface
