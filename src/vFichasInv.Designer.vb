Option Strict Off
Option Explicit On
Partial Class vFichasInv
#Region "Código generado por el Diseñador de Windows Forms "
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        MyBase.Dispose(Disposing)
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Lista As System.Windows.Forms.ListView
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vFichasInv))
        Me.Lista = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.Actualizar = New System.Windows.Forms.ToolBarButton
        '
        'Lista
        '
        Me.Lista.CheckBoxes = True
        Me.Lista.FullRowSelect = True
        Me.Lista.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Lista.LargeImageList = Me.ImageList1
        Me.Lista.Size = New System.Drawing.Size(240, 272)
        Me.Lista.SmallImageList = Me.ImageList1
        Me.Lista.View = System.Windows.Forms.View.Details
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
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.Actualizar)
        Me.ToolBar1.ImageList = Me.ImageList1
        ' As on the device, the toolbar stands at the bottom, over the panel or list.
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'Actualizar
        '
        Me.Actualizar.ImageIndex = 6
        '
        'vFichasInv
        '
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.Lista)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub
#End Region


    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Actualizar As System.Windows.Forms.ToolBarButton
End Class
