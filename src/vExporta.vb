' Lists record templates from the local InventarioP database and, when the export button is
' pressed, writes the catalogue entries of the selected template to a tab-separated text file.
' Loading fills the list from RubricasCon. The click handler reads the template's field
' definitions from InfControles and builds a header line and a SELECT statement from them. It then
' runs that query and writes one line per row. The header and the query columns are built in the
' same loop, so they stay in the same order.
Imports System.Data.SqlServerCe
Imports System.IO

Partial Public Class vExporta

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Private Sub vExporta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Lista.Activation = ItemActivation.OneClick
        Lista.View = View.Details
        ' Column 0 holds the mguid that bExporta_Click later reads as IdFicha, and column 1 shows
        ' the valor text.
        Lista.Columns.Add("ID", 20, HorizontalAlignment.Left)
        Lista.Columns.Add("Ficha", 200, HorizontalAlignment.Left)

        Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 7, _
      System.Drawing.FontStyle.Regular)
        Lista.ForeColor = System.Drawing.Color.Teal

        CargaFichas()
        Cursor.Current = Cursors.Default

    End Sub
    Private Sub CargaFichas()

        Dim miCn As SqlCeConnection = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        miCn.Open()
        ' Only rows with icono = 0 are listed, sorted by their valor text.
        Dim cmd As SqlCeCommand = _
            New SqlCeCommand("select * from RubricasCon where icono = 0 order by valor", miCn)
        Dim Rd As SqlCeDataReader = cmd.ExecuteReader()

        Dim Itemx As ListViewItem
        Dim minombre As String
        While (Rd.Read())
            Itemx = New ListViewItem
            Itemx.Text = Rd("mguid")

            minombre = Rd("valor")
            Itemx.SubItems.Add(minombre)
            Itemx.ImageIndex = 0
            Lista.Items.Add(Itemx)

        End While

        Lista.Refresh()
        Rd.Close()
        Rd = Nothing
        miCn.Close()
        miCn = Nothing
    End Sub

    Private Sub bExporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bExporta.Click
        Cursor.Current = Cursors.WaitCursor
        Dim fecha, nfichero, minombre, midato As String
        Dim IdFicha As Long
        ' If several items are selected, the last one wins. If none is selected, nfichero stays
        ' Nothing and nothing is exported, so the day's file is left as it is.
        For Each Itemx As ListViewItem In Me.Lista.Items
            If (Itemx.Selected = True) Then
                nfichero = Itemx.SubItems(1).Text
                IdFicha = Itemx.Text
            End If
        Next Itemx
        If nfichero Is Nothing Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        fecha = Format(DateTime.Now, "ddMMyy")
        ' The name depends only on the day, and the writer below opens with append set to False,
        ' so a second export on the same day replaces the first file.
        nfichero = "\My Documents\envio" & fecha & ".txt"

        Dim Fich As StreamWriter
        Fich = New System.IO.StreamWriter(nfichero, False)

        Dim miCmd, strSql As String
        miCmd = "SELECT CampoBd, Textos FROM InfControles WHERE (Rubrica = " & IdFicha & " ) " & _
        " ORDER BY CampoBd"


        Dim miCn As SqlCeConnection = New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        miCn.Open()
        Dim comm As SqlCeCommand = New SqlCeCommand(miCmd, miCn)
        Dim Rd As SqlCeDataReader = comm.ExecuteReader()

        ' From here nfichero is reused, first to collect the LEFT OUTER JOIN clauses and later to
        ' hold each output line.
        nfichero = ""
        Dim i As Long = 1
        Dim Id As Integer
        ' Road name and PK are always the first two columns. Each field added below goes to both
        ' strSql and minombre, so the header and the data columns line up.
        strSql = "SELECT Ejes.Nombre, Catalogo.PK"
        minombre = "Carretera"
        minombre += vbTab & "Pk"
        While (Rd.Read())
            ' The first five characters of CampoBd pick the field kind. Combo5 gives Combo and is
            ' joined to Combos. Label1 gives Label and is left out of both the header and the
            ' query. Anything else is selected directly from Catalogo.
            midato = Mid(Rd("CampoBD"), 1, 5)
            Select Case midato
                Case "Combo"
                    minombre = minombre & vbTab & Rd("Textos")
                    ' Each combo field is joined on its own Catalogo column. The first join uses
                    ' the plain Combos name and later ones an alias, e.g. the second combo read,
                    ' Combo5, gives Combos_2.Valor AS MiCombo2 on Catalogo.Combo5.
                    If i = 1 Then
                        strSql = strSql & ",Combos.Valor AS MiCombo" & i
                        nfichero = nfichero & "  LEFT OUTER JOIN Combos ON Catalogo." & Rd("CampoBD") & " = Combos.miID"
                    Else
                        strSql = strSql & ",Combos_" & i & ".Valor AS MiCombo" & i
                        nfichero = nfichero & "  LEFT OUTER JOIN Combos Combos_" & i & " ON Catalogo." & Rd("CampoBD") & " = Combos_" & i & ".miID"
                    End If
                    i = i + 1
                Case "Label"

                Case Else
                    minombre = minombre & vbTab & Rd("Textos")
                    strSql = strSql & "," & Rd("CampoBD")

            End Select
        End While
        Rd.Close()

        Fich.WriteLine(minombre)
        ' The combo joins collected in nfichero come after the Ejes join. Rows are limited to the
        ' selected template and ordered by road name, then PK.
        strSql = strSql & " FROM Catalogo INNER JOIN Ejes ON Catalogo.IdEje = Ejes.MGuid "
        strSql = strSql & nfichero
        strSql = strSql & " WHERE(Catalogo.CodigoFicha = " & IdFicha & ")"
        strSql = strSql & " ORDER BY Ejes.Nombre, Catalogo.PK"

        comm = New SqlCeCommand(strSql, miCn)
        Rd = comm.ExecuteReader()
        Dim primero As Boolean
        While (Rd.Read())
            primero = True
            ' Values are written in query order, separated by tabs, with no leading tab.
            For Id = 0 To Rd.FieldCount - 1
                If primero Then
                    nfichero = Rd(Id)
                    primero = False
                Else
                    nfichero = nfichero & vbTab & Rd(Id)
                End If
            Next

            Fich.WriteLine(nfichero)

        End While
        Fich.Close()
        Rd.Close()
        miCn.Close()
        MessageBox.Show("Fichero generado")
        Cursor.Current = Cursors.Default

    End Sub
End Class
