''' <summary>Jobs 1, 8, 9, 12, 13 and 14: the start and the commands of the command line.</summary>
Public Class Arranque

    ''' <summary>
    ''' The shipped text files are expected to load as one table row per line. The Combos row for
    ''' Obligacion keeps its MiID 3, and the first InfControles row must read back as the Boolean
    ''' True.
    ''' </summary>
    <Fact>
    Public Sub PrimerArranqueCargaLosFicherosDeDatos()
        Nuevo()
        Assert.True(File.Exists(BD))
        Assert.Equal(Lee("\Program Files\PocketInvGis\rubricascon.txt").Length, Consulta("SELECT * FROM RubricasCon").Count)
        Assert.Equal(Lee("\Program Files\PocketInvGis\infcontroles.txt").Length, Consulta("SELECT * FROM InfControles").Count)
        Assert.Equal(Lee("\Program Files\PocketInvGis\combos.txt").Length, Consulta("SELECT * FROM Combos").Count)
        Assert.Equal({"Obligacion", 3, "Obligacion"}, Consulta("SELECT Valor, MiID, ToolTipText FROM Combos WHERE Valor = 'Obligacion'")(0))
        Assert.Equal(True, Consulta("SELECT Visible FROM InfControles")(0)(0))
    End Sub

    ''' <summary>
    ''' Keys 41 and 7 are inserted out of order, so the expected key 42 (41 + 1) shows the new key
    ''' follows the largest MGuid, not the row count or the last insert. In NUEV/2/5 the 2 lands in
    ''' CodigoFicha and the 5 in IdEje.
    ''' </summary>
    <Fact>
    Public Sub NuevDaLaClaveSiguienteYElimLaBorra()
        Nuevo()
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha) VALUES (41, 1, 1)")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha) VALUES (7, 1, 1)")
        cInicio.Main({"NUEV/2/5"})
        Assert.Equal({42, 5, 2}, Consulta("SELECT MGuid, IdEje, CodigoFicha FROM Catalogo WHERE MGuid = 42")(0))
        Assert.Equal({"42"}, Lee("\My Documents\compe-data\INT.txt"))
        Assert.Equal({"42"}, Lee("\My Documents\compe-data\Final.txt"))
        ' Final.txt is deleted here so that finding it afterwards proves ELIM writes it again.
        File.Delete("\My Documents\compe-data\Final.txt")
        cInicio.Main({"ELIM/42"})
        Assert.Empty(Consulta("SELECT * FROM Catalogo WHERE MGuid = 42"))
        Assert.Equal(2, Consulta("SELECT * FROM Catalogo").Count)
        Assert.True(File.Exists("\My Documents\compe-data\Final.txt"))
    End Sub

    ''' <summary>
    ''' Of the three records, only MGuid 1 matches both type 1 and axis 3 of ENVI/1/3, so Envio.txt
    ''' must hold just the header and one line.
    ''' </summary>
    <Fact>
    Public Sub EnviEscribeLosRegistrosDelTipoYDelEje()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (3, 'A-6')")
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (4, 'N-1')")
        ' The type's second combo, Estado, is its Combo3, not Combo2.
        Ejecuta("UPDATE InfControles SET CampoBd = 'Combo3' WHERE Rubrica = 1 AND CampoBd = 'Combo2'")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK, Boole1, Combo1, Combo2, Numer1, Texto1, Fecha1) VALUES (1, 3, 1, '2+10-2+20', 1, 2, 4, 2.5, 'R-101', '2026-03-04')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK) VALUES (2, 4, 1, '5+0-5+0')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK) VALUES (3, 3, 2, '7+0-7+0')")
        cInicio.Main({"ENVI/1/3"})
        Dim Lineas() As String = Lee("\My Documents\compe-data\Envio.txt")
        Assert.Equal(2, Lineas.Length)
        Assert.Equal("Carretera|Pk|Reflectante|Tipo|Estado|Instalacion|Altura|Codigo", Lineas(0).Replace(vbTab, "|"))
        Dim Campos() As String = Lineas(1).Split(vbTab)
        ' Combo1 value 2 must read as Prohibicion. The Estado field stays empty because the type
        ' now reads Combo3, which the row leaves unset. Skip(7) passes over these five fields and
        ' two more to reach the Codigo field.
        Assert.Equal({"A-6", "2+10-2+20", "1", "Prohibicion", ""}, Campos.Take(5))
        Assert.Equal({"R-101"}, Campos.Skip(7))
        Assert.True(File.Exists("\My Documents\compe-data\Final.txt"))
    End Sub

    ''' <summary>
    ''' The timer answers OK and records the text. Espera keeps the message loop running so the box
    ''' is shown and answered before the Using block stops the timer.
    ''' </summary>
    <Fact>
    Public Sub ArgumentoDesconocidoLoDice()
        Nuevo()
        Using Contesta(DialogResult.OK)
            cInicio.Main({"XXXX"})
            Espera(300)
        End Using
        Assert.Equal({"Parametro Desconocido"}, Mensajes)
    End Sub

    ''' <summary>
    ''' With a text file in the database's place, the command must show one message and stop before
    ''' the compe-data folder is ever made.
    ''' </summary>
    <Fact>
    Public Sub BaseDeDatosInservibleLoDiceYSale()
        Nuevo()
        File.WriteAllText(BD, "no es una base de datos, sino un fichero de texto cualquiera")
        Using Contesta(DialogResult.OK)
            cInicio.Main({"NUEV/1/1"})
            Espera(300)
        End Using
        Assert.Equal({"La BD esta utilizada por otra aplicacion. Cierrela y vuelva a Intentarlo"}, Mensajes)
        Assert.False(Directory.Exists("\My Documents\compe-data"))
    End Sub
End Class
