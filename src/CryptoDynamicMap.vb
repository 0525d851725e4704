Imports System.Xml.Serialization
Imports BosonSerialization
Imports SDMClasses.EqualityComparers
''' =======================================
''' Project  : JunOS.SecurityDevice
''' File     : CryptoDynamicMap.vb
''' Created  : 2/27/2011
''' 
''' Description:
'''  JunOS Dynamic Crypto Map objects.
''' 
''' =======================================

<ComClass(CryptoDynamicMap.ClassId, CryptoDynamicMap.InterfaceId, CryptoDynamicMap.EventsId)> _
<Serializable()> _
Public Class CryptoDynamicMap
	Implements ICopy(Of CryptoDynamicMap)
	Implements ICommandBuilder(Of CryptoDynamicMap)
	Implements ICloneable

#Region "COM GUIDs"
	Public Const ClassId As String = "49f8fcea-aff6-4405-a55b-13175e8778d3"
	Public Const InterfaceId As String = "9924f847-9ddf-4641-acb4-42a09a7e2bd6"
	Public Const EventsId As String = "fc1d8c69-9852-42a7-9a6e-c62ed29f68f9"
#End Region

#Region "Private Data"

	Private _Name As String = String.Empty
	Private _DynamicMapName As New DynamicMap
	Private _Sequence As Int32
	Private _IsakmpAuth As String = String.Empty
	Private _ClientConfig As String = String.Empty

#End Region
#Region "Public Properties"

	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal value As String)
			_Name = value
		End Set
	End Property

	Public Property DynamicMapName() As DynamicMap
		Get
			Return _DynamicMapName
		End Get
		Set(ByVal value As DynamicMap)
			_DynamicMapName = value
		End Set
	End Property

	Public Property Sequence() As Integer
		Get
			Return _Sequence
		End Get
		Set(ByVal value As Integer)
			_Sequence = value
		End Set
	End Property

	Public Property IsakmpAuth() As String
		Get
			Return _IsakmpAuth
		End Get
		Set(ByVal value As String)
			_IsakmpAuth = value
		End Set
	End Property

	Public Property ClientConfiguration() As String
		Get
			Return _ClientConfig
		End Get
		Set(ByVal value As String)
			_ClientConfig = value
		End Set
	End Property

#End Region
#Region "Public Methods"
	Public Sub Copy(ByVal sO As CryptoDynamicMap) Implements ICopy(Of CryptoDynamicMap).Copy
		If sO Is Nothing Then
			' Null is rejected with ArgumentException rather than ArgumentNullException, so a
			' caller catching only the latter will not see it.
			Throw New ArgumentException("Cannot copy a null value.")
		End If
		Name = sO.Name
		' Copies into the DynamicMap this object already holds instead of taking sO's reference,
		' so the two maps do not share it; this fails if DynamicMapName was set to Nothing.
		DynamicMapName.Copy(sO.DynamicMapName)
		Sequence = sO.Sequence
		IsakmpAuth = sO.IsakmpAuth
		ClientConfiguration = sO.ClientConfiguration
	End Sub

	''' <summary>
	''' Every new map first, then one removal for each old map whose Name is absent from newList.
	''' </summary>
	Public Function GetCommands(ByVal newList As List(Of CryptoDynamicMap), ByVal oldList As List(Of CryptoDynamicMap)) As ArrayList Implements ICommandBuilder(Of CryptoDynamicMap).GetCommands
		Dim commandList As New ArrayList
		For Each thisMap As CryptoDynamicMap In newList
			commandList.AddRange(thisMap.GetCommands(thisMap, oldList))
		Next
		For Each thisMap As CryptoDynamicMap In oldList
			If thisMap.Exists(newList) < 0 Then
				' Item 0 of the block is its "crypto dynamic-map <name> <sequence>" line.
				commandList.Add("no " & thisMap.GetCommands(thisMap).Item(0).ToString)
			End If
		Next
		Return commandList
	End Function
	Public Function GetCommands(ByVal thisItem As CryptoDynamicMap) As ArrayList Implements ICommandBuilder(Of CryptoDynamicMap).GetCommands
		Return GetCommands(thisItem, New List(Of CryptoDynamicMap))
	End Function
	''' <summary>
	''' Nothing when the map of the same Name in thisList is equal by value; otherwise the whole
	''' block, built from thisItem.
	''' </summary>
	Public Function GetCommands(ByVal thisItem As CryptoDynamicMap, ByVal thisList As List(Of CryptoDynamicMap)) As ArrayList Implements ICommandBuilder(Of CryptoDynamicMap).GetCommands
		Dim commandList As New ArrayList
		Dim index As Integer = thisItem.Exists(thisList)
		If index >= 0 AndAlso thisList.Item(index).ValueEquals(thisItem) Then Return commandList

		With thisItem.DynamicMapName
			commandList.Add("crypto dynamic-map " & .Name & " " & thisItem.Sequence)
			commandList.Add(" set transform-set " & .TransformSet.Name)
			If .SecAssocLifetimeSeconds > 0 Then commandList.Add(" set security-association lifetime seconds " & .SecAssocLifetimeSeconds)
			If .SecAssocLifetimeKB > 0 Then commandList.Add(" set security-association lifetime kilobytes " & .SecAssocLifetimeKB)
			If .ReverseRoute Then commandList.Add(" reverse-route")
			commandList.Add(" exit")
		End With
		If Not String.IsNullOrEmpty(thisItem.IsakmpAuth) Then commandList.Add("crypto map " & thisItem.Name & " isakmp authorization list " & thisItem.IsakmpAuth)
		If Not String.IsNullOrEmpty(thisItem.ClientConfiguration) Then commandList.Add("crypto map " & thisItem.Name & " client configuration address " & thisItem.ClientConfiguration)
		commandList.Add("crypto map " & thisItem.Name & " " & thisItem.Sequence & " ipsec-isakmp dynamic " & thisItem.DynamicMapName.Name)
		Return commandList
	End Function
	Public Shadows Function Clone() As Object Implements ICloneable.Clone
		Dim returnVal As New CryptoDynamicMap
		With returnVal
			.Name = Name
			' Assigns the result of Clone rather than the same reference, so the copy does not
			' hold this object's DynamicMapName instance.
			.DynamicMapName = DynamicMapName.Clone
			.Sequence = Sequence
			.IsakmpAuth = IsakmpAuth
			.ClientConfiguration = ClientConfiguration
		End With
		Return returnVal
	End Function

	''' <summary>
	''' Returns the index of the first map with the same Name, or -1 for Nothing, an empty list or
	''' no match.
	''' </summary>
	Public Function Exists(ByVal thisList As List(Of CryptoDynamicMap)) As Integer Implements ICommandBuilder(Of CryptoDynamicMap).Exists
		If thisList Is Nothing Then Return -1
		For index As Integer = 0 To thisList.Count - 1
			If Name = thisList.Item(index).Name Then Return index
		Next
		Return -1
	End Function
#End Region
#Region "Shared Methods"
		''' <summary>
		''' Compares the lists as multisets using CryptoDynamicMapEqualityComparer, so order is
		''' ignored but the number of duplicates matters. A Nothing item in either list makes the
		''' Dictionary calls throw ArgumentNullException.
		''' </summary>
		Public Shared Function UnorderedEquals(ByVal listA As IList(Of CryptoDynamicMap), ByVal listB As IList(Of CryptoDynamicMap)) As Boolean
			' Return true if these are the exact same list object.
			If listA Is listB Then
				Return True
			End If

			' Either they must both always be nothing, or neither can be nothing, since that's the contract.
			If listA Is Nothing OrElse listB Is Nothing Then
				' They're not both null and they both can't be not null so:
				Return False
			End If

			' Lists of different sizes are not equal
			If listA.Count <> listB.Count Then
				Return False
			End If

			' Example: A = [x, x, y] and B = [x, y, y] give counts x=2, y=1; B takes x to 1 and y
			' to 0, then the second y finds zero and returns False.
			Dim itemCount As New Dictionary(Of CryptoDynamicMap, Integer)(New CryptoDynamicMapEqualityComparer)

			' Load the list count on listA
			For Each item As CryptoDynamicMap In listA
				Dim currentCount As Integer
				If itemCount.TryGetValue(item, currentCount) Then
					itemCount(item) = currentCount + 1
				Else
					itemCount.Add(item, 1)
				End If
			Next

			' Try to match and decrement from the list count of listB
			For Each item As CryptoDynamicMap In listB
				Dim currentCount As Integer
				If itemCount.TryGetValue(item, currentCount) Then
					If currentCount = 0 Then
						' We're trying to decrement a value that's 0.  So, these lists aren't the same.
						Return False
					End If
					' already exists in the list, so decrement.
					itemCount(item) = currentCount - 1
				Else
					' Item doesn't exist in collection at all, so not equal
					Return False
				End If
			Next

			' Go through and assure all values are zero.
			For Each value As Integer In itemCount.Values
				' With equal counts and no decrement below zero, every value must end at zero
				' here.
				If value <> 0 Then
					Return False
				End If
			Next
			' It passes the unordered equals algorithm
			Return True
		End Function

	Public Function ValueEquals(ByVal obj As CryptoDynamicMap) As Boolean
		If obj Is Nothing Then
			Return False
		End If
		' String.Equals is ordinal and case-sensitive. It throws NullReferenceException if this
		' object's Name, IsakmpAuth or ClientConfiguration is Nothing, while a Nothing on obj's
		' side just compares unequal.
		If Name.Equals(obj.Name) = False _
			OrElse Sequence.Equals(obj.Sequence) = False _
		 OrElse IsakmpAuth.Equals(obj.IsakmpAuth) = False _
		 OrElse ClientConfiguration.Equals(obj.ClientConfiguration) = False _
		 OrElse DynamicMapName.ValueEquals(obj.DynamicMapName) = False _
		 Then
			Return False
		End If
		Return True
	End Function


#End Region
End Class
