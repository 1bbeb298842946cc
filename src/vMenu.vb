' Builds a two-level menu tree and turns a clicked node, or a code string written to FichaActiva,
' into a pending choice held in mvarFichaActiva. Each Timer1 tick calls AbreFicha, which opens the
' matching form and clears the choice so that it opens only once. A numeric string names a
' catalogue record instead. AbreFichaInventario reads that record from the local SQL Server CE
' file and hands its fields to a new vInicio form.
Imports System.Data.SqlServerCe

Public Class vMenu

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub vMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim RegN As TreeNode


        Arbol.ForeColor = SystemColors.Highlight
        Arbol.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        Arbol.Indent = 1
        Arbol.BeginUpdate()
        RegN = Arbol.Nodes.Add("Inventario")
        RegN.ImageIndex = 0

        ' Nodes(0) is "Inventario" because it was the first root added. Nodes(1) below is
        ' "Herramientas", so reordering the root Add calls moves the children.
        RegN = Arbol.Nodes(0).Nodes.Add("Ejes")
        RegN.ImageIndex = 0


        RegN = Arbol.Nodes(0).Nodes.Add("Fichas")
        RegN.ImageIndex = 0

        RegN = Arbol.Nodes.Add("Herramientas")
        RegN.ImageIndex = 0
        RegN = Arbol.Nodes(1).Nodes.Add("Asig. Fichas")
        RegN.ImageIndex = 0
        RegN = Arbol.Nodes(1).Nodes.Add("Exportar Datos")
        RegN.ImageIndex = 0


        Arbol.EndUpdate()
        Arbol.ExpandAll()

    End Sub
    Private Sub Arbol_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Arbol.AfterSelect
        ' Clicking a parent node such as "Inventario" or "Herramientas" matches no branch, so the
        ' pending choice stays unchanged.
        If Not (Arbol.SelectedNode Is Nothing) Then
            Dim sNodo As String
            sNodo = Arbol.SelectedNode.Text
            If sNodo = "Ejes" Or sNodo = "Calles" Then
                mvarFichaActiva = Fichas.FichaEjes
            ElseIf sNodo = "Fichas" Then
                mvarFichaActiva = Fichas.FichaInventario
            ElseIf sNodo = "Asig. Fichas" Then
                mvarFichaActiva = Fichas.FichaMostrarFichas
            ElseIf sNodo = "Exportar Datos" Then
                mvarFichaActiva = Fichas.FichaExporta
            End If
        End If

        ' Clearing the selection lets the same node raise AfterSelect again when it is clicked a
        ' second time.
        Arbol.SelectedNode = Nothing
    End Sub

    Private Enum Fichas
        FichaNinguna = 0
        FichaEjes = 1
        FichaInventario = 2
        FichaMostrarFichas = 3
        FichaInventarioSel = 4
        FichaExporta = 5
        FichaCalles = 6
    End Enum

    Private mvarFichaActiva As Fichas


    Private mvarIdInventario As Long

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        AbreFicha()
    End Sub

    Public Property FichaActiva() As String
        Get
            ' The getter returns an empty string whatever was set, so callers can only write this
            ' property.
            Return ""
        End Get
        Set(ByVal Value As String)
            Select Case Value
                Case "EJES"
                    mvarFichaActiva = Fichas.FichaEjes
                Case "INVE"
                    mvarFichaActiva = Fichas.FichaInventario
                Case "ASOI"
                    mvarFichaActiva = Fichas.FichaMostrarFichas
                Case "NONE"
                    mvarFichaActiva = Fichas.FichaNinguna
                Case "EXPO"
                    mvarFichaActiva = Fichas.FichaExporta
                ' Any code not listed is read as a catalogue id. For example, "42" gives
                ' FichaInventarioSel with id 42. A non-numeric string makes CLng throw after the
                ' choice has already changed.
                Case Else
                    mvarFichaActiva = Fichas.FichaInventarioSel
                    mvarIdInventario = CLng(Value)
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Each branch resets the choice to FichaNinguna before it opens a form, so the next timer tick
    ''' does nothing. The FichaInventarioSel branch leaves that reset to AbreFichaInventario.
    ''' FichaNinguna and FichaCalles match no case.
    ''' </summary>
    Private Sub AbreFicha()
        Select Case mvarFichaActiva
            Case Fichas.FichaEjes
                mvarFichaActiva = Fichas.FichaNinguna
                Cursor.Current = Cursors.WaitCursor
                Dim vCarr As New vCarreteras
                vCarr.Show()
                Cursor.Current = Cursors.Default
            Case Fichas.FichaInventario
                mvarFichaActiva = Fichas.FichaNinguna
                Cursor.Current = Cursors.WaitCursor
                Dim vInv As New vInicio()
                vInv.Show()
                Cursor.Current = Cursors.Default
            Case Fichas.FichaMostrarFichas
                mvarFichaActiva = Fichas.FichaNinguna
                Cursor.Current = Cursors.WaitCursor
                Dim vFichaInv As New vFichasInv
                vFichaInv.Show()
                Cursor.Current = Cursors.Default
            Case Fichas.FichaInventarioSel
                AbreFichaInventario(mvarIdInventario)
            Case Fichas.FichaExporta
                mvarFichaActiva = Fichas.FichaNinguna
                Cursor.Current = Cursors.WaitCursor
                Dim vexporta As New vExporta
                vexporta.Show()
                Cursor.Current = Cursors.Default
        End Select
    End Sub
    Public Sub AbreFichaInventario(ByVal Guid As Long)
        Dim IdEje As Long
        Dim IdCalle As Long
        Dim IdCodigoFicha As Long
        Dim DescripcionFicha As String
        Dim mGuid As Long


        Cursor.Current = Cursors.WaitCursor

        Dim conn As New SqlCeConnection("data source=\My Documents\InventarioP.sdf")

        conn.Open()
        Dim sql As String = "select Catalogo.MGUID, Catalogo.IdEje, Catalogo.CodigoFicha, RubricasCon.Denominacion " & _
        " from Catalogo INNER JOIN RubricasCon ON Catalogo.CodigoFicha = RubricasCon.mGUID WHERE (Catalogo.mGuid = @Guid)"
        Dim cmd As New SqlCeCommand(sql, conn)
        ' The id is bound as a parameter, not concatenated into the SQL text.
        cmd.Parameters.Add(New SqlCeParameter("@Guid", Guid))
        Dim rs As SqlCeDataReader
        rs = cmd.ExecuteReader
        ' If several rows match, the last row's values win. If none match, for example when no
        ' RubricasCon row joins, the ids stay 0 and DescripcionFicha stays Nothing before being
        ' passed on.
        Do While rs.Read
            IdCodigoFicha = rs.Item("CodigoFicha")
            DescripcionFicha = rs.Item("Denominacion")
            mGuid = rs.Item("MGuid")
            IdEje = rs.Item("IdEje")
        Loop
        rs.Close()
        conn.Close()
        ' The reset comes only after the read succeeds, so the timer stops reopening this record.
        mvarFichaActiva = Fichas.FichaNinguna
        Dim vfichaN As New vInicio
        vfichaN.Show()
        vfichaN.AbreFicha(DescripcionFicha, IdCodigoFicha, IdEje, mGuid)
        Cursor.Current = Cursors.Default
    End Sub
End Class
