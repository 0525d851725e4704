Namespace Message
    ''' <summary>
    ''' Instant-messaging protocols. Each value is the index of its entry in InstantMessaging.Protocols,
    ''' in the order that InstantMessaging.Initialize adds them.
    ''' </summary>
    Public Class IM
        Public Enum IMTypes
            Yahoo = 0
            MSN = 1
            AIM = 2
        End Enum
    End Class
End Namespace
