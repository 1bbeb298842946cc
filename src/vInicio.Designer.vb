<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class vInicio
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Lista As System.Windows.Forms.ListView
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vInicio))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.Lista = New System.Windows.Forms.ListView
        '
        'ImageList1
        '
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        '
        'Lista
        '
        Me.Lista.FullRowSelect = True
        Me.Lista.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.Lista.LargeImageList = Me.ImageList1
        Me.Lista.Size = New System.Drawing.Size(240, 280)
        Me.Lista.SmallImageList = Me.ImageList1
        Me.Lista.View = System.Windows.Forms.View.Details
        '
        'vInicio
        '
        Me.Controls.Add(Me.Lista)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
