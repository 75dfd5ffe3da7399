' A stand-in for the Nevron chart library's licence types, written from the program's calls.
' It keeps the key it is given; nothing validates or accepts one, so the charts run unlicensed.
Namespace Nevron

    Public Class NLicense
        Public ReadOnly Property Key As String

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub
    End Class

    Public Class NLicenseManager
        Public Shared ReadOnly Property Instance As New NLicenseManager()

        Public Property License As NLicense
        Public Property LockLicense As Boolean

        Public Sub SetLicense(ByVal license As NLicense)
            Me.License = license
        End Sub
    End Class

End Namespace
