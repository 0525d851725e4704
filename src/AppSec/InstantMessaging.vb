Imports System.Xml.Serialization
Imports BosonSerialization


Namespace AppSec
<Serializable()> _
<ComClass(InstantMessaging.classId, InstantMessaging.interfaceId, InstantMessaging.eventId)> _
Public Class InstantMessaging

    ''' <summary>
    ''' The three GUIDs given to ComClass identify the class, its interface and its events to COM,
    ''' so COM clients registered against them depend on these exact values.
    ''' </summary>
    Public Const classId As String = "20C40AB1-87B0-45a0-AAF3-E43FA0010801"
    Public Const interfaceId As String = "9F83C26E-2833-4689-9AC7-FC431492830F"
    Public Const eventId As String = "D16D8662-60BC-447b-AB3C-5354AC2749C3"

    ''' <summary>
    ''' Starts empty, so hasCheckedApplications returns False until entries are added through
    ''' Protocols or Initialize.
    ''' </summary>
    Private lstInstantMessaging As New List(Of Application)

    Public Property Protocols() As List(Of Application)
        Get
            Return Me.lstInstantMessaging
        End Get
        Set(ByVal value As List(Of Application))
            ' Stores the caller's list reference without copying it, so later Initialize calls
            ' append to that same caller-owned list.
            Me.lstInstantMessaging = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False for an empty list, and throws if Protocols was set to Nothing.
    ''' </summary>
    Public Function hasCheckedApplications() As Boolean
        For Each App As Application In Me.Protocols
            ' Stops at the first checked entry; for entries unchecked, checked, unchecked it
            ' returns True after looking at two.
            If App.IsChecked Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Appends three unchecked entries, each with action "block". Like the other Initialize methods
    ''' it does not clear first, so calling it twice duplicates them.
    ''' </summary>
    Public Sub Initialize()
        Dim appSec As Application

        ' A new Application is created for each entry; reusing one instance would add the same
        ' object three times, and setting one entry's fields would change all three.
        appSec = New Application()
        With appSec
            .IsChecked = False
            .Name = "Yahoo Messenger"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With : Me.lstInstantMessaging.Add(appSec)


        appSec = New Application()
        With appSec
            .IsChecked = False
            .Name = "MSN Messenger"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With : Me.lstInstantMessaging.Add(appSec)


        appSec = New Application()
        With appSec
            .IsChecked = False
            .Name = "AIM"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "block"
        End With : Me.lstInstantMessaging.Add(appSec)
    End Sub

End Class
End Namespace
