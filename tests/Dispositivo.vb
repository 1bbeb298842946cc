Imports System.Data.SqlServerCe
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a device at its first start, the answers to the message boxes that the
''' screens show, and the events that a user's taps raise.
''' </summary>
Module Dispositivo
    Public Const BD As String = "\My Documents\InventarioP.sdf"
    Public Mensajes As New List(Of String)

    ''' <summary>Deletes the database and the exports, installs the data files and starts.</summary>
    Sub Nuevo()
        Directory.CreateDirectory("\Program Files\PocketInvGis")
        If Directory.Exists("\My Documents") Then Directory.Delete("\My Documents", True)
        Directory.CreateDirectory("\My Documents")
        For Each Fichero As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos"))
            File.Copy(Fichero, "\Program Files\PocketInvGis\" & Path.GetFileName(Fichero), True)
        Next
        Mensajes.Clear()
        Call New cBD().CreaBaseDatos()
    End Sub

    ''' <summary>The rows of a query, each as its values.</summary>
    Function Consulta(ByVal Sql As String) As List(Of Object())
        Dim Filas As New List(Of Object())
        Dim Conex As New SqlCeConnection("data source=" & BD)
        Conex.Open()
        Dim Datos As SqlCeDataReader = New SqlCeCommand(Sql, Conex).ExecuteReader()
        Do While Datos.Read
            Dim Fila(Datos.FieldCount - 1) As Object
            For i As Integer = 0 To Datos.FieldCount - 1
                Fila(i) = Datos(i)
            Next
            Filas.Add(Fila)
        Loop
        Datos.Close()
        Conex.Close()
        Return Filas
    End Function

    Sub Ejecuta(ByVal Sql As String)
        Dim Conex As New SqlCeConnection("data source=" & BD)
        Conex.Open()
        Call New SqlCeCommand(Sql, Conex).ExecuteNonQuery()
        Conex.Close()
    End Sub

    ''' <summary>
    ''' Answers each message box shown while the timer lives with respuesta, and keeps its text.
    ''' </summary>
    Function Contesta(ByVal respuesta As DialogResult) As Timer
        Dim Reloj As New Timer With {.Interval = 50}
        AddHandler Reloj.Tick,
            Sub()
                For Each Caja As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Caja.GetType().Name = "MessageBoxForm" AndAlso Caja.Visible Then
                        Mensajes.Add(CStr(Caja.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Caja)))
                        For Each Boton As Button In Caja.Controls.OfType(Of Button)()
                            If Boton.Text = respuesta.ToString() Then Boton.PerformClick() : Exit For
                        Next
                    End If
                Next
            End Sub
        Reloj.Start()
        Return Reloj
    End Function

    ''' <summary>
    ''' Runs arranque, and paso on its message loop once a form of type T is shown. A failure in
    ''' paso or in the loop, or a form still open 5 s after paso, closes the forms and fails once
    ''' arranque returns.
    ''' </summary>
    Sub Mientras(Of T As Form)(ByVal arranque As Action, ByVal paso As Action(Of T))
        Dim Reloj As New Timer With {.Interval = 50}
        Dim Fallo As Exception = Nothing
        Dim Hecho As Date = Nothing
        Dim Recoge As Threading.ThreadExceptionEventHandler = Sub(s, e) Fallo = e.Exception
        Dim CierraTodas As Action =
            Sub()
                Reloj.Stop()
                For Each Abierta As Form In Application.OpenForms.Cast(Of Form).ToList()
                    Abierta.Close()
                Next
            End Sub
        AddHandler Application.ThreadException, Recoge
        AddHandler Reloj.Tick,
            Sub()
                Dim Forma As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                If Hecho <> Nothing Then
                    If Now > Hecho.AddSeconds(5) Then
                        Fallo = New TimeoutException("la pantalla sigue abierta")
                        CierraTodas()
                    End If
                ElseIf Forma IsNot Nothing AndAlso Forma.Visible Then
                    Hecho = Now
                    Try
                        paso(Forma)
                    Catch ex As Exception
                        Fallo = ex
                        CierraTodas()
                    End Try
                End If
            End Sub
        Reloj.Start()
        arranque()
        RemoveHandler Application.ThreadException, Recoge
        Reloj.Dispose()
        If Fallo IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Fallo).Throw()
    End Sub

    ''' <summary>Raises a control's event as a tap does, through its protected On... method.</summary>
    Sub Lanza(ByVal control As Control, ByVal evento As String, ByVal e As EventArgs)
        control.GetType().GetMethod("On" & evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Sub Pulsa(ByVal barra As ToolBar, ByVal boton As Integer)
        Lanza(barra, "ButtonClick", New ToolBarButtonClickEventArgs(barra.Buttons(boton)))
    End Sub

    ''' <summary>Lets the message loop run for a while, so that timers tick.</summary>
    Sub Espera(ByVal ms As Integer)
        Dim Fin As Date = Now.AddMilliseconds(ms)
        Do While Now < Fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Function Lee(ByVal Fichero As String) As String()
        Return File.ReadAllLines(Fichero)
    End Function
End Module
