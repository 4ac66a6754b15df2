Imports Xunit

' Runs first, on the fresh SQL Server stand-in that kardex.sh test starts: the other tests use the
' database it installs.
Public Class VbDeployInstallerTest
    <Fact>
    Public Sub InstallCreatesKardexOnlyOnce()
        Dim installer As New BDKardex.VbDeployInstaller()
        installer.Install(New Hashtable())
        Assert.Equal("Maria Lopez", New BL.EmpleadoBL().BuscarEmpleadoPorCodigo(1).NombreCompleto)

        Assert.ThrowsAny(Of Exception)(Sub() installer.Install(New Hashtable()))
    End Sub
End Class
