Imports BosonSerialization

Namespace AppSec
    ''' <summary>This class holds the SetContentLength fields/properties and methods.</summary>
    ''' <remarks></remarks>
<Serializable()> _
<Microsoft.VisualBasic.ComClass("882DADA5-B9C4-4949-BBBF-806FA850782C", "8BFD9D09-4FAD-41b3-BF25-98DE15532377", _
    "FD458133-6D72-400a-88DC-4A0C71902788")> _
Public Class clsSetContentLength
    ''' <summary>This is the CLSID for the SDMClasses.AppSec.clsSetContentLength class.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = ("882DADA5-B9C4-4949-BBBF-806FA850782C")
    ''' <summary>This is the IID for the SDMClasses.AppSec.clsSetContentLength class.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = ("8BFD9D09-4FAD-41b3-BF25-98DE15532377")
    ''' <summary>This is the EventId for the SDMClasses.AppSec.clsSetContentLength class.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = ("FD458133-6D72-400a-88DC-4A0C71902788")

#Region "SDMClasses.AppSec.clsSetContentLength Fields/Properties - - - - - - - - - - - - - Start"

    ''' <summary>Private field for the SDMClasses.AppSec.SetContentLength.IsChecked property.</summary>
    ''' <remarks></remarks>
    Private _IsChecked As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.SetContentLength.IsChecked element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsChecked() As Boolean
        Get
            Return _IsChecked
        End Get
        Set(ByVal value As Boolean)
            _IsChecked = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetContentLength.Action property.</summary>
    ''' <remarks></remarks>
    Private _Action As String = String.Empty

    ''' <summary>This property represents the SDMClasses.AppSec.SetContentLength.Action element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetContentLength.IsAlarmed property.</summary>
    ''' <remarks></remarks>
    Private _IsAlarmed As Boolean

    ''' <summary>This property represents the SDMClasses.AppSec.SetContentLength.IsAlarmed element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IsAlarmed() As Boolean
        Get
            Return _IsAlarmed
        End Get
        Set(ByVal value As Boolean)
            _IsAlarmed = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetContentLength.MinimumLength property.</summary>
    ''' <remarks></remarks>
    Private _MinLength As Int32

    ''' <summary>This property represents the SDMClasses.AppSec.SetContentLength.MinimumLength element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property MinimumLength() As Int32
        Get
            Return _MinLength
        End Get
        Set(ByVal value As Int32)
            ' The value is stored as given, so zero and negative lengths pass through unchanged.
            _MinLength = value
        End Set
    End Property

    ''' <summary>Private field for the SDMClasses.AppSec.SetContentLength.MaximumLength property.</summary>
    ''' <remarks></remarks>
    Private _MaxLength As Int32

    ''' <summary>This property represents the SDMClasses.AppSec.SetContentLength.MaximumLength element from the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property MaximumLength() As Int32
        Get
            Return _MaxLength
        End Get
        Set(ByVal value As Int32)
            _MaxLength = value
        End Set
    End Property

#End Region '"SDMClasses.AppSec.clsSetContentLength Fields/Properties - - - - - - - - - - - - End"

#Region "SDMClasses.AppSec.clsSetContentLength Methods - - - - - - - - - - - - - - - - - - - - - Start"
    ''' <summary>
    ''' Compares every stored setting by value and returns True only when all five match. The order
    ''' of the checks does not change the result; it only decides which mismatch ends the call
    ''' first.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As clsSetContentLength) As Boolean

        ' A Nothing argument gives False rather than an exception, so callers can pass an unset
        ' reference.
        If (obj Is Nothing) Then
            Return False
        End If

        ' String.Equals is ordinal and case-sensitive, so "permit" and "Permit" count as different
        ' actions. Action starts as String.Empty, which lets two new instances compare equal
        ' without setting it.
        If Not (Me.Action.Equals(obj.Action)) Then
            Return False
        End If

        If Not (Me.IsAlarmed.Equals(obj.IsAlarmed)) Then
            Return False
        End If

        If Not (Me.IsChecked.Equals(obj.IsChecked)) Then
            Return False
        End If

        ' Both limits must match exactly. A minimum of 10 and a maximum of 100 does not equal a
        ' minimum of 100 and a maximum of 10.
        If Not (Me.MaximumLength.Equals(obj.MaximumLength)) Then
            Return False
        End If

        If Not (Me.MinimumLength.Equals(obj.MinimumLength)) Then
            Return False
        End If

        ' Reached only after every property has matched.
        Return True
    End Function
#End Region '"SDMClasses.AppSec.clsSetContentLength Methods - - - - - - - - - - - - - - - - - - End"
End Class
'End 'SDMClasses.AppSec.SetContentLength'
End Namespace
