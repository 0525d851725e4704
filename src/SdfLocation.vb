''' <summary>
''' Describes an SDF location that is either on flash, given by file name, or at a protocol address,
''' with an autosave flag. The SdfType setter normalizes every value to "onflash" or "url", and
''' AllSettingsAsString uses that type to choose which fields to show. Copy transfers all five
''' fields through the property setters, so SdfType is normalized again on the target.
''' </summary>
<ComClass(SdfLocation.ClassId, SdfLocation.InterfaceId, SdfLocation.EventsId), Serializable()> Public Class SdfLocation
    Implements ICopy(Of SdfLocation)
    ' *** ATTENTION ***
    ' DO NOT add event declarations through the interface definition. Instead, add them directly to the class.
    ' DO NOT add event procedures (Sub XXX_EventName) through the "Implements" drop-down list. Instead, add them
    ' directly to the class.
    Public Const ClassId As String = "5489b4cf-eaa0-4ddd-9ff0-2e12e6b992f4"
    Public Const InterfaceId As String = "21cdf710-a96b-4211-ad80-dc3039dd922e"
    Public Const EventsId As String = "49002bec-5fc4-441b-9bba-8adb8d2fff7a"
    ' *******************

    Private _FileName As String
    Private _HttpAddress As String
    Private _Protocol As String
    Private _Autosave As Boolean
    Private _SdfType As String

    Public Sub New()
        MyBase.New()
        Me._FileName = ""
        Me._HttpAddress = ""
        Me._Protocol = ""
        ' New instances start on flash with empty strings, so AllSettingsAsString never
        ' concatenates Nothing unless a caller assigns it.
        Me._SdfType = "onflash"
    End Sub

    Public Property FileName() As String
        Get
            Return Me._FileName
        End Get
        Set(ByVal value As String)
            Me._FileName = value
        End Set
    End Property
    Public Property Protocol() As String
        Get
            Return Me._Protocol
        End Get
        Set(ByVal value As String)
            Me._Protocol = value
        End Set
    End Property

    Public Property HttpAddress() As String
        Get
            Return Me._HttpAddress
        End Get
        Set(ByVal value As String)
            Me._HttpAddress = value
        End Set
    End Property

    Public Property Autosave() As Boolean
        Get
            Return Me._Autosave
        End Get
        Set(ByVal value As Boolean)
            Me._Autosave = value
        End Set
    End Property
    Public Property SdfType() As String
        Get
            Return _SdfType
        End Get
        Set(ByVal value As String)
            ' The match ignores case: "OnFlash" is stored as "onflash", and any other value, such
            ' as "tftp", becomes "url". A Nothing value throws at ToLower.
            If value.ToLower.Equals("onflash") Then
                _SdfType = value.ToLower
            Else
                _SdfType = "url"
            End If
        End Set
    End Property


    Public ReadOnly Property AllSettingsAsString() As String
        Get
            Dim returnString As String = ""

            If SdfType.Equals("onflash") Then
                returnString = "flash://" & FileName
            Else
                returnString = Protocol & "://" & HttpAddress
            End If


            If Autosave Then
                returnString += " (autosave)"
            End If
            Return returnString
        End Get
    End Property

    Public Sub Copy(ByVal sourceObject As SdfLocation) Implements ICopy(Of SdfLocation).Copy
        Me.FileName = sourceObject.FileName
        Me.Protocol = sourceObject.Protocol
        Me.HttpAddress = sourceObject.HttpAddress
        ' Autosave is a plain Boolean, so it copies across unchanged; only SdfType passes through
        ' normalization here.
        Me.Autosave = sourceObject.Autosave
        Me.SdfType = sourceObject.SdfType
    End Sub

End Class
