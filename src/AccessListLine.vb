''' <summary>
''' Holds one access-list rule as separate text fields and renders the text that
''' AccessList.GetCommands places after "access-list &lt;name&gt; ". Clone and Copy move field
''' values between instances, and CopyList reuses existing target objects the way
''' AccessList.CopyList does; AccessList.Copy calls it for its lines. UnorderedEquals compares line
''' lists as multisets for AccessList.ValueEquals, while ValueEquals compares two single lines field
''' by field.
''' </summary>
<ComClass("bf1d6903-fb2c-4eae-87d4-aee40c2f5e86", "031c27b4-4d37-47be-b572-9349c415ad12", "d7dd1fc7-3a08-490f-a892-e5f4c72bc293"), Serializable>
Public Class AccessListLine
    Implements ICopy(Of AccessListLine)
    Implements ICloneable


    ''' <summary>
    ''' As in AccessList, these constants must match the GUIDs in the ComClass attribute.
    ''' </summary>
    Public Const ClassId As String = "bf1d6903-fb2c-4eae-87d4-aee40c2f5e86"
    Public Const InterfaceId As String = "031c27b4-4d37-47be-b572-9349c415ad12"
    Public Const EventsId As String = "d7dd1fc7-3a08-490f-a892-e5f4c72bc293"


    Private _weight As Integer
    ''' <summary>
    ''' Strings start empty rather than Nothing, so two fresh lines compare equal under ValueEquals
    ''' and the checks against "any" and "remark" in getFullCommand see an empty string.
    ''' </summary>
    Public Sub New()
        _handlePacket = ""
        _sourceIp = ""
        _sourceWildcard = ""
        _destinationIp = ""
        _destinationWildcard = ""
        _protocol = ""
        _description = ""
        _sourcePort = ""
        _destinationPort = ""
    End Sub

    Public Property Weight() As Integer
        Get
            Return Me._weight
        End Get
        Set(ByVal Value As Integer)
            Me._weight = Value
        End Set
    End Property

    ''' <summary>
    ''' HandlePacket is the first word of the rendered rule; the exact value "remark" switches
    ''' getFullCommand to its fixed remark text.
    ''' </summary>
    Public Property HandlePacket() As String
        Get
            Return Me._handlePacket
        End Get
        Set(ByVal Value As String)
            Me._handlePacket = Value
        End Set
    End Property
    Public Property SourceIP() As String
        Get
            Return Me._sourceIp
        End Get
        Set(ByVal Value As String)
            Me._sourceIp = Value
        End Set
    End Property
    Public Property [SourceWildcard]() As String
        Get
            Return Me._sourceWildcard
        End Get
        Set(ByVal Value As String)
            Me._sourceWildcard = Value
        End Set
    End Property
    Public Property [DestinationIP]() As String
        Get
            Return Me._destinationIp
        End Get
        Set(ByVal Value As String)
            Me._destinationIp = Value
        End Set
    End Property
    Public Property [DestinationWildcard]() As String
        Get
            Return Me._destinationWildcard
        End Get
        Set(ByVal Value As String)
            Me._destinationWildcard = Value
        End Set
    End Property
    Public Property Protocol() As String
        Get
            Return Me._protocol
        End Get
        Set(ByVal Value As String)
            Me._protocol = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, getFullCommand ends the rule with " log".
    ''' </summary>
    Public Property IsLogged() As Boolean
        Get
            Return Me._isLogged
        End Get
        Set(ByVal Value As Boolean)
            Me._isLogged = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal Value As String)
            Me._description = Value
        End Set
    End Property
    Public Property SourcePort() As String
        Get
            Return Me._sourcePort
        End Get
        Set(ByVal Value As String)
            Me._sourcePort = Value
        End Set
    End Property
    Public Property DestinationPort() As String
        Get
            Return Me._destinationPort
        End Get
        Set(ByVal Value As String)
            Me._destinationPort = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns an independent line with all eleven fields copied; AccessList.Clone calls this for
    ''' every line.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newLine As New SDMClasses.AccessListLine
        With newLine
            .Weight = Me.Weight
            .HandlePacket = Me.HandlePacket
            .SourceIP = Me.SourceIP
            .SourceWildcard = Me.SourceWildcard
            .DestinationIP = Me.DestinationIP
            .DestinationWildcard = Me.DestinationWildcard
            .Protocol = Me.Protocol
            .IsLogged = Me.IsLogged
            .Description = Me.Description
            .SourcePort = Me.SourcePort
            .DestinationPort = Me.DestinationPort

        End With
        Return newLine
    End Function
    ''' <summary>
    ''' Overwrites this instance's fields from sO rather than replacing the object, so any list
    ''' holding this line sees the new values; a Nothing source raises ArgumentException.
    ''' </summary>
    Public Sub Copy(ByVal sO As AccessListLine) Implements ICopy(Of AccessListLine).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If
        With Me
            .Weight = sO.Weight
            .HandlePacket = sO.HandlePacket
            .SourceIP = sO.SourceIP
            .SourceWildcard = sO.SourceWildcard
            .SourcePort = sO.SourcePort
            .DestinationIP = sO.DestinationIP
            .DestinationWildcard = sO.DestinationWildcard
            .DestinationPort = sO.DestinationPort
            .Protocol = sO.Protocol
            .IsLogged = sO.IsLogged


        End With
    End Sub
    ''' <summary>
    ''' Same in-place rule as AccessList.CopyList: target entries are reused and surplus target
    ''' entries are removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As System.Collections.Generic.List(Of AccessListLine), ByRef sourceList As System.Collections.Generic.List(Of AccessListLine)) As Boolean
        Dim i As Integer
        Dim targetCount As Integer
        Dim target As AccessListLine

        ' As in AccessList.CopyList, the count is read once, so lines appended for later source
        ' indexes are not treated as existing targets.
        targetCount = targetList.Count

        For i = 0 To sourceList.Count - 1
            If i < targetCount Then
                target = targetList.Item(i)
                target.Copy(sourceList.Item(i))
            Else
                target = New AccessListLine
                target.Copy(sourceList.Item(i))
                targetList.Add(target)
            End If
        Next

        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function


    Public Function getFullCommand() As String
        Dim s As String
        ' A remark ignores every other field and always yields "remark SDM_ACL Category=4".
        If Me.HandlePacket = "remark" Then
            s = Me.HandlePacket & " SDM_ACL Category=4"
        Else
            s = Me.HandlePacket & " " & Me.Protocol
            ' An address with an accepted wildcard is written as the pair; otherwise the address
            ' is written alone when it is the keyword "any", and after "host" for anything else,
            ' including an empty address.
            If IPAddress.TryParse(Me.SourceWildcard) Then
                s = s & " " & Me.SourceIP & " " & Me.SourceWildcard
            Else
                If Me.SourceIP = "any" Then
                    s = s & " " & Me.SourceIP
                Else
                    s = s & " host " & Me.SourceIP
                End If
            End If
            ' Ports are copied as stored, with no keyword added, and only when non-empty.
            If Not String.IsNullOrEmpty(Me.SourcePort) Then s = s & " " & Me.SourcePort
            ' The destination follows the same three-way choice as the source.
            If IPAddress.TryParse(Me.DestinationWildcard) Then
                s = s & " " & Me.DestinationIP & " " & Me.DestinationWildcard
            Else
                If Me.DestinationIP = "any" Then
                    s = s & " " & Me.DestinationIP
                Else
                    s = s & " host " & Me.DestinationIP
                End If
            End If
            If Not String.IsNullOrEmpty(Me.DestinationPort) Then s = s & " " & Me.DestinationPort

            If Me.IsLogged Then
                s = s & " log"
            End If
        End If

        Return s
    End Function

    ''' <summary>
    ''' Multiset comparison of two line lists: order is ignored, but every value must occur equally
    ''' often in both, with matching decided by AccessListLineEqualityComparer. Two references to
    ''' one list, or two Nothing lists, compare equal.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As System.Collections.Generic.List(Of AccessListLine), ByVal listB As System.Collections.Generic.List(Of AccessListLine)) As Boolean
        If (ReferenceEquals(listA, listB)) Then Return True
        ' Only the one-sided Nothing cases are caught here, since two Nothing lists already
        ' returned True above.
        If (listA Is Nothing AndAlso Not listB Is Nothing) OrElse (Not listA Is Nothing AndAlso listB Is Nothing) Then Return False
        If (listA.Count <> listB.Count) Then Return False


        Dim helper As New Dictionary(Of AccessListLine, Integer)(New EqualityComparers.AccessListLineEqualityComparer)

        Dim accl As AccessListLine
        ' Tallies listA: for x, x, y the dictionary holds x:2 and y:1.
        For Each accl In listA
            Dim c As Integer
            If Not helper.TryGetValue(accl, c) Then
                helper.Add(accl, 1)
            Else
                helper.Item(accl) = c + 1
            End If
        Next

        ' Each listB value spends one tally; a value never seen, or seen more often than in listA,
        ' returns False at once. Continuing the example, listB = y, x, x leaves x:0 and y:0.
        For Each accl In listB
            Dim c As Integer
            If Not helper.TryGetValue(accl, c) Then Return False
            If (c = 0) Then Return False
            helper(accl) = helper(accl) - 1
        Next

        For Each c As Integer In helper.Values
            If (c <> 0) Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' All eleven fields take part, including Weight and Description, even though neither
    ''' appears in getFullCommand. A string property set to Nothing equals only Nothing.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As SDMClasses.AccessListLine) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If String.Equals(Me.HandlePacket, obj.HandlePacket) AndAlso _
        String.Equals(Me.SourceIP, obj.SourceIP) AndAlso _
        String.Equals(Me.SourcePort, obj.SourcePort) AndAlso _
        String.Equals(Me.SourceWildcard, obj.SourceWildcard) AndAlso _
        String.Equals(Me.DestinationIP, obj.DestinationIP) AndAlso _
        String.Equals(Me.DestinationPort, obj.DestinationPort) AndAlso _
        String.Equals(Me.DestinationWildcard, obj.DestinationWildcard) AndAlso _
        String.Equals(Me.Protocol, obj.Protocol) AndAlso _
        Me.IsLogged.Equals(obj.IsLogged) AndAlso _
        String.Equals(Me.Description, obj.Description) AndAlso _
        Me.Weight.Equals(obj.Weight) Then

            Return True
        Else
            Return False
        End If

    End Function

#Region " Private Members "
    Private _handlePacket As String
    Private _sourceIp As String
    Private _sourceWildcard As String
    Private _destinationIp As String
    Private _destinationWildcard As String
    Private _protocol As String
    Private _isLogged As Boolean
    Private _description As String
    Private _sourcePort As String
    Private _destinationPort As String
#End Region

End Class
