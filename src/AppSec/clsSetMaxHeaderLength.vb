Imports BosonSerialization

Namespace AppSec
''' <summary>This class holds the SetMaxHeaderLength fields/properties and methods</summary>
''' <remarks></remarks>

<Serializable()> _
<Microsoft.VisualBasic.ComClass("00751E2B-5F09-4010-A491-C9344101CD5B", "260081DB-4F2B-4f47-A5A8-CE320BA0EFCF", _
    "F14E7DA4-D7F7-4cd9-897D-D39B8F476E30")> _
Public Class clsSetMaxHeaderLength
    ''' <summary>This is the CLSID for the SDMClasses.AppSec.clsSetMaxHeaderLength class.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = ("00751E2B-5F09-4010-A491-C9344101CD5B")
    ''' <summary>This is the IID for the SDMClasses.AppSec.clsSetMaxHeaderLength class.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = ("260081DB-4F2B-4f47-A5A8-CE320BA0EFCF")
    ''' <summary>This is the EventId for the SDMClasses.AppSec.clsSetMaxHeaderLength class.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = ("F14E7DA4-D7F7-4cd9-897D-D39B8F476E30")

#Region "SDMClasses.AppSec.SetMaxHeaderLength Fields/Properties - - - - - - - - - - - - - - Start"

    ''' <summary>Private field for the SDMClasses.AppSec.SetMaxHeaderLength.IsChecked property.</summary>
    ''' <remarks></remarks>
    Private _IsChecked As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.SetMaxHeaderLength.IsChecked element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsChecked() As Boolean
        Get
            Return _IsChecked
        End Get
        Set(ByVal value As Boolean)
            _IsChecked = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetMaxHeaderLength.Action property.</summary>
    ''' <remarks></remarks>
    Private _Action As String = String.Empty

    ''' <summary>This property represents the SDMClasses.AppSec.SetMaxHeaderLength.Action element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetMaxHeaderLength.IsAlarmed property.</summary>
    ''' <remarks></remarks>
    Private _IsAlarmed As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.SetMaxHeaderLength.IsAlarmed element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsAlarmed() As Boolean
        Get
            Return _IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            _IsAlarmed = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetMaxHeaderLength.RequestHeaderLength property.</summary>
    ''' <remarks></remarks>
    Private _RequestHeaderLength As Int32

    ''' <summary>This property represents the SDMClasses.AppSec.SetMaxHeaderLength.RequestHeaderLength element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property RequestHeaderLength() As Int32
        Get
            Return _RequestHeaderLength
        End Get
        Set(ByVal value As Int32)
            _RequestHeaderLength = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetMaxHeaderLength.ResponseHeaderLength property.</summary>
    ''' <remarks></remarks>
    Private _ResponseHeaderLength As Int32

    ''' <summary>This property represents the SDMClasses.AppSec.SetMaxHeaderLength.ResponseHeaderLength element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property ResponseHeaderLength() As Int32
        Get
            Return _ResponseHeaderLength
        End Get
        Set(ByVal value As Int32)
            _ResponseHeaderLength = value
        End Set
    End Property
#End Region '"SDMClasses.AppSec.SetMaxHeaderLength Fields/Properties - - - - - - - - - - - - End"

#Region "SDMClasses.AppSec.SetMaxHeaderLength Methods - - - - - - - - - - - - - - - - - - - - - - Start"
    ''' <summary>
    ''' Value comparison of all five header-length settings; it returns True only if every one
    ''' matches. A Nothing argument gives False.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As clsSetMaxHeaderLength) As Boolean
        If (obj Is Nothing) Then
            Return False
        End If

        ' The Action strings must match exactly, including case. Action starts as String.Empty, so
        ' new instances compare equal on this field.
        If Not (Me.Action.Equals(obj.Action)) Then
            Return False
        End If

        If Not (Me.IsAlarmed.Equals(obj.IsAlarmed)) Then
            Return False
        End If

        If Not (Me.IsChecked.Equals(obj.IsChecked)) Then
            Return False
        End If

        ' Request and response limits are compared separately. Swapping the two values, such as
        ' 4096 and 8192, makes the settings unequal.
        If Not (Me.RequestHeaderLength.Equals(obj.RequestHeaderLength)) Then
            Return False
        End If

        If Not (Me.ResponseHeaderLength.Equals(obj.ResponseHeaderLength)) Then
            Return False
        End If

        ' Reached only after every property has matched.
        Return True
    End Function
#End Region '"SDMClasses.AppSec.SetMaxHeaderLength Methods - - - - - - - - - - - - - - - - - - - End"
End Class
End Namespace
