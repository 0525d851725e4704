' Crypto holds nine lists of crypto configuration objects and gives each list a property, an Add
' method fed by a serialized string, and a place in a combined value comparison. Each Add method
' deserializes its string with the BosonSerialization Serializer and appends the result to its
' list only when the runtime type name matches exactly. ValueEquals walks the same nine lists and
' calls each element type's shared UnorderedEquals, so two Crypto objects match when every list
' holds the same items in any order. The properties hand out and accept the list objects
' themselves, so callers and this class share one list per kind.
Imports System.Xml.Serialization
Imports BosonSerialization
<ComClass("cf5c8453-3967-4c36-b772-f1f2d849a01e", "f0de491c-c069-4546-b556-75c415f6455a", "1b88c8ce-52c2-463c-961c-e42274af3a59")> _
<Serializable()> _
Public Class Crypto

#Region "COM GUIDs"
	''' <summary>
	''' These constants repeat the GUIDs written literally in the ComClass attribute above, so a
	''' change to one must be made in both places.
	''' </summary>
	Public Const ClassId As String = "cf5c8453-3967-4c36-b772-f1f2d849a01e"
	Public Const InterfaceId As String = "f0de491c-c069-4546-b556-75c415f6455a"
	Public Const EventsId As String = "1b88c8ce-52c2-463c-961c-e42274af3a59"
#End Region

	''' <summary>
	''' Each list starts empty rather than Nothing, so the Add methods can append at once; a setter
	''' that stores Nothing would make the next Add throw a NullReferenceException.
	''' </summary>
	Private IKEPoliciesObj As New List(Of IKEPolicy)
	Private IKEProfilesObj As New List(Of IKEProfile)
	Private IPSecProfilesObj As New List(Of IPSecProfile)
	Private TransformSetsObj As New List(Of TransformSet)
	Private GroupPoliciesObj As New List(Of GroupPolicy)
	Private CryptoStaticMapsObj As New List(Of CryptoStaticMap)
	Private CryptoDynamicMapsObj As New List(Of CryptoDynamicMap)
	Private DynamicMapsObj As New List(Of DynamicMap)
	Private IKEKeysObj As New List(Of IKEKey)


#Region "Crypto Properties"
	''' <summary>
	''' Holds a list of IKE policies for a src device.
	''' </summary>
	Public Property IKEPolicies() As List(Of IKEPolicy)
		Get
			' The stored list itself is returned, not a copy, so adding to or clearing the
			' returned list changes this Crypto object.
			Return IKEPoliciesObj
		End Get
		Set(ByVal value As List(Of IKEPolicy))
			IKEPoliciesObj = value
		End Set
	End Property

	''' <summary>
	''' Holds a list of IKE profiles.
	''' IKE profiles are a newer framework version than policies.
	''' Holds all of the IKE.
	''' </summary>
	Public Property IKEProfiles() As List(Of IKEProfile)
		Get
			Return IKEProfilesObj
		End Get
		Set(ByVal value As List(Of IKEProfile))
			IKEProfilesObj = value
		End Set
	End Property
	Public Property IKEKeys() As List(Of IKEKey)
		Get
			Return IKEKeysObj
		End Get
		Set(ByVal value As List(Of IKEKey))
			IKEKeysObj = value
		End Set
	End Property

	Public Property IPSecProfiles() As List(Of IPSecProfile)
		Get
			Return IPSecProfilesObj
		End Get
		Set(ByVal value As List(Of IPSecProfile))
			IPSecProfilesObj = value
		End Set
	End Property

	Public Property TransformSets() As List(Of TransformSet)
		Get
			Return TransformSetsObj
		End Get
		Set(ByVal value As List(Of TransformSet))
			TransformSetsObj = value
		End Set
	End Property

	Public Property CryptoStaticMaps() As List(Of CryptoStaticMap)
		Get
			Return CryptoStaticMapsObj
		End Get
		Set(ByVal value As List(Of CryptoStaticMap))
			CryptoStaticMapsObj = value
		End Set
	End Property

	Public Property CryptoDynamicMaps() As List(Of CryptoDynamicMap)
		Get
			Return CryptoDynamicMapsObj
		End Get
		Set(ByVal value As List(Of CryptoDynamicMap))
			CryptoDynamicMapsObj = value
		End Set
	End Property

	Public Property GroupPolicies() As List(Of GroupPolicy)
		Get
			Return GroupPoliciesObj
		End Get
		Set(ByVal value As List(Of GroupPolicy))
			GroupPoliciesObj = value
		End Set
	End Property

	Public Property DynamicMaps() As List(Of DynamicMap)
		Get
			Return DynamicMapsObj
		End Get
		Set(ByVal value As List(Of DynamicMap))
			DynamicMapsObj = value
		End Set
	End Property

#End Region
#Region "Crypto Methods"
	''' <summary>
	''' Returns False for Nothing and stops at the first list that differs. For crypto dynamic maps,
	''' UnorderedEquals counts items through CryptoDynamicMapEqualityComparer: [a, b] against [b, a]
	''' matches, but [a, a] against [a, b] fails because b has no count to decrement.
	''' </summary>
	Public Function ValueEquals(ByVal obj As Crypto) As Boolean
		If obj Is Nothing Then
			Return False
		End If

		' Every list comparison is order-free, so two objects built by calling the Add methods in
		' different orders still compare equal.
		If IKEPolicy.UnorderedEquals(Me.IKEPolicies, obj.IKEPolicies) = False Then
			Return False
		End If
		If IKEProfile.UnorderedEquals(Me.IKEProfiles, obj.IKEProfiles) = False Then
			Return False
		End If
		If IPSecProfile.UnorderedEquals(Me.IPSecProfiles, obj.IPSecProfiles) = False Then
			Return False
		End If
		If TransformSet.UnorderedEquals(Me.TransformSets, obj.TransformSets) = False Then
			Return False
		End If
		If GroupPolicy.UnorderedEquals(Me.GroupPolicies, obj.GroupPolicies) = False Then
			Return False
		End If
		If CryptoStaticMap.Unorderedequals(Me.CryptoStaticMaps, obj.CryptoStaticMaps) = False Then
			Return False
		End If
		If CryptoDynamicMap.UnorderedEquals(Me.CryptoDynamicMaps, obj.CryptoDynamicMaps) = False Then
			Return False
		End If
		If DynamicMap.UnorderedEquals(Me.DynamicMaps, obj.DynamicMaps) = False Then
			Return False
		End If
		If IKEKey.UnorderedEquals(Me.IKEKeys, obj.IKEKeys) = False Then
			Return False
		End If
		' Reached only when all nine lists passed, and two objects whose lists are all empty
		' compare equal.
		Return True
	End Function
	''' <summary>
	''' Adds an IKE policy to the SD.
	''' </summary>
	''' <param name="thisPolicy"></param>
	''' <remarks></remarks>
	Public Sub AddIKEPolicy(ByVal thisPolicy As String)
		Dim thisSerializer As New Serializer()
		' This instance is created only to read its type name for the check below; the
		' deserialized object replaces it before it is added.
		Dim thisType As New IKEPolicy()
		Dim returnObj As Object
		' DeserializeObject returns Object, so the caller's string decides which type comes back;
		' if it ever returns Nothing, the GetType call on the next line throws.
		returnObj = thisSerializer.DeserializeObject(thisPolicy)
		' The full type names must match exactly, so an object of a derived type is skipped; a
		' string of the wrong kind is dropped without an error or return value.
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, IKEPolicy)
			Me.IKEPoliciesObj.Add(thisType)
		End If
	End Sub

	''' <summary>
	''' Adds a crypto ike profile to the SD.
	''' </summary>
	''' <param name="thisProfile"></param>
	''' <remarks></remarks>
	Public Sub AddIKEProfile(ByVal thisProfile As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New IKEProfile()
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisProfile)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, IKEProfile)
			Me.IKEProfilesObj.Add(thisType)
		End If
	End Sub
	''' <summary>
	''' Adds a key to the list of ike shared keys for the specified device
	''' </summary>
	''' <param name="thisKey"></param>
	''' <remarks></remarks>
	Public Sub AddIKEKey(ByVal thisKey As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New IKEKey
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisKey)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, IKEKey)
			' Adds through the IKEKeys property rather than the field, which reaches the same list
			' because the getter returns IKEKeysObj.
			Me.IKEKeys.Add(thisType)
		End If
	End Sub
	Public Sub AddIPSecProfile(ByVal thisProfile As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New IPSecProfile
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisProfile)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, IPSecProfile)
			Me.IPSecProfilesObj.Add(thisType)
		End If
	End Sub

	''' <summary>
	''' Follows the same deserialize, check type name, append pattern as AddIKEPolicy, but for
	''' transform sets.
	''' </summary>
	Public Sub AddTransfromSet(ByVal thisTSet As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New TransformSet
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisTSet)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, TransformSet)
			Me.TransformSetsObj.Add(thisType)
		End If

	End Sub
	Public Sub AddCryptoStaticMap(ByVal thisCMap As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New CryptoStaticMap
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisCMap)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, CryptoStaticMap)
			Me.CryptoStaticMapsObj.Add(thisType)
		End If
	End Sub
	''' <summary>
	''' Appends without checking for an existing map of the same Name. CryptoDynamicMap.Exists
	''' returns the first match, so a later duplicate is never the one compared when commands are
	''' built.
	''' </summary>
	Public Sub AddCryptoDynamicMap(ByVal thisDMap As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New CryptoDynamicMap
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisDMap)
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, CryptoDynamicMap)
			Me.CryptoDynamicMapsObj.Add(thisType)
		End If

	End Sub
	Public Sub AddGroupPolicy(ByVal thisPolicy As String)
		Dim thisSerializer As New Serializer()
		Dim returnObj As Object
		Dim thisType As New GroupPolicy
		returnObj = thisSerializer.DeserializeObject(thisPolicy)
		' The type check is identical to the other Add methods, even though returnObj is declared
		' before thisType here.
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, GroupPolicy)
			Me.GroupPoliciesObj.Add(thisType)
		End If
	End Sub
	Public Sub AddDynamicMap(ByVal thisDMap As String)
		Dim thisSerializer As New Serializer()
		Dim thisType As New DynamicMap
		Dim returnObj As Object
		returnObj = thisSerializer.DeserializeObject(thisDMap)
		' A map of another type is ignored here just as in the other Add methods, leaving
		' DynamicMapsObj unchanged.
		If thisType.GetType.ToString = returnObj.GetType.ToString Then
			thisType = CType(returnObj, DynamicMap)
			Me.DynamicMapsObj.Add(thisType)
		End If

	End Sub

#End Region
End Class
