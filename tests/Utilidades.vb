''' <summary>Jobs 16, 17 and 18: closing a window by its title, the connector and the clock.</summary>
Public Class Utilidades

    ''' <summary>
    ''' FichaActiva set to ASOI opens vFichasInv under the menu's title. An unknown title closes
    ''' nothing. The first CloseApp with the menu's title closes only the front form, which writes
    ''' Fichas.txt, and the second closes the menu too.
    ''' </summary>
    <Fact>
    Public Sub CloseAppCierraLaVentanaDeEseTitulo()
        Nuevo()
        Dim Menu As New vMenu()
        Menu.Show()
        Menu.FichaActiva = "ASOI"
        Espera(500)
        Dim Delante As vFichasInv = Application.OpenForms.OfType(Of vFichasInv)().Single()
        Assert.Equal(Menu.Text, Delante.Text)
        Dim Cierrate As New cCierrate()
        Cierrate.CloseApp("ninguna ventana se llama asi")
        Cierrate.CloseApp(Menu.Text)
        Espera(300)
        Dim Visto() As Boolean = {Menu.Visible, Delante.Visible, File.Exists("\My Documents\compe-data\Fichas.txt")}
        Cierrate.CloseApp(Menu.Text)
        Espera(300)
        Assert.Equal({True, False, True}, Visto)
        Assert.Empty(Application.OpenForms)
    End Sub

    ''' <summary>
    ''' The test passes as long as building the connector over a file that is not a database throws
    ''' nothing.
    ''' </summary>
    <Fact>
    Public Sub ConectorRecogeElFalloDeApertura()
        Nuevo()
        Dim Conector As New cConectorPDB()
        File.WriteAllText(BD, "no es una base de datos, sino un fichero de texto cualquiera")
        Conector = New cConectorPDB()
    End Sub

    ''' <summary>
    ''' A time 90 seconds back must be shown as 90.
    ''' </summary>
    <Fact>
    Public Sub MiHoraMuestraLosSegundos()
        Nuevo()
        Using Contesta(DialogResult.OK)
            Call New vFichas().MiHora(Now.AddSeconds(-90))
        End Using
        Assert.Equal({"90"}, Mensajes)
    End Sub
End Class
