''' <summary>
''' Gathers a test's outcome as an ordered list of activities, each with a status and detail lines,
''' plus a list of failure reasons paired with recommended actions. Details are attached to an
''' activity by its zero-based index, which follows the order of AddActivity calls. Index lookups
''' outside the list give 0 or an empty list instead of reading it.
''' </summary>
<ComClass(VPNTestResponse.ClassId, VPNTestResponse.InterfaceId, VPNTestResponse.EventsId)> Public Class VPNTestResponse

    Public Const ClassId As String = "10550bb5-2ba4-4fd9-9a0f-524688e9972c"
    Public Const InterfaceId As String = "7ca68126-ca6e-47ef-a971-57a391530236"
    Public Const EventsId As String = "2a74a077-9969-4cee-8157-9bfd2b3708dc"

    ''' <summary>
    ''' A structure, but Details is a list reference, so the copy returned by indexing the list
    ''' still reaches the stored details; that is how AddDetailedActivity changes them.
    ''' </summary>
    <Serializable()> Public Structure sActivity
        Public Activity As String
        Public Status As String
        Public Details As List(Of String)
    End Structure

    <Serializable()> Public Structure sReasons
        Public Reason As String
        Public Action As String
    End Structure

    ''' <summary>
    ''' Created once and never replaced, so the properties below never return Nothing.
    ''' </summary>
    Private mActivities As New List(Of sActivity)
    Private mReasons As New List(Of sReasons)

    Public ReadOnly Property ActivitiesCount As Integer
        Get
            Return mActivities.Count
        End Get
    End Property

    Public ReadOnly Property ReasonsCount As Integer
        Get
            Return mReasons.Count
        End Get
    End Property

    ''' <summary>
    ''' Hands out the live list, so callers' changes alter this object directly.
    ''' </summary>
    Public ReadOnly Property Activities As List(Of sActivity)
        Get
            Return mActivities
        End Get
    End Property

    Public ReadOnly Property Reasons As List(Of sReasons)
        Get
            Return mReasons
        End Get
    End Property

    Public Function GetDetailedActivitesCount(ByVal pID As Integer) As Integer
        ' Only an index below Count is read; any other index gives 0.
        If mActivities.Count > 0 And pID < mActivities.Count Then
            Return mActivities(pID).Details.Count
        Else
            Return 0
        End If
    End Function

    Public Function GetDetailedActivites(ByVal pID As Integer) As List(Of String)
        If mActivities.Count > 0 And pID < mActivities.Count Then
            ' The live Details list is returned; an out-of-range index gives a fresh list, and
            ' items added to it are not kept.
            Return Activities(pID).Details
        Else
            Return New List(Of String)
        End If
    End Function

    Public Sub AddActivity(ByVal pActivity As String, ByVal pStatus As String)
        Dim sTemp As New sActivity
        ' Set here so later detail adds and counts always find a list.
        sTemp.Details = New List(Of String)
        sTemp.Activity = pActivity
        sTemp.Status = pStatus
        mActivities.Add(sTemp)
    End Sub

    Public Sub AddDetailedActivity(ByVal pNumber As Integer, ByVal pActivity As String)
        ' After two AddActivity calls, index 1 adds to the second activity, while index 2 is
        ' ignored without error.
        If mActivities.Count > 0 And pNumber < mActivities.Count Then
            Activities(pNumber).Details.Add(pActivity)
        End If
    End Sub


    ''' <summary>
    ''' Stores the reason and action as one pair, appended in call order with no check for
    ''' duplicates.
    ''' </summary>
    Public Sub AddReason(ByVal pFailureReason As String, ByVal pRecommndedAction As String)
        Dim sTemp As sReasons
        sTemp.Reason = pFailureReason
        sTemp.Action = pRecommndedAction
        Reasons.Add(sTemp)
    End Sub


End Class
