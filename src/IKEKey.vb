''' <summary>
''' A pre-shared key for one peer address. Entries are matched by IPAddress only, and
''' ValueEquals also compares Key.
''' </summary>
<Serializable(), _
  ComClass(IKEKey.ClassId, IKEKey.InterfaceId, IKEKey.EventsId)> Public Class IKEKey
    Implements ICopy(Of IKEKey), ICommandBuilder(Of IKEKey)

#Region " ComClass GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    '
    ' Future versions of this class may expose more interfaces. 
    ' Consider adding additional interfaces with unique GUIDs.
    '
    Public Const ClassId As String = "9e0dbe46-6b33-40d0-adf8-6c09974ff6d4"
    Public Const InterfaceId As String = "d53221b3-6d11-45bb-8093-ab091de5e489"
    Public Const EventsId As String = "277bc87e-f294-4c4c-88fc-f4b70c867ecd"

#End Region
    Private KeyObj As String = ""
    Private AddressObj As String = ""

    Public Property Key() As String
        Get
            Return KeyObj
        End Get
        Set(ByVal value As String)
            KeyObj = value
        End Set
    End Property
    Public Property IPAddress() As String
        Get
            Return AddressObj
        End Get
        Set(ByVal value As String)
            AddressObj = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the necessary commands to transform the IKE Key into 'CorrectConfig'.  
    ''' Setting used a Shared Key and identity of Address - IKEKey.Add(shared key address)
    ''' </summary>
    ''' <param name="newList">KEiosCode collection that represents what the configuration needs to look like</param>
    ''' <param name="oldList">IKEKey collection that represents the current running configuration</param>
    ''' <returns>A string of Cisco terminal commands needed to add the IKE Key setting</returns>
    ''' <remarks></remarks>
    Public Function GetCommands(ByVal newList As List(Of IKEKey), ByVal oldList As List(Of IKEKey)) As ArrayList Implements ICommandBuilder(Of IKEKey).GetCommands
        ' Both lists must be non-null. Lines for wanted keys come first, then one removal line
        ' per running key whose address is missing from newList.
        Dim strCommand As String
        Dim i As Integer
        Dim thisConnectionList As IKEKey
        GetCommands = New ArrayList
        thisConnectionList = New IKEKey
        'Adds needed commands
        For i = 0 To newList.Count - 1
            thisConnectionList = newList(i)
            GetCommands.AddRange(thisConnectionList.GetCommands(thisConnectionList, oldList))
        Next i
        ' Adds commands needed to remove old configuration
        For i = 0 To oldList.Count - 1
            thisConnectionList = oldList(i)
            If (thisConnectionList.Exists(newList) < 0) Then
                strCommand = "no " + thisConnectionList.GetCommands(thisConnectionList, newList).Item(0).ToString
                GetCommands.Add(strCommand)
            End If
        Next i
    End Function
    ''' <summary>
    ''' Compares to IKE Key and creates the commands needed to transform the IKE Key into 'CorrectConfig'
    ''' </summary>
    ''' <param name="thisKey">The 'correct' state of the IKE Key</param>
    ''' <param name="thisList">The list of existing IKE Keys</param>
    ''' <returns>A string containing Cisco commands</returns>
    ''' <remarks></remarks>
    Public Function GetCommands(ByVal thisKey As IKEKey, ByVal thisList As List(Of IKEKey)) As ArrayList Implements ICommandBuilder(Of IKEKey).GetCommands
        ' Returns nothing when an entry with the same address has the same key, the removal of
        ' the old key and then the line that sets the new one when only the key differs, and
        ' otherwise the single line that sets the key.
        Dim pos As Integer
        Dim oldKey As IKEKey
        ' create a channel to store a response
        GetCommands = New ArrayList
        pos = thisKey.Exists(thisList)
        'if the key exists, check to see if it matches; otherwise, create a command. 
        If pos >= 0 Then 'Key exists
            'retrieve the existing key for comparison.
            oldKey = thisList(pos)
            'If the existing key doesn't match add 'no ' + existing key to the command list.
            If Not oldKey.ValueEquals(thisKey) Then
                ' The entry was matched on IPAddress, so reaching here means only Key differs.
                ' The removal names oldKey's key text; the new key is then set.
                GetCommands.Add("no crypto isakmp key [Key]" + oldKey.Key + _
                                "[/Key] address " + _
                                thisKey.IPAddress)
                GetCommands.Add("crypto isakmp key [Key]" + thisKey.Key + "[/Key] address " + thisKey.IPAddress)
            End If
        Else ' Create the needed commands.
            GetCommands.Add("crypto isakmp key [Key]" + thisKey.Key + "[/Key] address " + thisKey.IPAddress)
        End If
    End Function
    ''' <summary>
    ''' Shortcut for GetCommands(IKEKey, List(Of IKEKey)) which compares a single key to an empty list of KEKs.
    ''' </summary>
    ''' <param name="thisItem">The 'correct' state of the IKE Key</param>
    ''' <returns>A string containing Cisco commands</returns>
    ''' <remarks></remarks>
    Public Function GetCommands(ByVal thisItem As IKEKey) As ArrayList Implements ICommandBuilder(Of IKEKey).GetCommands
        ' An empty list never contains the address, so this always returns the single "crypto
        ' isakmp key" creation line.
        Return GetCommands(thisItem, New List(Of IKEKey))
    End Function
    ''' <summary>
    ''' Locates the position of this key address in 'thiskey', returns -1 if not found.  
    ''' </summary>
    ''' <param name="thisList">Collection of IKEKey</param>
    ''' <returns>Position of 'thisKey' in 'thiskey'</returns>
    ''' <remarks></remarks>
    Public Function Exists(ByVal thisList As List(Of IKEKey)) As Integer Implements ICommandBuilder(Of IKEKey).Exists
        ' Returns the index of the first entry with the same IPAddress. Returns -1 for
        ' Nothing, an empty list or no match.
        Dim pos As Integer
        Dim thisKey As IKEKey
        thisKey = New IKEKey
        If thisList Is Nothing Then Return -1
        For pos = 0 To thisList.Count - 1
            thisKey = thisList(pos)
            If IPAddress = thisKey.IPAddress Then Exit For
        Next
        ' After a full loop pos equals Count, so pos < Count holds only when Exit For matched.
        If pos < thisList.Count And thisList.Count > 0 Then Return pos Else Return -1
    End Function

    ''' <summary>
    ''' A null sO throws ArgumentNullException, unlike GroupPolicy.Copy, which throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub Copy(ByVal sO As IKEKey) Implements ICopy(Of IKEKey).Copy
        If sO Is Nothing Then
            Throw New ArgumentNullException("Cannot copy a null value.")
        End If

        Key = sO.Key
        IPAddress = sO.IPAddress
    End Sub
    ''' <summary>
    ''' Returns the first entry whose IPAddress matches exactly, or Nothing if none does. A null
    ''' list throws instead of returning Nothing.
    ''' </summary>
    Public Shared Function GetKeyByAddress(ByVal theAddress As String, ByVal theList As List(Of IKEKey)) As IKEKey
        If theList Is Nothing Then Throw New ArgumentNullException("There are no keys in a null collection.")

        For Each thisIkeKey As IKEKey In theList
            If thisIkeKey.IPAddress = theAddress Then Return thisIkeKey
        Next
        Return Nothing
    End Function
    ''' <summary>  
    ''' A shallow copy is a bitwise copy of an object. A new object is created that has an exact copy of the values in the original object. If any of the fields of the object are reference types, only the reference is copied, therefore the referenced object is shared
    ''' http://msdn.microsoft.com/en-us/library/system.object.memberwiseclone(VS.71).aspx
    ''' All fields are value types
    ''' </summary>
    ''' <returns>Returns a shallow copy</returns>
    ''' <remarks></remarks>
    Public Function Clone() As IKEKey
        'create shallow copy
        Dim tempObj As New IKEKey
        ' Both fields are strings and strings are immutable, so the new instance shares
        ' nothing that can change. GroupPolicy.Clone relies on this typed overload.
        With tempObj
            .Key = Key
            .IPAddress = IPAddress
        End With
        Return tempObj
    End Function
    ''' <summary>
    ''' Multiset comparison using IkeKeyEqualityComparer for item equality. Order is ignored but
    ''' duplicate counts must match, so {k1, k1} differs from {k1, k2}.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As IList(Of IKEKey), ByVal listB As IList(Of IKEKey)) As Boolean
        ' Handle trivial cases
        If Object.ReferenceEquals(listA, listB) Then Return True
        If listA Is Nothing OrElse listB Is Nothing Then Return False

        ' Check as many things as possible before enumerating
        If listA.Count <> listB.Count Then Return False

        ' Build dictionary of counts of items in listA
        Dim counts As New Dictionary(Of IKEKey, Int32)(New EqualityComparers.IkeKeyEqualityComparer)
        Dim currentCount As Integer
        For Each item As IKEKey In listA
            If counts.TryGetValue(item, currentCount) Then
                counts(item) = currentCount + 1
            Else
                counts.Add(item, 1)
            End If
        Next

        ' Subtract every item in listB from the dictionary
        For Each item As IKEKey In listB
            If counts.TryGetValue(item, currentCount) Then
                ' Zero means listB has more copies of this key than listA.
                If currentCount = 0 Then Return False
                counts(item) = currentCount - 1
            Else
                Return False
            End If
        Next

        ' At this point, if counts has no non-zero values, the lists are unordered-equal
        For Each count As Int32 In counts.Values
            If count <> 0 Then Return False
        Next

        ' If we got this far, they're equal
        Return True

    End Function
    '''<Summary>
    ''' Compares the values of this object to another object of this type.
    ''' Returns true if the values are the same.
    '''</Summary>
    Public Function ValueEquals(ByVal obj As IKEKey) As Boolean
        If obj Is Nothing Then Return False
        ' The comparison is ordinal and case-sensitive. A Nothing IPAddress or Key on this
        ' instance throws, while one only on obj returns False.
        If Not Me.IPAddress.Equals(obj.IPAddress) OrElse Not Key.Equals(obj.Key) Then Return False

        Return True
    End Function
End Class
