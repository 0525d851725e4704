''' <summary>
''' Holds the settings of one IPsec transform set and turns lists of them into crypto ipsec
''' transform-set command lines. The list overload of GetCommands walks the new list, calling the
''' per-set overload against the old list. It then finds old sets whose names Exists no longer sees
''' in the new list and emits the negated first line of each. Clone and Copy move all eight fields,
''' and CopyList syncs one list into another by position. UnorderedEquals and ValueEquals compare
''' lists and sets by value.
''' </summary>
<Serializable(), ComClass("556d74cd-1476-4341-a8b0-a98d6b03a1f6", "a95996c4-2d8d-424a-8233-0975f09bc170", "c84c2079-8f62-49eb-8a1f-e639484d3077")> _
Public Class TransformSet
    Implements System.ICloneable
    Implements ICopy(Of TransformSet)

    Public Const ClassId As String = "556d74cd-1476-4341-a8b0-a98d6b03a1f6"
    Public Const InterfaceId As String = "a95996c4-2d8d-424a-8233-0975f09bc170"
    Public Const EventsId As String = "c84c2079-8f62-49eb-8a1f-e639484d3077"

    ''' <summary>
    ''' Strings start empty so a fresh set can be compared and turned into a command without a
    ''' Nothing field.
    ''' </summary>
    Private NameObj As String = ""
    Private DataIntegrityObj As Boolean
    Private IntegrityAlgorithmObj As String = ""
    Private EncryptionAlgorithmObj As String = ""
    Private DataIntegrityWOEncryptionObj As Boolean
    Private AdvIntegrityAlgorithmObj As String = ""
    Private ModeObj As String = ""
    Private IPCompressionObj As Boolean

#Region "Properties"

    Public Property Name() As String
        Get
            Return NameObj
        End Get
        Set(ByVal value As String)
            NameObj = value
        End Set
    End Property

    Public Property DataIntegrity() As Boolean
        Get
            Return DataIntegrityObj
        End Get
        Set(ByVal value As Boolean)
            DataIntegrityObj = value
        End Set
    End Property

    Public Property IntegrityAlgorithm() As String
        Get
            Return IntegrityAlgorithmObj
        End Get
        Set(ByVal value As String)
            IntegrityAlgorithmObj = value
        End Set
    End Property

    Public Property EncryptionAlgorithm() As String
        Get
            Return EncryptionAlgorithmObj
        End Get
        Set(ByVal value As String)
            EncryptionAlgorithmObj = value
        End Set
    End Property

    Public Property DataIntegrityWOEncryption() As Boolean
        Get
            Return DataIntegrityWOEncryptionObj
        End Get
        Set(ByVal value As Boolean)
            DataIntegrityWOEncryptionObj = value
        End Set
    End Property

    Public Property AdvancedIntegrityAlgorithm() As String
        Get
            Return AdvIntegrityAlgorithmObj
        End Get
        Set(ByVal value As String)
            AdvIntegrityAlgorithmObj = value
        End Set
    End Property

    Public Property Mode() As String
        Get
            Return ModeObj
        End Get
        Set(ByVal value As String)
            ModeObj = value
        End Set
    End Property

    Public Property IPCompression() As Boolean
        Get
            Return IPCompressionObj
        End Get
        Set(ByVal value As Boolean)
            IPCompressionObj = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns Object, so callers cast the result back to TransformSet; all eight fields are
    ''' assigned.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newSet As New TransformSet

        With newSet
            .Name = Me.Name
            .DataIntegrity = Me.DataIntegrity
            .IntegrityAlgorithm = Me.IntegrityAlgorithm
            .EncryptionAlgorithm = Me.EncryptionAlgorithm
            .DataIntegrityWOEncryption = Me.DataIntegrityWOEncryption
            .AdvancedIntegrityAlgorithm = Me.AdvancedIntegrityAlgorithm
            .Mode = Me.Mode
            .IPCompression = Me.IPCompression
        End With

        Return newSet

    End Function

    Public Sub Copy(ByVal sO As TransformSet) Implements ICopy(Of TransformSet).Copy
        ' Unlike Clone, Copy overwrites an existing object, including its Name; a null source
        ' throws ArgumentException.
        If sO Is Nothing Then Throw New ArgumentException("Cannot copy a null value.")

        With Me
            .Name = sO.Name
            .DataIntegrity = sO.DataIntegrity
            .IntegrityAlgorithm = sO.IntegrityAlgorithm
            .EncryptionAlgorithm = sO.EncryptionAlgorithm
            .DataIntegrityWOEncryption = sO.DataIntegrityWOEncryption
            .AdvancedIntegrityAlgorithm = sO.AdvancedIntegrityAlgorithm
            .Mode = sO.Mode
            .IPCompression = sO.IPCompression
        End With

    End Sub

    ''' <summary>
    ''' Both lists must be non-null. Target entries are overwritten in place by position, so other
    ''' holders of those objects see the new values. Extra source entries are appended, and target
    ''' entries beyond the source count are removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of TransformSet), ByRef sourceList As List(Of TransformSet)) As Boolean
        ' The count is taken before any append, so it marks which positions can be reused in
        ' place. With two targets and four sources, indexes 0 and 1 are overwritten and two new
        ' sets are appended.
        Dim targetListCnt As Integer = targetList.Count
        Dim thisTransform As TransformSet
        Dim intIndex As Integer

        For intIndex = 0 To sourceList.Count - 1 Step 1
            If intIndex < targetListCnt Then
                thisTransform = targetList.Item(intIndex)
                thisTransform.Copy(sourceList.Item(intIndex))
            Else
                thisTransform = New TransformSet
                thisTransform.Copy(sourceList.Item(intIndex))
                targetList.Add(thisTransform)
            End If
        Next

        ' With five targets and two sources, RemoveRange(2, 3) drops the last three entries.
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        ' The result is True on every path that returns; failures surface as exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Matches by Name alone and returns the first index with that name, or -1 for a null list, an
    ''' empty list or no match.
    ''' </summary>
    Public Function Exists(ByVal tSetList As List(Of TransformSet)) As Integer
        If tSetList Is Nothing Then Return -1

        Dim intFound As Integer
        Dim thisSet As TransformSet
        For intFound = 0 To tSetList.Count - 1 Step 1
            thisSet = tSetList.Item(intFound)
            'This doesn't support more than two transform sets as they would have the same name.
            If Me.Name = thisSet.Name Then Exit For
        Next
        ' A loop that finds nothing leaves intFound equal to Count, which this test turns into -1.
        If intFound < tSetList.Count And tSetList.Count > 0 Then
            Return intFound
        Else
            Return -1
        End If
    End Function

    Public Function GetCommands(ByVal newTSetList As List(Of TransformSet), ByVal oldTSetList As List(Of TransformSet)) As ArrayList

        Dim thisCommands As New ArrayList
        Dim intIndex As Integer

        Dim removeCommand As String
        Dim thisTSet As TransformSet

        ' Both lists must be non-null. Commands for the new sets come first, followed by removals.
        For intIndex = 0 To newTSetList.Count - 1 Step 1
            thisTSet = newTSetList.Item(intIndex)
            thisCommands.AddRange(thisTSet.GetCommands(oldTSetList))
        Next

        For intIndex = 0 To oldTSetList.Count - 1 Step 1
            thisTSet = oldTSetList.Item(intIndex)
            If thisTSet.Exists(newTSetList) < 0 Then
                ' Item(0) always exists: an old set whose name is absent from newTSetList is not
                ' an instance in it, so the call takes the new-command branch, which adds one
                ' line.
                removeCommand = "no " & thisTSet.GetCommands(newTSetList).Item(0).ToString
                thisCommands.Add(removeCommand)
            End If
        Next
        Return thisCommands
    End Function

    Public Function GetCommands(ByVal tSetList As List(Of TransformSet)) As ArrayList
        Dim intIndex As Integer
        Dim thisCommands As New ArrayList
        ' IndexOf uses the default Object equality, since the class overrides no Equals, so only
        ' this same instance is found; a separate set with the same values takes the new-command
        ' branch.
        intIndex = tSetList.IndexOf(Me)
        If intIndex >= 0 Then
            Dim tSet As TransformSet = tSetList.Item(intIndex)
            If tSet.ValueEquals(Me) = False Then
                Dim command As String = "crypto ipsec transform-set "
                command = command & Me.Name & " "
                ' Only algorithms that differ from the listed set are written, while the advanced
                ' algorithm and compression are written whenever enabled.
                If Me.IntegrityAlgorithm <> tSet.IntegrityAlgorithm Then
                    command = command & Replace(Me.IntegrityAlgorithm, "_", "-") & " "
                End If
                If Me.EncryptionAlgorithm <> tSet.EncryptionAlgorithm Then
                    command = command & Replace(Me.EncryptionAlgorithm, "_", "-") & " "
                End If

                If Me.DataIntegrityWOEncryption = True Then
                    command = command & Replace(Me.AdvancedIntegrityAlgorithm, "_", "-") & " "
                End If

                If Me.IPCompression = True Then
                    command = command & "comp-lzs "
                End If
                thisCommands.Add(command)
            End If
        Else
            'new command
            Dim command As String = "crypto ipsec transform-set "
            command = command & Me.Name & " "
            ' Underscores in algorithm names become hyphens, so a name a_b is written as a-b; each
            ' part ends with a space, so the line has a trailing space.
            command = command & Replace(Me.IntegrityAlgorithm, "_", "-") & " "
            command = command & Replace(Me.EncryptionAlgorithm, "_", "-") & " "
            If Me.DataIntegrityWOEncryption = True Then
                command = command & Replace(Me.AdvancedIntegrityAlgorithm, "_", "-") & " "
            End If
            ' Compression adds the fixed keyword comp-lzs when IPCompression is set.
            If Me.IPCompression = True Then
                command = command & "comp-lzs "
            End If
            thisCommands.Add(command)
        End If

        Return thisCommands

    End Function

    ''' <summary>
    ''' Compares two lists as multisets, counting each set through TransformSetEqualityComparer, so
    ''' order is ignored but repeat counts must agree.
    ''' </summary>
    Shared Function UnorderedEquals(ByVal listA As IList(Of TransformSet), ByVal listB As IList(Of TransformSet)) As Boolean

        '' Ensure that the list are of equal size.
        If ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If


        '' Keep track of the number of elements in the array.
        Dim valueMap As New Dictionary(Of TransformSet, Integer)(New SDMClasses.EqualityComparers.TransformSetEqualityComparer)

        '' Add the value from list A
        For Each value As TransformSet In listA
            Dim count As Integer
            ' A Nothing entry cannot be a Dictionary key and makes this call throw.
            If valueMap.TryGetValue(value, count) Then
                valueMap(value) = count + 1
            Else
                valueMap.Add(value, 1)
            End If
        Next value

        '' Check off the value from list B
        For Each value As TransformSet In listB
            Dim count As Integer
            If valueMap.TryGetValue(value, count) Then
                ' A zero count means listB holds more copies of this value than listA. For A = [x,
                ' x, y] and B = [x, y, y], the map goes from {x:2, y:1} to {x:1, y:0}, and the
                ' second y lands here.
                If count = 0 Then
                    Return False
                Else
                    valueMap(value) = count - 1
                End If
            Else
                '' First encounter of value in list B. Not in list A.
                Return False
            End If
        Next value

        '' Every value of list A must have been checked off.
        For Each count As Integer In valueMap.Values
            ' A count above zero means listA held more copies of that value than listB.
            If count <> 0 Then
                Return False
            End If
        Next count
        Return True

    End Function

    Public Function ValueEquals(ByVal obj As TransformSet) As Boolean

        If obj Is Nothing Then Return False

        ' All eight fields must match, with strings compared by ordinal String.Equals, whereas
        ' Exists looks only at Name.
        If Me.Name.Equals(obj.Name) Then
            If Me.DataIntegrity.Equals(obj.DataIntegrity) Then
                If Me.IntegrityAlgorithm.Equals(obj.IntegrityAlgorithm) Then
                    If Me.EncryptionAlgorithm.Equals(obj.EncryptionAlgorithm) Then
                        If Me.DataIntegrityWOEncryption.Equals(obj.DataIntegrityWOEncryption) Then
                            If Me.AdvancedIntegrityAlgorithm.Equals(obj.AdvancedIntegrityAlgorithm) Then
                                If Me.Mode.Equals(obj.Mode) Then
                                    If Me.IPCompression.Equals(obj.IPCompression) Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return False

    End Function
End Class
