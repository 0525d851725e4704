Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace AppSec
''' <summary>
''' url filtering, description of filtering functionality class
''' </summary>
<Serializable(), _
ComClass(UrlFiltering.classId, UrlFiltering.interfaceId, UrlFiltering.eventId)> _
Public Class UrlFiltering

    ' the class, interface, and event ID constants are used for COM objects
    Public Const classId As String = "B79BA704-3B94-4e2a-BD9D-56F9F8B07A1F"
    Public Const interfaceId As String = "A2081796-B166-4132-808D-BE13E75D1A9D"
    Public Const eventId As String = "03A6A910-F27B-46bb-9773-2851ACA80C5D"


    ''' <summary>
    ''' Starts as an empty list so a new instance holds no applications. The setter can replace it
    ''' outright, including with Nothing.
    ''' </summary>
    Private lstUrlFiltering As New List(Of Application)
    Private m_filteringEnabled As Boolean

    ''' <summary>
    ''' List of applications for the UrlFiltering feature
    ''' </summary>
    ''' <value>Collection of applications as a List(Of Application)</value>
    ''' <returns>List of applications as a List(Of Application)</returns>
    <System.Xml.Serialization.XmlArrayItem(GetType(Application))> _
    Public Property UrlFiltering() As List(Of Application)
        Get
            ' The same list instance is returned, so callers that add applications change this
            ' object directly.
            Return lstUrlFiltering
        End Get
        Set(ByVal value As List(Of Application))
            lstUrlFiltering = value
        End Set
    End Property
    ''' <summary>
    ''' Determines if UrFiltering is On or Off
    ''' </summary>
    ''' <value>True or False</value>
    ''' <returns>Status of filtering as a Boolean</returns>
    Public Property FilteringEnabled() As Boolean
        Get
            Return m_filteringEnabled
        End Get
        Set(ByVal value As Boolean)
            m_filteringEnabled = value
        End Set
    End Property
End Class

''' <summary>
''' Class for UrlFilterServer 
''' Holds list of available UrlFilterServers
''' </summary>
<Serializable(), _
ComClass(UrlFilterServers.classId, UrlFilterServers.interfaceId, UrlFilterServers.eventId)> _
Public Class UrlFilterServers

    ' the class, interface, and event ID constants are used for COM objects
    Public Const classId As String = "C3FB0025-BE5A-4580-956B-B163FE3E5948"
    Public Const interfaceId As String = "2367975A-2C43-4853-BAC2-073E9A57212A"
    Public Const eventId As String = "9A66F95A-A1BA-4953-AA83-0B3A5948B14D"

    ''' <summary>
    ''' Starts empty. Servers hands out this same list, so adding to it changes this object, and the
    ''' setter replaces it outright.
    ''' </summary>
    Private lstUrlFilterServer As New List(Of FilterServer)

    ''' <summary>
    ''' List of FilterServer
    ''' </summary>
    ''' <value>List of FilterServers is passed to UrlFilterServer 
    ''' collection as a List(Of FilterServer)</value>
    ''' <returns>List of FilterServer as a Lists(Of FilterServer)</returns>
    Public Property Servers() As List(Of FilterServer)
        Get
            Return lstUrlFilterServer
        End Get
        Set(ByVal value As List(Of FilterServer))
            lstUrlFilterServer = value
        End Set
    End Property
End Class

End Namespace
