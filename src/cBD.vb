Imports System.Data.SqlServerCe


''' <summary>
''' Builds the local SQL Server Compact database on first run and loads its lookup tables from the
''' tab-separated files installed with the program.
''' </summary>
Public Class cBD
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Does nothing when the database file already exists, so the tables are created and filled
    ''' only once.
    ''' </summary>
    Sub CreaBaseDatos()
        Cursor.Current = Cursors.WaitCursor

        If Not System.IO.File.Exists("\My Documents\InventarioP.sdf") Then
            ' CreateDatabase is reached only when the file is missing, because the check above
            ' guards it.
            Dim engine As SqlCeEngine = New SqlCeEngine("data source=\My Documents\InventarioP.sdf")
            engine.CreateDatabase()

            Dim cnOrd As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            cnOrd.Open()

            Dim cmdOrd As SqlCeCommand
            Dim sqlOrd As String

            ' Create the Iconos.
            sqlOrd = "create table  Iconos " & " (MGuid INT Primary key,Ficha NVARCHAR(200))"
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the EjesGraficos.
            sqlOrd = "create table  EjesGraficos " & " (MGuid INT Primary key,IDEje INT, CoorX FLOAT,CoorY FLOAT,PK INT)"
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the Combos.
            sqlOrd = "create table  Combos " & " ( Ficha NVARCHAR(200), Elemento NVARCHAR(200), Valor NVARCHAR(200), MiID  int , ToolTipText NVARCHAR(255)) "
            ' Combos has no primary key, so duplicate lines in combos.txt are stored as separate
            ' rows; the command builder still produces the insert command used here.
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the Ejes.
            sqlOrd = "create table  Ejes " & " ( MGuid INT Primary key, Nombre NVARCHAR(50), PKInicial INT, MetrosInicial INT, PKFinal INT, MetrosFinal INT, Longitud INT, Tipo INT, Zona INT, IDGeometria NVARCHAR(50), Eje NTEXT, GuidPadre INT) "
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the InfControles.
            sqlOrd = "create table  InfControles " & " ( Rubrica INT, CampoBd NVARCHAR(50), mLeft NVARCHAR(50), mTop INT, mWidth INT, mHeight INT, mColorFondo INT, ColorTexto INT, Textos NVARCHAR(250), TabIndex INT, ValorCombo NVARCHAR(50), Visible bit, Terex NVARCHAR(50)) "
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the RubricasCon.
            sqlOrd = "create table  RubricasCon " & " ( MGuid INT, Valor NVARCHAR(50), Denominacion NVARCHAR(100), Icono INT, Textura INT, Color INT, AnchoDefecto INT, DistanciaDefecto INT, NumLabels NVARCHAR(50), NumBoolean NVARCHAR(50), NumClasific NVARCHAR(50), NumCombos NVARCHAR(50), NumFechas NVARCHAR(50), NumNumericos NVARCHAR(50), NumTextos NVARCHAR(50),Primary key ( MGuid ) ) "
            ' MGuid is the key, so a repeated MGuid in rubricascon.txt makes the later Update
            ' throw.
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()

            ' Create the catalogo.
            sqlOrd = "create table  Catalogo " & " ( MGuid INT Primary key, IdEje INT, PR INT, Longitud INT, Cumul INT, PK NVARCHAR(50), CodigoFicha INT, PresentacionPK NVARCHAR(50), Boole1 INT, Boole2 INT, Boole3 INT, Boole4 INT, Boole5 INT, Boole6 INT, Boole7 INT, Boole8 INT, Boole9 INT, Clasi1 INT, Clasi2 INT, Clasi3 INT, Clasi4 INT, Clasi5 INT, Clasi6 INT, Clasi7 INT, Clasi8 INT, Clasi9 INT, Combo1 INT, Combo2 INT, Combo3 INT, Combo4 INT, Combo5 INT, Combo6 INT, Combo7 INT, Combo8 INT, Combo9 INT, Fecha1 DATETIME, Fecha2 DATETIME, Fecha3 DATETIME, Fecha4 DATETIME, Fecha5 DATETIME, Fecha6 DATETIME, Fecha7 DATETIME, Fecha8 DATETIME, Fecha9 DATETIME, Numer1 FLOAT, Numer2 FLOAT, Numer3 FLOAT, Numer4 FLOAT, Numer5 FLOAT, Numer6 FLOAT, Numer7 FLOAT, Numer8 FLOAT, Numer9 FLOAT, Numer10 FLOAT, Numer11 FLOAT, Numer12 FLOAT, Numer13 FLOAT, Numer14 FLOAT, Numer15 FLOAT, Numer16 FLOAT, Numer17 FLOAT, Numer18 FLOAT, Numer19 FLOAT, Numer20 FLOAT, Numer21 FLOAT, Texto1 NVARCHAR(50), Texto2 NVARCHAR(50), Texto3 NVARCHAR(50), Texto4 NVARCHAR(50), Texto5 NVARCHAR(50),  Texto6 NVARCHAR(50), Texto7 NVARCHAR(50), Texto8 NVARCHAR(50), Texto9 NVARCHAR(50), Texto10 NVARCHAR(50), Texto11 NVARCHAR(50), Texto12 NVARCHAR(50), Texto13 NVARCHAR(50), Texto14 NVARCHAR(50), Texto15 NVARCHAR(50), Lateral REAL, Area NVARCHAR(255), Ubicado bit, Estado NVARCHAR(50)) "
            cmdOrd = New SqlCeCommand(sqlOrd, cnOrd)
            cmdOrd.CommandType = CommandType.Text
            cmdOrd.ExecuteNonQuery()


            ' The connection is closed before loading, because each loader opens and closes its
            ' own connection.
            cnOrd.Close()


            ' Loaders run in this order: record types, then control layouts, then drop-down lists.
            InsertaRubricas()
            InsertaInfControles()
            InsertaCombos()

        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertaCombos()
        Cursor.Current = Cursors.WaitCursor
        If System.IO.File.Exists("\My Documents\InventarioP.sdf") Then

            Dim Lista As String
            Dim Linea() As String
            Dim ContadorL As Long
            Dim Lector As System.IO.StreamReader

            'Tipos de datos para insertar en BD
            Dim nFila As System.Data.DataRow
            Dim nDatos As System.Data.DataSet
            Dim cnTablas As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Dim dadosAgentes As New System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM Combos", cnTablas)
            ' The builder is never read, but creating it gives the adapter the insert command that
            ' Update needs.
            Dim cbAgentes As Object = New System.Data.SqlServerCe.SqlCeCommandBuilder(dadosAgentes)
            Dim respuestaActualizar As Integer
            Dim Tabla As String
            Dim miFichero As System.IO.Directory
            Dim iUBound As Long
            Dim i As Integer


            nDatos = New DataSet
            cnTablas.Open()
            ' Filling the new, empty table only supplies its columns, so the file fields must
            ' follow the column order of the create statement.
            dadosAgentes.Fill(nDatos, "Combos")
            cnTablas.Close()

            ' The file is read as UTF-7 text, so it must be saved in that encoding for accented
            ' text to load as written.
            Lector = New System.IO.StreamReader("\Program Files\PocketInvGis\combos.txt", System.Text.Encoding.UTF7)

            Lista = Lector.ReadLine

            Linea = Split(Lista, vbTab)

            ' The field count of the first line is used for every line; for example, 5 fields give
            ' 4 here.
            iUBound = (UBound(Linea)) 'Averiguo numero de columnas

            ' The loop below stops at end of file or at the first blank line, so any lines after a
            ' blank one are never loaded.
            ContadorL = 1

            'Leemos cada una de las Filas
            While Lista <> ""
                'Nuevo renglon para meter datos.
                nFila = nDatos.Tables("Combos").NewRow

                'Carega previa de Campos para obviar Campos obligados o no nulos.
                Cargaprevio(nFila, nDatos, "Combos")

                'Meter datos del Excel.
                For i = 0 To iUBound
                    ' This copies fields 0 to iUBound, so with 5 fields columns 0 to 4 are filled,
                    ' the tooltip included. A text that does not convert to the column type
                    ' throws here.
                    nFila(i) = Linea(i)
                Next

                'Añadir Renglon cargado a DataSet.
                nDatos.Tables("Combos").Rows.Add(nFila)

                'Contador de filas
                ContadorL = ContadorL + 1
                'Lee otra fila de Datos del Fichero de Texto.
                Lista = Lector.ReadLine

                'Separamos las columnas con un array.
                Linea = Split(Lista, vbTab)

            End While

            Lector.Close()
            Tabla = "Combos"
            'Actualizar Tabla
            respuestaActualizar = dadosAgentes.Update(nDatos, Tabla)

        End If


        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertaInfControles()
        Cursor.Current = Cursors.WaitCursor
        If System.IO.File.Exists("\My Documents\InventarioP.sdf") Then

            Dim Lista As String
            Dim Linea() As String
            Dim ContadorL As Long
            Dim Lector As System.IO.StreamReader

            'Tipos de datos para insertar en BD
            Dim nFila As System.Data.DataRow
            Dim nDatos As System.Data.DataSet
            Dim cnTablas As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Dim dadosAgentes As New System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM InfControles", cnTablas)
            Dim cbAgentes As Object = New System.Data.SqlServerCe.SqlCeCommandBuilder(dadosAgentes)
            Dim respuestaActualizar As Integer
            Dim Tabla As String
            Dim miFichero As System.IO.Directory
            Dim iUBound As Long
            Dim i As Integer
            Dim Columna As System.Data.DataColumn
            Dim MiTipo As String

            nDatos = New DataSet
            cnTablas.Open()
            dadosAgentes.Fill(nDatos, "InfControles")
            cnTablas.Close()
            Lector = New System.IO.StreamReader("\Program Files\PocketInvGis\infcontroles.txt", System.Text.Encoding.UTF7)

            Lista = Lector.ReadLine

            Linea = Split(Lista, vbTab)

            iUBound = (UBound(Linea)) 'Averiguo numero de columnas

            ContadorL = 1

            'Leemos cada una de las Filas
            While Lista <> ""
                'Nuevo renglon para meter datos.
                nFila = nDatos.Tables("InfControles").NewRow

                'Carega previa de Campos para obviar Campos obligados o no nulos.
                Cargaprevio(nFila, nDatos, "InfControles")

                'Meter datos del Excel.
                For i = 0 To iUBound
                    ' Columns are matched by position, so a first line with more fields than the
                    ' table has columns throws here.
                    Columna = nDatos.Tables("InfControles").Columns(i)
                    MiTipo = Columna.DataType.ToString()

                    If MiTipo = "System.Boolean" Then

                        ' Only "S" gives True; any other text, empty text included, gives False.
                        If Linea(i) = "S" Then
                            nFila(i) = True
                        Else
                            nFila(i) = False
                        End If
                    Else
                        ' Every line needs at least as many fields as the first line, or indexing
                        ' Linea throws.
                        nFila(i) = Linea(i)
                    End If
                Next

                'Añadir Renglon cargado a DataSet.
                nDatos.Tables("InfControles").Rows.Add(nFila)

                'Contador de filas
                ContadorL = ContadorL + 1
                'Lee otra fila de Datos del Fichero de Texto.
                Lista = Lector.ReadLine

                'Separamos las columnas con un array.
                Linea = Split(Lista, vbTab)

            End While

            Lector.Close()
            Tabla = "InfControles"
            'Actualizar Tabla
            respuestaActualizar = dadosAgentes.Update(nDatos, Tabla)

        End If


        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertaRubricas()
        Cursor.Current = Cursors.WaitCursor
        If System.IO.File.Exists("\My Documents\InventarioP.sdf") Then

            Dim Lista As String
            Dim Linea() As String
            Dim ContadorL As Long
            Dim Lector As System.IO.StreamReader

            'Tipos de datos para insertar en BD
            Dim nFila As System.Data.DataRow
            Dim nDatos As System.Data.DataSet
            Dim cnTablas As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Dim dadosAgentes As New System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM RubricasCon", cnTablas)
            Dim cbAgentes As Object = New System.Data.SqlServerCe.SqlCeCommandBuilder(dadosAgentes)
            Dim respuestaActualizar As Integer
            Dim Tabla As String
            Dim miFichero As System.IO.Directory
            Dim iUBound As Long
            Dim i As Integer


            nDatos = New DataSet
            cnTablas.Open()
            dadosAgentes.Fill(nDatos, "RubricasCon")
            cnTablas.Close()

            Lector = New System.IO.StreamReader("\Program Files\PocketInvGis\rubricascon.txt", System.Text.Encoding.UTF7)

            Lista = Lector.ReadLine

            Linea = Split(Lista, vbTab)

            iUBound = (UBound(Linea)) 'Averiguo numero de columnas

            ContadorL = 1

            'Leemos cada una de las Filas
            While Lista <> ""
                'Nuevo renglon para meter datos.
                nFila = nDatos.Tables("RubricasCon").NewRow

                'Carega previa de Campos para obviar Campos obligados o no nulos.
                Cargaprevio(nFila, nDatos, "RubricasCon")

                'Meter datos del Excel.
                For i = 0 To iUBound
                    ' Every line needs at least as many fields as the first line, and each field
                    ' must convert to its column type.
                    nFila(i) = Linea(i)
                Next

                'Añadir Renglon cargado a DataSet.
                nDatos.Tables("RubricasCon").Rows.Add(nFila)

                'Contador de filas
                ContadorL = ContadorL + 1
                'Lee otra fila de Datos del Fichero de Texto.
                Lista = Lector.ReadLine

                'Separamos las columnas con un array.
                Linea = Split(Lista, vbTab)

            End While

            Lector.Close()
            Tabla = "RubricasCon"
            'Actualizar Tabla
            respuestaActualizar = dadosAgentes.Update(nDatos, Tabla)

        End If


        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertaCatalogo()
        Cursor.Current = Cursors.WaitCursor
        If System.IO.File.Exists("\My Documents\InventarioP.sdf") Then

            Dim Lista As String
            Dim Linea() As String
            Dim ContadorL As Long
            Dim Lector As System.IO.StreamReader

            'Tipos de datos para insertar en BD
            Dim nFila As System.Data.DataRow
            Dim nDatos As System.Data.DataSet
            Dim cnTablas As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Dim dadosAgentes As New System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM Catalogo", cnTablas)
            Dim cbAgentes As Object = New System.Data.SqlServerCe.SqlCeCommandBuilder(dadosAgentes)
            Dim respuestaActualizar As Integer
            Dim Tabla As String
            Dim miFichero As System.IO.Directory
            Dim iUBound As Long
            Dim i As Integer


            nDatos = New DataSet
            cnTablas.Open()
            dadosAgentes.Fill(nDatos, "Catalogo")
            cnTablas.Close()

            Lector = New System.IO.StreamReader("\Program Files\PocketInvGis\catalogo.txt", System.Text.Encoding.UTF7)

            Lista = Lector.ReadLine

            Linea = Split(Lista, vbTab)

            iUBound = (UBound(Linea)) 'Averiguo numero de columnas

            ContadorL = 1

            'Leemos cada una de las Filas
            While Lista <> ""
                'Nuevo renglon para meter datos.
                nFila = nDatos.Tables("Catalogo").NewRow

                'Carega previa de Campos para obviar Campos obligados o no nulos.
                Cargaprevio(nFila, nDatos, "Catalogo")

                'Meter datos del Excel.
                For i = 0 To 6
                    ' Only the first seven fields (MGuid through CodigoFicha) are taken; an empty
                    ' field keeps the Cargaprevio default, and each line needs at least seven
                    ' fields.
                    If Not Linea(i) = "" Then nFila(i) = Linea(i)
                Next

                'Añadir Renglon cargado a DataSet.
                nDatos.Tables("Catalogo").Rows.Add(nFila)

                'Contador de filas
                ContadorL = ContadorL + 1
                'Lee otra fila de Datos del Fichero de Texto.
                Lista = Lector.ReadLine

                'Separamos las columnas con un array.
                Linea = Split(Lista, vbTab)

            End While

            Lector.Close()
            Tabla = "Catalogo"
            'Actualizar Tabla
            respuestaActualizar = dadosAgentes.Update(nDatos, Tabla)

        End If


        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Gives every non-autoincrement column a default value before the file fields are copied in,
    ''' so columns the file leaves out are not null when inserted.
    ''' </summary>
    Private Sub Cargaprevio(ByRef oDataRow As DataRow, ByRef oDataSet As DataSet, ByVal Tabla As String)
        Dim dcTemp As Data.DataColumn
        Dim nombre As Integer
        Dim MiTipo As String

        'Carga previa de Campos para obviar Campos obligados o no nulos.
        For nombre = 0 To oDataSet.Tables(Tabla).Columns.Count - 1
            ' Grab a reference to the column so we can check properties.
            dcTemp = oDataSet.Tables(Tabla).Columns(nombre)
            ' Select values by data type
            If dcTemp.AutoIncrement = False Then
                MiTipo = dcTemp.DataType.ToString()

                ' Strings
                If MiTipo = "System.String" Then
                    ' A text column defaults to its own name; for example, Texto3 holds "Texto3"
                    ' unless the file sets it.
                    oDataRow(nombre) = dcTemp.ColumnName
                    ' Booleans
                ElseIf MiTipo = "System.Boolean" Then
                    ' Booleans default to False.
                    oDataRow(nombre) = False
                    ' Bytes
                ElseIf MiTipo = "System.Byte" OrElse _
                    MiTipo = "System.SByte" Then
                    oDataRow(nombre) = CByte(0)
                    ' Chars, use a space
                ElseIf MiTipo = "System.Char" Then
                    oDataRow(nombre) = Chr(32)
                    ' DateTimes, use Now
                ElseIf MiTipo = "System.DateTime" OrElse _
                    MiTipo = "System.TimeSpam" Then
                    ' Dates default to the moment the row is built.
                    oDataRow(nombre) = Now()
                    ' Numerics, use 0
                ElseIf MiTipo = "System.Decimal" OrElse _
                    MiTipo = "System.Double" OrElse _
                    MiTipo = "System.Single" Then
                    ' The integer 0 is converted to the column's floating or decimal type when
                    ' stored.
                    oDataRow(nombre) = 0
                    ' Other numbers, set 0
                Else
                    ' This also matches Int16, Int32 and Int64 column types.
                    If dcTemp.DataType.ToString.IndexOf("System.Int") > -1 Then
                        oDataRow(nombre) = 0
                    ElseIf dcTemp.DataType.ToString.IndexOf("System.UInt") > -1 Then
                        oDataRow(nombre) = 0
                    End If
                End If
            End If
        Next

    End Sub


#Region "Importaciones de prueba"
    ''' <summary>
    ''' Loads axis points from EjeDemo.txt into EjesGraficos, and creates that table first.
    ''' </summary>
    Private Sub InsertaEjeDemo()
        Cursor.Current = Cursors.WaitCursor
        If System.IO.File.Exists("\My Documents\InventarioP.sdf") Then

            Dim Lista As String
            Dim Linea() As String
            Dim ContadorL As Long
            Dim Lector As System.IO.StreamReader

            'Tipos de datos para insertar en BD
            Dim nFila As System.Data.DataRow
            Dim nDatos As System.Data.DataSet
            Dim cnTablas As New System.Data.SqlServerCe.SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Dim dadosAgentes As System.Data.SqlServerCe.SqlCeDataAdapter
            Dim sql As String
            Dim cmd As SqlCeCommand


            cnTablas.Open()

            ' Create the EjesGraficos.
            sql = "create table  EjesGraficos " & " (MGuid INT Primary key,IDEje INT, CoorX FLOAT,CoorY FLOAT,PK INT)"
            cmd = New SqlCeCommand(sql, cnTablas)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            cnTablas.Close()

            Dim cbAgentes As Object
            dadosAgentes = New System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM EjesGraficos", cnTablas)

            cbAgentes = New System.Data.SqlServerCe.SqlCeCommandBuilder(dadosAgentes)

            Dim respuestaActualizar As Integer
            Dim Tabla As String
            Dim miFichero As System.IO.Directory
            Dim iUBound As Long


            nDatos = New DataSet
            cnTablas.Open()
            dadosAgentes.Fill(nDatos, "EjesGraficos")
            cnTablas.Close()
            Lector = New System.IO.StreamReader("\Program Files\PocketInvGis\EjeDemo.txt", System.Text.Encoding.UTF7)

            Lista = Lector.ReadLine

            Linea = Split(Lista, vbTab)
            iUBound = (UBound(Linea)) 'Averiguo numero de columnas

            ContadorL = 1

            'Leemos cada una de las Filas
            While Lista <> ""
                'Nuevo renglon para meter datos.
                nFila = nDatos.Tables("EjesGraficos").NewRow

                'Carega previa de Campos para obviar Campos obligados o no nulos.
                Cargaprevio(nFila, nDatos, "EjesGraficos")

                ' Meter datos del Excel.
                nFila("MGuid") = Linea(0)
                ' Fields are assigned by column name, so each line needs at least four fields, and
                ' any extra fields are ignored.
                nFila("IDEje") = Linea(1)
                nFila("CoorX") = Linea(2)
                nFila("CoorY") = Linea(3)
                ' Every loaded point gets PK -1, whatever the file holds.
                nFila("PK") = -1

                'Añadir Renglon cargado a DataSet.
                nDatos.Tables("EjesGraficos").Rows.Add(nFila)

                'Contador de filas
                ContadorL = ContadorL + 1
                'Lee otra fila de Datos del Fichero de Texto.
                Lista = Lector.ReadLine

                'Separamos las columnas con un array.
                Linea = Split(Lista, vbTab)

            End While

            Lector.Close()
            Tabla = "EjesGraficos"
            'Actualizar Tabla
            respuestaActualizar = dadosAgentes.Update(nDatos, Tabla)

        End If

        Cursor.Current = Cursors.Default

    End Sub

#End Region
End Class
