' Models an IPsec profile as a name plus a transform set and an IKE profile, and turns lists of
' profiles into configuration command text. The two-list GetCommands compares a desired list
' against a current list by name and hands each profile to the single-profile overload. That
' overload uses Exists to find the counterpart and ValueEquals to decide whether anything changed.
' Copy, Clone and UnorderedEquals support keeping and comparing snapshots of these lists.
Option Strict On
Imports SDMClasses.EqualityComparers

<System.Serializable(), ComClass(IPSecProfile.ClassId, IPSecProfile.InterfaceId, IPSecProfile.EventsId)> Public Class IPSecProfile
    Implements ICopy(Of IPSecProfile)
    Implements ICommandBuilder(Of IPSecProfile)
    Implements ICloneable

    ''' <summary>
    ''' These are the fixed COM identities used by the ComClass attribute, and COM clients
    ''' registered against them stop binding if they change.
    ''' </summary>
    Public Const ClassId As String = "1d6299d1-e52a-40a8-be4b-e621c694f32b"
    Public Const InterfaceId As String = "fc490f1b-6ce9-43d3-bd86-50f4aa20ec2c"
    Public Const EventsId As String = "5784bd58-88bb-4566-a566-6345d6ab6015"

    Private NameObj As String = String.Empty
    ''' <summary>
    ''' The nested objects start non-null, so GetCommands and ValueEquals can read their names and
    ''' values on a fresh profile without null checks.
    ''' </summary>
    Private TransformSetObj As TransformSet = New TransformSet
    Private IKEProfileObj As IKEProfile = New IKEProfile

    Public Property Name() As String
        Get
            Return NameObj
        End Get

        Set(ByVal Value As String)
            NameObj = Value
        End Set
    End Property

    Public Property TransformSet() As TransformSet
        Get
            Return TransformSetObj
        End Get

        Set(ByVal Value As TransformSet)
            TransformSetObj = Value
        End Set
    End Property

    Public Property IKEProfile() As IKEProfile
        Get
            Return IKEProfileObj
        End Get

        Set(ByVal Value As IKEProfile)
            IKEProfileObj = Value
        End Set
    End Property

    Public Function GetCommands(ByVal newList As List(Of IPSecProfile), ByVal oldList As List(Of IPSecProfile)) As System.Collections.ArrayList Implements ICommandBuilder(Of IPSecProfile).GetCommands
        Dim newCommands As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim index As Integer
        Dim thisIPSec As IPSecProfile
        For index = 0 To newList.Count - 1
            thisIPSec = newList.Item(index)
            newCommands.AddRange(thisIPSec.GetCommands(thisIPSec, oldList))
        Next

        Dim removeCommand As String
        ' For removals, each old profile whose name is absent from newList has its block built
        ' against newList, where it cannot be found. Item(0) is therefore its header, and the
        ' result is e.g. "no crypto ipsec profile VPN1".
        For index = 0 To oldList.Count - 1
            thisIPSec = oldList.Item(index)
            If thisIPSec.Exists(newList) < 0 Then
                removeCommand = "no " & thisIPSec.GetCommands(thisIPSec, newList).Item(0).ToString
                newCommands.Add(removeCommand)
            End If
        Next index

        Return newCommands
    End Function
    Public Function GetCommands(ByVal thisProfile As IPSecProfile, ByVal thisList As List(Of IPSecProfile)) As System.Collections.ArrayList Implements ICommandBuilder(Of IPSecProfile).GetCommands
        Dim newCommands As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim thisIndex As Integer

        thisIndex = thisProfile.Exists(thisList)
        ' Profiles are matched by name, so a difference here can only come from the transform set
        ' or the IKE profile. Identical profiles produce an empty list.
        If thisIndex >= 0 Then
            Dim thisIPSec As IPSecProfile = thisList.Item(thisIndex)
            If Not thisIPSec.ValueEquals(thisProfile) Then
                newCommands.Add("crypto ipsec profile " & thisProfile.Name)
                ' Only the changed sub-settings are emitted between the header and exit, and each
                ' one refers to its nested object by name.
                If Not thisIPSec.TransformSet.ValueEquals(thisProfile.TransformSet) Then newCommands.Add(" set transform-set " & thisProfile.TransformSet.Name)
                If Not thisIPSec.IKEProfile.ValueEquals(thisProfile.IKEProfile) Then newCommands.Add(" set isakmp-profile " & thisProfile.IKEProfile.Name)
                newCommands.Add(" exit")
            End If
        Else
            ' With no match, the full four-line block is emitted, and both the removal path and
            ' the single-argument overload rely on this.
            newCommands.Add("crypto ipsec profile " & thisProfile.Name)
            newCommands.Add(" set transform-set " & thisProfile.TransformSet.Name)
            newCommands.Add(" set isakmp-profile " & thisProfile.IKEProfile.Name)
            newCommands.Add(" exit")
        End If
        Return newCommands
    End Function
    Function GetCommands(ByVal thisItem As IPSecProfile) As System.Collections.ArrayList Implements ICommandBuilder(Of IPSecProfile).GetCommands
        ' An empty list never matches, so this always yields the full creation block.
        Return GetCommands(thisItem, New List(Of IPSecProfile))
    End Function
    Public Function Exists(ByVal thisList As List(Of IPSecProfile)) As Integer Implements ICommandBuilder(Of IPSecProfile).Exists
        If thisList Is Nothing Then Return -1
        Dim thisIndex As Integer
        Dim thisIPSec As IPSecProfile
        ' Linear search by exact name that stops at the first match.
        For thisIndex = 0 To thisList.Count - 1
            thisIPSec = thisList.Item(thisIndex)
            If Me.Name = thisIPSec.Name Then Exit For
        Next

        ' When no name matches, the loop ends with thisIndex equal to Count (e.g. 3 for a
        ' three-item list), so this test gives -1. An empty list leaves thisIndex at 0, and the
        ' Count check rejects it.
        If thisIndex < thisList.Count And thisList.Count > 0 Then Return thisIndex
        Return -1
    End Function
    Public Sub Copy(ByVal sO As IPSecProfile) Implements ICopy(Of IPSecProfile).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        Else

            Name = sO.Name
            ' This copies into the existing nested objects instead of replacing them, so
            ' references held elsewhere see the new values.
            TransformSet.Copy(sO.TransformSet)
            IKEProfile.Copy(sO.IKEProfile)
            Return
        End If
    End Sub

    Function Clone() As Object Implements System.ICloneable.Clone
        Dim newProfile As New IPSecProfile
        With newProfile
            .Name = Me.Name
            ' The nested objects are set from their own Clone results rather than sharing this
            ' profile's references.
            .TransformSet = CType(Me.TransformSet.Clone, TransformSet)
            .IKEProfile = CType(Me.IKEProfile.Clone, IKEProfile)
        End With
        Return newProfile
    End Function

    Public Overloads Shared Function UnorderedEquals(ByVal listA As IList(Of IPSecProfile), ByVal listB As IList(Of IPSecProfile)) As Boolean
        ' Are the references the same?
        If listA Is listB Then Return True
        If listA Is Nothing OrElse listB Is Nothing Then Return False

        ' Do the counts match?
        If listA.Count <> listB.Count Then Return False

        ' Holds a multiset count per distinct profile, as judged by the comparer. Example: A = [x,
        ' x, y] and B = [x, y, y] give x:2, y:1. B then drives x to 1 and y to 0, and the second y
        ' finds 0 and returns False.
        Dim items As Dictionary(Of IPSecProfile, Int32) = New Dictionary(Of IPSecProfile, Int32)(New IpSecProfileEqualityComparer)
        For Each Item As IPSecProfile In listA
            Dim countValue As Int32

            If items.TryGetValue(Item, countValue) Then
                items(Item) = countValue + 1
            Else
                items.Add(Item, 1)
            End If
        Next

        For Each Item As IPSecProfile In listB
            Dim countValue As Int32

            If items.TryGetValue(Item, countValue) Then
                If countValue = 0 Then Return False
                items(Item) = countValue - 1
            Else
                Return False
            End If
        Next

        For Each countValue As Int32 In items.Values
            If countValue <> 0 Then Return False
        Next

        Return True
    End Function

    Public Function ValueEquals(ByVal obj As IPSecProfile) As Boolean
        If obj Is Nothing Then Return False
        With obj
            ' Names are compared case-sensitively, and the nested objects by their own
            ' ValueEquals.
            If Name.Equals(.Name) = False Then Return False
            If IKEProfile.ValueEquals(.IKEProfile) = False Then Return False
            If TransformSet.ValueEquals(.TransformSet) = False Then Return False
        End With
        Return True
    End Function
End Class
