''' <summary>
''' An IPv4 address and its subnet mask, both held as dotted text such as "10.0.0.1" and
''' "255.255.255.0". Two addresses are equal by value when their four address entries and four
''' mask entries match (see IpAddressEqualityComparer).
''' </summary>
<Serializable()> _
Public Class IPAddress
    Implements ICloneable
#Region "Variables"
    Private IPObj As String = ""
    Private SubnetMaskObj As String = ""
#End Region
#Region "Properties"
    Public Property IP() As String
        Get
            Return Me.IPObj
        End Get
        Set(ByVal Value As String)
            Me.IPObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a contiguous mask is accepted; any other text throws ArgumentException.
    ''' </summary>
    Public Property SubnetMask() As String
        Get
            Return Me.SubnetMaskObj
        End Get
        Set(ByVal Value As String)
            If Not IsSubnetValid(Value) Then Throw New ArgumentException("Invalid subnet mask: " & Value)
            Me.SubnetMaskObj = Value
        End Set
    End Property

    ''' <summary>
    ''' The network address, IP AND SubnetMask. While either is not a dotted address, IP is
    ''' returned as it stands, so "10.0.0.0" with no mask gives "10.0.0.0".
    ''' </summary>
    Public ReadOnly Property Network() As String
        Get
            If Not TryParse(Me.IP) OrElse Not TryParse(Me.SubnetMask) Then Return Me.IP
            Return GetNetwork(Me.SubnetMask, Me.IP)
        End Get
    End Property

    ''' <summary>
    ''' The four entries of IP; text that is not a dotted address gives four zeros.
    ''' </summary>
    Public ReadOnly Property IPAsInteger() As Integer()
        Get
            Return ToOctets(Me.IP)
        End Get
    End Property

    Public ReadOnly Property SubnetMaskAsInteger() As Integer()
        Get
            Return ToOctets(Me.SubnetMask)
        End Get
    End Property
#End Region
#Region "Methods"
    Public Function ValueEquals(ByVal obj As IPAddress) As Boolean
        If obj Is Nothing Then Return False
        Return New EqualityComparers.IpAddressEqualityComparer().Equals(Me, obj)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return ValueEquals(TryCast(obj, IPAddress))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return New EqualityComparers.IpAddressEqualityComparer().GetHashCode(Me)
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim CloneObject As New IPAddress
        CloneObject.IPObj = Me.IPObj
        CloneObject.SubnetMaskObj = Me.SubnetMaskObj
        Return CloneObject
    End Function

    ''' <summary>
    ''' True for four dot-separated numbers from 0 to 255, such as "0.0.0.255"; False for "any",
    ''' "" or Nothing.
    ''' </summary>
    Public Shared Function TryParse(ByVal text As String) As Boolean
        If text Is Nothing Then Return False
        Dim parts() As String = text.Split("."c)
        If parts.Length <> 4 Then Return False
        Dim octet As Byte
        For Each part As String In parts
            If Not Byte.TryParse(part, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, octet) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' True for a dotted mask whose one bits are all contiguous from the left, such as
    ''' "255.255.255.0" or "0.0.0.0"; False for "255.0.255.0" or a wildcard such as "0.0.0.255".
    ''' </summary>
    Public Shared Function IsSubnetValid(ByVal mask As String) As Boolean
        If Not TryParse(mask) Then Return False
        Dim hostBits As Long = &HFFFFFFFFL - CLng(IPToDecimal(mask))
        Return (hostBits And (hostBits + 1)) = 0
    End Function

    ''' <summary>
    ''' The address as one number, for example "10.0.0.1" gives 167772161.
    ''' </summary>
    Public Shared Function IPToDecimal(ByVal text As String) As Double
        Dim value As Double = 0
        For Each octet As Integer In ToOctets(text)
            value = value * 256 + octet
        Next
        Return value
    End Function

    Public Shared Function DecimalToIPString(ByVal value As Double) As String
        Dim number As Long = CLng(value)
        Return ((number >> 24) And 255) & "." & ((number >> 16) And 255) & "." & ((number >> 8) And 255) & "." & (number And 255)
    End Function

    Public Shared Function GetNetwork(ByVal mask As String, ByVal ip As String) As String
        Return DecimalToIPString(CLng(IPToDecimal(ip)) And CLng(IPToDecimal(mask)))
    End Function

    Public Shared Function GetBroadcast(ByVal mask As String, ByVal ip As String) As String
        Return DecimalToIPString(CLng(IPToDecimal(ip)) Or (&HFFFFFFFFL - CLng(IPToDecimal(mask))))
    End Function

    Private Shared Function ToOctets(ByVal text As String) As Integer()
        Dim octets(3) As Integer
        If TryParse(text) Then
            Dim parts() As String = text.Split("."c)
            For i As Integer = 0 To 3
                octets(i) = Integer.Parse(parts(i))
            Next
        End If
        Return octets
    End Function
#End Region
End Class
