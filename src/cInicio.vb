' Starts the program. It first calls cBD.CreaBaseDatos, then checks that the device database can
' be opened, and quits with a message if it cannot. With no arguments it runs the vMenu form.
' Otherwise the first four characters of args(0) pick a command, and the rest of that argument
' holds slash-separated numbers. Some commands run a single form as the application's main form,
' while NUEV, ELIM and ENVI change or read the Catalogo table, write text files under \My
' Documents\compe-data and then let Main end.
Imports System.IO
Imports System.Data.SqlServerCe
Imports System.Text

Public Class cInicio
    Const WM_SYSCOMMAND As Integer = 274
    Const SC_CLOSE As Integer = 61536

    Public Declare Function FindWindow Lib "coredll.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    Public Declare Function SetForegroundWindow Lib "coredll.dll" (ByVal hWnd As IntPtr) As Boolean

    Public Declare Function SendMessage Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Shared Sub Main(ByVal args As String())

        Dim dInicio As DateTime = Now
        Dim sCadSql As String
        Dim bd As New cBD
        Dim Comm As SqlCeCommand
        Dim Conec As SqlCeConnection

        Dim sr As StreamWriter
        Dim sArchivo As String
        Dim lMGUid As Long

        Cursor.Current = Cursors.WaitCursor
        bd.CreaBaseDatos()

        ' Abrir becomes True only when the database file exists and opening it throws, which the
        ' message reads as the file being held by another application; a missing file is not
        ' tested here.
        Dim Abrir As Boolean = False
        Try
            Cursor.Current = Cursors.WaitCursor
            If File.Exists("\My Documents\InventarioP.sdf") Then
                Dim conn As New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
                conn.Open()
                conn.Close()
            End If
        Catch ex As Exception
            Abrir = True
            MessageBox.Show("La BD esta utilizada por otra aplicacion. Cierrela y vuelva a Intentarlo", "GeoInventarioPDA")
        End Try

        If Abrir = True Then
            ' Main ends here, as nothing else runs in this branch.
            Application.Exit()
        Else
            If args.Length = 0 Then
                Dim f2 As New vMenu()
                Application.Run(f2)
            Else
                ' The command tag is four characters long, so the three-letter commands VER and
                ' VEE are matched together with their slash. An argument shorter than four
                ' characters, or with an unknown tag, reaches Case Else.
                Select Case Mid(args(0), 1, 4)
                    Case "NUEV"
                        Cursor.Current = Cursors.WaitCursor

                        Conec = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
                        Conec.Open()
                        sCadSql = "select mguid from catalogo order by mguid desc"
                        Comm = New SqlCeCommand(sCadSql, Conec)
                        Dim dr As SqlCeDataReader = Comm.ExecuteReader()

                        ' Rows come largest mguid first and the loop reads only one, so lMGUid
                        ' takes the current maximum, and an empty table leaves it 0. For example,
                        ' a highest mguid of 41 gives the new row 42, and an empty table gives 1.
                        lMGUid = 0
                        While dr.Read
                            lMGUid = dr("mguid")
                            Exit While
                        End While
                        lMGUid = lMGUid + 1
                        dr.Close()
                        dr = Nothing
                        Dim DatosUsuario() As String
                        ' The argument is split on slashes, so "NUEV/7/3" gives {"NUEV","7","3"}:
                        ' field 1 becomes CodigoFicha (7) and field 2 IdEje (3). CLng throws on
                        ' non-numeric text, and a missing field throws on the index, before
                        ' anything is inserted.
                        DatosUsuario = Split(args(0), "/")

                        sCadSql = "INSERT INTO Catalogo " _
                            & "(mGUID, IdEje, CodigoFicha) " _
                            & "VALUES (" _
                            & lMGUid & " ," _
                            & CLng(DatosUsuario(2)) & " ," _
                            & CLng(DatosUsuario(1)) & ")"

                        Comm = New SqlCeCommand(sCadSql, Conec)
                        Comm.CommandType = CommandType.Text
                        Comm.ExecuteNonQuery()
                        Conec.Close()

                        ' The new mguid is written to both INT.txt and Final.txt, each overwritten
                        ' (append is False) as UTF-16 text.
                        If Not Directory.Exists("\My Documents\compe-data") Then
                            Directory.CreateDirectory("\My Documents\compe-data")
                        End If
                        sArchivo = "\My Documents\compe-data\INT.txt"
                        sr = New StreamWriter(sArchivo, False, System.Text.Encoding.Unicode)
                        sr.WriteLine(lMGUid)
                        sr.Close()
                        sArchivo = "\My Documents\compe-data\Final.txt"
                        sr = New StreamWriter(sArchivo, False, System.Text.Encoding.Unicode)
                        sr.WriteLine(lMGUid)
                        sr.Close()

                        Cursor.Current = Cursors.Default

                    Case "ELIM"
                        Dim DatosUsuario() As String
                        DatosUsuario = Split(args(0), "/")
                        Cursor.Current = Cursors.WaitCursor

                        Conec = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
                        Conec.Open()
                        ' Field 1 is the mguid of the Catalogo row to delete; a value that matches
                        ' no row deletes nothing and raises no error.
                        sCadSql = "DELETE FROM Catalogo WHERE (Mguid = " & CLng(DatosUsuario(1)) & ")"
                        Comm = New SqlCeCommand(sCadSql, Conec)
                        Comm.CommandType = CommandType.Text
                        Comm.ExecuteNonQuery()
                        Conec.Close()

                        If Not Directory.Exists("\My Documents\compe-data") Then
                            Directory.CreateDirectory("\My Documents\compe-data")
                        End If
                        ' lMGUid is not set in this branch, so Final.txt receives 0.
                        sArchivo = "\My Documents\compe-data\Final.txt"
                        sr = New StreamWriter(sArchivo, False, System.Text.Encoding.Unicode)
                        sr.WriteLine(lMGUid)
                        sr.Close()
                        Cursor.Current = Cursors.Default

                    Case "VER/"
                        Dim DatosUsuario() As String
                        DatosUsuario = Split(args(0), "/")

                        Cursor.Current = Cursors.WaitCursor

                        Dim sNomf As String
                        Dim sNomE As String
                        Dim lNumInv As Long
                        Dim idEje As Long
                        Dim lNumeroFicha As Long
                        Dim lGuidFicha As Long = CLng(DatosUsuario(1))

                        Conec = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
                        Conec.Open()
                        ' Field 1 is the mguid of one Catalogo row; the inner joins drop that row
                        ' unless its CodigoFicha has a RubricasCon row and its IdEje has an Ejes
                        ' row.
                        sCadSql = "select Catalogo.MGUID, Catalogo.IdEje, Catalogo.CodigoFicha, RubricasCon.Denominacion, Ejes.Nombre " _
                            & " from Catalogo INNER JOIN RubricasCon ON Catalogo.CodigoFicha = RubricasCon.mGUID INNER JOIN Ejes ON Catalogo.IdEje = Ejes.mGuid " _
                            & "WHERE (Catalogo.mGuid = " & lGuidFicha & ")"
                        Comm = New SqlCeCommand(sCadSql, Conec)
                        Dim dr As SqlCeDataReader = Comm.ExecuteReader()

                        ' Each matching row overwrites the locals, so the last row wins; with no
                        ' match they keep Nothing and 0, and the form still opens with those
                        ' values.
                        While dr.Read
                            lNumeroFicha = dr("CodigoFicha")
                            sNomf = dr("Denominacion")
                            lNumInv = dr("MGuid")
                            idEje = dr("IdEje")
                            sNomE = dr("Nombre")
                        End While
                        dr.Close()
                        Conec.Close()
                        ' The form is filled in before Application.Run makes it the main form, so
                        ' Main stays here until that form closes.
                        Dim MenuInv As New vFichas
                        MenuInv.NomFicha = sNomf
                        MenuInv.CodigoFicha(lNumeroFicha)
                        MenuInv.NoCargues = True
                        MenuInv.SendToBack()
                        MenuInv.NomEje = sNomE
                        MenuInv.NumInventario(lNumInv)
                        MenuInv.Show()
                        MenuInv.Refresh()
                        MenuInv.PonEje()
                        MenuInv.BringToFront()
                        Application.Run(MenuInv)
                        Cursor.Current = Cursors.Default

                    Case "ASOI"
                        Dim MenuAsoEje As New vFichasInv()
                        Application.Run(MenuAsoEje)
                        Cursor.Current = Cursors.Default


                    Case "VEE/"
                        Dim DatosUsuario() As String
                        DatosUsuario = Split(args(0), "/")

                        Dim lId As Long = CLng(DatosUsuario(1))
                        ' A zero or negative id opens no form, so Main just returns.
                        If lId > 0 Then
                            Dim lDatosCarreteras As New vCarreterasFijo
                            lDatosCarreteras.ID = lId

                            lDatosCarreteras.MuestraDatos()
                            Application.Run(lDatosCarreteras)
                        End If

                        Cursor.Current = Cursors.Default

                    Case "EJES"
                        Dim lCarreteras As New vCarreteras()
                        Application.Run(lCarreteras)
                        Cursor.Current = Cursors.Default

                    Case "FICH"
                        Dim MenuInicial As New vInicio()
                        Application.Run(MenuInicial)
                        Cursor.Current = Cursors.Default

                    ' EXPO is recognised but does nothing, which keeps it from reaching the
                    ' unknown-parameter message.
                    Case "EXPO"
                        Exit Select
                    Case "ENVI"
                        Dim DatosUsuario() As String
                        Dim aCadena As String
                        Dim lCaso As Boolean
                        Dim Place As Integer

                        Cursor.Current = Cursors.WaitCursor

                        ' Field 1 is the rubrica code, used both to pick the InfControles rows and
                        ' as Catalogo.CodigoFicha; field 2 is the mguid of the Ejes row to export.
                        DatosUsuario = Split(args(0), "/")

                        If Not Directory.Exists("\My Documents\compe-data") Then
                            Directory.CreateDirectory("\My Documents\compe-data")
                        End If

                        sArchivo = "\My Documents\compe-data\Envio.txt"
                        ' Envio.txt is overwritten in UTF-16 and gets a tab-separated header line
                        ' followed by one line per exported Catalogo row.
                        Dim srE As New StreamWriter(sArchivo, False, System.Text.Encoding.Unicode)

                        ' ORDER BY CampoBd sorts as text and fixes the column order, so Combo10
                        ' comes before Combo2.
                        Dim sCadSql2 As String = "SELECT CampoBd, Textos FROM InfControles WHERE (Rubrica = " & CLng(DatosUsuario(1)) & " )  ORDER BY CampoBd"

                        Conec = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
                        Conec.Open()
                        Comm = New SqlCeCommand(sCadSql2, Conec)

                        Dim dr2 As SqlCeDataReader = Comm.ExecuteReader()

                        Dim sJoin As String = ""
                        Dim ColCmb As Long = 1

                        ' The header text and the SELECT list are built in the same loop, so
                        ' column n of each data line sits under heading n; both start with the
                        ' road name and Pk.
                        sCadSql2 = "SELECT Ejes.Nombre, Catalogo.PK"

                        aCadena = "Carretera"
                        aCadena += vbTab & "Pk"

                        While dr2.Read
                            Dim aTex As String
                            ' Rows are told apart by the first five characters of CampoBD. Label
                            ' rows add neither a heading nor a column, and any other kind adds its
                            ' CampoBD as a plain Catalogo column. For example, rows Combo1
                            ' "Estado", Label1 and Texto1 "Nota" give the headings Carretera, Pk,
                            ' Estado, Nota and the list SELECT Ejes.Nombre,
                            ' Catalogo.PK,Combos.Valor AS MiCombo1,Texto1.
                            aTex = Mid(dr2("CampoBD"), 1, 5)
                            Select Case aTex
                                Case "Combo"
                                    aCadena = aCadena & vbTab & dr2("Textos")
                                    ' Each combo needs its own alias of Combos, numbered by how
                                    ' many Combo rows came before, joined on its own Catalogo
                                    ' column. For example, the third one, Combo5, adds
                                    ' Combos_3.Valor AS MiCombo3, joined on Catalogo.Combo5.
                                    If ColCmb = 1 Then
                                        sCadSql2 += ",Combos.Valor AS MiCombo" & ColCmb
                                        ' The outer join keeps Catalogo rows whose combo column
                                        ' has no match in Combos, so a missing lookup value does
                                        ' not drop the row.
                                        sJoin += "  LEFT OUTER JOIN Combos ON Catalogo." & dr2("CampoBD") & " = Combos.miID"
                                    Else
                                        sCadSql2 += ",Combos_" & ColCmb & ".Valor AS MiCombo" & ColCmb
                                        sJoin += "  LEFT OUTER JOIN Combos Combos_" & ColCmb & " ON Catalogo." & dr2("CampoBD") & " = Combos_" & ColCmb & ".miID"
                                    End If
                                    ColCmb = ColCmb + 1

                                Case "Label"
                                Case Else
                                    aCadena = aCadena & vbTab & dr2("Textos")
                                    sCadSql2 = sCadSql2 & "," & dr2("CampoBD")
                            End Select

                        End While
                        dr2.Close()
                        srE.WriteLine(aCadena)
                        sCadSql2 += " FROM Catalogo INNER JOIN Ejes ON Catalogo.IdEje = Ejes.MGuid "

                        sCadSql2 += sJoin
                        ' Only rows of the rubrica in field 1 on the Ejes row in field 2 are
                        ' exported, ordered by road name and then PK.
                        sCadSql2 = sCadSql2 + " WHERE(Catalogo.CodigoFicha = " & CLng(DatosUsuario(1)) & " and Ejes.MGuid = " & CLng(DatosUsuario(2)) & ")"
                        sCadSql2 += " ORDER BY Ejes.Nombre, Catalogo.PK"

                        Comm = New SqlCeCommand(sCadSql2, Conec)
                        Dim DR3 As SqlCeDataReader = Comm.ExecuteReader()

                        While DR3.Read
                            ' lCaso marks the first field of each row so the line does not start
                            ' with a tab; a row of road name, PK 12 and one combo value gives
                            ' three fields joined by two tabs.
                            lCaso = True
                            For Place = 0 To DR3.FieldCount - 1
                                If lCaso = True Then
                                    aCadena = DR3(Place)
                                    lCaso = False
                                Else
                                    aCadena = aCadena & vbTab & DR3(Place)
                                End If
                            Next
                            srE.WriteLine(aCadena)
                        End While
                        srE.Close()
                        DR3.Close()
                        Conec.Close()

                        ' Final.txt is written only after Envio.txt is closed; as in ELIM, lMGUid
                        ' is never set here, so it holds 0.
                        sArchivo = "\My Documents\compe-data\Final.txt"
                        sr = New StreamWriter(sArchivo, False, System.Text.Encoding.Unicode)
                        sr.WriteLine(lMGUid)
                        sr.Close()

                        Cursor.Current = Cursors.Default
                    Case Else
                        ' An unknown tag only produces this message; no form runs and Main ends.
                        MessageBox.Show("Parametro Desconocido")

                End Select
            End If

        End If

    End Sub

    Private Sub AbreFichaInventario(ByVal Guid As Long)

    End Sub

    Public Enum FichasInicio
        FichaMenu = 0
        FichaEjes = 1
        FichaInventario = 2
        FichaMostrarFichas = 3
        FichaInventarioSel = 4
    End Enum


End Class
