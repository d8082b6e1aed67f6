''' <summary>
''' Checks that getVersion on a new CFDx returns "1.00".
''' </summary>
Public Class VersionTests

    <Fact>
    Public Sub GetVersionDaLaVersionDeLaLibreria()
        Assert.Equal("1.00", New CFDx().getVersion())
    End Sub

End Class
