''' <summary>
''' Builds a license from a key string, registers it with the shared license manager, then sets its
''' LockLicense flag.
''' </summary>
Module NevronLicense
    Public Sub ActivateNevron()
        Dim nl As Nevron.NLicense = New Nevron.NLicense("YOUR-NEVRON-LICENSE-KEY")
        Nevron.NLicenseManager.Instance.SetLicense(nl)
        Nevron.NLicenseManager.Instance.LockLicense = True
    End Sub
End Module
