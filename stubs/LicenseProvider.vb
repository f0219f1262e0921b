' Stand-in for the licence provider named on License (PaIsSXT9UhdpJHo7TW.KlIAhEVacpF1PwcCh5), run by
' LicenseManager.Validate in License's static constructor. It is a licence check that stays in
' force: it holds no key, makes none and grants no licence, so Validate refuses the class here.
Namespace PaIsSXT9UhdpJHo7TW
    Public Class KlIAhEVacpF1PwcCh5
        Inherits System.ComponentModel.LicenseProvider

        Public Overrides Function GetLicense(ByVal context As System.ComponentModel.LicenseContext, ByVal type As System.Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License
            Return Nothing
        End Function
    End Class
End Namespace
