Imports System.Runtime.InteropServices
<Serializable(), _
ComClass("7d5e126c-7641-44ab-b7c2-345a3ca908da", "7fbc9a29-ae58-4aa4-ac6c-88cb8c114d00", "ee2f2d37-39fa-4fc1-bfad-18327c4d04a4")> _
Public Class Device
    Public Const ClassId As String = "7d5e126c-7641-44ab-b7c2-345a3ca908da"
    Public Const InterfaceId As String = "7fbc9a29-ae58-4aa4-ac6c-88cb8c114d00"
    Public Const EventsId As String = "ee2f2d37-39fa-4fc1-bfad-18327c4d04a4"


    Private IDObj As Int32

    ''' <summary>
    ''' Return the ID of the device.  ID is only generated once discoverer is run.
    ''' </summary>
    Public ReadOnly Property ID() As Int32
        Get
            ' Nothing in this class assigns IDObj, so it stays 0 here.
            Return IDObj
        End Get
    End Property

    ''' <summary>
    ''' Unlike CryptoStaticMap, the string fields here start as Nothing.
    ''' </summary>
    Private HostnameObj As String

    ''' <summary>
    ''' Returns or sets the hostname of the device.
    ''' </summary>
    Public Property Hostname() As String
        Get
            Return HostnameObj
        End Get
        Set(ByVal value As String)
            HostnameObj = value
        End Set
    End Property

    Private DomainNameObj As String

    ''' <summary>
    ''' Returns or sets the domainname of the device.
    ''' </summary>
    Public Property DomainName() As String
        Get
            Return DomainNameObj
        End Get
        Set(ByVal value As String)
            DomainNameObj = value
        End Set
    End Property

    ''' <summary>
    ''' Backs LoginBanner. The MOTD banner is held in BannerMOTDObj below.
    ''' </summary>
    Private BannerLoginObj As String

    ''' <summary>
    ''' Returns the MOTD banner of the device.
    ''' </summary>
    Public ReadOnly Property MOTD() As String
        Get
            Return BannerMOTDObj
        End Get
    End Property

    Private BannerMOTDObj As String

    ''' <summary>
    ''' Returns the loginbanner of the device.
    ''' </summary>
    Public ReadOnly Property LoginBanner() As String
        Get
            Return BannerLoginObj
        End Get
    End Property

    Private EnableSecretPasswordObj As String

    ''' <summary>
    ''' Returns or sets the enable secret password of the device.
    ''' </summary>
    Public Property EnableSecret() As String
        Get
            Return EnableSecretPasswordObj
        End Get
        Set(ByVal value As String)
            EnableSecretPasswordObj = value
        End Set
    End Property

    Private EnablePasswordObj As String

    ''' <summary>
    ''' Returns or sets the enable password of the device.
    ''' </summary>
    Public Property EnablePassword() As String
        Get
            Return EnablePasswordObj
        End Get
        Set(ByVal value As String)
            EnablePasswordObj = value
        End Set
    End Property

    Private EnableLevelObj As Int32

    ''' <summary>
    ''' Returns or sets the enable level of the device.  Must be an integer between 0 and 15 inclusive.
    ''' </summary>
    Public Property EnableLevel() As Int32
        Get
            Return EnableLevelObj
        End Get
        Set(ByVal value As Int32)
            ' Values outside 0 to 15 are ignored and the previous level is kept, so setting 16
            ' leaves a fresh device at 0.
            If value >= 0 And value <= 15 Then EnableLevelObj = value
        End Set
    End Property

    Private IOSVersionObj As String

    ''' <summary>
    ''' Returns or sets the version of the IOS on the device.
    ''' </summary>
    Public Property IOSVersion() As String
        Get
            Return IOSVersionObj
        End Get
        Set(ByVal value As String)
            IOSVersionObj = value
        End Set
    End Property

    Private SDMVersionObj As String
    ''' <summary>
    ''' Returns or sets the version of the SDM on the device.
    ''' </summary>
    Public Property SDMVersion() As String
        Get
            Return SDMVersionObj
        End Get
        Set(ByVal value As String)
            SDMVersionObj = value
        End Set
    End Property

    Private ModelTypeObj As String

    ''' <summary>
    ''' Returns or sets the modeltype of the device.
    ''' </summary>
    Public Property ModelType() As String
        Get
            Return ModelTypeObj
        End Get
        Set(ByVal value As String)
            ModelTypeObj = value
        End Set
    End Property

    Private TotalMemObj As String

    ''' <summary>
    ''' Returns or sets the total memory of the device.
    ''' </summary>
    Public Property TotalMem() As String
        Get
            Return TotalMemObj
        End Get
        Set(ByVal value As String)
            TotalMemObj = value
        End Set
    End Property

    Private TotalFlashCapacityObj As String

    ''' <summary>
    ''' Returns or sets the total flash capacity of the device.
    ''' </summary>
    Public Property TotalFlashCapacity() As String
        Get
            Return TotalFlashCapacityObj
        End Get
        Set(ByVal value As String)
            TotalFlashCapacityObj = value
        End Set
    End Property

    ''' <summary>
    ''' This method trims the MOTD from the message and sets the MOTD banner.
    ''' </summary>
    ''' <param name="endkey">Unique boundary identifier on IOS.  Usually a quotation (") or a carat (^)</param>
    ''' <param name="message">The raw MOTD message</param>
    Public Sub SetMOTD(ByVal endkey As String, ByVal message As String)
        '- The message may contain the unique endkey within, so must parse forward to first occurance after the initial start bounds.
        If message <> Nothing Then
            ' The banner is the text before the first endkey, e.g. endkey "^" with "Welcome^"
            ' gives "Welcome". endkey must occur in message or SubString throws.
            Me.BannerMOTDObj = SubString(endkey, message)
        Else
            ' Reached for Nothing and for an empty string alike, since VB treats Nothing as ""
            ' when comparing strings.
            Me.BannerMOTDObj = ""
        End If
    End Sub

    ''' <summary>
    ''' This method trims the login banner from the message and sets the login banner.
    ''' </summary>
    ''' <param name="endkey">Unique boundary identifier on IOS.  Usually a quotation (") or a carat (^)</param>
    ''' <param name="message">The raw login banner message</param>
    Public Sub SetLoginBanner(ByVal endkey As String, ByVal message As String)
        '- The message may contain the unique endkey within, so must parse forward to first occurance after the initial start bounds.
        If message <> Nothing Then
            ' Same rule as SetMOTD: text before the first endkey, which must be present.
            Me.BannerLoginObj = SubString(endkey, message)
        Else
            ' Reached for both Nothing and an empty string.
            Me.BannerLoginObj = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns the portion of the string upto the first occurance of the given substring.  Excludes substring.
    ''' </summary>
    ''' <param name="endkey">The given substring.</param>
    ''' <param name="message">The given string.</param>
    Public Function SubString(ByVal endkey As String, ByVal message As String) As String
        ' The search is ordinal and case-sensitive and stops at the first endkey. If endkey is
        ' absent, IndexOf returns -1 and Substring throws ArgumentOutOfRangeException. An empty
        ' endkey matches at 0 and gives "".
        Dim s As String = message.Substring(0, message.IndexOf(endkey, StringComparison.Ordinal))
        Return s
    End Function
End Class
