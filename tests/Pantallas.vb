''' <summary>Jobs 2 to 7, 10, 11 and 15: the screens, driven as a user's taps drive them.</summary>
Public Class Pantallas

    ''' <summary>
    ''' The open forms are copied to a list first because each close takes its form out of
    ''' Application.OpenForms. The pause lets the closes be handled before the next test.
    ''' </summary>
    Private Shared Sub CierraTodas()
        For Each Forma As Form In Application.OpenForms.Cast(Of Form).ToList()
            Forma.Close()
        Next
        Espera(100)
    End Sub

    ''' <summary>
    ''' The 400 ms wait lets the message loop act on each node selection before the open forms are
    ''' checked for that node's screen.
    ''' </summary>
    <Fact>
    Public Sub MenuAbreCadaPantalla()
        Nuevo()
        Dim Menu As New vMenu()
        Menu.Show()
        Dim Pantallas() As Type = {GetType(vCarreteras), GetType(vInicio), GetType(vFichasInv), GetType(vExporta)}
        Dim Nodos() As TreeNode = {Menu.Arbol.Nodes(0).Nodes(0), Menu.Arbol.Nodes(0).Nodes(1), Menu.Arbol.Nodes(1).Nodes(0), Menu.Arbol.Nodes(1).Nodes(1)}
        For i As Integer = 0 To 3
            Menu.Arbol.SelectedNode = Nodos(i)
            Espera(400)
            Dim Pantalla As Type = Pantallas(i)
            Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) f.GetType() Is Pantalla)
        Next
        CierraTodas()
    End Sub

    ''' <summary>
    ''' Going by the assertions, button 5 starts a new record, 6 saves, 7 deletes, 0 goes to the
    ''' first record, 1 to the previous one and 3 to the last.
    ''' </summary>
    <Fact>
    Public Sub EjesAltaEdicionNavegacionYBaja()
        Nuevo()
        ' With no axes, a save answered No keeps the screen in new mode.
        Mientras(Of vCarreteras)(Sub() cInicio.Main({"EJES"}),
            Sub(f)
                Using Contesta(DialogResult.No)
                    Pulsa(f.ToolBar1, 6)
                End Using
                ' Nothing from this first session may remain, since the final query lists only
                ' keys 10 and 11.
                Using Contesta(DialogResult.Yes)
                    Pulsa(f.ToolBar1, 7)
                End Using
                f.Close()
            End Sub)
        ' Tipo 0 is expected to show as Autopista.
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre, PKInicial, MetrosInicial, PKFinal, MetrosFinal, Tipo) VALUES (9, 'A-6', 0, 0, 10, 0, 0)")
        Mientras(Of vCarreteras)(Sub() cInicio.Main({"EJES"}),
            Sub(f)
                Assert.Equal("A-6", f.tNombre.Text)
                Assert.Equal("Autopista", f.cTipo.Text)
                Using Contesta(DialogResult.Yes)
                    ' Two new axes are saved, the second with an empty type. The database later
                    ' holds 1 for Autovia and 255 for the empty type.
                    For Each Tipo As String In {"Autovia", ""}
                        Pulsa(f.ToolBar1, 5)
                        f.tNombre.Text = "N-" & Tipo
                        f.tPKIni.Value = 12
                        f.tDistIni.Value = 35
                        f.tPKFin.Value = 13
                        f.tDistFin.Value = 20
                        f.cTipo.Text = Tipo
                        Pulsa(f.ToolBar1, 6)
                    Next
                    Pulsa(f.ToolBar1, 3)
                    ' Three records exist after the two saves: the inserted A-6 and the two new
                    ' ones. The caption's leading space is part of the expected text.
                    Assert.Equal(" Registro (3 de 3)", f.Text)
                    Assert.Equal("", f.cTipo.Text)
                    ' Stepping back from the third record lands on the second one saved,
                    ' N-Autovia, with its distance of 35.
                    Pulsa(f.ToolBar1, 1)
                    Assert.Equal("N-Autovia", f.tNombre.Text)
                    Assert.Equal("Autovia", f.cTipo.Text)
                    Assert.Equal(35D, f.tDistIni.Value)
                    f.tNombre.Text = "N-II"
                    Pulsa(f.ToolBar1, 6)
                    ' Moving to the first record, key 9 (A-6), before pressing 7 is what deletes
                    ' it.
                    Pulsa(f.ToolBar1, 0)
                    Pulsa(f.ToolBar1, 7)
                End Using
                f.Close()
            End Sub)
        ' As a worked case: key 9 was deleted, the new keys followed it as 10 and 11, and 10 was
        ' renamed N-II. Carreteras.txt then lists each remaining axis as its key, a tab and its
        ' name.
        Assert.Equal({New Object() {10, "N-II", 12, 35, 13, 20, 1}, New Object() {11, "N-", 12, 35, 13, 20, 255}},
                     Consulta("SELECT MGuid, Nombre, PKInicial, MetrosInicial, PKFinal, MetrosFinal, Tipo FROM Ejes ORDER BY MGuid"))
        Assert.Equal({"10" & vbTab & "N-II", "11" & vbTab & "N-"}, Lee("\My Documents\calvoro-data\Carreteras.txt"))
    End Sub

    <Fact>
    Public Sub FichasAltaDeCadaClaseDeControlYBaja()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (3, 'A-6')")
        Mientras(Of vInicio)(Sub() cInicio.Main({"FICH"}),
            Sub(f)
                ' The list's second column shows each type's name.
                Assert.Equal({"Drenaje", "Senales"}, f.Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                f.Lista.Items(1).Selected = True
                Lanza(f.Lista, "ItemActivate", EventArgs.Empty)
                ' Activating the item opens exactly one vFichas, found through OpenForms.
                Dim Ficha As vFichas = Application.OpenForms.OfType(Of vFichas)().Single()
                Ficha.CEjes.SelectedIndex = 0
                ' On an axis with no records, a save answered No keeps the form in new mode.
                Using Contesta(DialogResult.No)
                    Pulsa(Ficha.ToolBar1, 6)
                End Using
                Using Contesta(DialogResult.Yes)
                    Pulsa(Ficha.ToolBar1, 7)
                    ' Four records are saved, but the final delete on the last record removes the
                    ' fourth, which is why only three rows remain.
                    For Each Si As String In {"Si", "No", "", "Si"}
                        Pulsa(Ficha.ToolBar1, 5)
                        ' The four numbers are stored as the single PK text 12+35-13+20.
                        Ficha.tPKIni.Value = 12
                        Ficha.tDistIni.Value = 35
                        Ficha.tPKFin.Value = 13
                        Ficha.tDistFin.Value = 20
                        ' In Boole1, Si is stored as 1, No as 2 and an empty text as 0.
                        Ficha.MisBoolenos(0).Text = Si
                        ' Obligacion is stored as 3, its MiID in Combos, and the empty second
                        ' combo as 255.
                        Ficha.MisCombos(0).Text = "Obligacion"
                        Ficha.MisCombos(1).Text = ""
                        Ficha.MisNumeros(0).Value = 3
                        Ficha.MisCadenas(0).Text = "R-" & Si
                        ' The literal is month/day, so it means 6 May.
                        Ficha.MisFechas(0).Value = #5/6/2026#
                        Pulsa(Ficha.ToolBar1, 6)
                    Next
                    Pulsa(Ficha.ToolBar1, 3)
                    Assert.Equal(" Reg: (4 de 4)", Ficha.Text)
                    Pulsa(Ficha.ToolBar1, 7)
                End Using
                Ficha.Close()
                f.Close()
            End Sub)
        Assert.Equal({New Object() {1, 3, 1, "12+35-13+20", 1, 3, 255, 3.0, "R-Si", #5/6/2026#}, New Object() {2, 3, 1, "12+35-13+20", 2, 3, 255, 3.0, "R-No", #5/6/2026#},
                      New Object() {3, 3, 1, "12+35-13+20", 0, 3, 255, 3.0, "R-", #5/6/2026#}},
                     Consulta("SELECT MGuid, IdEje, CodigoFicha, PK, Boole1, Combo1, Combo2, Numer1, Texto1, Fecha1 FROM Catalogo ORDER BY MGuid"))
    End Sub

    ''' <summary>
    ''' Reading row 2 reverses the storage: Boole1 2 shows No, Combo1 3 shows Obligacion, 255 shows
    ''' an empty combo, and the PK text splits back into 12, 35, 13 and 20. After the edit, the
    ''' screen moves to the first record, key 1, and deletes it, which leaves only the edited key 2.
    ''' </summary>
    <Fact>
    Public Sub VerAbreLaFichaConSusValoresYLaEditaOBorra()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (3, 'A-6')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK, Boole1, Combo1, Combo2, Numer1, Texto1, Fecha1) VALUES (1, 3, 1, '1+0-1+0', 0, 1, 1, 0, 'x', '2026-01-01')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK, Boole1, Combo1, Combo2, Numer1, Texto1, Fecha1) VALUES (2, 3, 1, '12+35-13+20', 2, 3, 255, 4.5, 'R-7', '2026-05-06')")
        Mientras(Of vFichas)(Sub() cInicio.Main({"VER/2"}),
            Sub(f)
                Assert.Equal({"A-6", "A-6", "3"}, {f.CEjes.Text, f.NomEje, CStr(f.NumEje)})
                Assert.Equal({"2", "12", "35", "13", "20"}, {f.tGuid.Text, f.tPKIni.Text, f.tDistIni.Text, f.tPKFin.Text, f.tDistFin.Text})
                Assert.Equal({"No", "Obligacion", "", "R-7"}, {f.MisBoolenos(0).Text, f.MisCombos(0).Text, f.MisCombos(1).Text, f.MisCadenas(0).Text})
                Assert.Equal(4.5D, f.MisNumeros(0).Value)
                Assert.Equal(#5/6/2026#, f.MisFechas(0).Value)
                Using Contesta(DialogResult.Yes)
                    f.MisCadenas(0).Text = "R-8"
                    Pulsa(f.ToolBar1, 6)
                    Pulsa(f.ToolBar1, 0)
                    Pulsa(f.ToolBar1, 7)
                End Using
                f.Close()
            End Sub)
        Assert.Equal({New Object() {2, "R-8", #5/6/2026#}}, Consulta("SELECT MGuid, Texto1, Fecha1 FROM Catalogo"))
    End Sub

    ''' <summary>
    ''' Key 4 has Tipo 2, shown as Via Rapida. Key 99 matches no row, so the fields keep their reset
    ''' values. VEE/0 must open no screen at all.
    ''' </summary>
    <Fact>
    Public Sub VeeMuestraElEjeOVacioSiNoExiste()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre, PKInicial, MetrosInicial, PKFinal, MetrosFinal, Tipo) VALUES (1, 'A-1', 0, 0, 9, 0, 0)")
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre, PKInicial, MetrosInicial, PKFinal, MetrosFinal, Tipo) VALUES (4, 'N-4', 1, 20, 30, 40, 2)")
        For Each Id As Integer In {4, 99}
            Dim Visto() As String = Nothing
            Mientras(Of vCarreterasFijo)(Sub() cInicio.Main({"VEE/" & Id}),
                Sub(f)
                    Visto = {f.tNombre.Text, f.tPKIni.Text, f.tDistIni.Text, f.tPKFin.Text, f.tDistFin.Text, f.cTipo.Text, CStr(f.ToolBar1.Visible)}
                    f.Close()
                End Sub)
            ' The fixed screen offers no toolbar: its actions work on vCarreteras's own row, not on this axis.
            Assert.Equal(If(Id = 4, {"N-4", "1", "20", "30", "40", "Via Rapida", "False"}, {"", "0", "0", "0", "0", "", "False"}), Visto)
        Next
        cInicio.Main({"VEE/0"})
        Assert.Empty(Application.OpenForms)
    End Sub

    <Fact>
    Public Sub AsignacionDeFichasGuardaIconoYFichas()
        Nuevo()
        ' More than a hundred and one types, all inactive, listed after the three shipped ones.
        For Id As Integer = 4 To 110
            Ejecuta("INSERT INTO RubricasCon (MGuid, Valor, Icono) VALUES (" & Id & ", 'Z" & Id & "', 1)")
        Next
        Mientras(Of vFichasInv)(Sub() cInicio.Main({"ASOI"}),
            Sub(f)
                Assert.Equal({False, True, True, False}, f.Lista.Items.Cast(Of ListViewItem).Take(4).Select(Function(i) i.Checked))
                f.Lista.Items(0).Checked = True
                f.Lista.Items(1).Checked = False
                Pulsa(f.ToolBar1, 0)
                ' A change saved and then undone is saved again.
                f.Lista.Items(0).Checked = False
                Pulsa(f.ToolBar1, 0)
                f.Close()
            End Sub)
        Assert.Equal({New Object() {1, 0}, New Object() {2, 1}, New Object() {3, 1}}, Consulta("SELECT MGuid, Icono FROM RubricasCon WHERE MGuid < 4 ORDER BY MGuid"))
        Assert.Equal({"1" & vbTab & "Senales"}, Lee("\My Documents\compe-data\Fichas.txt"))
    End Sub

    ''' <summary>
    ''' The file name carries the day as six digits of day, month and two-digit year. Only one
    ''' Fichero generado message is expected, so the second press shows none. Combo2 value 8 must
    ''' read as Acero, and Skip(5) passes over the Revision field.
    ''' </summary>
    <Fact>
    Public Sub ExportaEscribeElFicheroDelDia()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (3, 'A-6')")
        ' The type's one combo is its Combo2, not Combo1.
        Ejecuta("UPDATE InfControles SET CampoBd = 'Combo2' WHERE Rubrica = 2 AND CampoBd = 'Combo1'")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK, Boole1, Combo1, Combo2, Numer1, Numer2, Texto1, Fecha1) VALUES (1, 3, 2, '1+0-1+0', 1, 7, 8, 0.5, 12, 'limpio', '2026-01-01')")
        Dim Exporta As New vExporta()
        Exporta.Show()
        Exporta.Lista.Items(0).Selected = True
        Using Contesta(DialogResult.OK)
            Exporta.bExporta.PerformClick()
            ' A second press with nothing selected leaves the day's file as it is.
            Exporta.Lista.Items(0).Selected = False
            Exporta.bExporta.PerformClick()
        End Using
        Exporta.Close()
        Assert.Equal({"Fichero generado"}, Mensajes)
        Dim Lineas() As String = Lee("\My Documents\envio" & Format(Now, "ddMMyy") & ".txt")
        Assert.Equal("Carretera|Pk|Limpia|Material|Revision|Diametro|Longitud|Observaciones", Lineas(0).Replace(vbTab, "|"))
        Assert.Equal({"A-6", "1+0-1+0", "1", "Acero"}, Lineas(1).Split(vbTab).Take(4))
        Assert.Equal({"0.5", "12", "limpio"}, Lineas(1).Split(vbTab).Skip(5))
    End Sub

    ''' <summary>
    ''' Setting FichaActiva to a key opens vFichas on that Catalogo row: key 2, its axis A-6, and
    ''' the first part of PK 2+0-2+0 in tPKIni.
    ''' </summary>
    <Fact>
    Public Sub FichaActivaConUnaClaveAbreEseRegistro()
        Nuevo()
        Ejecuta("INSERT INTO Ejes (MGuid, Nombre) VALUES (3, 'A-6')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK) VALUES (1, 3, 2, '1+0-1+0')")
        Ejecuta("INSERT INTO Catalogo (MGuid, IdEje, CodigoFicha, PK) VALUES (2, 3, 2, '2+0-2+0')")
        Dim Menu As New vMenu()
        Menu.Show()
        Menu.FichaActiva = "2"
        Espera(500)
        Dim Ficha As vFichas = Application.OpenForms.OfType(Of vFichas)().Single()
        Assert.Equal({"2", "A-6", "2"}, {Ficha.tGuid.Text, Ficha.CEjes.Text, Ficha.tPKIni.Text})
        CierraTodas()
    End Sub
End Class
