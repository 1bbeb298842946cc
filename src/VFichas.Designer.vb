Partial Class vFichas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Primero As System.Windows.Forms.ToolBarButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolBarButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolBarButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Nuevo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Actualizar As System.Windows.Forms.ToolBarButton
    Friend WithEvents Borrar As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vFichas))
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tDistFin = New System.Windows.Forms.NumericUpDown()
        Me.tPKFin = New System.Windows.Forms.NumericUpDown()
        Me.tDistIni = New System.Windows.Forms.NumericUpDown()
        Me.tPKIni = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tGuid = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CEjes = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.vscPanel = New System.Windows.Forms.VScrollBar()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.Primero = New System.Windows.Forms.ToolBarButton()
        Me.Anterior = New System.Windows.Forms.ToolBarButton()
        Me.Siguiente = New System.Windows.Forms.ToolBarButton()
        Me.Ultimo = New System.Windows.Forms.ToolBarButton()
        Me.Sep1 = New System.Windows.Forms.ToolBarButton()
        Me.Nuevo = New System.Windows.Forms.ToolBarButton()
        Me.Actualizar = New System.Windows.Forms.ToolBarButton()
        Me.Borrar = New System.Windows.Forms.ToolBarButton()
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tDistFin)
        Me.Panel1.Controls.Add(Me.tPKFin)
        Me.Panel1.Controls.Add(Me.tDistIni)
        Me.Panel1.Controls.Add(Me.tPKIni)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.tGuid)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.CEjes)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Size = New System.Drawing.Size(224, 600)
        '
        'tDistFin
        '
        Me.tDistFin.Location = New System.Drawing.Point(144, 56)
        Me.tDistFin.Size = New System.Drawing.Size(72, 20)
        '
        'tPKFin
        '
        Me.tPKFin.Location = New System.Drawing.Point(72, 56)
        Me.tPKFin.Size = New System.Drawing.Size(64, 20)
        '
        'tDistIni
        '
        Me.tDistIni.Location = New System.Drawing.Point(144, 32)
        Me.tDistIni.Size = New System.Drawing.Size(72, 20)
        '
        'tPKIni
        '
        Me.tPKIni.Location = New System.Drawing.Point(72, 32)
        Me.tPKIni.Size = New System.Drawing.Size(64, 20)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label5.Location = New System.Drawing.Point(2, 56)
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.Text = "PK Final:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(136, 56)
        Me.Label4.Size = New System.Drawing.Size(8, 16)
        Me.Label4.Text = "+"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(136, 32)
        Me.Label3.Size = New System.Drawing.Size(8, 16)
        Me.Label3.Text = "+"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tGuid
        '
        Me.tGuid.Location = New System.Drawing.Point(200, 0)
        Me.tGuid.Size = New System.Drawing.Size(16, 20)
        Me.tGuid.Text = ""
        Me.tGuid.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(2, 32)
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.Text = "PK Incial:"
        '
        'CEjes
        '
        Me.CEjes.Location = New System.Drawing.Point(40, 8)
        Me.CEjes.Size = New System.Drawing.Size(176, 21)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(2, 8)
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.Text = "Ejes:"
        '
        'vscPanel
        '
        Me.vscPanel.Location = New System.Drawing.Point(224, 0)
        Me.vscPanel.Maximum = 200
        Me.vscPanel.Minimum = 1
        Me.vscPanel.Size = New System.Drawing.Size(16, 272)
        Me.vscPanel.Value = 1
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
        ' As on the device, the toolbar stands at the bottom, over the panel or list.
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
        'vFichas
        '
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.vscPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tDistFin As System.Windows.Forms.NumericUpDown
    Friend WithEvents tPKFin As System.Windows.Forms.NumericUpDown
    Friend WithEvents tDistIni As System.Windows.Forms.NumericUpDown
    Friend WithEvents tPKIni As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tGuid As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CEjes As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents vscPanel As System.Windows.Forms.VScrollBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
