''' <summary>
''' The part of DhcpPool that creates its address fields and copies or clones a pool.
''' </summary>
Partial Public Class DhcpPool

    Private Sub Initialize()
        mPoolNetwork = New IPAddress
        mStartingIP = New IPAddress
        mEndingIP = New IPAddress
    End Sub

    ''' <summary>
    ''' Every field is copied; the address fields get clones of the source's, so the two pools
    ''' share none of them.
    ''' </summary>
    Public Sub Copy(ByVal sO As DhcpPool) Implements ICopy(Of DhcpPool).Copy
        If sO Is Nothing Then Throw New ArgumentException("Cannot copy a null value.")

        mName = sO.mName
        mPoolNetwork = CType(sO.mPoolNetwork.Clone(), IPAddress)
        mStartingIP = CType(sO.mStartingIP.Clone(), IPAddress)
        mEndingIP = CType(sO.mEndingIP.Clone(), IPAddress)
        mDnsServer1 = sO.mDnsServer1
        mDnsServer2 = sO.mDnsServer2
        mDomainName = sO.mDomainName
        mWinsServer1 = sO.mWinsServer1
        mWinsServer2 = sO.mWinsServer2
        mDefaultRouter = sO.mDefaultRouter
        mImportEnabled = sO.mImportEnabled
        mLeaseData = sO.mLeaseData
        mLeaseDefined = sO.mLeaseDefined
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim pool As New DhcpPool
        pool.Copy(Me)
        Return pool
    End Function

End Class
