Partial Class vCarreteras

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Primero As System.Windows.Forms.ToolBarButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolBarButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolBarButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Nuevo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Actualizar As System.Windows.Forms.ToolBarButton
    Friend WithEvents Borrar As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tPKFin As System.Windows.Forms.NumericUpDown
    Friend WithEvents tPKIni As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tNombre As System.Windows.Forms.TextBox
    Friend WithEvents tGuid As System.Windows.Forms.TextBox
    Friend WithEvents tDistIni As System.Windows.Forms.NumericUpDown
    Friend WithEvents tDistFin As System.Windows.Forms.NumericUpDown
    Friend WithEvents cTipo As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vCarreteras))
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.Primero = New System.Windows.Forms.ToolBarButton()
        Me.Anterior = New System.Windows.Forms.ToolBarButton()
        Me.Siguiente = New System.Windows.Forms.ToolBarButton()
        Me.Ultimo = New System.Windows.Forms.ToolBarButton()
        Me.Sep1 = New System.Windows.Forms.ToolBarButton()
        Me.Nuevo = New System.Windows.Forms.ToolBarButton()
        Me.Actualizar = New System.Windows.Forms.ToolBarButton()
        Me.Borrar = New System.Windows.Forms.ToolBarButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tNombre = New System.Windows.Forms.TextBox()
        Me.tPKFin = New System.Windows.Forms.NumericUpDown()
        Me.tPKIni = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tDistFin = New System.Windows.Forms.NumericUpDown()
        Me.tDistIni = New System.Windows.Forms.NumericUpDown()
        Me.cTipo = New System.Windows.Forms.ComboBox()
        Me.tGuid = New System.Windows.Forms.TextBox()
        '
        'ImageList1
        '
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.Primero)
        Me.ToolBar1.Buttons.Add(Me.Anterior)
        Me.ToolBar1.Buttons.Add(Me.Siguiente)
        Me.ToolBar1.Buttons.Add(Me.Ultimo)
        Me.ToolBar1.Buttons.Add(Me.Sep1)
        Me.ToolBar1.Buttons.Add(Me.Nuevo)
        Me.ToolBar1.Buttons.Add(Me.Actualizar)
        Me.ToolBar1.Buttons.Add(Me.Borrar)
        Me.ToolBar1.ImageList = Me.ImageList1
        ' As on the device, the toolbar stands at the bottom, below the fields.
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'Primero
        '
        Me.Primero.ImageIndex = 0
        '
        'Anterior
        '
        Me.Anterior.ImageIndex = 1
        '
        'Siguiente
        '
        Me.Siguiente.ImageIndex = 2
        '
        'Ultimo
        '
        Me.Ultimo.ImageIndex = 3
        '
        'Sep1
        '
        Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Nuevo
        '
        Me.Nuevo.ImageIndex = 4
        '
        'Actualizar
        '
        Me.Actualizar.ImageIndex = 6
        '
        'Borrar
        '
        Me.Borrar.ImageIndex = 5
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.Text = "Nombre:"
        '
        'tNombre
        '
        Me.tNombre.Location = New System.Drawing.Point(8, 24)
        Me.tNombre.Size = New System.Drawing.Size(224, 20)
        Me.tNombre.Text = ""
        '
        'tPKFin
        '
        Me.tPKFin.Location = New System.Drawing.Point(8, 104)
        Me.tPKFin.Size = New System.Drawing.Size(64, 20)
        '
        'tPKIni
        '
        Me.tPKIni.Location = New System.Drawing.Point(8, 64)
        Me.tPKIni.Size = New System.Drawing.Size(64, 20)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label5.Location = New System.Drawing.Point(8, 88)
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.Text = "PK Final:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(72, 104)
        Me.Label4.Size = New System.Drawing.Size(8, 16)
        Me.Label4.Text = "+"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(72, 64)
        Me.Label3.Size = New System.Drawing.Size(8, 16)
        Me.Label3.Text = "+"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.Text = "PK Incial:"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label6.Location = New System.Drawing.Point(8, 128)
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.Text = "Tipo:"
        '
        'tDistFin
        '
        Me.tDistFin.Location = New System.Drawing.Point(80, 104)
        Me.tDistFin.Size = New System.Drawing.Size(64, 20)
        '
        'tDistIni
        '
        Me.tDistIni.Location = New System.Drawing.Point(80, 64)
        Me.tDistIni.Size = New System.Drawing.Size(64, 20)
        '
        'cTipo
        '
        Me.cTipo.Location = New System.Drawing.Point(8, 144)
        Me.cTipo.Size = New System.Drawing.Size(224, 21)
        '
        'tGuid
        '
        Me.tGuid.Location = New System.Drawing.Point(208, 48)
        Me.tGuid.Size = New System.Drawing.Size(16, 20)
        Me.tGuid.Text = ""
        Me.tGuid.Visible = False
        '
        'vCarreteras
        '
        Me.Controls.Add(Me.tGuid)
        Me.Controls.Add(Me.cTipo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tPKFin)
        Me.Controls.Add(Me.tPKIni)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tNombre)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tDistFin)
        Me.Controls.Add(Me.tDistIni)
        Me.Controls.Add(Me.ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub

End Class
