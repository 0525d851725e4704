' Groups the HTTP content settings of the application security options: a list of per-encoding
' Application entries plus a VerifyContentType and a SetContentLength sub-setting, all created
' when the object is constructed. Initialize fills these with defaults: it sets both sub-setting
' actions to permit and appends five unchecked encoding entries. getCheckedSettings reads the
' checked flags of the sub-settings and of the list, and turns them into a list of generic
' Application Security entries. The properties hand out and replace the same instances that both
' methods use, so callers share state with this object.
Namespace AppSec

<Serializable()> _
<Microsoft.VisualBasic.ComClass("8D8623AA-5156-4192-905A-024494EE0F57", "25837CB5-3AE2-4217-A544-161CD1A6C320", _
    "BD71D360-CEC4-41e8-BB99-178B91277ABD")> _
Public Class ContentOptions

    ''' <summary>This is the CLSID for the SDMClasses.AppSec.HttpContentOption class.</summary>
    ''' <remarks></remarks>
    Public Const classId As String = "8D8623AA-5156-4192-905A-024494EE0F57"
    '''<summary>This is the IID for the SDMClasses.AppSec.HttpContentOption class.</summary>
    ''' <remarks></remarks>
    Public Const interfaceId As String = "25837CB5-3AE2-4217-A544-161CD1A6C320"
    '''<summary>This is the EventId for the SDMClasses.AppSec.HttpContentOption class.</summary>
    ''' <remarks></remarks>
    Public Const eventId As String = "BD71D360-CEC4-41e8-BB99-178B91277ABD"

#Region "SDMClasses.AppSec.HttpContentOption Fields/Properties - - - - - - - - - - - - - - - - - - - - - - -Start"
    ''' <summary>
    ''' Created at construction so Initialize and getCheckedSettings work without a prior
    ''' assignment. The setter swaps the reference itself, so assigning Nothing would make Add and
    ''' For Each in those methods throw.
    ''' </summary>
    Private lstHttpContentOption As _
        New List(Of Application)
    ''' <summary>This property represents the "SDMClasses.AppSec.HttpContentOption" 
    ''' element in the SDM file.</summary>
    ''' <remarks></remarks>
    Public Property HttpContentOption() As List(Of Application)
        Get
            Return Me.lstHttpContentOption
        End Get
        Set(ByVal value As List(Of Application))
            Me.lstHttpContentOption = value
        End Set
    End Property

    ''' <summary>
    ''' Like the list, both sub-settings exist from construction; Initialize writes their Action and
    ''' getCheckedSettings reads their IsChecked.
    ''' </summary>
    Private _VerifyContentType As New clsVerifyContentType

    ''' <summary>This property represent the SDMClasses.AppSec.VerifyContentType sub-element.</summary>
    ''' <remarks></remarks>
    Public Property VerifyContentType() As clsVerifyContentType
        Get
            Return Me._VerifyContentType
        End Get
        Set(ByVal value As clsVerifyContentType)
            Me._VerifyContentType = value
        End Set
    End Property
    Private _SetContentLength As New clsSetContentLength
    ''' <summary>This property represent the SDMClasses.AppSec.SetContentLength sub-element.</summary>
    ''' <remarks></remarks>
    Public Property SetContentLength() As clsSetContentLength
        Get
            Return Me._SetContentLength
        End Get
        Set(ByVal value As clsSetContentLength)
            Me._SetContentLength = value
        End Set
    End Property
#End Region '"SDMClasses.AppSec.HttpContentOption Fields/Properties - - - - - - - - - - - - - End"

    ''' <summary>
    ''' Builds a new list: one entry if either sub-setting is checked, then one entry for each
    ''' checked encoding. For example, with VerifyContentType checked and gzip and deflate checked,
    ''' the result holds three entries. All three are named Application Security and are unchecked.
    ''' With nothing checked, the result is empty.
    ''' </summary>
    Public Function getCheckedSettings() As List(Of Application)
        Dim lstchecked As New List(Of Application)

        ' Or evaluates both flags; either one alone is enough, and when both are checked only a
        ' single entry is added for the pair.
        If Me.VerifyContentType.IsChecked = True Or Me.SetContentLength.IsChecked = True Then
            Dim ServSec As New Application
            With ServSec
                .IsChecked = False
                .Name = "Application Security"
                .Alert = "default"
                .Audit = "default"
                .Timeout = 0
                .Action = ""
                .Options = ""
                .Description = "View/Edit Application Security"
            End With
            lstchecked.Add(ServSec)
        End If

        ' Each checked entry yields a new object with fixed values rather than the entry itself.
        ' Its own name, such as gzip, and its action are not carried into the result, and changes
        ' to the result never reach the stored list.
        For Each AppItem As Application In Me.HttpContentOption
            If AppItem.IsChecked = True Then
                'clean up the properties of the application object first.
                Dim iApp As New Application
                With iApp
                    .IsChecked = False
                    .Name = "Application Security"
                    .Alert = "default"
                    .Audit = "default"
                    .Timeout = 0
                    .Action = ""
                    .Options = ""
                    .Description = "View/Edit Application Security"
                End With

                lstchecked.Add(iApp)
            End If
        Next
        Return lstchecked
    End Function
    ''' <summary>
    ''' Appends rather than resets, because the list is not cleared. A second call leaves ten
    ''' entries, and any entries already present, for example from the setter, stay ahead of the
    ''' five defaults.
    ''' </summary>
    Public Sub Initialize()

        Me.VerifyContentType.Action = "permit"
        Me.SetContentLength.Action = "permit"

        Dim ctemp As New Application
        With ctemp
            .IsChecked = False
            .Name = "chunked"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With
        Me.lstHttpContentOption.Add(ctemp)

        ' ctemp points at a new instance before each block. Refilling the previous one would
        ' overwrite the entry already added, since the list holds that reference.
        ctemp = New Application
        With ctemp
            .IsChecked = False
            .Name = "compress"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With
        Me.lstHttpContentOption.Add(ctemp)

        ctemp = New Application
        With ctemp
            .IsChecked = False
            .Name = "deflate"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With
        Me.lstHttpContentOption.Add(ctemp)

        ctemp = New Application
        With ctemp
            .IsChecked = False
            .Name = "gzip"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With
        Me.lstHttpContentOption.Add(ctemp)

        ctemp = New Application
        With ctemp
            .IsChecked = False
            .Name = "identity"
            .Alert = "default"
            .Audit = "default"
            .Timeout = 0
            .Options = ""
            .Description = ""
            .Action = "permit"
        End With
        Me.lstHttpContentOption.Add(ctemp)

    End Sub
End Class
End Namespace
