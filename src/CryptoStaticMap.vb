Imports System.Runtime.InteropServices
Imports SDMClasses.EqualityComparers
<Serializable(), _
ComClass("ce8adfd7-d89d-4173-9cbf-c2a4b42286d4", "69c0f5e8-70d6-41c2-9c67-8a6406e79dc1", "ebb112e7-1fc3-4879-a276-129237c125fd")> _
Public Class CryptoStaticMap
    Implements ICopy(Of CryptoStaticMap), ICommandBuilder(Of CryptoStaticMap)
    Implements ICloneable

    ''' <summary>
    ''' These must equal the GUIDs in the ComClass attribute above; changing either side breaks COM
    ''' clients registered against the old identifiers.
    ''' </summary>
    Public Const ClassId As String = "ce8adfd7-d89d-4173-9cbf-c2a4b42286d4"
    Public Const InterfaceId As String = "69c0f5e8-70d6-41c2-9c67-8a6406e79dc1"
    Public Const EventsId As String = "ebb112e7-1fc3-4879-a276-129237c125fd"

    ''' <summary>
    ''' Starts empty rather than Nothing, so a fresh map can be compared and turned into command
    ''' text without null checks.
    ''' </summary>
    Private NameObj As String = String.Empty

    ''' <summary>
    ''' Returns or sets the name of the static map.
    ''' </summary>
    Public Property Name() As String
        Get
            Return NameObj
        End Get
        Set(ByVal value As String)
            NameObj = value
        End Set
    End Property

    Private DescriptionObj As String = String.Empty

    ''' <summary>
    ''' Returns or sets the description of the static map.
    ''' </summary>
    Public Property Description() As String
        Get
            Return DescriptionObj
        End Get
        Set(ByVal value As String)
            DescriptionObj = value
        End Set
    End Property

    ''' <summary>
    ''' Child objects are created with the map because Copy copies into them in place and
    ''' GetCommands reads their Name without checking for Nothing.
    ''' </summary>
    Private TransformSetObj As New TransformSet

    ''' <summary>
    ''' Returns or sets the transformset associated with the static map.
    ''' </summary>
    Public Property TransformSet() As TransformSet
        Get
            Return TransformSetObj
        End Get
        Set(ByVal value As TransformSet)
            TransformSetObj = value
        End Set
    End Property

    Private TransformSetTextObj As String = String.Empty

    ''' <summary>
    ''' Returns or sets the free-form textual name of the transformset associated with the static map.
    ''' </summary>
    Public Property TransformSetText() As String
        Get
            Return TransformSetTextObj
        End Get
        Set(ByVal value As String)
            TransformSetTextObj = value
        End Set
    End Property

    Private PeerObj As String = String.Empty

    ''' <summary>
    ''' Returns or sets the name of the peer associated with the static map.
    ''' </summary>
    Public Property Peer() As String
        Get
            Return PeerObj
        End Get
        Set(ByVal value As String)
            PeerObj = value
        End Set
    End Property

    Private SequenceObj As Int32

    ''' <summary>
    ''' Returns or sets the sequence number of the static map.
    ''' </summary>
    Public Property Sequence() As Int32
        Get
            Return SequenceObj
        End Get
        Set(ByVal value As Int32)
            SequenceObj = value
        End Set
    End Property

    Private MatchAddressObj As New AccessList

    ''' <summary>
    ''' Returns or sets the accesslist associated with the static map.
    ''' </summary>
    Public Property MatchAddress() As AccessList
        Get
            Return MatchAddressObj
        End Get
        Set(ByVal value As AccessList)
            MatchAddressObj = value
        End Set
    End Property

    Private TheInterfaceObj As String = String.Empty

    Public Property TheInterface() As String
        Get
            Return TheInterfaceObj
        End Get
        Set(ByVal value As String)
            TheInterfaceObj = value
        End Set
    End Property


    Private TypeObj As String = String.Empty

    Public Property Type() As String
        Get
            Return TypeObj
        End Get
        Set(ByVal value As String)
            TypeObj = value
        End Set
    End Property


    Private IKEPolicyObj As New IKEPolicy

    Public Property IKEPolicy() As IKEPolicy
        Get
            Return IKEPolicyObj
        End Get
        Set(ByVal value As IKEPolicy)
            IKEPolicyObj = value
        End Set
    End Property

    ''' <summary>
    '''  This abstracts over the two overloads that get the individual commandlists so that they can be tested conveniently without reference to the interfaces object.
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of CryptoStaticMap), _
                                  ByVal oldList As List(Of CryptoStaticMap)) As ArrayList Implements ICommandBuilder(Of CryptoStaticMap).GetCommands
        ' Additions and updates for every map in newList come first, then one removal line for
        ' each old map whose Name is absent from newList. Maps are paired by Name only, so a
        ' renamed map is removed under its old name and added under its new one.
        Dim commandList As New ArrayList
        Dim thisCMap As CryptoStaticMap
        '- update/add sets
        For i As Int32 = 0 To newList.Count - 1
            thisCMap = newList.Item(i)
            commandList.AddRange(thisCMap.GetCommands(thisCMap, oldList))
        Next

        '- remove sets
        For i As Int32 = 0 To oldList.Count - 1
            thisCMap = oldList.Item(i)
            Dim index As Int32 = thisCMap.Exists(newList)
            If index < 0 Then
                ' thisCMap is not in newList, so this call takes the new-map branch and item 0 is
                ' always the header, e.g. "crypto map VPN 10 ipsec-isakmp" becomes "no crypto map
                ' VPN 10 ipsec-isakmp".
                Dim tempArray As ArrayList = thisCMap.GetCommands(thisCMap, newList)
                Dim cmd As String = "no " & tempArray.Item(0).ToString
                commandList.Add(cmd)
            End If

        Next
        Return commandList
    End Function

    Public Function GetCommands(ByVal thisCMap As CryptoStaticMap, _
                                  ByVal thisList As List(Of CryptoStaticMap)) As ArrayList Implements ICommandBuilder(Of CryptoStaticMap).GetCommands
        Dim commandList As New ArrayList
        ' A map with the same Name in thisList counts as the existing version; with no match the
        ' full command set for a new map is emitted.
        Dim index As Int32 = thisCMap.Exists(thisList)
        If index >= 0 Then
            Dim mapOld As CryptoStaticMap
            mapOld = thisList.Item(index)
            ' Equal maps give an empty list. Only changed description, transform-set, peer and
            ' match-address lines follow the header, so a difference only in Sequence,
            ' TheInterface, Type or IKEPolicy yields just the header and exit.
            If mapOld.ValueEquals(thisCMap) = False Then
                '- update
                commandList.Add("crypto map " & thisCMap.Name & " " & thisCMap.Sequence & " ipsec-isakmp")
                If mapOld.Description <> thisCMap.Description Then commandList.Add(" description " & thisCMap.Description)
                If mapOld.TransformSet.Name <> thisCMap.TransformSet.Name Then
                    commandList.Add(" set transform-set " & thisCMap.TransformSet.Name)
                End If
                If mapOld.Peer <> thisCMap.Peer Then
                    commandList.Add(" set peer " & thisCMap.Peer)
                End If
                If mapOld.MatchAddress.Name <> thisCMap.MatchAddress.Name Then
                    commandList.Add(" match address " & thisCMap.MatchAddress.Name)
                End If
                ' Sub-commands carry a leading space to sit under the header, and " exit" closes
                ' that sub-mode, so it must stay last.
                commandList.Add(" exit")
            End If
        Else
            '- new
            commandList.Add("crypto map " & thisCMap.Name & " " & thisCMap.Sequence & " ipsec-isakmp")
            ' Every field is written for a new map even when empty, e.g. " set peer " when Peer is
            ' empty.
            commandList.Add(" description " & thisCMap.Description)
            commandList.Add(" set transform-set " & thisCMap.TransformSet.Name)
            commandList.Add(" set peer " & thisCMap.Peer)
            commandList.Add(" match address " & thisCMap.MatchAddress.Name)
            commandList.Add(" exit")
        End If
        Return commandList
    End Function

    Public Function GetCommands(ByVal thisItem As CryptoStaticMap) As ArrayList Implements ICommandBuilder(Of CryptoStaticMap).GetCommands
        ' An empty list never matches, so this always returns the full command set for a new map.
        Return GetCommands(thisItem, New List(Of CryptoStaticMap))
    End Function

    ''' <summary>
    ''' Determines if cryptostaticmap object exists in a given list.  If exists, will return the index.  If not return -1.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of CryptoStaticMap)) As Int32 Implements ICommandBuilder(Of CryptoStaticMap).Exists
        ' Matching uses Name only and returns the first hit. A Nothing list gives -1.
        If thisList Is Nothing Then Return -1
        Dim index As Int32
        Dim thisMap As CryptoStaticMap
        For index = 0 To thisList.Count - 1
            thisMap = thisList.Item(index)
            If Name = thisMap.Name Then Exit For
        Next
        ' With no match the loop leaves index equal to Count, so this test yields -1. An empty
        ' list yields -1 the same way.
        If index < thisList.Count And thisList.Count > 0 Then
            Return index
        Else
            Return -1
        End If
    End Function

    Public Shared Function GetNextSequenceNumber(ByVal theList As List(Of CryptoStaticMap)) As Integer
        If theList Is Nothing Then _
            Throw New ArgumentException("Given list of static maps is null. Cannot determine next sequence number.")

        ' The result is one above the highest positive Sequence, or 1 if there is none. Gaps are
        ' not reused: sequences 5, 10 and 0 give 11.
        Dim seq As Integer = 1
        Dim existingSequences As New ArrayList
        For Each sm As CryptoStaticMap In theList
            If sm.Sequence > 0 Then existingSequences.Add(sm.Sequence)
        Next

        For i As Integer = 0 To existingSequences.Count - 1
            If CInt(existingSequences(i)) >= seq Then seq = CInt(existingSequences(i)) + 1
        Next
        Return seq
    End Function

    ''' <summary>
    ''' Copies given object values into this object.
    ''' </summary>
    ''' <param name="sO">The given CryptoStaticMap object.</param>
    Public Sub Copy(ByVal sO As CryptoStaticMap) Implements ICopy(Of CryptoStaticMap).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If

        Name = sO.Name
        Description = sO.Description
        Peer = sO.Peer
        Sequence = sO.Sequence
        ' Child objects are copied into the existing instances, not shared with sO, so references
        ' already held to this map's TransformSet, MatchAddress and IKEPolicy see the new values.
        TransformSet.Copy(sO.TransformSet)
        TransformSetText = sO.TransformSetText
        MatchAddress.Copy(sO.MatchAddress)
        IKEPolicy.Copy(sO.IKEPolicy)
        TheInterface = sO.TheInterface
        Type = sO.Type
    End Sub

    Public Shared Function CopyList(ByRef targetList As List(Of CryptoStaticMap), ByRef sourceList As List(Of CryptoStaticMap)) As Boolean
        Dim counter As Int32
        ' Target items are reused in place by index, source items past the target's count are
        ' appended as new maps, and target items past the source's count are removed. An empty
        ' source clears the target.
        Dim targetCount As Int32 = targetList.Count
        If sourceList.Count = 0 Then
            targetList.Clear()
        Else
            For counter = 0 To sourceList.Count - 1
                If counter < targetCount Then
                    Dim c As CryptoStaticMap = targetList(counter)
                    c.Copy(sourceList(counter))
                Else
                    Dim c As New CryptoStaticMap
                    c.Copy(sourceList(counter))
                    targetList.Add(c)
                End If
            Next
        End If
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newCMap As New CryptoStaticMap

        With newCMap
            .Name = Name
            .Description = Description
            .Peer = Peer
            .Sequence = Sequence
            .TransformSetText = TransformSetText
            .TheInterface = TheInterface
            .Type = Type
            ' Children get their own Clone result instead of this map's references.
            .TransformSet = DirectCast(Me.TransformSet.Clone, TransformSet)
            .MatchAddress = DirectCast(MatchAddress.Clone, AccessList)
            .IKEPolicy = DirectCast(Me.IKEPolicy.Clone, IKEPolicy)
        End With

        Return newCMap
    End Function

    ''' <summary>
    ''' Treats both lists as multisets under CryptoStaticMapEqualityComparer: same elements with the
    ''' same counts, in any order. Example: [a, a, b] against [a, b, b] fails at the second b, whose
    ''' count has already reached 0.
    ''' </summary>
    Public Shared Function Unorderedequals(ByVal listA As System.Collections.Generic.IList(Of CryptoStaticMap), ByVal listB As System.Collections.Generic.IList(Of CryptoStaticMap)) As Boolean
        If listA Is listB Then Return True
        ' If any is a null reference the lists cant be equal. Since both are not null.
        If listA Is Nothing OrElse listB Is Nothing Then Return False
        ' If both are not empty not the same length, they cant be equal
        If listA.Count <> listB.Count Then Return False

        ' At this point we know both are not the same listreference, not a null reference, same length.
        ' we now know if they are equal they ALSO have the same amount of the same unique values

        ' collect statistics about the first list
        Dim stats As New Dictionary(Of CryptoStaticMap, Integer)(New CryptoStaticMapEqualityComparer)
        For Each elem As CryptoStaticMap In listA
            Dim dummy As Integer
            If stats.TryGetValue(elem, dummy) Then
                stats(elem) += 1
            Else
                ' At this point we know that its the first time we encounter this element,
                ' this means we can savely add it, knowing that we cant have a duplicate key exception
                stats.Add(elem, 1)
            End If
        Next

        ' compare against statistics, remember that we decrement the same list
        For Each elem As CryptoStaticMap In listB
            Dim count As Integer
            ' This one fails if the key doenst exist (also meaning not the same amount of same keys),
            ' also if we run into 0 it means listB contains more occurences of element then listA
            If stats.TryGetValue(elem, count) Then
                If count = 0 Then ' listB contains more occurences of element then listA
                    Return False
                Else
                    stats(elem) -= 1
                End If
            Else ' listb contains an element not contained in listA
                Return False
            End If
        Next
        ' we know that the lists are equal if and only if all stats arrive at 0.
        For Each entry As Integer In stats.Values
            If entry <> 0 Then  ' at least one element exists more times in listA then in listB.
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares two cryptostaticmap objects for ValueEquality. ValueEquality is defined as: values of all properties in object A equal values of properties in object B.
    ''' </summary>
    ''' <param name="obj">The given object</param>
    Public Function ValueEquals(ByVal obj As CryptoStaticMap) As Boolean
        ' TransformSetText is not compared, so a change only to it counts as equal and GetCommands
        ' emits nothing for it.
        If obj Is Nothing Then Return False
        If Name.Equals(obj.Name) = False Then Return False
        If Description.Equals(obj.Description) = False Then Return False
        If Peer.Equals(obj.Peer) = False Then Return False
        If Sequence.Equals(obj.Sequence) = False Then Return False
        If TheInterface.Equals(obj.TheInterface) = False Then Return False
        If Type.Equals(obj.Type) = False Then Return False
        If TransformSet.ValueEquals(obj.TransformSet) = False Then Return False
        If MatchAddress.ValueEquals(obj.MatchAddress) = False Then Return False
        If IKEPolicy.ValueEquals(obj.IKEPolicy) = False Then Return False
        Return True
    End Function
End Class
