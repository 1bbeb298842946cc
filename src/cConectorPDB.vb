Imports System
Imports System.Data.SqlServerCe
Public Class cConectorPDB

    Sub New()

        ' Constructing this only opens a connection to the device database and closes it again; the
        ' connection is not kept, and an open failure is caught here.
        Dim sdfFilepath As String
        sdfFilepath = "\My Documents\InventarioP.sdf"
        Dim Bd As String = "Data Source=" + sdfFilepath
        Dim sqlConn As New SqlCeConnection(Bd)
        Try
            sqlConn.Open()
            sqlConn.Close()
        Catch ex As Exception
            ex.ToString()

        End Try
    End Sub


End Class
