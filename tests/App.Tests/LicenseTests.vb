''' <summary>
''' The licence class as the start creates it: its provider's check stays in force and grants no
''' licence, so the class cannot load.
''' </summary>
Public Class LicenseTests
    <Fact>
    Public Sub LicenceCheckRefusesTheClass()
        Dim ex As TypeInitializationException = Assert.Throws(Of TypeInitializationException)(Function() New License("", "solraDexkidlicencekey", "", "", License.edbtype.sqlite, "destmcbox"))
        Assert.IsType(Of ComponentModel.LicenseException)(ex.InnerException)
    End Sub
End Class
