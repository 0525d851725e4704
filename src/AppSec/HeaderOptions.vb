' Holds header settings as two lists of Application entries named after HTTP methods, one of
' extension methods and one of standard methods, plus a clsSetMaxHeaderLength object. Initialize
' fills both lists with unchecked entries whose action is "permit"; callers then set IsChecked on
' entries through the exposed lists. getCheckedSettings reduces this state to either an empty list
' or a single Application Security entry. It looks only at SetMaxHeaderLength.IsChecked and the
' extension list. Without Initialize both lists are empty, so only the max-header-length flag can
' produce an entry.
Imports System.Xml.Serialization
Imports BosonSerialization


Namespace AppSec
<Serializable()> _
<ComClass(HeaderOptions.classId, HeaderOptions.interfaceId, HeaderOptions.eventId)> _
Public Class HeaderOptions


    ''' <summary>
    ''' Same role as the GUIDs in HTTP: they fix this class's COM identity, its interface and its
    ''' event interface.
    ''' </summary>
    Public Const classId As String = "D55C1F19-6E4D-468a-8BE3-37F591FB530C"
    Public Const interfaceId As String = "9269BB5C-95F3-4d77-A8BC-4AB8332E4F36"
    Public Const eventId As String = "1DE1266E-7B58-4e6c-A346-9B2BAF5275A4"

    ''' <summary>
    ''' Extension-method entries: the list starts empty and only Initialize fills it, appending 19
    ''' entries.
    ''' </summary>
    Private lstHttpHeaderOptionExt As New List(Of Application)
    ''' <summary>
    ''' Standard-method entries, to which Initialize appends 8. getCheckedSettings never reads this
    ''' list, so checking one of these entries does not change its result.
    ''' </summary>
    Private lstHttpHeaderOptionRfc As New List(Of Application)
    ''' <summary>
    ''' Created with the instance so getCheckedSettings has an object whose IsChecked it can read;
    ''' it must stay non-Nothing for that call.
    ''' </summary>
    Private _SetMaxHeaderLength As New clsSetMaxHeaderLength()

    ''' <summary>
    ''' The getter returns the stored list itself, not a copy, and the setter keeps the reference it
    ''' is given. Callers that toggle IsChecked on these entries therefore change this instance
    ''' directly.
    ''' </summary>
    Public Property HttpHeaderOptionEXT() As List(Of Application)
        Get
            Return Me.lstHttpHeaderOptionExt
        End Get
        Set(ByVal value As List(Of Application))
            Me.lstHttpHeaderOptionExt = value
        End Set
    End Property

    Public Property HttpHeaderOptionRFC() As List(Of Application)
        Get
            Return Me.lstHttpHeaderOptionRfc
        End Get
        Set(ByVal value As List(Of Application))
            Me.lstHttpHeaderOptionRfc = value
        End Set
    End Property

    ''' <summary>
    ''' Shares the object by reference in the same way as the list properties. Its IsChecked takes
    ''' priority over the extension list in getCheckedSettings.
    ''' </summary>
    Public Property SetMaxHeaderLength() As clsSetMaxHeaderLength
        Get
            Return Me._SetMaxHeaderLength
        End Get
        Set(ByVal value As clsSetMaxHeaderLength)
            Me._SetMaxHeaderLength = value
        End Set
    End Property

    ''' <summary>
    ''' Returns at most one entry, because the first test that passes returns at once. With
    ''' SetMaxHeaderLength checked, the extension list is not scanned at all. For example, with max
    ''' header length unchecked and only "lock" and "move" checked, the loop stops at "lock" and
    ''' returns one entry; with nothing checked, it returns the empty list.
    ''' </summary>
    Public Function getCheckedSettings() As List(Of Application)
        Dim lst As New List(Of Application)
        Dim appSec As Application

        ' Both branches build the same entry, which matches field for field the unchecked
        ' Application Security entry from HTTP.getCheckedSettings.
        If Me.SetMaxHeaderLength.IsChecked Then
            appSec = New Application()
            With appSec
                .IsChecked = False
                .Name = "Application Security"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Action = ""
                .Options = ""
                .Description = "View/Edit Application Security"
            End With
            lst.Add(appSec)
            ' Returning here keeps the loop below from adding the same entry a second time.
            Return lst
        End If
        ' Which extension entry is checked does not matter, only whether any is. The loop throws
        ' if HttpHeaderOptionEXT was set to Nothing.
        For Each app As Application In Me.HttpHeaderOptionEXT
            If app.IsChecked Then
                'add Application Security Sub Rule
                appSec = New Application()
                With appSec
                    .IsChecked = False
                    .Name = "Application Security"
                    .Alert = "default"
                    .Audit = "default"
                    .Timeout = 0
                    .Action = ""
                    .Options = ""
                    .Description = "View/Edit Application Security"
                End With
                lst.Add(appSec)
                ' Returning inside the loop ends the scan at the first checked entry, so several
                ' checked entries still give a single Application Security entry.
                Return lst
            End If

        Next

        'must return empty list if no app
        Return lst
    End Function

    ''' <summary>
    ''' Appends rather than replaces: the lists are not cleared first, so a second call leaves every
    ''' name in each list twice. All entries start unchecked with action "permit" in lower case,
    ''' unlike the "Permit" that HTTP.Initialize writes.
    ''' </summary>
    Public Sub Initialize()
        ' _app is reused to build every entry. The New Application before each With block gives
        ' every list item its own object; without it, later blocks would overwrite items already
        ' added.
        Dim _app As Application
        'extensions

        _app = New Application()
        ' Extension names are added in alphabetical order from copy to unlock. List position
        ' follows this order, which sets the order getCheckedSettings scans them in, though any
        ' checked entry gives the same result.
        With _app
            .IsChecked = False
            .Name = "copy"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "edit"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "getattribute"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "getattributenames"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "getproperties"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "index"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "lock"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "mkdir"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "move"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "revadd"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "revlabel"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "revlog"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "revnum"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "save"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "setattribute"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "startrev"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "stoprev"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "unedit"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "unlock"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionExt.Add(_app)

        'rfc

        _app = New Application()
        ' Standard method names follow, also in alphabetical order, from connect to trace. They go
        ' into the RFC list instead of the extension list.
        With _app
            .IsChecked = False
            .Name = "connect"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "delete"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "get"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "head"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "options"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "post"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "put"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)


        _app = New Application()
        With _app
            .IsChecked = False
            .Name = "trace"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With : Me.lstHttpHeaderOptionRfc.Add(_app)

    End Sub


End Class
End Namespace
