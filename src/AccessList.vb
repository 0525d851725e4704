' Models one access list as a number or extended name plus an ordered list of AccessListLine
' rules, and turns an old and a new set of lists into command text. The two-list GetCommands asks
' the per-list GetCommands for each new entry, then emits a removal for each old entry that Exists
' cannot find in the new set. Matching goes through Name, while change detection goes through
' ValueEquals, which compares lines as an unordered multiset. Copy and CopyList overwrite existing
' objects in place rather than replacing them.
Imports SDMClasses.EqualityComparers
Imports BosonSerialization

<ComClass("8ee23100-e513-4b70-bc29-bd8292b8b66e", "aff23744-1e54-444d-bb89-8f609e2f3c9f", "ae61ebae-f694-4766-9a7b-40a4164f789a"), Serializable>
Public Class AccessList
    Implements ICopy(Of AccessList)
    Implements ICloneable
    Public Const ClassId As String = "8ee23100-e513-4b70-bc29-bd8292b8b66e"
    Public Const InterfaceId As String = "aff23744-1e54-444d-bb89-8f609e2f3c9f"
    Public Const EventsId As String = "ae61ebae-f694-4766-9a7b-40a4164f789a"


    ''' <summary>
    ''' Every string field starts empty so that ValueEquals, which calls Equals on these values,
    ''' does not fail on a fresh instance; Number starts at 0, meaning unnumbered.
    ''' </summary>
    Public Sub New()
        _name = ""
        _type = ""
        _accessRules = New System.Collections.Generic.List(Of AccessListLine)
        _description = ""
        _usedBy = ""
    End Sub

    ''' <summary>
    ''' Returns the number as text when Number is non-zero, otherwise ExtendedName: Number 101 gives
    ''' "101", and Number 0 with ExtendedName "web" gives "web". Lists are matched and named in
    ''' commands by this value.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            If Me._number = 0 Then
                Return Me._name
            Else
                Return Me._number.ToString()
            End If
        End Get
    End Property
    Public Property Number() As Integer
        Get
            Return Me._number
        End Get
        Set(ByVal Value As Integer)
            Me._number = Value
        End Set
    End Property
    Public Property ExtendedName() As String
        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            Me._name = Value
        End Set
    End Property
    Public Property ACLType() As String
        Get
            Return Me._type
        End Get
        Set(ByVal Value As String)
            Me._type = Value
        End Set
    End Property
    Public Property ACLLines() As System.Collections.Generic.List(Of AccessListLine)
        Get
            Return Me._accessRules
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of AccessListLine))
            Me._accessRules = Value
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
    Public Property UsedBy() As String
        Get
            Return Me._usedBy
        End Get
        Set(ByVal Value As String)
            Me._usedBy = Value
        End Set
    End Property
    Public Function Exists(ByVal thisList As List(Of AccessList)) As Integer
        If thisList Is Nothing Then
            Return -1
        End If
        Dim thisAcl As AccessList
        Dim i As Integer
        i = 0
        ' With no match the For loop leaves i equal to Count, which the test below turns into -1;
        ' with entries a and b, searching for b exits at i = 1 and returns 1.
        For i = 0 To thisList.Count - 1
            thisAcl = thisList.Item(i)
            If Me.Name = thisAcl.Name Then
                Exit For
            End If
        Next
        If i < thisList.Count And thisList.Count > 0 Then
            Return i
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Gathers every positive Number in use and returns the lowest free value from 100 upward: with
    ''' 100, 101 and 103 taken, the result is 102. Entries with Number 0 or below never block a
    ''' value.
    ''' </summary>
    Public Shared Function GetNextACLNumber(ByVal theList As List(Of AccessList)) As Integer
        If theList Is Nothing Then
            Throw New ArgumentException("Given collection is null. Cannot determine next ACL number.")
        End If

        Dim nextNumber As Integer
        nextNumber = 100
        Dim usedNumbers As New ArrayList
        For Each acl As AccessList In theList
            If acl.Number > 0 Then
                usedNumbers.Add(acl.Number)
            End If
        Next
        Do Until Not usedNumbers.Contains(nextNumber)
            nextNumber = nextNumber + 1
        Loop
        Return nextNumber
    End Function
    ''' <summary>
    ''' Emits the per-list commands for each new entry in order, then "no access-list &lt;name&gt;"
    ''' for each old entry whose Name is absent from newList. A Nothing argument raises
    ''' NullReferenceException at its Count.
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of AccessList), ByVal oldList As List(Of AccessList)) As ArrayList
        Dim i As Integer
        Dim s As String
        Dim commands As New ArrayList
        Dim acl As AccessList
        For i = 0 To newList.Count - 1
            acl = newList.Item(i)
            commands.AddRange(acl.GetCommands(acl, oldList))
        Next
        For i = 0 To oldList.Count - 1
            acl = oldList.Item(i)
            If acl.Exists(newList) < 0 Then
                s = "no access-list " & acl.Name
                commands.Add(s)
            End If
        Next
        Return commands
    End Function
    ''' <summary>
    ''' Returns an empty list when thisList holds an equal list under the same Name. When the stored
    ''' list differs, list 101 with two lines yields "no access-list 101" followed by "access-list
    ''' 101 " plus each line's getFullCommand. A list not found gets only its line commands.
    ''' </summary>
    Public Function GetCommands(ByVal thisACL As AccessList, ByVal thisList As List(Of AccessList)) As ArrayList
        Dim i As Integer
        Dim oldACL As AccessList
        Dim commands As New ArrayList
        i = thisACL.Exists(thisList)
        If i >= 0 Then
            oldACL = thisList.Item(i)
            If Not oldACL.ValueEquals(thisACL) Then
                commands.Add("no access-list " & thisACL.Name)
            Else
                Return commands
            End If
        End If
        For i = 0 To thisACL.ACLLines.Count - 1
            If Not String.IsNullOrEmpty(thisACL.ACLLines.Item(i).getFullCommand) Then
                commands.Add("access-list " & thisACL.Name & " " & thisACL.ACLLines.Item(i).getFullCommand)
            End If
        Next
        Return commands
    End Function

    Public Sub Copy(ByVal sO As AccessList) Implements ICopy(Of AccessList).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If
        With Me
            .Number = sO.Number
            .ExtendedName = sO.ExtendedName
            .ACLType = sO.ACLType
            ' Existing line objects in the target are overwritten in place. Extra target lines
            ' beyond the source count are removed.
            AccessListLine.CopyList(.ACLLines, sO.ACLLines)
        End With
    End Sub

    ''' <summary>
    ''' Overwrites the target entries in place and appends the rest. With a target of 3 and a
    ''' source of 2, the third target entry is removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As System.Collections.Generic.List(Of AccessList), ByRef sourceList As System.Collections.Generic.List(Of AccessList)) As Boolean
        Dim i As Integer
        Dim targetCount As Integer
        Dim target As AccessList

        ' The count is read once, so objects appended for later source indexes are never reused as
        ' existing slots.
        targetCount = targetList.Count

        For i = 0 To sourceList.Count - 1
            If i < targetCount Then
                target = targetList.Item(i)
                target.Copy(sourceList.Item(i))
            Else
                target = New AccessList
                target.Copy(sourceList.Item(i))
                targetList.Add(target)
            End If
        Next

        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim thisAL As New AccessList
        Dim line As AccessListLine

        With thisAL
            .Number = Number
            .ExtendedName = ExtendedName
            .ACLType = ACLType
            .Description = Description
            .UsedBy = UsedBy
            For Each line In ACLLines
                .ACLLines.Add(DirectCast(line.Clone, AccessListLine))
            Next
        End With

        Return thisAL
    End Function

    ''' <summary>
    ''' Compares as multisets: order is ignored, but each value must occur equally often in both,
    ''' with equality decided by AccessListEqualityComparer. The same collection, or two Nothing
    ''' collections, counts as equal.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As System.Collections.Generic.IList(Of AccessList), ByVal listB As System.Collections.Generic.IList(Of AccessList)) As Boolean
        If (ReferenceEquals(listA, listB)) Then Return True
        If (listA Is Nothing OrElse listB Is Nothing) Then Return False
        If (listA.Count <> listB.Count) Then Return False


        Dim helper As New Dictionary(Of AccessList, Integer)(New AccessListEqualityComparer)


        Dim accl As AccessList
        For Each accl In listA
            Dim c As Integer
            If Not helper.TryGetValue(accl, c) Then
                helper.Add(accl, 1)
            Else
                helper.Item(accl) = c + 1
            End If
        Next

        ' Each listB value spends one tally: with listA = x, x, y and listB = x, y, y, the tallies
        ' x:2, y:1 fall to x:1, y:0, and the second y finds 0 and returns False.
        For Each accl In listB
            Dim c As Integer
            If Not helper.TryGetValue(accl, c) Then Return False
            If (c = 0) Then Return False
            helper.Item(accl) = c - 1
        Next

        For Each c As Integer In helper.Values
            If (c <> 0) Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' Compares Name, ACLType, Description and UsedBy exactly, then the lines as an unordered
    ''' multiset; GetCommands uses the result to decide whether a stored list must be replaced.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As SDMClasses.AccessList) As Boolean
        If obj Is Nothing Then Return False
        If Not Name.Equals(obj.Name) OrElse _
        Not ACLType.Equals(obj.ACLType) OrElse _
        Not Description.Equals(obj.Description) OrElse _
        Not UsedBy.Equals(obj.UsedBy) OrElse _
        Not AccessListLine.UnorderedEquals(ACLLines, obj.ACLLines) Then
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Deserializes aclLine with the BosonSerialization Serializer and appends the result only when
    ''' its runtime type name matches AccessListLine; any other result is dropped without error.
    ''' </summary>
    Public Sub AddACLLine(ByVal aclLine As String)
        Dim serAcl As New Serializer
        Dim thisLine As New AccessListLine
        Dim o As Object = serAcl.DeserializeObject(aclLine)

        If thisLine.GetType.ToString = o.GetType.ToString Then
            thisLine = DirectCast(o, AccessListLine)
            Me.ACLLines.Add(thisLine)
        End If

    End Sub

#Region " Private Members "
    Private _number As Integer
    Private _name As String
    Private _type As String

    Private _accessRules As System.Collections.Generic.List(Of AccessListLine)
    Private _description As String
    Private _usedBy As String
#End Region
End Class
