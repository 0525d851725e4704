' Holds one ISAKMP policy (priority, authentication, encryption, hash, DH group, lifetime and a
' policy type) and turns differences between lists of policies into "crypto isakmp policy" command
' lines. The list overload of GetCommands walks the new list and builds each policy's block
' against the old list, then adds a "no" line for each old policy whose priority is missing from
' the new list. Policies are matched only by Priority through Exists, while ValueEquals decides
' whether a matched policy changed. Clone, Copy and CopyList take Lifetime from Timer.Clone rather
' than sharing the reference, and UnorderedEquals compares two lists as multisets.
Imports System.Runtime.InteropServices
Imports SDMClasses.EqualityComparers
<Serializable(),ComClass(IKEPolicy.ClassId, IKEPolicy.InterfaceId, IKEPolicy.EventsId)>  _
Public Class IKEPolicy : Implements ICommandBuilder(Of IKEPolicy), ICopy(Of IKEPolicy), ICloneable
    'These guids cannot be seen by .net clients but must be public so they can be seen by com
    Public Const ClassId As String = "e655a92b-1b17-4d98-8557-6d92d45a4f3a"
    Public Const InterfaceId As String = "ce76ea57-db7f-41e3-9c0f-c76ed2ca3a8f"
    Public Const EventsId As String = "b75ec0f6-fba5-4483-b3be-17b7026351f7"

    Private PriorityObj As Integer
    Public Property Priority As Integer
        Get
            Return PriorityObj
        End Get
        Set(ByVal value As Integer)
            PriorityObj = value
        End Set
    End Property

    Private EncryptionObj As String = ""
    Public Property Encryption As String
        Get
            Return EncryptionObj
        End Get
        Set(ByVal value As String)
            EncryptionObj = value
        End Set
    End Property

    Private HashObj As String = ""
    Public Property Hash As String
        Get
            Return HashObj
        End Get
        Set(ByVal value As String)
            HashObj = value
        End Set
    End Property

    Private DHGroupObj As String = ""
    Public Property DHGroup As String
        Get
            Return DHGroupObj
        End Get
        Set(ByVal value As String)
            DHGroupObj = value
        End Set
    End Property


    Private AuthenticationObj As String = ""
    Public Property Authentication As String
        Get
            Return AuthenticationObj
        End Get
        Set(ByVal value As String)
            AuthenticationObj = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as a new Timer, so GetCommands, Clone and ValueEquals can call into Lifetime on a
    ''' fresh instance without a Nothing check.
    ''' </summary>
    Private LifetimeObj As Timer = New Timer()
    Public Property Lifetime As Timer
        Get
            Return LifetimeObj
        End Get
        Set(ByVal value As Timer)
            LifetimeObj = value
        End Set
    End Property


    Private PolicyTypeObj As String = ""
    Public Property PolicyType As String
        Get
            Return PolicyTypeObj
        End Get
        Set(ByVal value As String)
            PolicyTypeObj = value
        End Set
    End Property


    ''' <summary>
    ''' Additions and changes come first, in new-list order, and removals follow in old-list order.
    ''' For example, old priorities {10, 20} and new {10} give the lines for 10, if it changed, and
    ''' then "no crypto isakmp policy 20".
    ''' </summary>
    Public Overloads Function GetCommands(ByVal newList As List(Of IKEPolicy), ByVal oldList As List(Of IKEPolicy)) As ArrayList Implements ICommandBuilder(Of IKEPolicy).GetCommands
        Dim i As Integer
        Dim cmds As ArrayList = New ArrayList()
        Dim ikePol As IKEPolicy
        Dim thisCmd As String

        For i = 0 To newList.Count - 1
            ikePol = newList.Item(i)
            cmds.AddRange(ikePol.GetCommands(ikePol, oldList))
        Next

        For i = 0 To oldList.Count - 1
            ikePol = oldList.Item(i)
            If ikePol.Exists(newList) < 0 Then
                ' This old policy's priority is absent from newList, so the two-argument overload
                ' takes its not-found branch, and Item(0) is the "crypto isakmp policy N" header
                ' line.
                thisCmd = "no " & ikePol.GetCommands(ikePol, newList).Item(0).ToString()
                cmds.Add(thisCmd)
            End If
        Next
        Return cmds
    End Function

    ''' <summary>
    ''' Finds the matching policy in thisList by priority. If there is a match and any value
    ''' differs, emits the header, one line per changed setting and " exit". If they are equal,
    ''' returns an empty list. If there is no match, emits the full block.
    ''' </summary>
    Public Overloads Function GetCommands(ByVal thisIKEpolicy As IKEPolicy, ByVal thisList As List(Of IKEPolicy)) As ArrayList Implements ICommandBuilder(Of IKEPolicy).GetCommands
        Dim cmds As ArrayList = New ArrayList
        Dim thisIndex As Integer

        thisIndex = thisIKEpolicy.Exists(thisList)
        If thisIndex >= 0 Then
            Dim oldIKEPol As IKEPolicy = thisList.Item(thisIndex)
            ' ValueEquals also compares PolicyType, which is never emitted, so a change only in
            ' PolicyType yields just the header and " exit".
            If oldIKEPol.ValueEquals(thisIKEpolicy) = False Then
                cmds.Add("crypto isakmp policy " & thisIKEpolicy.PriorityObj.ToString())
                If oldIKEPol.Authentication <> thisIKEpolicy.Authentication Then
                    ' Underscores become hyphens, so "rsa_sig" is written as "rsa-sig".
                    cmds.Add(" authentication " & Replace(thisIKEpolicy.Authentication, "_", "-"))
                End If
                If oldIKEPol.Encryption <> thisIKEpolicy.Encryption Then
                    ' Underscores become spaces here, unlike for authentication.
                    cmds.Add(" encryption " & Replace(thisIKEpolicy.Encryption, "_", " "))
                End If
                If oldIKEPol.Hash <> thisIKEpolicy.Hash Then
                    ' Every "_1" is removed, so "sha_1" is written as "sha".
                    cmds.Add(" hash " & Replace(thisIKEpolicy.Hash, "_1", ""))
                End If
                If oldIKEPol.DHGroup <> thisIKEpolicy.DHGroup Then
                    ' Every "group" is removed, so "group2" is written as "2".
                    cmds.Add(" group " & Replace(thisIKEpolicy.DHGroup, "group", ""))
                End If
                If oldIKEPol.Lifetime.ValueEquals(thisIKEpolicy.Lifetime) = False Then
                    ' Lifetime is written as the number GetTotalSeconds returns, not as the
                    ' Timer's own fields.
                    cmds.Add(" lifetime " & thisIKEpolicy.LifetimeObj.GetTotalSeconds.ToString)
                End If
                cmds.Add(" exit")
            End If
        Else
            cmds.Add("crypto isakmp policy " & thisIKEpolicy.PriorityObj.ToString())
            cmds.Add(" authentication " & Replace(thisIKEpolicy.Authentication, "_", "-"))
            cmds.Add(" encryption " & Replace(thisIKEpolicy.Encryption, "_", " "))
            cmds.Add(" hash " & Replace(thisIKEpolicy.Hash, "_1", ""))
            cmds.Add(" group " & Replace(thisIKEpolicy.DHGroup, "group", ""))
            cmds.Add(" lifetime " & thisIKEpolicy.LifetimeObj.GetTotalSeconds.ToString)
            cmds.Add(" exit ")
        End If
        Return cmds
    End Function


    ''' <summary>
    ''' Comparing against an empty list always takes the not-found branch, so this returns the full
    ''' block.
    ''' </summary>
    Public Overloads Function GetCommands(ByVal thisItem As IKEPolicy) As ArrayList Implements ICommandBuilder(Of IKEPolicy).GetCommands
        Return GetCommands(thisItem, New List(Of IKEPolicy))
    End Function

    ''' <summary>
    ''' A linear search on Priority alone, which returns the index of the first match. It returns -1
    ''' for Nothing, an empty list or no match.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of IKEPolicy)) As Integer Implements ICommandBuilder(Of IKEPolicy).Exists
        Dim thisIKEPol As IKEPolicy
        Dim i As Integer
        If Not thisList Is Nothing Then
            For i = 0 To thisList.Count - 1
                thisIKEPol = thisList.Item(i)
                If Me.Priority = thisIKEPol.Priority Then Exit For
            Next i
            ' When the loop runs to the end without Exit For, i equals Count. With three items and
            ' no match, i is 3 and the result is -1.
            If i < thisList.Count And thisList.Count > 0 Then
                Return i
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' The comparison ignores case, so "RSA_SIG" also matches. A Nothing list gives False.
    ''' </summary>
    Public Shared Function DoesRsaSigExist(ByVal theList As List(Of IKEPolicy)) As Boolean
        If theList Is Nothing Then Return False

        For Each thisIkePol As IKEPolicy In theList
            If thisIkePol.Authentication.ToLower() = "rsa_sig" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Once DoesRsaSigExist succeeds, the list is non-empty, and the loop returns on its first
    ''' item. The result is therefore True only when the first policy uses rsa_sig.
    ''' </summary>
    Public Shared Function CheckRsaSigPriority(ByVal theList As List(Of IKEPolicy)) As Boolean
        If DoesRsaSigExist(theList) = False Then Return False

        For Each thisIkePol As IKEPolicy In theList
            If thisIkePol.Authentication.ToLower() = "rsa_sig" Then
                Return True
            Else
                Return False
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Builds a new policy field by field. Lifetime comes from Timer.Clone, so the two policies do
    ''' not hold the same Timer reference.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newPolicy As New IKEPolicy
        With newPolicy
            .Priority = Priority
            .Encryption = Encryption
            .Hash = Hash
            .Authentication = Authentication
            .DHGroup = DHGroup
            .PolicyType = PolicyType
            .Lifetime = CType(Lifetime.Clone(), Timer)
        End With
        Return newPolicy
    End Function

    ''' <summary>
    ''' Overwrites this instance in place, so existing references to it see the new values; CopyList
    ''' relies on that. A Nothing source throws ArgumentException and leaves this instance
    ''' unchanged.
    ''' </summary>
    Public Sub Copy(sO As IKEPolicy) Implements ICopy(Of IKEPolicy).Copy
        If Not sO Is Nothing Then
            Priority = sO.Priority
            Encryption = sO.Encryption
            Hash = sO.Hash
            Authentication = sO.Authentication
            DHGroup = sO.DHGroup
            Lifetime = CType(sO.Lifetime.Clone(), Timer)
            PolicyType = sO.PolicyType
        Else
            Throw New ArgumentException("Cannot copy a null value.")
        End If
    End Sub

    ''' <summary>
    ''' Both lists must be non-Nothing. Entries are overwritten in place up to the target's old
    ''' count and appended after that. Target entries beyond the source's count are removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of IKEPolicy), ByRef sourceList As List(Of IKEPolicy)) As Boolean
        Dim target As IKEPolicy
        Dim i As Integer
        Dim targetCount As Integer
        ' The count is captured before appending, so newly added entries are never mistaken for
        ' existing ones. With a target of 5 and a source of 3, entries 0–2 are overwritten and 2
        ' are removed from index 3. With a target of 1 and a source of 3, entry 0 is overwritten
        ' and 2 are appended.
        targetCount = targetList.Count
        For i = 0 To sourceList.Count - 1
            If i < targetCount Then
                target = targetList.Item(i)
                target.Copy(sourceList.Item(i))
            Else
                target = New IKEPolicy
                target.Copy(sourceList.Item(i))
                targetList.Add(target)
            End If
        Next
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        ' There is no failure path, so the result is always True.
        Return True
    End Function

    Public Shared Function UnorderedEquals(listA As IList(Of IKEPolicy), listB As IList(Of IKEPolicy)) As Boolean
        ' Two references to the same list, including both being Nothing, count as equal.
        If ReferenceEquals(listA, listB) Then
            Return True
        End If

        If (listA Is Nothing) OrElse (listB Is Nothing) Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If

        ' Counts occurrences per key under IkePolicyEqualityComparer, so duplicates must match in
        ' number, not just in presence.
        Dim itemMap As Dictionary(Of IKEPolicy, Integer) =
            New Dictionary(Of IKEPolicy, Integer)(New IkePolicyEqualityComparer())

        'This is a strictly undordered comparison. Regardless of where an
        'item in listA occurrs in listB, if there is a matching item in listB
        'the test is successful.

        For Each ikePol As IKEPolicy In listA
            Dim currentCount As Integer
            If itemMap.TryGetValue(ikePol, currentCount) Then
                itemMap(ikePol) = currentCount + 1
            Else
                itemMap.Add(ikePol, 1)
            End If
        Next

        ' Each item in listB uses up one count. For A = [p, p, q] and B = [p, q, q], the counts
        ' start at p 2 and q 1, and the second q finds 0 and returns False.
        For Each ikePol As IKEPolicy In listB
            Dim currentCount As Integer
            If itemMap.TryGetValue(ikePol, currentCount) Then
                If currentCount = 0 Then
                    Return False
                Else
                    itemMap(ikePol) = currentCount - 1
                End If
            Else
                Return False
            End If
        Next

        ' With equal list sizes and every decrement succeeding, the counts end at zero. This loop
        ' confirms that no key is left over.
        For Each finalCount As Integer In itemMap.Values
            If finalCount <> 0 Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Unlike Exists, this compares all seven settings. The strings are compared with
    ''' String.Equals, which is case-sensitive, and Lifetime with Timer.ValueEquals.
    ''' </summary>
    Overloads Function ValueEquals(obj As IKEPolicy) As Boolean
        If (obj Is Nothing) Then
            Return False
        End If

        If Not Priority.Equals(obj.Priority) OrElse
            Not Authentication.Equals(obj.Authentication) OrElse
            Not DHGroup.Equals(obj.DHGroup) OrElse
            Not Encryption.Equals(obj.Encryption) OrElse
            Not Hash.Equals(obj.Hash) OrElse
            Not PolicyType.Equals(obj.PolicyType) OrElse
            Not Lifetime.ValueEquals(obj.Lifetime) Then
            Return False
        End If

        Return True
    End Function
End Class
