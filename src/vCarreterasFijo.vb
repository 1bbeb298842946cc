Imports System.Data.SqlServerCe

''' <summary>
''' The axis screen fixed on the axis whose mguid is ID. MuestraDatos shows it, and shows it again
''' once vCarreteras's own Load has run; an ID with no row shows empty fields. It shows no toolbar,
''' whose actions move through and write vCarreteras's own rows, not this axis.
''' </summary>
Public Class vCarreterasFijo
    Inherits vCarreteras

    Public ID As Long

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ToolBar1.Visible = False
        MuestraDatos()
    End Sub

    Public Sub MuestraDatos()
        Dim Tipos() As String = {"Autopista", "Autovia", "Via Rapida", "Carretera Concencional"}
        Dim Conex As New SqlCeConnection("data source=\My Documents\InventarioP.sdf")
        Conex.Open()
        Dim Comando As New SqlCeCommand("SELECT * FROM Ejes WHERE mGuid = @Id", Conex)
        Comando.Parameters.Add(New SqlCeParameter("@Id", ID))
        Dim Datos As SqlCeDataReader = Comando.ExecuteReader()
        tGuid.Text = ""
        tNombre.Text = ""
        tPKIni.Text = 0
        tDistIni.Text = 0
        tPKFin.Text = 0
        tDistFin.Text = 0
        cTipo.Text = ""
        Do While Datos.Read
            tGuid.Text = Datos("mguid")
            tNombre.Text = Datos("Nombre")
            tPKIni.Text = Datos("PKInicial")
            tDistIni.Text = Datos("MetrosInicial")
            tPKFin.Text = Datos("PKFinal")
            tDistFin.Text = Datos("MetrosFinal")
            If Datos("Tipo") >= 0 And Datos("Tipo") <= 3 Then cTipo.Text = Tipos(Datos("Tipo"))
        Loop
        Datos.Close()
        Conex.Close()
    End Sub
End Class
