''' <summary>
''' Holds a duration as hours, minutes and seconds, each kept in range by its setter, and converts
''' it to a total second count; Clone and ValueEquals work field by field.
''' </summary>
<Serializable(), ComClass("fb18cd2e-cf6d-48aa-a358-df9e2a8f5ddc", "34d89e02-401a-4664-ba70-964b665a97a5", "b29116b3-469a-405c-a6e0-e505efeacad0")> _
Public Class Timer
    Implements ICloneable

    Public Const ClassId As String = "fb18cd2e-cf6d-48aa-a358-df9e2a8f5ddc"
    Public Const InterfaceId As String = "34d89e02-401a-4664-ba70-964b665a97a5"
    Public Const EventsId As String = "b29116b3-469a-405c-a6e0-e505efeacad0"

    ''' <summary>
    ''' Hours defaults to 24, so a fresh Timer totals 86400 seconds.
    ''' </summary>
    Private HoursObj As Integer = 24
    Private MinutesObj As Integer
    Private SecondsObj As Integer

#Region "Properties"
    Public Property Hours() As Integer
        Get
            Return HoursObj
        End Get
        Set(ByVal value As Integer)
            ' An out-of-range value is dropped without error and the old value kept, so setting
            ' Hours to 25 leaves 24; both bounds are inclusive.
            If value >= 0 And value <= 24 Then
                HoursObj = value
            End If
        End Set
    End Property
    Public Property Minutes() As Integer
        Get
            Return MinutesObj
        End Get
        Set(ByVal value As Integer)
            If value >= 0 And value <= 60 Then
                MinutesObj = value
            End If
        End Set
    End Property
    Public Property Seconds() As Integer
        Get
            Return SecondsObj
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 And Value <= 60 Then
                SecondsObj = Value
            End If
        End Set
    End Property
#End Region

    Public Function GetTotalSeconds() As Integer
        ' No carrying is done; the largest accepted value, 24:60:60, gives 86400 + 3600 + 60 =
        ' 90060.
        Return (HoursObj * 3600) + (MinutesObj * 60) + SecondsObj
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim X As New Timer

        With X
            .Hours = Me.Hours
            .Minutes = Me.Minutes
            .Seconds = Me.Seconds
        End With
        Return X

    End Function

    Public Function ValueEquals(ByVal obj As Timer) As Boolean

        If obj Is Nothing Then Return False

        ' Fields are compared one by one, not by total, so 0:60:0 and 1:0:0 differ though both
        ' total 3600 seconds.
        If Me.Hours.Equals(obj.Hours) Then
            If Me.Minutes.Equals(obj.Minutes) Then
                If Me.Seconds.Equals(obj.Seconds) Then
                    Return True
                End If
            End If
        End If

        Return False

    End Function
End Class
