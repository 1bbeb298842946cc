''' <summary>Jobs 16, 17 and 18: closing a window by its title, the connector and the clock.</summary>
Public Class Utilidades

    <Fact>
    Public Sub CloseAppCierraLaVentanaDeEseTitulo()
        Nuevo()
        Mientras(Of vCarreteras)(Sub() cInicio.Main({"EJES"}),
            Sub(f)
                Espera(300)
                Dim Cierrate As New cCierrate()
                Cierrate.CloseApp("ninguna ventana se llama asi")
                Assert.True(f.Visible)
                Cierrate.CloseApp(f.Text)
            End Sub)
        Assert.True(File.Exists("\My Documents\calvoro-data\Carreteras.txt"))
    End Sub

    <Fact>
    Public Sub ConectorRecogeElFalloDeApertura()
        Nuevo()
        Dim Conector As New cConectorPDB()
        File.WriteAllText(BD, "no es una base de datos, sino un fichero de texto cualquiera")
        Conector = New cConectorPDB()
    End Sub

    <Fact>
    Public Sub MiHoraMuestraLosSegundos()
        Nuevo()
        Using Contesta(DialogResult.OK)
            Call New vFichas().MiHora(Now.AddSeconds(-90))
        End Using
        Assert.Equal({"90"}, Mensajes)
    End Sub
End Class
