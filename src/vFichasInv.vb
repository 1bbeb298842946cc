Imports System.Data.SqlServerCe
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Text


Public Class vFichasInv
    Inherits System.Windows.Forms.Form
#Region " Código generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' Icono value last loaded or saved for each row, indexed by its position in Lista. The
    ''' toolbar handler compares against it, so rows must stay in load order. It holds one slot
    ''' per row loaded.
    ''' </summary>
    Private mvarMisIconos(100) As Long

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub
#End Region

    Private Sub vFichasInv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Lista.Activation = System.Windows.Forms.ItemActivation.OneClick
        Lista.View = View.Details
        Lista.Columns.Add("", 20, HorizontalAlignment.Left)
        Lista.Columns.Add("Ficha", 200, HorizontalAlignment.Left)
        Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Regular)
        Lista.ForeColor = SystemColors.Highlight

        CargaFichas()

        Cursor.Current = Cursors.Default
    End Sub
    Private Sub CargaFichas()
        Dim strValor As String
        Dim mCmd As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim CadSQL As String
        Dim lstMagen As ListViewItem
        Dim i As Integer
        Dim oReader As SqlCeDataReader

        ' All sheets are listed, active or not. Ordering by valor fixes the row order that
        ' mvarMisIconos is indexed by.
        CadSQL = "select * from RubricasCon order by valor"
        Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()
        mCmd = New SqlCeCommand(CadSQL, Conex)
        oReader = mCmd.ExecuteReader()
        i = 0
        While (oReader.Read = True)
            lstMagen = New ListViewItem
            ' The item text carries mguid, which the toolbar handler reads back as the key for its
            ' update.
            lstMagen.Text = oReader.Item("mguid")
            ReDim Preserve mvarMisIconos(i)
            mvarMisIconos(i) = oReader.Item("icono")
            i = i + 1
            strValor = oReader.Item("valor")
            lstMagen.SubItems.Add(strValor)

            ' Icono 0 marks an active sheet and shows as a checked box; any other value leaves the
            ' box clear.
            If (oReader.Item("Icono") = 0) Then
                lstMagen.Checked = True
            End If
            Lista.Items.Add(lstMagen)
        End While
        Lista.Refresh()
        oReader.Close()
        oReader = Nothing
        Conex.Close()
        Conex = Nothing

    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Cursor.Current = Cursors.WaitCursor
        Dim Conex As SqlCeConnection
        Dim mCmd As SqlCeCommand
        Dim i As Integer
        Dim lstMagen As ListViewItem
        Dim strSQL As String
        Dim mStado As Integer


        If (System.IO.File.Exists("\My Documents\InventarioP.sdf")) Then
            Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
            Conex.Open()
            i = 0
            ' Items are walked in the same order CargaFichas filled mvarMisIconos, so i pairs each
            ' row with its loaded Icono.
            For Each lstMagen In Lista.Items
                If (lstMagen.Checked() = True) Then
                    mStado = 0
                Else
                    mStado = 1
                End If
                ' Only rows whose box state differs from the last loaded or saved value are
                ' written. A row loaded with 1 and now checked gets Icono = 0.
                If (mStado <> mvarMisIconos(i)) Then
                    strSQL = "Update RubricasCon set Icono = @Icono WHERE (MGuid = @MGuid)"

                    mCmd = New SqlCeCommand(strSQL, Conex)
                    mCmd.CommandType = CommandType.Text
                    mCmd.Parameters.AddWithValue("@Icono", mStado)
                    ' SubItems(0) is the item text, that is the mguid.
                    mCmd.Parameters.AddWithValue("@MGuid", CLng(lstMagen.SubItems(0).Text))
                    mCmd.ExecuteNonQuery()
                    mvarMisIconos(i) = mStado

                End If
                i = i + 1
            Next

        End If

        Conex.Close()

        Cursor.Current = Cursors.Default
    End Sub

    Public Sub GuardaFichas()
        Dim FicheroS As System.IO.StreamWriter
        Dim nomFichero As String
        Dim codSQL As String
        Dim Conex As SqlCeConnection
        Dim mCmd As SqlCeCommand
        Dim registro As String
        Dim oReader As SqlCeDataReader

        Cursor.Current = Cursors.WaitCursor

        If Not Directory.Exists("\My Documents\compe-data") Then
            Directory.CreateDirectory("\My Documents\compe-data")
        End If

        registro = Format(Now, "ddMMyy")

        nomFichero = "\My Documents\compe-data\Fichas.txt"
        ' False overwrites any earlier export. Encoding.Unicode writes the file as UTF-16.
        FicheroS = New IO.StreamWriter(nomFichero, False, Encoding.Unicode)

        ' Seleccionar las pregunta y ficha

        codSQL = "SELECT mGUID, Valor FROM RubricasCon WHERE Icono = 0 ORDER BY mGUID"

        Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()

        mCmd = New SqlCeCommand(codSQL, Conex)
        oReader = mCmd.ExecuteReader()

        While oReader.Read = True
            ' One line per active sheet: mGuid, a tab, then Valor.
            registro = oReader.Item("mGuid") & vbTab & oReader.Item("Valor")
            FicheroS.WriteLine(registro)

        End While

        FicheroS.Close()
        oReader.Close()
        Conex.Close()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub vFichasInv_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The export reads the database, so checkbox changes reach the file only if the toolbar
        ' button was pressed before closing.
        GuardaFichas()
    End Sub
End Class
