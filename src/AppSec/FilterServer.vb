Imports SDMClasses.EqualityComparers

Namespace AppSec
''' <summary>
''' One filter server entry. Its string properties have no initializer and start as Nothing, unlike
''' the Action strings in the other classes here.
''' </summary>
<Serializable()> _
<Microsoft.VisualBasic.ComClass("DB00629E-068C-4ce1-B2B5-06711310E893", "A9F0AD85-12A8-4bdf-9DE9-EA7645CDB354", _
    "C63C53FA-46F8-4421-A2F7-2CFA43D9FB3F")> _
Public Class FilterServer
#Region "SDMClasses.AppSec.FilterServer Fields/Properties - - - - - - - - - - - - - - - - - - - - - - - - Start"
    ''' <summary>This is the CLSID for the SDMClasses.AppSec.FilterServer class.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = ("DB00629E-068C-4ce1-B2B5-06711310E893")
    '''<summary>This is the IID for the SDMClasses.AppSec.FilterServer class.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = ("A9F0AD85-12A8-4bdf-9DE9-EA7645CDB354")
    '''<summary>This is the EventId for the SDMClasses.AppSec.FilterServer class.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = ("C63C53FA-46F8-4421-A2F7-2CFA43D9FB3F")


    Private _Vendor As String


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.vendor" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Vendor() As String
        Get
            Return _Vendor
        End Get
        Set(ByVal value As String)
            _Vendor = value
        End Set
    End Property

    Private _IPAddress As String


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.ipaddress" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(ByVal value As String)
            _IPAddress = value
        End Set
    End Property

    Private _Direction As String


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.direction" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property Direction() As String
        Get
            Return _Direction
        End Get
        Set(ByVal value As String)
            _Direction = value
        End Set
    End Property

    Private _PortNumber As Int32


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.portnumber" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property PortNumber() As Int32
        Get
            Return _PortNumber
        End Get
        Set(ByVal value As Int32)
            _PortNumber = value
        End Set
    End Property

    Private _RetransmissionCount As Int32


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.retransmissioncount" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property RetransmissionCount() As Int32
        Get
            Return _RetransmissionCount
        End Get
        Set(ByVal value As Int32)
            _RetransmissionCount = value
        End Set
    End Property

    Private _RetransmissionTimeout As Int32


    ''' <summary>This property represents the 
    ''' "SDMClasses.AppSec.FilterServer.RetransmissionTimeout" element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property RetransmissionTimeout() As Int32
        Get
            Return _RetransmissionTimeout
        End Get
        Set(ByVal value As Int32)
            _RetransmissionTimeout = value
        End Set
    End Property


#End Region '"SDMClasses.AppSec.FilterServer Fields/Properties - - - - - - - - - - - - - - - - - End"


    ''' <summary>
    ''' Compares two lists as multisets: the same items with the same number of copies, in any
    ''' order. Equality follows FilterServerEqualityComparer. For example, [A, B] against [B, A]
    ''' gives True, and [A, A, B] against [A, B, B] gives False.
    ''' </summary>
    Public Shared Function UnorderedEquals(listA As IList(Of FilterServer), listB As IList(Of FilterServer)) As Boolean
        ' The same list, or both Nothing, is equal without further checks.
        If Object.ReferenceEquals(listA, listB) Then Return True
        If listA Is Nothing OrElse listB Is Nothing Then Return False
        ' Lists of different length can never hold the same items with the same counts.
        If listA.Count <> listB.Count Then Return False
        ' create dictionary on count of elements from listA
        Dim counts As New Dictionary(Of FilterServer, Int32)( _
           New FilterServerEqualityComparer())
        For Each item As FilterServer In listA
            Dim c As Int32
            If counts.TryGetValue(item, c) Then
                counts(item) = c + 1
            Else
                counts.Add(item, 1)
            End If
        Next
        For Each item As FilterServer In listB
            Dim c As Int32
            If counts.TryGetValue(item, c) Then
                ' A count already at zero means listB holds more copies of this item than listA.
                If c = 0 Then
                    Return False
                Else
                    counts(item) = c - 1
                End If
            Else
                ' The item does not occur in listA at all.
                Return False
            End If
        Next
        ' A leftover count means listA holds copies that listB did not match.
        For Each c As Int32 In counts.Values
            If c <> 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when all six properties match. Strings are compared ordinally and
    ''' case-sensitively.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As FilterServer) As Boolean
        If (obj Is Nothing) Then
            Return False
        End If

        ' Direction, IPAddress and Vendor start as Nothing, so they go through the Shared
        ' String.Equals, which takes Nothing on either side.
        If Not (String.Equals(Me.Direction, obj.Direction)) Then
            Return False
        End If

        If Not (String.Equals(Me.IPAddress, obj.IPAddress)) Then
            Return False
        End If

        If Not (Me.PortNumber.Equals(obj.PortNumber)) Then
            Return False
        End If

        If Not (Me.RetransmissionCount.Equals(obj.RetransmissionCount)) Then
            Return False
        End If

        If Not (Me.RetransmissionTimeout.Equals(obj.RetransmissionTimeout)) Then
            Return False
        End If

        If Not (String.Equals(Me.Vendor, obj.Vendor)) Then
            Return False
        End If

        Return True
    End Function

End Class
End Namespace
