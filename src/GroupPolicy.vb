''' <summary>
''' One remote-access client configuration group. Exists and GetCommands match groups by Name
''' only, while ValueEquals compares every field.
''' </summary>
<Serializable(), _
  ComClass(GroupPolicy.ClassId, GroupPolicy.InterfaceId, GroupPolicy.EventsId)> Public Class GroupPolicy
    Implements ICopy(Of GroupPolicy), ICloneable


#Region " ComClass GUIDs "
    '
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    '
    ' Future versions of this class may expose more interfaces. 
    ' Consider adding additional interfaces with unique GUIDs.
    '
    Public Const ClassId As String = "f79c1eee-5a83-4be0-9fcf-8b8c707610bd"
    Public Const InterfaceId As String = "58a13861-c827-4fbe-ab85-91adf09948b3"
    Public Const EventsId As String = "09060352-fcbe-46aa-aec5-4a702f25031b"

#End Region
    ''' <summary>
    ''' Fields start as empty strings and new objects, so a fresh instance can be compared,
    ''' copied and turned into commands. A setter given Nothing breaks this, and ValueEquals or
    ''' GetCommands would then throw.
    ''' </summary>
    Private NameObj As String = String.Empty
    Private KeyObj As IKEKey = New IKEKey
    Private PoolObj As LocalPool = New LocalPool
    Private DNSObj As String = String.Empty
    Private WINSObj As String = String.Empty
    Private DomainNameObj As String = String.Empty
    Private ACLObj As AccessList = New AccessList
    Private MaxConnectionsObj As Integer
    Private MaxLoginsObj As Integer

    Public Property Name() As String
        Get
            Return NameObj
        End Get
        Set(ByVal value As String)
            NameObj = value
        End Set
    End Property
    Public Property Key() As IKEKey
        Get
            Return KeyObj
        End Get
        Set(ByVal value As IKEKey)
            KeyObj = value
        End Set
    End Property
    Public Property Pool() As LocalPool
        Get
            Return PoolObj
        End Get
        Set(ByVal value As LocalPool)
            PoolObj = value
        End Set
    End Property
    Public Property DNS() As String
        Get
            Return DNSObj
        End Get
        Set(ByVal value As String)
            DNSObj = value
        End Set
    End Property
    Public Property WINS() As String
        Get
            Return WINSObj
        End Get
        Set(ByVal value As String)
            WINSObj = value
        End Set
    End Property
    Public Property DomainName() As String
        Get
            Return DomainNameObj
        End Get
        Set(ByVal value As String)
            DomainNameObj = value
        End Set
    End Property
    Public Property ACL() As AccessList
        Get
            Return ACLObj
        End Get
        Set(ByVal value As AccessList)
            ACLObj = value
        End Set
    End Property
    Public Property MaxConnections() As Integer
        Get
            Return MaxConnectionsObj
        End Get
        Set(ByVal value As Integer)
            MaxConnectionsObj = value
        End Set
    End Property
    Public Property MaxLogins() As Integer
        Get
            Return MaxLoginsObj
        End Get
        Set(ByVal value As Integer)
            MaxLoginsObj = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the necessary commands to transform the Group Policy into 'CorrectConfig'.  
    ''' Setting used a Shared Key and identity of Address - GroupPolicy.Add(shared key address)
    ''' </summary>
    ''' <param name="newList">GroupPolicy collection that represents what the configuration needs to look like</param>
    ''' <param name="oldList">GroupPolicy collection that represents the current running configuration</param>
    ''' <returns>A string of Cisco terminal commands needed to add the Group Policy setting</returns>
    ''' <remarks></remarks>
    Public Function GetCommands(ByVal newList As List(Of GroupPolicy), ByVal oldList As List(Of GroupPolicy)) As ArrayList
        ' Both lists must be non-null because Count is read on each. Commands for every wanted
        ' group come first, then one removal line for each running group whose Name is missing
        ' from newList.
        Dim strCommand As String
        Dim i As Integer
        Dim thisGroup As GroupPolicy

        GetCommands = New ArrayList
        thisGroup = New GroupPolicy
        'Adds needed commands
        For i = 0 To newList.Count - 1
            thisGroup = newList(i)
            GetCommands.AddRange(thisGroup.GetCommands(thisGroup, oldList))
        Next i
        ' Adds commands needed to remove old configuration
        For i = 0 To oldList.Count - 1
            thisGroup = oldList(i)
            If (thisGroup.Exists(newList) < 0) Then
                ' The group is not in newList, so the call takes the create branch, and item 0
                ' is its group line. For example, running group "Sales" yields "no crypto
                ' isakmp client configuration group Sales".
                strCommand = "no " + thisGroup.GetCommands(thisGroup, newList)(0).ToString
                GetCommands.Add(strCommand)
            End If
        Next i
    End Function
    ''' <summary>
    ''' Compares two group policies and creates the commands needed to transform the Group Policy into 'CorrectConfig'
    ''' </summary>
    ''' <param name="thisGroupPolicy">The 'correct' state of the Group Policy</param>
    ''' <param name="thisList">The list of existing Group Policies</param>
    ''' <returns>A string containing Cisco commands</returns>
    ''' <remarks></remarks>
    Public Function GetCommands(ByVal thisGroupPolicy As GroupPolicy, ByVal thisList As List(Of GroupPolicy)) As ArrayList
        ' The output is either empty (same name and equal values), a block of changed
        ' subcommands, or a full creation block. Each block opens with the group line and
        ' closes with " exit".
        Dim pos As Integer
        Dim oldGroupPolicy As GroupPolicy

        ' create a channel to store a response
        GetCommands = New ArrayList
        pos = thisGroupPolicy.Exists(thisList)
        'if the group policy exists, check to see if it matches; otherwise, create a command. 
        If pos >= 0 Then 'Group Policy exists
            'retrieve the existing group policy for comparison.
            oldGroupPolicy = thisList(pos)
            'If the existing group policy doesn't match add the needed commands
            If Not oldGroupPolicy.ValueEquals(thisGroupPolicy) Then
                ' Subcommands start with a space and follow the group line, so this line must
                ' stay first in the block.
                GetCommands.Add("crypto isakmp client configuration group " + thisGroupPolicy.Name)
                ' 0 marks the key as given in clear text. The [Key]...[/Key] markers wrap the
                ' secret the same way IKEKey does.
                If Not oldGroupPolicy.Key.ValueEquals(thisGroupPolicy.Key) Then _
                    GetCommands.Add(" key 0 [Key]" + thisGroupPolicy.Key.Key + "[/Key]")
                If Not oldGroupPolicy.Pool.ValueEquals(thisGroupPolicy.Pool) Then _
                    GetCommands.Add(" pool " + thisGroupPolicy.Pool.Name)
                ' DNS, WINS, DomainName and MaxLogins changes only show a message box and add
                ' no line. If only these differ, the block is just the group line and " exit".
                If oldGroupPolicy.DNS <> thisGroupPolicy.DNS Then _
                    MsgBox("Error: No command defined for DNS.")
                If oldGroupPolicy.WINS <> thisGroupPolicy.WINS Then _
                    MsgBox("Error: No command defined for WINS.")
                If oldGroupPolicy.DomainName <> thisGroupPolicy.DomainName Then _
                    MsgBox("Error: No command defined for DomainName.")
                If Not oldGroupPolicy.ACL.ValueEquals(thisGroupPolicy.ACL) Then _
                    GetCommands.Add(" acl " + thisGroupPolicy.ACL.Name)
                If oldGroupPolicy.MaxConnections <> thisGroupPolicy.MaxConnections Then _
                    GetCommands.Add(" max-users " + thisGroupPolicy.MaxConnections.ToString)
                If oldGroupPolicy.MaxLogins <> thisGroupPolicy.MaxLogins Then _
                    MsgBox("Error: No command defined for Max Logins.")

                GetCommands.Add(" exit")
            End If  'Add commands to new group policy
        Else ' Create the needed commands to add the Group Policy
            ' Item 0 must stay the group line, because the removal step in the list overload
            ' prefixes it with "no ". Every field is written even when empty. A default
            ' instance gives " pool ", " acl " and " max-users 0".
            GetCommands.Add("crypto isakmp client configuration group " + thisGroupPolicy.Name)
            GetCommands.Add(" key 0 [Key]" + thisGroupPolicy.Key.Key + "[/Key]")
            GetCommands.Add(" pool " + thisGroupPolicy.Pool.Name)
            GetCommands.Add(" acl " + thisGroupPolicy.ACL.Name)
            GetCommands.Add(" max-users " + thisGroupPolicy.MaxConnections.ToString)

            GetCommands.Add(" exit")

        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first entry with the same Name. Returns -1 for Nothing, an
    ''' empty list or no match.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of GroupPolicy)) As Integer
        Dim pos As Integer
        Dim thisGroupPolicy As GroupPolicy
        thisGroupPolicy = New GroupPolicy
        If thisList Is Nothing Then Return -1
        For pos = 0 To thisList.Count - 1
            thisGroupPolicy = thisList(pos)
            If Name = thisGroupPolicy.Name Then Exit For
        Next
        ' A loop that runs to the end leaves pos equal to Count, so pos < Count holds only
        ' after Exit For.
        If pos < thisList.Count And thisList.Count > 0 Then Return pos Else Return -1
    End Function
    ''' <summary>
    ''' Key, Pool and ACL are copied into the objects this instance already holds, instead of
    ''' taking sO's references. A null sO throws ArgumentException, not ArgumentNullException.
    ''' </summary>
    Public Sub Copy(ByVal sO As GroupPolicy) Implements ICopy(Of GroupPolicy).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If

        Name = sO.Name
        Key.Copy(sO.Key)
        Pool.Copy(sO.Pool)
        DNS = sO.DNS
        WINS = sO.WINS
        DomainName = sO.DomainName
        ACL.Copy(sO.ACL)
        MaxConnections = sO.MaxConnections
        MaxLogins = sO.MaxLogins
    End Sub

    ''' <summary>
    ''' Entries are matched by index. For example, a target of 2 and a source of 3 means the
    ''' first two are overwritten through Copy and a third is appended. Entries past
    ''' sourceList.Count are removed. Both lists must be non-null.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of GroupPolicy), _
                                    ByVal sourceList As List(Of GroupPolicy)) As Boolean
        Dim i As Integer
        Dim sourceCount As Integer
        Dim targetObj As GroupPolicy

        sourceCount = sourceList.Count
        For i = 0 To sourceCount - 1
            If i + 1 <= targetList.Count Then
                'copies from the old collection
                targetObj = targetList(i)
                targetObj.Copy(sourceList(i))
            Else
                'creates a new object and copies it into the new collection
                targetObj = New GroupPolicy
                targetObj.Copy(sourceList(i))
                targetList.Add(targetObj)
            End If
        Next
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function
    ''' <summary>  
    ''' A shallow copy is a bitwise copy of an object. A new object is created that has an exact copy of the values in the original object. If any of the fields of the object are reference types, only the reference is copied, therefore the referenced object is shared
    ''' http://msdn.microsoft.com/en-us/library/system.object.memberwiseclone(VS.71).aspx
    ''' </summary>
    ''' <returns>Returns a shallow copy</returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'create shallow copy
        Dim tempObj As New GroupPolicy
        ' Strings are immutable, so sharing them is harmless. Key, Pool and ACL are set from
        ' their own Clone results rather than shared with this instance.
        With tempObj
            .Name = Name
            .DNS = DNS
            .WINS = WINS
            .DomainName = DomainName
            .MaxConnections = MaxConnections
            .MaxLogins = MaxLogins
            .Key = Key.Clone
            .Pool = Pool.Clone
            .ACL = ACL.Clone

        End With
        Return tempObj
    End Function

    ''' <summary>
    ''' Compares the lists as multisets, using GroupPolicyEqualityComparer for item equality.
    ''' For example, {A, A, B} against {A, B, B}: the counts A=2, B=1 fall to B=0 after the
    ''' first B, and the second B returns False.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As IList(Of GroupPolicy), ByVal listB As IList(Of GroupPolicy)) As Boolean
        ' Handle trivial cases
        If Object.ReferenceEquals(listA, listB) Then Return True
        If listA Is Nothing OrElse listB Is Nothing Then Return False

        ' Check as many things as possible before enumerating
        If listA.Count <> listB.Count Then Return False

        ' Build dictionary of counts of items in listA
        Dim counts As New Dictionary(Of GroupPolicy, Int32)(New EqualityComparers.GroupPolicyEqualityComparer)
        Dim currentCount As Integer
        For Each item As GroupPolicy In listA
            If counts.TryGetValue(item, currentCount) Then
                counts(item) = currentCount + 1
            Else
                counts.Add(item, 1)
            End If
        Next

        ' Subtract every item in listB from the dictionary
        For Each item As GroupPolicy In listB
            If counts.TryGetValue(item, currentCount) Then
                ' A count already at zero means listB holds more copies of this item than
                ' listA.
                If currentCount = 0 Then Return False
                counts(item) = currentCount - 1
            Else
                Return False
            End If
        Next

        ' At this point, if counts has no non-zero values, the lists are unordered-equal
        For Each count As Int32 In counts.Values
            ' With equal list lengths and no early return this rarely fires, but it keeps the
            ' multiset rule explicit.
            If count <> 0 Then Return False
        Next

        ' If we got this far, they're equal
        Return True

    End Function


    ''' <summary>
    ''' String fields use String.Equals, which is ordinal and case-sensitive. A Nothing field
    ''' equals only Nothing.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As GroupPolicy) As Boolean
        If obj Is Nothing Then Return False
        If String.Equals(Name, obj.Name) AndAlso _
            String.Equals(DNS, obj.DNS) AndAlso _
             String.Equals(WINS, obj.WINS) AndAlso _
              String.Equals(DomainName, obj.DomainName) Then
            If MaxConnections.Equals(obj.MaxConnections) Then
                If MaxLogins.Equals(obj.MaxLogins) AndAlso _
                    Key.ValueEquals(obj.Key) AndAlso _
                    Pool.ValueEquals(obj.Pool) AndAlso _
                    ACL.ValueEquals(obj.ACL) Then

                    Return True
                End If
            End If
        End If
        Return False
    End Function

End Class
