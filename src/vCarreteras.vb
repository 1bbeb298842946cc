' Keeps a single-record editor for the road axes stored in the ejes table of a local SQL Server CE
' database. On load, the form fills a DataSet table named EjesX and shows one row at a time,
' indexed by iPosicActual. The toolbar moves between rows, clears the form for a new entry, saves
' the form into a row, or deletes a row. Edits stay in the DataSet until a delete or the form's
' closing calls the adapter's Update. On close, the form also exports every axis key and name to a
' tab-separated text file.
Imports System.Data.SqlServerCe

Public Class vCarreteras
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#Region "Eventos"
    ''' <summary>
    ''' The adapter and DataSet hold the EjesX rows and their pending changes for as long as the
    ''' form is open; mvarNuevo marks that the form holds an unsaved new entry, which blocks
    ''' navigation and deletion.
    ''' </summary>
    Dim oDataAdapter As SqlCeDataAdapter
    Dim oDataSet As DataSet
    Dim oDataRow As DataRow
    Dim iPosicActual As Long
    Dim mvarNuevo As Boolean = False
    ''' <summary>
    ''' Holds the next key to assign to a new row, starting at the highest stored mguid plus one.
    ''' </summary>
    Dim mvarNumElementos As Long

    Private Sub vCarreteras_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Me.Text = "GeoInventarioPDA"
        ' The item order matches the Tipo codes 0 to 3 used by CargaDatos and GrabaDatos.
        cTipo.Items.Add("Autopista")
        cTipo.Items.Add("Autovia")
        cTipo.Items.Add("Via Rapida")
        cTipo.Items.Add("Carretera Concencional")

        LimpiaFormulario()
        ' The next key is read before the table is loaded, so it reflects the database as it
        ' stands now.
        mvarNumElementos = DameGuid()

        ' If an adapter already exists, its pending changes are written before the data is
        ' reloaded.
        If Not (oDataAdapter Is Nothing) Then
            Dim iRowsUpdate As Integer

            Const sEntidadMtoDS As String = "EjesX"
            iRowsUpdate = oDataAdapter.Update(oDataSet, sEntidadMtoDS)
            oDataSet.Clear()
        End If

        Dim sConn As String = "data source=\My Documents\InventarioP.sdf"
        'Inicializar Conexión
        Dim oConn As SqlCeConnection = New SqlCeConnection(sConn)
        oConn.Open()

        Dim sSQL As String = "select * from ejes order by nombre"

        oDataAdapter = New SqlCeDataAdapter(sSQL, oConn)
        ' The command builder derives insert, update and delete commands from the select, which is
        ' what lets the later Update calls persist the DataSet's changes.
        Dim cBuilder As New SqlCeCommandBuilder(oDataAdapter)
        oDataSet = New DataSet
        Dim ix As Integer = oDataAdapter.Fill(oDataSet, "EjesX")

        ' The connection can be closed after Fill because the adapter opens it again when Update
        ' runs.
        oConn.Close()
        oConn = Nothing
        iPosicActual = 0
        CargaDatos()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The button index selects the action, so the toolbar's button order must stay as these
        ' cases expect.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)  'Controla Opc seleccionada
            Case 0  'Primero
                If Not mvarNuevo Then
                    iPosicActual = 0
                    CargaDatos()
                End If
            Case 1  'Anterior
                If Not mvarNuevo Then
                    If iPosicActual = 0 Then
                    Else
                        iPosicActual = iPosicActual - 1
                        CargaDatos()
                    End If
                End If
            Case 2  'siguiente
                If Not mvarNuevo Then
                    ' Moving forward stops at the last row; moving back stops at row 0.
                    If iPosicActual = oDataSet.Tables("EjesX").Rows.Count - 1 Then
                    Else
                        iPosicActual = iPosicActual + 1
                        CargaDatos()
                    End If
                End If
            Case 3  'Ultimo
                If Not mvarNuevo Then
                    iPosicActual = oDataSet.Tables("EjesX").Rows.Count - 1
                    CargaDatos()
                End If
            Case 4  'Separador
            Case 5  'Nuevo
                LimpiaFormulario()
                mvarNuevo = True

            Case 6  'Actualizar
                Dim sMsg As String = "Desea actualizar los datos"
                Dim oResp As DialogResult = MessageBox.Show(sMsg, "GeoInventarioPDA", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If oResp = DialogResult.Yes Then
                    If mvarNuevo Then
                        ' A new row gets type-based defaults from Cargaprevio first, so each
                        ' column holds a value before GrabaDatos overwrites the mapped fields.
                        oDataRow = oDataSet.Tables("EjesX").NewRow
                        Cargaprevio(oDataRow)
                    Else
                        ' An existing row is edited in place at the current position.
                        oDataRow = oDataSet.Tables("EjesX").Rows(iPosicActual)
                    End If
                    GrabaDatos(oDataRow)
                    Dim bNuevReg As Boolean
                    If mvarNuevo Then
                        oDataSet.Tables("EjesX").Rows.Add(oDataRow)
                        bNuevReg = True
                    Else
                        ' EndEdit commits the field changes on the row. The database is updated
                        ' only later, by Borrar or Closing.
                        oDataSet.Tables("EjesX").Rows(iPosicActual).EndEdit()
                    End If
                    If bNuevReg = True Then
                        ' After an insert the view returns to the first row instead of the row
                        ' just added.
                        iPosicActual = 0
                    End If
                    CargaDatos()
                    mvarNuevo = False
                Else
                    ' With no rows, CargaDatos leaves the form in new mode.
                    iPosicActual = 0
                    mvarNuevo = False
                    CargaDatos()
                End If
            Case 7  'Borrar
                If Not mvarNuevo Then
                    Dim sMsg As String = "Desea eliminar el Registro"
                    Dim oResp As DialogResult = MessageBox.Show(sMsg, "GeoInventarioPDA", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If oResp = DialogResult.Yes Then
                        Dim dRow As DataRow
                        dRow = oDataSet.Tables("EjesX").Rows(iPosicActual)
                        ' Delete only marks the row. Update then sends this deletion along with
                        ' any inserts or edits still pending.
                        dRow.Delete()
                        If oDataSet.HasChanges Then
                            Dim iRowsUpdate As Integer
                            Const sEntidadMtoDS As String = "EjesX"
                            iRowsUpdate = oDataAdapter.Update(oDataSet, sEntidadMtoDS)
                        End If
                        iPosicActual = 0
                        CargaDatos()
                    End If
                End If
        End Select

    End Sub

#End Region

#Region "Funciones y Procedimientos"
    Private Sub CargaDatos()
        LimpiaFormulario()
        Dim dRow As DataRow
        ' With rows present, the row at iPosicActual fills the controls; with none, the form
        ' switches to new mode.
        If oDataSet.Tables("EjesX").Rows.Count > 0 Then
            dRow = oDataSet.Tables("EjesX").Rows(iPosicActual)
            Me.tGuid.Text = dRow.Item("mguid")
            Me.tNombre.Text = dRow.Item("Nombre")

            tPKIni.Text = dRow.Item("PKInicial")
            tDistIni.Text = dRow.Item("MetrosInicial")
            tPKFin.Text = dRow.Item("PKFinal")
            tDistFin.Text = dRow.Item("MetrosFinal")
            ' Tipo codes 0 to 3 map to the combo texts. Any other code, including the 255 that
            ' GrabaDatos writes, leaves the combo blank.
            Select Case dRow.Item("Tipo")
                Case 0
                    cTipo.Text = "Autopista"
                Case 1
                    cTipo.Text = "Autovia"
                Case 2
                    cTipo.Text = "Via Rapida"
                Case 3
                    cTipo.Text = "Carretera Concencional"
                Case Else
                    cTipo.Text = ""
            End Select

            'Cálculo el nro de regs.
            mvarNuevo = False
            ' For example, position 2 in a five-row table shows " Registro (3 de 5)".
            Me.Text = " Registro (" & iPosicActual + 1 & _
                      " de " & oDataSet.Tables("EjesX").Rows.Count & ")"
        Else
            mvarNuevo = True
            Me.Text = " Registro (0 de 0)"
        End If
        dRow = Nothing

    End Sub

    Private Sub GrabaDatos(ByRef oDataRow As DataRow)
        Dim mbguid As Long
        ' A new row takes the pending key; an existing row keeps its own.
        If mvarNuevo Then
            mbguid = mvarNumElementos
        Else
            mbguid = oDataRow.Item("MGuid")
        End If
        ' For example, if the highest stored mguid is 41, the first insert gets 42. The counter
        ' advances after every save, edits included, so the next insert gets at least 43.
        oDataRow.Item("mguid") = mbguid
        oDataRow.Item("Nombre") = tNombre.Text
        oDataRow.Item("PKInicial") = Me.tPKIni.Text
        oDataRow.Item("MetrosInicial") = Me.tDistIni.Text
        oDataRow.Item("PKFinal") = Me.tPKFin.Text
        oDataRow.Item("MetrosFinal") = Me.tDistFin.Text
        Dim nT As Long
        Select Case Me.cTipo.Text
            Case "Autopista"
                nT = 0
            Case "Autovia"
                nT = 1
            Case "Via Rapida"
                nT = 2
            Case "Carretera Concencional"
                nT = 3
            Case Else
                ' Text that matches no combo item is stored as 255.
                nT = 255

        End Select
        oDataRow.Item("Tipo") = nT
        mvarNumElementos = mvarNumElementos + 1
    End Sub

    Private Sub Cargaprevio(ByRef oDataRow As DataRow)
        Dim odataColumn As DataColumn
        Dim ix As Integer
        For ix = 0 To oDataSet.Tables("EjesX").Columns.Count - 1
            odataColumn = oDataSet.Tables("EjesX").Columns(ix)
            ' Auto-increment columns are left for the table to fill. Every other column gets a
            ' placeholder by type: strings get the column's own name, numbers get zero, and dates
            ' get the current time.
            If Not odataColumn.AutoIncrement Then
                Select Case odataColumn.DataType.ToString
                    Case "System.String"
                        oDataRow(ix) = odataColumn.ColumnName
                    Case "System.Boolean"
                        oDataRow(ix) = False
                    Case "System.Byte", "System.SByte"
                        oDataRow(ix) = CByte(0)
                    Case "System.Char"
                        oDataRow(ix) = " "c
                    Case "System.DateTime", "System.TimeSpam"
                        oDataRow(ix) = Now
                    Case "System.Decimal", "System.Double", "System.Single"
                        oDataRow(ix) = 0
                    Case Else
                        ' Integer types are matched by name prefix, so signed and unsigned sizes
                        ' are both set to zero. A type matched by no case leaves its column unset.
                        If odataColumn.DataType.ToString.IndexOf("System.Int") > -1 Then
                            oDataRow(ix) = 0
                        ElseIf odataColumn.DataType.ToString.IndexOf("System.UInt") > -1 Then
                            oDataRow(ix) = 0
                        End If
                End Select
            End If
        Next
    End Sub

    Private Sub LimpiaFormulario()
        Me.tGuid.Text = ""
        Me.tNombre.Text = ""
        ' The numeric controls are reset through Value rather than Text.
        Me.tPKIni.Value = 0
        Me.tDistIni.Value = 0
        Me.tPKFin.Value = 0
        Me.tDistFin.Value = 0
        Me.cTipo.SelectedIndex = -1
    End Sub

    Private Sub vCarreteras_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Pending DataSet changes are written before the export, so the text file reflects what
        ' was just saved.
        If Not (oDataAdapter Is Nothing) Then
            Dim iRowsUpdate As Integer

            Const sEntidadMtoDS As String = "EjesX"
            iRowsUpdate = oDataAdapter.Update(oDataSet, sEntidadMtoDS)
            oDataSet.Clear()
        End If
        oDataAdapter = Nothing
        oDataSet = Nothing
        oDataRow = Nothing
        GuardaEjes()
    End Sub

    Private Function DameGuid() As Long

        Dim sSQL As String

        Dim sConn As String = "data source=\My Documents\InventarioP.sdf"
        'Inicializar Conexión
        Dim oConn As SqlCeConnection = New SqlCeConnection(sConn)
        oConn.Open()

        ' Keys are read in descending order and only the first row is taken, so the result is the
        ' highest mguid plus one. An empty table gives 0 + 1 = 1.
        sSQL = "select mguid from ejes order by mguid desc"

        Dim oCmd As SqlCeCommand = New _
            SqlCeCommand(sSQL, oConn)

        Dim oDataReader As SqlCeDataReader
        oDataReader = oCmd.ExecuteReader()
        Dim ix As Long
        While oDataReader.Read()
            ix = oDataReader.Item("mguid")
            Exit While
        End While
        DameGuid = ix + 1
        oDataReader.Close()
        oDataReader = Nothing
        oConn.Close()
        oConn = Nothing
        oCmd = Nothing
    End Function

    Public Sub GuardaEjes()
        'Guarda las Carreteras en un archivo Plano
        Dim oSW As System.IO.StreamWriter

        Cursor.Current = Cursors.WaitCursor
        'crear el directorio de datos

        If (Not System.IO.Directory.Exists("\My Documents\calvoro-data")) Then
            System.IO.Directory.CreateDirectory("\My Documents\calvoro-data")
        End If
        ' crear y abrir los archivos
        Dim FECHA As String
        ' FECHA receives a date string here, but it is reused as the output line buffer, and each
        ' written line replaces this value.
        FECHA = Format(DateTime.Now, "ddMMyy")

        Dim RutaP As String
        RutaP = "\My Documents\calvoro-data\Carreteras.txt"
        ' Passing False overwrites any existing file, which is written in Unicode.
        oSW = New System.IO.StreamWriter(RutaP, False, System.Text.Encoding.Unicode)

        Dim sSQL As String
        sSQL = "SELECT mGuid, Nombre FROM Ejes ORDER BY mGuid"

        Dim oConnCab As SqlCeConnection = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        oConnCab.Open()

        Dim oCmdCab As SqlCeCommand = New _
            SqlCeCommand(sSQL, oConnCab)
        Dim oDataReaderCab As SqlCeDataReader = oCmdCab.ExecuteReader()

        While oDataReaderCab.Read()
            ' Each output line is the key, a tab, and the name, in ascending key order.
            FECHA = CStr(oDataReaderCab.Item("mGuid")) & vbTab & CStr(oDataReaderCab.Item("Nombre"))
            oSW.WriteLine(FECHA)
        End While

        'Cerrar archivos
        oSW.Close()

        'Cerrar Conexiones
        oDataReaderCab.Close()
        oConnCab.Close()
        Cursor.Current = Cursors.Default

    End Sub

#End Region

End Class
