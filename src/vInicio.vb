' Lists the enabled sheets in RubricasCon (Icono = 0) and opens a vFichas form for the one the
' user picks. On load, the list view is configured and filled from the SQL Server CE database.
' Clicking a row passes its mguid and name to a new vFichas. AbreFicha opens a sheet directly by
' id and also passes an axis and inventory id. The last opened form and the last activated sheet
' id are kept in fields, and CargaNumControles reads them to copy that sheet's control counts into
' the form.
Imports System.Data.SqlServerCe
Imports System.Drawing
Imports System.Windows.Forms

Public Class vInicio
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region

#Region "Declaraciones"
    ''' <summary>
    ''' Holds only the most recently opened vFichas; each activation or AbreFicha call replaces it.
    ''' </summary>
    Private formulario As vFichas
    ''' <summary>
    ''' The mguid of the last row activated in Lista; AbreFicha does not change it.
    ''' </summary>
    Private mvarNumFicha As Integer

#End Region

    Private Sub vInicio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor
        Lista.Activation = ItemActivation.OneClick
        Lista.View = View.Details
        Lista.Columns.Add("ID", 20, HorizontalAlignment.Left)
        Lista.Columns.Add("Ficha", 200, HorizontalAlignment.Left)
        Lista.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
        Lista.ForeColor = SystemColors.Highlight

        CargaFichas()
        Cursor.Current = Cursors.Default
    End Sub 'vInicio_Load
    Private Sub CargaFichas()
        Dim strValor As String
        Dim mCmd As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim CadSQL As String
        Dim lstMagen As ListViewItem
        Dim oReader As SqlCeDataReader

        ' Only sheets left checked in vFichasInv (saved there as Icono = 0) appear here, sorted by
        ' name.
        CadSQL = "select * from RubricasCon where icono = 0 order by valor"
        Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()
        mCmd = New SqlCeCommand(CadSQL, Conex)
        oReader = mCmd.ExecuteReader()
        While (oReader.Read = True)
            lstMagen = New ListViewItem
            ' The first column carries the mguid as text; Lista_ItemActivate converts it back to
            ' Long.
            lstMagen.Text = oReader.Item("mguid")
            strValor = oReader.Item("valor")
            lstMagen.SubItems.Add(strValor)
            lstMagen.ImageIndex = 0
            Lista.Items.Add(lstMagen)
        End While
        Lista.Refresh()
        oReader.Close()
        oReader = Nothing
        Conex.Close()
        Conex = Nothing

    End Sub

    Private Sub Lista_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lista.ItemActivate
        Cursor.Current = Cursors.WaitCursor

        Dim lstMagen As ListViewItem
        Dim strNombre As String
        Dim lngMiGuid As Long

        ' The loop keeps the last selected item it meets; if none is selected, the name stays
        ' Nothing and the id stays 0.
        For Each lstMagen In Lista.Items
            If (lstMagen.Selected = True) Then

                strNombre = lstMagen.SubItems(1).Text
                lngMiGuid = lstMagen.Text
            End If
        Next
        mvarNumFicha = lngMiGuid
        formulario = New vFichas
        formulario.NomFicha = strNombre

        formulario.CodigoFicha(lngMiGuid)
        formulario.Show()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes into formulario for the row mvarNumFicha, so it needs a form created and an id set
    ''' beforehand; Exit While means only the first matching row is copied.
    ''' </summary>
    Private Sub CargaNumControles()
        Dim CadSQL As String
        Dim mCmd As SqlCeCommand
        Dim Conex As SqlCeConnection
        Dim oreader As SqlCeDataReader

        Conex = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()
        CadSQL = "select * from RubricasCon where mGUID =" & mvarNumFicha
        mCmd = New SqlCeCommand(CadSQL, Conex)
        oreader = mCmd.ExecuteReader()
        While (oreader.Read = True)
            formulario.NunEtiquetas = oreader.Item("NumLabels")
            formulario.NumBooleanos = oreader.Item("NumBoolean")
            formulario.NumCombos = oreader.Item("NumCombos")
            formulario.NumFechas = oreader.Item("NumFechas")
            formulario.NumNumericos = oreader.Item("NumNumericos")
            formulario.NumTextos = oreader.Item("NumTextos")
            Exit While
        End While

        oreader.Close()
        oreader = Nothing
        Conex.Close()
        Conex = Nothing

    End Sub

    Public Sub AbreFicha(ByVal Ficha As String, ByVal idFicha As Long, ByVal IdEje As Long, ByVal IdInventario As Long)
        Cursor.Current = Cursors.WaitCursor

        formulario = New vFichas
        formulario.NomFicha = Ficha

        formulario.CodigoFicha(idFicha)
        formulario.Show()

        ' The axis and inventory values are given to the form after Show, so they reach a form
        ' already on screen.
        formulario.NumEje = IdEje
        formulario.NumInventario(IdInventario)
        Cursor.Current = Cursors.Default
    End Sub
End Class
