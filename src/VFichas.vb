' Record-editing form for a local SQL Server Compact inventory database. The record type set
' through CodigoFicha decides how many yes/no, list, number, text and date controls are built and
' where they sit, using the RubricasCon and InfControles tables; the chosen axis decides which
' Catalogo rows are loaded. CambiaEje fills a DataSet table named CatalogoX through a data adapter
' with generated commands. CargaDatos copies the row at iPosicActual into the controls, and
' GrabaDatos copies the controls back into a row. Toolbar buttons move through rows or start, save
' and delete records, and pending changes reach the database when the adapter's Update runs on
' axis change, delete or close. CodigoFicha has to run before any load, since the loaders index
' the control arrays it builds.
Imports System.Data.SqlServerCe
Public Class vFichas
    ''' <summary>
    ''' Adapter built in CambiaEje for the current axis and record type; it stays Nothing until the
    ''' first axis is loaded, which both the Closing handler and CambiaEje test before flushing.
    ''' </summary>
    Private oDataAdapter As SqlCeDataAdapter
    ''' <summary>
    ''' Holds the single CatalogoX table that navigation, saving and deleting all work on.
    ''' </summary>
    Private oDataSet As DataSet
    ''' <summary>
    ''' Row being saved by the toolbar, reused by both the new-record and the edit paths.
    ''' </summary>
    Private oDataRow As DataRow
    ''' <summary>
    ''' Zero-based position of the displayed row in CatalogoX; the window title shows it plus one.
    ''' </summary>
    Private iPosicActual As Long
    ''' <summary>
    ''' Control arrays are indexed by the number after the type prefix minus one, so Texto3 maps to
    ''' MisCadenas(2). They are sized in CargaControles from the counts read by CargaNumControles.
    ''' </summary>
    Friend MisEtiquetas() As Label
    Friend MisNumeros() As NumericUpDown
    Friend MisCombos() As ComboBox
    ''' <summary>
    ''' Yes/no lists offering only Si and No; an empty text stands for no answer.
    ''' </summary>
    Friend MisBoolenos() As ComboBox
    Friend MisCadenas() As TextBox
    Friend MisFechas() As DateTimePickerControl.DateTimePicker
    ''' <summary>
    ''' Text boxes used only to position and size each date picker; each one is removed from the
    ''' panel once its picker takes its place.
    ''' </summary>
    Friend MisFechasAux() As TextBox
    ''' <summary>
    ''' ValorCombo key for each list, kept so GrabaDatos can turn the chosen text back into an id.
    ''' </summary>
    Private MisValoresCombos() As String
    Private mvarSQL As String
    ''' <summary>
    ''' When True, axis changes do not load a record into the controls, and selection changes in
    ''' CEjes are ignored.
    ''' </summary>
    Private mvarNoCargues As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' True while the form is entering a record not yet in CatalogoX, either because New was
    ''' pressed or because the axis has no rows; the navigation buttons do nothing in this state.
    ''' </summary>
    Private mvarNuevo As Boolean = False

    ''' <summary>
    ''' Computes the next mguid once per form and fills the axis list; record data loads only when
    ''' an axis is chosen.
    ''' </summary>
    Private Sub vFichas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mvarNumElementos = DameGuid()
        CargaComboEjes()
    End Sub
    ''' <summary>
    ''' Fills CEjes with every axis name in alphabetical order, clearing earlier entries first so
    ''' repeated calls do not duplicate them.
    ''' </summary>
    Private Sub CargaComboEjes()
        Dim CadenaSQL As String
        Const ConexionBD As String = "data source=\My Documents\InventarioP.sdf"
        Dim ConBD As SqlCeConnection
        Dim Cursor As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Dim NombreEje As String

        ConBD = New SqlCeConnection(ConexionBD)
        ConBD.Open()
        CadenaSQL = "select nombre from Ejes order by nombre"

        Cursor = New SqlCeCommand(CadenaSQL, ConBD)
        Datos = Cursor.ExecuteReader
        CEjes.Items.Clear()
        Do While Datos.Read()
            NombreEje = Datos("nombre")
            CEjes.Items.Add(NombreEje)
        Loop
        Datos.Close()
        Datos = Nothing
        ConBD.Close()
        ConBD = Nothing
        Cursor = Nothing
    End Sub

    ''' <summary>
    ''' Shows the row at iPosicActual, or switches to new mode with a 0 de 0 title when the table is
    ''' empty. Each column group is read by building its name from a prefix and a one-based index;
    ''' for example, the third number control reads Numer3. The counts therefore must not exceed the
    ''' columns in the select built by CambiaEje.
    ''' </summary>
    Private Sub CargaDatos()
        Dim oDataRowx1 As DataRow
        ' Clearing first means that fields skipped below, such as null dates, keep blank defaults
        ' rather than the previous record's values.
        LimpiaFormulario()
        If oDataSet.Tables("CatalogoX").Rows.Count > 0 Then
            oDataRowx1 = oDataSet.Tables("CatalogoX").Rows(iPosicActual)
            Dim mipk() As String
            tGuid.Text = oDataRowx1("mguid")
            ' PK holds the start and the end as km+distance pairs joined by a dash. For example,
            ' 12+300-13+50 gives a start of 12 and 300 and an end of 13 and 50. A null PK shows as
            ' all zeros.
            If oDataRowx1.IsNull("PK") Then
                ReDim mipk(2)
                mipk(0) = "0+0"
                mipk(1) = "0+0"
            Else
                mipk = Split(oDataRowx1("PK"), "-")
            End If
            Dim kilometros() As String = Split(mipk(0), "+")
            Dim distancia() As String = Split(mipk(1), "+")

            tPKIni.Text = kilometros(0)
            tDistIni.Text = kilometros(1)
            tPKFin.Text = distancia(0)
            tDistFin.Text = distancia(1)
            Dim i As Long
            Dim namec As String
            ' Yes/no codes: 1 shows Si, 2 shows No, and null or any other code shows blank.
            For i = 0 To mvarNumBooleans - 1
                namec = "Boole" & i + 1
                If oDataRowx1.IsNull(namec) Then
                    MisBoolenos(i).Text = ""
                Else
                    Select Case oDataRowx1(namec)
                        Case 1
                            MisBoolenos(i).Text = "Si"
                        Case 2
                            MisBoolenos(i).Text = "No"
                        Case Else
                            MisBoolenos(i).Text = ""
                    End Select
                End If
            Next i
            For i = 0 To mvarNumTextos - 1
                namec = "Texto" & i + 1
                If oDataRowx1.IsNull(namec) Then
                    MisCadenas(i).Text = ""
                Else
                    MisCadenas(i).Text = "" & oDataRowx1(namec)
                End If

            Next i
            ' Null numbers show as 0, the same value GrabaDatos would write back.
            For i = 0 To mvarNumNumericos - 1
                namec = "Numer" & i + 1
                If oDataRowx1.IsNull(namec) Then
                    MisNumeros(i).Value = 0
                Else
                    MisNumeros(i).Value = oDataRowx1(namec)
                End If
            Next i
            For i = 0 To mvarNumFechas - 1
                namec = "Fecha" & i + 1
                ' A null date leaves the picker at today, the value set by LimpiaFormulario.
                If oDataRowx1.IsNull(namec) Then

                Else
                    MisFechas(i).Value = oDataRowx1(namec)
                End If
            Next i
            Dim Cadena As String
            Dim Iden As Long
            ' Lists store an id from Combos; DameValorCombo turns it into the visible text, which
            ' is blank when no row matches.
            For i = 0 To mvarNumCombos - 1
                namec = "Combo" & i + 1
                If oDataRowx1.IsNull(namec) Then
                    MisCombos(i).Text = ""
                Else
                    Iden = oDataRowx1(namec)
                    Cadena = DameValorCombo(Iden)
                    MisCombos(i).Text = Cadena
                End If
            Next i
            mvarNuevo = False
            ' For example, position 2 in a table of 10 rows gives Reg: (3 de 10).
            Me.Text = " Reg: (" & iPosicActual + 1 & " de " & oDataSet.Tables("CatalogoX").Rows.Count & ")"
        Else
            mvarNuevo = True

            Me.Text = "Reg: (0 de 0)"
        End If
        oDataRowx1 = Nothing
    End Sub
    ''' <summary>
    ''' Copies every control into the given row. New rows get the precomputed mguid from
    ''' mvarNumElementos, while edited rows keep their own. The counter rises after every save,
    ''' edits included, so each later new row gets a higher number.
    ''' </summary>
    Private Sub GrabaDatos(ByRef oDataRow As DataRow)
        Dim c As String
        Dim x As Long
        Dim nx As Long
        Dim Kms As String
        Dim Distr1 As String
        Dim Mikm As String
        Dim Midis As String
        Dim Nomc As String
        Dim IMP As Long

        If mvarNuevo Then
            IMP = mvarNumElementos
        Else
            IMP = oDataRow("MGuid")
        End If
        oDataRow("mguid") = IMP
        oDataRow("IDEje") = mvarGuidEje
        oDataRow("CodigoFicha") = mvarNumFicha
        ' The four PK parts are converted with CInt and rebuilt in the km+dist-km+dist form that
        ' CargaDatos splits.
        Kms = Format(CInt(tPKIni.Text), "")
        Distr1 = Format(CInt(tDistIni.Text), "")
        Midis = Format(CInt(tPKFin.Text), "")
        Mikm = Format(CInt(tDistFin.Text), "")
        oDataRow("PK") = Kms & "+" & Distr1 & "-" & Midis & "+" & Mikm

        ' Inverse of the display rule: Si saves 1, No saves 2 and blank saves 0.
        For x = 0 To mvarNumBooleans - 1
            c = "Boole" & x + 1
            Select Case MisBoolenos(x).Text
                Case "Si"
                    oDataRow(c) = 1
                Case "No"
                    oDataRow(c) = 2
                Case Else
                    oDataRow(c) = 0
            End Select
        Next
        For x = 0 To mvarNumTextos - 1
            c = "Texto" & x + 1
            oDataRow(c) = "" & MisCadenas(x).Text
        Next
        For x = 0 To mvarNumNumericos - 1
            c = "Numer" & x + 1
            oDataRow(c) = MisNumeros(x).Value
        Next
        For x = 0 To mvarNumFechas - 1
            c = "Fecha" & x + 1
            oDataRow(c) = MisFechas(x).Value
        Next
        ' DameIDCombo returns 255 when the list is empty or when its text matches no Combos row
        ' for this record type.
        For x = 0 To mvarNumCombos - 1
            c = "Combo" & x + 1
            nx = DameIDCombo(MisValoresCombos(x), MisCombos(x).Text)
            oDataRow(c) = nx
        Next x
        mvarNumElementos = mvarNumElementos + 1
    End Sub
    ''' <summary>
    ''' Fills every non-auto-increment column of a fresh row with a default chosen by type, so the
    ''' row has a value in each column GrabaDatos does not set. String columns get the column's own
    ''' name, flags get False, dates get the current time and numbers get 0. Column types not listed
    ''' here are left unset.
    ''' </summary>
    Private Sub Cargaprevio(ByRef oDataRow As DataRow)
        Dim dbColumn As DataColumn
        Dim i As Integer
        Dim cData As String
        For i = 0 To oDataSet.Tables("CatalogoX").Columns.Count - 1
            dbColumn = oDataSet.Tables("CatalogoX").Columns(i)
            If dbColumn.AutoIncrement Then
            Else
                cData = dbColumn.DataType.ToString
                Select Case cData
                    Case "System.String"
                        oDataRow(i) = dbColumn.ColumnName
                    Case "System.Boolean"
                        oDataRow(i) = False
                    Case "System.Byte", "System.SByte"
                        oDataRow(i) = 0
                    Case "System.Char"
                        oDataRow(i) = " "
                    Case "System.DateTime", "System.TimeSpam"
                        oDataRow(i) = Now()
                    Case "System.Decimal", "System.Double", "System.Single"
                        oDataRow(i) = 0
                    Case Else
                        If dbColumn.DataType.ToString.IndexOf("System.Int") > -1 Then
                            oDataRow(i) = 0
                        ElseIf dbColumn.DataType.ToString.IndexOf("System.UInt") > -1 Then
                            oDataRow(i) = 0

                        End If

                End Select
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Resets the fixed PK fields and every dynamic control; lists return to no selection and dates
    ''' to today.
    ''' </summary>
    Private Sub LimpiaFormulario()
        Dim x As Integer
        tGuid.Text = ""
        tPKIni.Value = 0
        tDistIni.Value = 0
        tPKFin.Value = 0
        tDistFin.Value = 0

        For x = 0 To mvarNumBooleans - 1
            MisBoolenos(x).SelectedIndex() = -1
        Next
        For x = 0 To mvarNumTextos - 1
            MisCadenas(x).Text = ""
        Next
        For x = 0 To mvarNumNumericos - 1
            MisNumeros(x).Value = 0
        Next
        For x = 0 To mvarNumFechas - 1
            MisFechas(x).Value = DateTime.Today
        Next
        For x = 0 To mvarNumCombos - 1
            MisCombos(x).SelectedIndex = -1
        Next
    End Sub
    ''' <summary>
    ''' Entry point for choosing the record type. It reads the control counts before building and
    ''' laying out the controls, so the counts are set before the arrays are sized.
    ''' </summary>
    Public Sub CodigoFicha(ByVal valor As String)
        mvarNumFicha = valor
        CargaNumControles()
        CargaControles()
    End Sub
    ''' <summary>
    ''' Returns one more than the largest mguid in Catalogo, read from the first row of a descending
    ''' sort; for example, 41 gives 42, and an empty table gives 1.
    ''' </summary>
    Private Function DameGuid() As Long
        Dim CadenaSQL As String
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Dim ConBD As SqlCeConnection
        Dim Cursor As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Dim Nris As Long
        ConBD = New SqlCeConnection(ConexionBD)
        ConBD.Open()
        CadenaSQL = "select mguid from catalogo order by mguid desc"
        Cursor = New SqlCeCommand(CadenaSQL, ConBD)
        Datos = Cursor.ExecuteReader
        Do Until Datos.Read = False
            Nris = Datos("mguid")
            Exit Do
        Loop
        Nris = Nris + 1
        Datos.Close()
        Datos = Nothing
        ConBD.Close()
        ConBD = Nothing
        Cursor = Nothing
        Return Nris
    End Function
    ''' <summary>
    ''' Writes pending inserts, edits and deletes through the adapter before releasing the data
    ''' objects; this is skipped when no axis was ever loaded.
    ''' </summary>
    Private Sub vFichas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim tableName As String
        Dim RegAct As Integer

        If Not (oDataAdapter Is Nothing) Then
            tableName = "CatalogoX"
            RegAct = oDataAdapter.Update(oDataSet, tableName)
            oDataSet.Clear()
        End If
        oDataAdapter = Nothing
        oDataSet = Nothing
        oDataRow = Nothing
    End Sub
    Private mvarNumLabels As Long
    ''' <summary>
    ''' Only stores the value; CargaNumControles overwrites it whenever the record type has a
    ''' RubricasCon row.
    ''' </summary>
    Public Property NunEtiquetas() As Long
        Get
            NunEtiquetas = mvarNumLabels
        End Get
        Set(ByVal Value As Long)
            mvarNumLabels = Value
        End Set
    End Property
    Private mvarNumBooleans As Long
    Public Property NumBooleanos() As Long
        Get
            NumBooleanos = mvarNumBooleans
        End Get
        Set(ByVal Value As Long)
            mvarNumBooleans = Value
        End Set
    End Property
    Private mvarNumCombos As Long
    Public Property NumCombos() As Long
        Get
            NumCombos = mvarNumCombos
        End Get
        Set(ByVal Value As Long)
            mvarNumCombos = Value
        End Set
    End Property
    Private mvarNumFechas As Long
    Public Property NumFechas() As Long
        Get
            NumFechas = mvarNumFechas
        End Get
        Set(ByVal Value As Long)
            mvarNumFechas = Value
        End Set
    End Property
    Private mvarNumNumericos As Long
    Public Property NumNumericos() As Long
        Get
            NumNumericos = mvarNumNumericos
        End Get
        Set(ByVal Value As Long)
            mvarNumNumericos = Value
        End Set
    End Property
    Private mvarNumTextos As Long
    Public Property NumTextos() As Long
        Get
            NumTextos = mvarNumTextos
        End Get
        Set(ByVal Value As Long)
            mvarNumTextos = Value
        End Set
    End Property
    Private mvarNomFicha As String
    Public Property NomFicha() As String
        Get
            NomFicha = mvarNomFicha
        End Get
        Set(ByVal Value As String)
            ' Setting the name also replaces the window title, which CargaDatos later overwrites
            ' with the record counter.
            mvarNomFicha = Value
            Me.Text = Value
        End Set
    End Property
    Private mvarEje As String
    Public Property NomEje() As String
        Get
            NomEje = mvarEje
        End Get
        Set(ByVal Value As String)
            ' CambiaEje loads the rows before the combo text is updated.
            mvarEje = Value
            CambiaEje(Value)
            CEjes.Text = Value
            CEjes.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Reads the GUID of the axis last loaded by CambiaEje. Setting it only shows the matching axis
    ''' name in CEjes, blank for an unknown id, and does not assign mvarGuidEje here.
    ''' </summary>
    Public Property NumEje() As Long
        Get
            NumEje = mvarGuidEje
        End Get
        Set(ByVal Value As Long)
            CEjes.Text = DameValorEje(Value)
        End Set
    End Property
    Private mvarNumFicha As Long
    Private mvarGuidEje As Long
    ''' <summary>
    ''' Next mguid to give a new record; DameGuid sets it on load and GrabaDatos increases it.
    ''' </summary>
    Private mvarNumElementos As Long

    Public Property NoCargues() As Boolean
        Get
            Return mvarNoCargues
        End Get
        Set(ByVal Value As Boolean)
            mvarNoCargues = Value
        End Set
    End Property
    ''' <summary>
    ''' Shows the record with the given mguid among the rows for the current axis and record type.
    ''' The index found in the id list is used directly as the CatalogoX row position, and nothing
    ''' loads if the id is absent.
    ''' </summary>
    Public Sub NumInventario(ByVal idInventario As Long)
        CargaIDs()
        If Not (mvarMisId Is Nothing) Then
            Dim i As Long

            For i = 0 To UBound(mvarMisId)
                If idInventario = mvarMisId(i) Then
                    iPosicActual = i
                    CargaDatos()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Creates every dynamic control, then places them from InfControles rows in TabIndex order.
    ''' Each row's CampoBD is a five-letter type prefix followed by a one-based number; for example,
    ''' Numer12 places MisNumeros(11).
    ''' </summary>
    Public Sub CargaControles()
        Dim i As Integer
        Dim Nulimites As Long
        ReDim MisEtiquetas(mvarNumLabels - 1)
        For i = 0 To mvarNumLabels - 1
            MisEtiquetas(i) = New Label()
            MisEtiquetas(i).Parent = Panel1
        Next
        ReDim MisBoolenos(mvarNumBooleans - 1)
        For i = 0 To mvarNumBooleans - 1
            MisBoolenos(i) = New ComboBox
            MisBoolenos(i).Items.Add("Si")
            MisBoolenos(i).Items.Add("No")
            MisBoolenos(i).Parent = Panel1
        Next
        ReDim MisCombos(mvarNumCombos - 1)
        ReDim MisValoresCombos(mvarNumCombos - 1)
        For i = 0 To mvarNumCombos - 1
            MisCombos(i) = New ComboBox
            MisCombos(i).Parent = Panel1
        Next
        ReDim MisNumeros(mvarNumNumericos - 1)
        For i = 0 To mvarNumNumericos - 1
            MisNumeros(i) = New NumericUpDown
            MisNumeros(i).Parent = Panel1
        Next
        ReDim MisCadenas(mvarNumTextos - 1)
        For i = 0 To mvarNumTextos - 1
            MisCadenas(i) = New TextBox
            MisCadenas(i).Parent = Panel1
        Next

        ReDim MisFechasAux(mvarNumFechas - 1)
        ReDim MisFechas(mvarNumFechas - 1)
        For i = 0 To mvarNumFechas - 1
            MisFechasAux(i) = New TextBox
            MisFechasAux(i).Parent = Panel1

            MisFechas(i) = New DateTimePickerControl.DateTimePicker
        Next

        Dim Conex As SqlCeConnection
        Dim Comand As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Dim Sql As String
        Dim Campo As String
        Dim Indice As Integer
        Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()
        Sql = "SELECT Rubrica, CampoBd, Textos, TabIndex, ValorCombo FROM InfControles where Rubrica = " & mvarNumFicha & " ORDER BY TabIndex"
        Comand = New SqlCeCommand(Sql, Conex)
        Datos = Comand.ExecuteReader()
        Dim Cordenadas As Point
        ' Vertical position in pixels: it starts at 80 and grows by 24 for each input control.
        Indice = 80

        Dim Tipo As String
        Dim Qu As Integer
        Do While Datos.Read
            Campo = Strings.Left(Datos("CampoBD"), 5)
            Qu = CInt(Mid(Datos("CampoBD"), 6)) - 1
            Select Case Campo
                Case "Label"
                    ' Labels sit at x 2 on the current line without advancing it, so each label
                    ' lands beside the next input control in TabIndex order.
                    MisEtiquetas(Qu).Location = New Point(2, Indice)

                    MisEtiquetas(Qu).Width = 80

                    MisEtiquetas(Qu).Text = Datos("Textos")
                    MisEtiquetas(Qu).Font = New Font("Microsoft Sans Serif", 7, FontStyle.Regular)

                    MisEtiquetas(Qu).ForeColor = SystemColors.Highlight

                Case "Boole"
                    MisBoolenos(Qu).Location = New Point(88, Indice)
                    MisBoolenos(Qu).Width = 128

                    Indice = Indice + 24
                Case "Combo"
                    MisCombos(Qu).Location = New Point(88, Indice)

                    MisCombos(Qu).Width = 128
                    ' Reuses the open connection to load the list items for this ValorCombo key.
                    RellenaCombo(Datos("ValorCombo"), MisCombos(Qu), Conex)
                    MisValoresCombos(Qu) = Datos("ValorCombo")

                    Indice = Indice + 24
                Case "Numer"
                    MisNumeros(Qu).Location = New Point(88, Indice)
                    MisNumeros(Qu).Width = 128

                    MisNumeros(Qu).Text = "0"
                    MisNumeros(Qu).Value = 0
                    Indice = Indice + 24
                Case "Texto"
                    MisCadenas(Qu).Location = New Point(88, Indice)
                    MisCadenas(Qu).Width = 128

                    MisCadenas(Qu).Text = ""
                    Indice = Indice + 24
                Case "Fecha"
                    MisFechasAux(Qu).Location = New Point(88, Indice)
                    MisFechasAux(Qu).Width = 128

                    ' The picker copies the placeholder's location and size; the placeholder is
                    ' added and then swapped for the picker below.
                    MisFechas(Qu).Location = MisFechasAux(Qu).Location
                    MisFechas(Qu).Size = MisFechasAux(Qu).Size
                    MisFechas(Qu).Format = DateTimePickerControl.DateTimePickerFormat.Short
                    Indice = Indice + 24
            End Select
        Loop
        Datos.Close()
        Datos = Nothing
        Conex.Close()
        Conex = Nothing
        Comand = Nothing
        ' Controls join the panel grouped by type, not in TabIndex order.
        For i = 0 To mvarNumLabels - 1
            Panel1.Controls.Add(MisEtiquetas(i))
        Next
        For i = 0 To mvarNumBooleans - 1
            Panel1.Controls.Add(MisBoolenos(i))
        Next
        'AÑADIMOS LOS COMOBOS 
        For i = 0 To mvarNumCombos - 1
            Panel1.Controls.Add(MisCombos(i))
        Next
        'Añadimos los numericos
        For i = 0 To mvarNumNumericos - 1
            Panel1.Controls.Add(MisNumeros(i))
        Next
        'Añadimos las cadenas
        For i = 0 To mvarNumTextos - 1
            Panel1.Controls.Add(MisCadenas(i))
        Next
        'Añadimos las fechas

        For i = 0 To mvarNumFechas - 1
            Panel1.Controls.Add(MisFechasAux(i))
            ' Adding the picker through the placeholder's parent and then removing the placeholder
            ' leaves only the picker on the panel.
            MisFechasAux(i).Parent.Controls.Add(MisFechas(i))
            MisFechasAux(i).Parent.Controls.Remove(MisFechasAux(i))


        Next

    End Sub
    ''' <summary>
    ''' Scrolls the content by moving the panel up two pixels per scrollbar unit; for example, a
    ''' value of 30 puts its top at -60.
    ''' </summary>
    Private Sub vscPanel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vscPanel.ValueChanged
        Panel1.Top = vscPanel.Value * -2
    End Sub
    ''' <summary>
    ''' Reloads the data for the chosen axis unless loading is suppressed.
    ''' </summary>
    Private Sub CEjes_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CEjes.SelectedValueChanged
        If Not mvarNoCargues Then CambiaEje(Me.CEjes.Text)
    End Sub
    ''' <summary>
    ''' Fills a list with the Valor entries in Combos for the current record type and the given
    ''' element, sorted by Valor. The caller owns the connection and keeps it open.
    ''' </summary>
    Private Sub RellenaCombo(ByVal Elemento As String, ByRef MiCombo As ComboBox, ByVal Conexion As SqlCeConnection)
        Dim Cadena As String
        Dim Comando As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Cadena = "SELECT Combos.Ficha, Combos.Elemento, Combos.Valor FROM " & _
                "Combos WHERE (((Combos.Ficha)='" & mvarNumFicha & _
                "') AND ((Combos.Elemento)=@Elemento)) ORDER BY Combos.Valor;"
        Comando = New SqlCeCommand(Cadena, Conexion)
        Comando.Parameters.Add(New SqlCeParameter("@Elemento", "" & Elemento))
        Datos = Comando.ExecuteReader
        MiCombo.Items.Clear()
        Do While Datos.Read
            MiCombo.Items.Add(Datos("Valor"))
        Loop
        Datos.Close()
        Datos = Nothing
        Comando = Nothing
    End Sub
    ''' <summary>
    ''' Finds the Combos id for a list text. The query runs even when either argument is empty, but
    ''' its rows are read only when both are present; with several matches, the last one read wins.
    ''' </summary>
    Private Function DameIDCombo(ByVal Elemento As String, ByVal valor As String) As Long
        Dim Cadena As String
        Dim Comando As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim Datos As SqlCeDataReader
        Dim Comilla As String
        Dim ID As Long
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Conex = New SqlCeConnection(ConexionBD)
        Conex.Open()
        Comilla = "Select MiID FROM Combos WHERE (((Ficha)='" & mvarNumFicha & _
                  "') AND ((Elemento)=@Elemento" & _
                  ") AND ((Valor)=@Valor));"
        Comando = New SqlCeCommand(Comilla, Conex)
        Comando.Parameters.Add(New SqlCeParameter("@Elemento", "" & Elemento))
        Comando.Parameters.Add(New SqlCeParameter("@Valor", "" & valor))
        Datos = Comando.ExecuteReader
        If Elemento = "" Or valor = "" Then
            ID = 255
        Else
            ID = 255
            Do While Datos.Read
                ID = Datos("miid")
            Loop
        End If
        Datos.Close()
        Datos = Nothing
        Conex.Close()
        Conex = Nothing
        Return ID
    End Function
    ''' <summary>
    ''' Reverse of DameIDCombo: returns the Valor for an id within the current record type, or empty
    ''' text when none matches.
    ''' </summary>
    Private Function DameValorCombo(ByVal Id As Long) As String
        Dim Cadena As String
        Dim Comando As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim Datos As SqlCeDataReader
        Dim Comilla As String
        Dim Modifica As String
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Conex = New SqlCeConnection(ConexionBD)
        Conex.Open()
        Comilla = "Select Valor FROM Combos WHERE (((Ficha)='" & mvarNumFicha & _
                  "') AND ((miID)=" & Id & "));"
        Comando = New SqlCeCommand(Comilla, Conex)
        Datos = Comando.ExecuteReader
        Modifica = ""
        Do While Datos.Read
            Modifica = Datos("Valor")
        Loop
        Datos.Close()
        Datos = Nothing
        Conex.Close()
        Conex = Nothing
        Return Modifica
    End Function
    ''' <summary>
    ''' Returns the axis name for an id, or empty text when no axis has it.
    ''' </summary>
    Private Function DameValorEje(ByVal Id As Long) As String
        Dim Cadena As String
        Dim Comando As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim Datos As SqlCeDataReader
        Dim Comilla As String
        Dim Modifica As String
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Conex = New SqlCeConnection(ConexionBD)
        Conex.Open()

        Comilla = "SELECT mGuid, Nombre FROM Ejes WHERE mGuid = " & Id
        Comando = New SqlCeCommand(Comilla, Conex)
        Datos = Comando.ExecuteReader
        Modifica = ""
        Do While Datos.Read
            Modifica = Datos("Nombre")
        Loop
        Datos.Close()
        Datos = Nothing
        Conex.Close()
        Conex = Nothing
        Return Modifica
    End Function
    ''' <summary>
    ''' Reads the control counts for the record type from the first RubricasCon row; if there is
    ''' none, the counts keep their earlier values.
    ''' </summary>
    Private Sub CargaNumControles()
        Dim CadenaSQL As String
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Dim ConBD As SqlCeConnection
        Dim Cursor As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Dim Nris As Long

        ConBD = New SqlCeConnection(ConexionBD)
        ConBD.Open()
        CadenaSQL = "select * from RubricasCon where mGUID =" & mvarNumFicha

        Cursor = New SqlCeCommand(CadenaSQL, ConBD)
        Datos = Cursor.ExecuteReader
        Do While Datos.Read()
            mvarNumLabels = Datos("NumLabels")
            mvarNumBooleans = Datos("NumBoolean")
            mvarNumCombos = Datos("NumCombos")
            mvarNumFechas = Datos("NumFechas")
            mvarNumNumericos = Datos("NumNumericos")
            mvarNumTextos = Datos("NumTextos")
            Exit Do
        Loop
        Datos.Close()
        Datos = Nothing
        ConBD.Close()
        ConBD = Nothing

    End Sub
    ''' <summary>
    ''' Toolbar buttons by position: 0 first, 1 previous, 2 next, 3 last, 4 none, 5 new, 6 save, 7
    ''' delete. Nothing happens until an axis is chosen.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Cursor.Current = Cursors.WaitCursor

        Dim Redp As DialogResult
        Dim Deci As String
        Dim Item As System.Windows.Forms.ListViewItem
        Dim Nodo1, Min0 As TreeNode
        Dim FilaBorrar As DataRow
        If Not CEjes.Text = "" Then
            Select Case ToolBar1.Buttons.IndexOf(e.Button)
                Case 0
                    If Not mvarNuevo Then
                        iPosicActual = 0
                        CargaDatos()
                    End If
                Case 1
                    If Not mvarNuevo Then

                        ' Previous stops at the first row and next stops at the last, without
                        ' wrapping.
                        If iPosicActual = 0 Then
                        Else
                            iPosicActual = iPosicActual - 1
                            CargaDatos()
                        End If
                    End If
                Case 2
                    If Not mvarNuevo Then
                        If iPosicActual = oDataSet.Tables("CatalogoX").Rows.Count - 1 Then
                        Else
                            iPosicActual = iPosicActual + 1
                            CargaDatos()
                        End If
                    End If
                Case 3
                    If Not mvarNuevo Then
                        iPosicActual = oDataSet.Tables("CatalogoX").Rows.Count - 1
                        CargaDatos()
                    End If
                Case 4

                ' New only clears the form; no row exists until the record is saved.
                Case 5
                    LimpiaFormulario()
                    mvarNuevo = True
                Case 6
                    Redp = MessageBox.Show("Desea actualizar los datos", "Poket Gisel", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If Redp = DialogResult.Yes Then
                        ' New records get a fresh row with defaults, while edits write into the
                        ' existing row and close its edit. Either way, the change stays in the
                        ' DataSet until the adapter's Update runs.
                        If mvarNuevo Then
                            oDataRow = oDataSet.Tables("CatalogoX").NewRow
                            Cargaprevio(oDataRow)
                        Else
                            oDataRow = oDataSet.Tables("CatalogoX").Rows(iPosicActual)
                        End If
                        GrabaDatos(oDataRow)
                        If mvarNuevo Then
                            oDataSet.Tables("CatalogoX").Rows.Add(oDataRow)
                        Else
                            oDataSet.Tables("CatalogoX").Rows(iPosicActual).EndEdit()
                        End If
                        ' Reloading shows the row at iPosicActual, which is the added row only
                        ' when the table was empty before.
                        CargaDatos()

                        mvarNuevo = False
                    Else
                        ' Answering No discards the entered values and returns to the first
                        ' record, or stays in new mode when the axis has none.
                        iPosicActual = 0
                        mvarNuevo = False
                        CargaDatos()
                    End If
                Case 7
                    If Not mvarNuevo Then
                        Redp = MessageBox.Show("Desea actualizar los datos", "Poket Gisel", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If Redp = DialogResult.Yes Then
                            ' Unlike saving, a delete is written to the database at once, and the
                            ' view returns to the first row, or to new mode if no rows remain.
                            FilaBorrar = oDataSet.Tables("CatalogoX").Rows(iPosicActual)
                            FilaBorrar.Delete()
                            If oDataSet.HasChanges Then
                                oDataAdapter.Update(oDataSet, "CatalogoX")
                            End If
                            iPosicActual = 0
                            CargaDatos()
                        End If
                    End If
            End Select
        End If
        Cursor.Current = Cursors.Default
    End Sub
    Private mvarMisId() As Long
    ''' <summary>
    ''' Builds mvarMisId with the mguid of each Catalogo row for the current axis and record type.
    ''' The array is sized from a COUNT query, and ReDim with that count gives one slot more; for
    ''' example, 3 rows give indices 0 to 3, with the last left at 0.
    ''' </summary>
    Private Sub CargaIDs()
        Dim CadenaSQL As String
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Dim ConBD As SqlCeConnection
        Dim Cursor As SqlCeCommand
        Dim Datos As SqlCeDataReader
        Dim Cuantos As Long
        Dim mitaye As DataTable
        Dim Nris As Integer

        ConBD = New SqlCeConnection(ConexionBD)
        ConBD.Open()
        CadenaSQL = "SELECT IdEje, CodigoFicha, COUNT(mGUID) AS MiCuenta " & _
                "FROM Catalogo GROUP BY IdEje, CodigoFicha HAVING ideje = " & mvarGuidEje & _
                " and  codigoficha = " & mvarNumFicha
        Cursor = New SqlCeCommand(CadenaSQL, ConBD)
        Datos = Cursor.ExecuteReader
        Do While Datos.Read()
            ' With no matching group the count stays 0, and the array gets a single slot.
            Cuantos = Datos("MiCuenta")
        Loop
        Datos.Close()
        CadenaSQL = "select mguid from catalogo where ideje = " & mvarGuidEje & " and  codigoficha = " & mvarNumFicha
        Cursor = New SqlCeCommand(CadenaSQL, ConBD)
        Datos = Cursor.ExecuteReader
        ReDim mvarMisId(Cuantos)
        Nris = 0
        Do Until Datos.Read = False
            mvarMisId(Nris) = Datos("MGuid")
            Nris = Nris + 1
        Loop
        Datos.Close()
        Datos = Nothing
        ConBD.Close()
        ConBD = Nothing
    End Sub

    ''' <summary>
    ''' Shows the whole seconds between the given time and now; for example, 10:00:00 to 10:00:05
    ''' shows 5.
    ''' </summary>
    Public Sub MiHora(ByVal horita As System.DateTime)
        Dim Ahora As DateTime = Now
        MessageBox.Show(DateDiff(DateInterval.Second, horita, Ahora, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
    End Sub
    ''' <summary>
    ''' Switches to the axis with the given name. It flushes pending changes for the previous axis,
    ''' looks up the new axis GUID, and refills CatalogoX with that axis's rows for the current
    ''' record type. An unknown name keeps the previous GUID.
    ''' </summary>
    Public Sub CambiaEje(ByVal MiEje As String)
        Dim CadenaSQL As String
        Cursor.Current = Cursors.WaitCursor
        LimpiaFormulario()
        Const ConexionBD = "data source=\My Documents\InventarioP.sdf"
        Dim ConBD As SqlCeConnection
        Dim TableName As String
        Dim RegAct As Integer
        Dim SqlBuilder As Object
        Dim Comando As SqlCeCommand
        Dim Datos As SqlCeDataReader
        ' The flush has to come before the dataset is replaced, or unsaved edits to the previous
        ' axis would be lost.
        If Not (oDataAdapter Is Nothing) Then
            TableName = "CatalogoX"
            RegAct = oDataAdapter.Update(oDataSet, TableName)
            oDataSet.Clear()
        End If
        ConBD = New SqlCeConnection(ConexionBD)
        ConBD.Open()
        CadenaSQL = "select mguid from ejes where nombre = @Nombre"
        Comando = New SqlCeCommand(CadenaSQL, ConBD)
        Comando.Parameters.Add(New SqlCeParameter("@Nombre", "" & MiEje))
        Datos = Comando.ExecuteReader
        Do While Datos.Read
            mvarGuidEje = Datos("mguid")

        Loop
        Datos.Close()
        ' The column list sets the upper limit for each control type: 7 yes/no, 9 lists, 3 dates,
        ' 21 numbers and 15 texts.
        mvarSQL = "SELECT mGUID, IdEje, PK, CodigoFicha, Boole1, Boole2, Boole3, Boole4, Boole5, Boole6, Boole7, Combo1, Combo2, Combo3, Combo4, Combo5, Combo6, Combo7, Combo8, Combo9, Fecha1, Fecha2, Fecha3, Numer1, Numer2, Numer3, Numer4, Numer5, Numer6, Numer7, Numer8, Numer9, Numer10, Numer11, Numer12, Numer13, Numer14, Numer15, Numer16, Numer17, Numer18, Numer19, Numer20, Numer21, Texto1, Texto2, Texto3, Texto4, Texto5 , Texto6, Texto7, Texto8, Texto9, Texto10, Texto11, Texto12, Texto13, Texto14, Texto15 " & _
        "FROM Catalogo where ideje = " & mvarGuidEje & _
        " and  codigoficha = " & mvarNumFicha
        oDataAdapter = New SqlCeDataAdapter(mvarSQL, ConBD)
        ' The command builder attaches insert, update and delete commands generated from this
        ' select to the adapter, and later Update calls rely on them.
        SqlBuilder = New SqlCeCommandBuilder(oDataAdapter)
        oDataSet = New DataSet()
        oDataAdapter.Fill(oDataSet, "CatalogoX")
        ConBD.Close()
        ConBD = Nothing
        iPosicActual = 0
        ' With NoCargues set, the rows are loaded but the controls stay cleared.
        If Not mvarNoCargues Then CargaDatos()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Shows the stored axis name in CEjes and then re-enables loading; the name is set while
    ''' NoCargues is still True.
    ''' </summary>
    Public Sub PonEje()
        CEjes.Text = mvarEje
        CEjes.Refresh()
        mvarNoCargues = False
    End Sub

    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Click

    End Sub

End Class
