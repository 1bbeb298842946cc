Partial Public Class vExporta
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Friend WithEvents Lista As System.Windows.Forms.ListView
    Friend WithEvents bExporta As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vExporta))
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.Lista = New System.Windows.Forms.ListView()
        Me.bExporta = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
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
        Me.Lista.Size = New System.Drawing.Size(240, 232)
        Me.Lista.SmallImageList = Me.ImageList1
        Me.Lista.View = System.Windows.Forms.View.Details
        '
        'bExporta
        '
        Me.bExporta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.bExporta.Location = New System.Drawing.Point(152, 240)
        Me.bExporta.Size = New System.Drawing.Size(72, 24)
        Me.bExporta.Text = "Exporta"
        '
        'vExporta
        '
        Me.Controls.Add(Me.bExporta)
        Me.Controls.Add(Me.Lista)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

End Class
