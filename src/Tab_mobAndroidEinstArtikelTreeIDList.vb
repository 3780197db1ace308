''' <summary>
''' One start node of the article tree for the Android export (table mobAndroidEinstArtikelTreeID).
''' </summary>
Public Class Tab_mobAndroidEinstArtikelTreeID
    Public Property ArtikelTreeID As Integer = 0
End Class

''' <summary>
''' The configured start nodes of the article tree for the Android export; an empty list means the
''' whole tree. Filter and order are raw SQL of the active dialect.
''' </summary>
Public Class Tab_mobAndroidEinstArtikelTreeIDList
    Public Property DBGrp As String = "MATERIAL"
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_mobAndroidEinstArtikelTreeID)

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            DB_Check_Init(DBGrp)
            Dim dt As New DataTable
            Dim SQL As String = SQL_getSelectStr("mobAndroidEinstArtikelTreeID", sFilter, sOrderBy, "ArtikelTreeID")
            If dbMaterial.IsMySQL Then
                Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL()
                OK = Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "mobAndroidEinstArtikelTreeID")
            Else
                Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB()
                OK = Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "mobAndroidEinstArtikelTreeID")
            End If
            For Each dr As DataRow In dt.Rows
                Items.Add(New Tab_mobAndroidEinstArtikelTreeID With {.ArtikelTreeID = c_int(dr("ArtikelTreeID"))})
            Next
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub
End Class
