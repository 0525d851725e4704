Namespace AppSec
''' <summary>
''' Holds the VerifyContentType sub-element of ContentOptions. It is serializable and exposed to COM
''' under the fixed GUIDs below. Registered COM clients locate the class and interface by these
''' GUIDs, so they must stay unchanged.
''' </summary>
<Serializable()> _
<Microsoft.VisualBasic.ComClass("3F755CBB-778A-4288-B53B-81B4DF3FA702", "F1076E9B-6705-40f6-9626-11C5E17446C3", _
    "94329F94-2A24-458c-9E23-AF1E1A03A730")> _
Public Class clsVerifyContentType
    ''' <summary>This is the CLSID for the SDMClasses.AppSec.clsVerifyContentType class.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = ("3F755CBB-778A-4288-B53B-81B4DF3FA702")
    ''' <summary>This is the IID for the SDMClasses.AppSec.clsVerifyContentType class.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = ("F1076E9B-6705-40f6-9626-11C5E17446C3")
    ''' <summary>This is the EventId for the SDMClasses.AppSec.clsVerifyContentType class.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = ("94329F94-2A24-458c-9E23-AF1E1A03A730")
#Region "SDMClasses.AppSec.clsVerifyContentType Fields/Properties - - - - - - - - - - - - - - - - - - - Start"

    ''' <summary>Private field for the SDMClasses.AppSec.VerifyContentType.IsChecked property.</summary>
    ''' <remarks></remarks>
    Private _IsChecked As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.VerifyContentType.IsChecked element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsChecked() As Boolean
        Get
            Return _IsChecked
        End Get
        Set(ByVal value As Boolean)
            _IsChecked = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.VerifyContentType.Action property.</summary>
    ''' <remarks></remarks>
    Private _Action As String = String.Empty

    ''' <summary>This property represents the SDMClasses.AppSec.VerifyContentType.Action element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.VerifyContentType.IsAlarmed property.</summary>
    ''' <remarks></remarks>
    Private _IsAlarmed As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.VerifyContentType.IsAlarmed element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsAlarmed() As Boolean
        Get
            Return _IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            _IsAlarmed = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.VerifyContentType.MatchResponseWithRequest property.</summary>
    ''' <remarks></remarks>
    Private _MatchResponseWithRequest As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.VerifyContentType.MatchResponseWithRequest element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property MatchResponseWithRequest() As Boolean
        Get
            Return _MatchResponseWithRequest
        End Get
        Set(ByVal value As Boolean)
            _MatchResponseWithRequest = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.VerifyContentType.SetAlarmForUnknownTypes property.</summary>
    ''' <remarks></remarks>
    Private _SetAlarmForUnknownTypes As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.VerifyContentType.SetAlarmForUnknownTypes element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property SetAlarmForUnknownTypes() As Boolean
        Get
            Return _SetAlarmForUnknownTypes
        End Get
        Set(ByVal value As Boolean)
            _SetAlarmForUnknownTypes = value
        End Set
    End Property
#End Region '"SDMClasses.AppSec.clsVerifyContentType Fields/Properties - - - - - - - - - - - - - - - - - - - End"

#Region "SDMClasses.AppSec.clsVerifyContentType Methods - - - - - - - - - - - - - - - - - - - - - - Start"
    ''' <summary>
    ''' Compares all five settings by value and returns True only when every one matches. Two new
    ''' instances compare equal, because the flags default to False and Action to String.Empty.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As clsVerifyContentType) As Boolean

        ' A Nothing argument yields False instead of throwing.
        If (obj Is Nothing) Then
            Return False
        End If

        ' The comparison is ordinal and case-sensitive, so action strings must match character for
        ' character.
        If Not (Me.Action.Equals(obj.Action)) Then
            Return False
        End If

        If Not (Me.IsAlarmed.Equals(obj.IsAlarmed)) Then
            Return False
        End If

        If Not (Me.IsChecked.Equals(obj.IsChecked)) Then
            Return False
        End If

        ' The two response-handling flags count toward equality like the others, so toggling
        ' either one makes the settings differ.
        If Not (Me.MatchResponseWithRequest.Equals(obj.MatchResponseWithRequest)) Then
            Return False
        End If

        If Not (Me.SetAlarmForUnknownTypes.Equals(obj.SetAlarmForUnknownTypes)) Then
            Return False
        End If

        ' Reached only when no property differs.
        Return True
    End Function
#End Region '"SDMClasses.AppSec.clsVerifyContentType Methods - - - - - - - - - - - - - - - - - - - - End"
End Class
End Namespace
