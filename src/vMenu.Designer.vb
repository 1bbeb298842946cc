Partial Class vMenu
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Arbol As System.Windows.Forms.TreeView

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(vMenu))
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.Arbol = New System.Windows.Forms.TreeView()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.Timer1 = New System.Windows.Forms.Timer()
        '
        'ImageList1
        '
        '
        'Arbol
        '
        Me.Arbol.ImageList = Me.ImageList1
        Me.Arbol.Size = New System.Drawing.Size(240, 272)
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'vMenu
        '
        Me.Controls.Add(Me.Arbol)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "GeoInventarioPDA"

    End Sub

End Class
