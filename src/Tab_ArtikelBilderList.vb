''' <summary>
''' Loads ArtikelBilder rows into a list of Tab_ArtikelBilder objects. The constructor calls
''' modDB.DB_Check_Init with DBGrp and then Fill. Fill picks the MySQL or the Access (OleDb) path by
''' dbMaterial.IsMySQL. Each path builds a SELECT from the filter and order text, and its matching
''' _U method runs the query and turns each row into an item. OK tells whether the last Fill
''' succeeded, and Items holds the results.
''' </summary>
Public Class Tab_ArtikelBilderList
    Inherits Tab_ArtikelBilderList_Base

    Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class

''' <summary>
''' Every method here catches its exceptions, reports them with msgError and returns False, so
''' callers must check OK or the return value.
''' </summary>
Public MustInherit Class Tab_ArtikelBilderList_Base
    ''' <summary>
    ''' As a declared initialiser, DBGrp already holds MATERIAL when the constructor body reads it.
    ''' </summary>
    Public Property DBGrp As String = "MATERIAL"
    ''' <summary>
    ''' OK is False until a Fill succeeds, and it is reset to False at the start of each backend
    ''' Fill.
    ''' </summary>
    Public Property OK As Boolean = False
    ''' <summary>
    ''' Items keeps query order; Fill_MySQL and Fill_Access clear it first, while the public _U
    ''' methods only append.
    ''' </summary>
    Public Property Items As New List(Of Tab_ArtikelBilder)

    ' ----------------------------------------------------------------
    ' der BildService findet die aktuell angehängten Bilder
    ' aber keine Bild-Objekte
    ' daher habe ich mir dafür eine eigene Liste angelegt
    ' ----------------------------------------------------------------

    Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        Dim sFct As String = "Sub Tab_ArtikelBilderList.new " & sFilter

        Try
            modDB.DB_Check_Init(DBGrp)
            ' sFilter and sOrderBy go into the SQL text unchanged, so callers must quote literals
            ' themselves, as SetKzStandard does.
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    Public Function Fill(ByVal sFilter As String,
                                Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFct As String = "Function Tab_ArtikelBilderList.Fill "
        Dim bRet As Boolean = False

        Try
            ' The backend decides both the column quoting style and which connection the _U method
            ' asks dbMaterial for.
            If dbMaterial.IsMySQL Then
                bRet = Fill_MySQL(sFilter, sOrderBy)
            Else
                bRet = Fill_Access(sFilter, sOrderBy)
            End If
            ' OK mirrors the result of the chosen path.
            OK = bRet

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet
    End Function

    Private Function Fill_MySQL(ByVal sFilter As String,
                                       Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFct As String = "Function Tab_ArtikelBilderList.Fill " & sFilter
        Dim bRet As Boolean = False

        Try
            OK = False
            Items.Clear()

            ' -----------------------
            ' SQL-Statement bauen
            ' -----------------------
            Dim strSQL As String = "SELECT `ID`, `IdentNr`, `BildID`, `BildSize`, `KzStandard` " &
                    " FROM ArtikelBilder "

            ' A filter with no length adds no WHERE, so the whole table is loaded; with IdentNr =
            ' 'A1' the text ends in FROM ArtikelBilder  WHERE IdentNr = 'A1'.
            If c_len(sFilter) Then
                strSQL &= " WHERE " & sFilter
            End If

            ' ORDER BY is appended after WHERE, as SQL requires; an empty sort leaves the order to
            ' the database.
            If Len(sOrderBy) Then
                strSQL &= " ORDER BY " & sOrderBy
            End If

            bRet = Fill_MySQL_U(strSQL)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet
    End Function

    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean
        Dim sFct As String = "Function Tab_ArtikelBilderList.Fill_U "
        Dim bRet As Boolean = False

        Try
            Dim myRecords As New DataTable
            Dim myConn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL

            ' Without a connection the loop is skipped and False is returned with Items untouched.
            If Not IsNothing(myConn) Then
                ' True follows any successful query, even one with zero rows.
                If DT_FromSQL_MySQL(myConn, myRecords, SQL, "ArtikelBilder", "ArtikelBilder") Then
                    For Each dr In myRecords.Rows
                        ' Each row becomes a new object made with the parameterless constructor,
                        ' so the column names read here must match the SELECT list.
                        Dim people As New Tab_ArtikelBilder
                        people.ID = c_int(dr("ID"))
                        people.IdentNr = c_str(dr("IdentNr"))
                        people.BildID = c_int(dr("BildID"))
                        people.BildSize = c_dbl(dr("BildSize"))
                        people.KzStandard = c_bool(dr("KzStandard"))

                        Items.Add(people)
                    Next
                    bRet = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet
    End Function

    Private Function Fill_Access(ByVal sFilter As String,
                                        Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFct As String = "Function Tab_ArtikelBilderList.Fill_Access " & sFilter
        Dim bRet As Boolean = False

        Try
            OK = False
            Items.Clear()

            ' -----------------------
            ' SQL-Statement bauen
            ' -----------------------
            Dim strSQL As String = "SELECT [ID], [IdentNr], [BildID], [BildSize], [KzStandard] " &
                    " FROM ArtikelBilder "

            ' The text is built the same way as on the MySQL path, but with square-bracket column
            ' quoting for Access.
            If c_len(sFilter) Then
                strSQL &= " WHERE " & sFilter
            End If

            If Len(sOrderBy) Then
                strSQL &= " ORDER BY " & sOrderBy
            End If

            bRet = Fill_Access_U(strSQL)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet
    End Function

    Public Function Fill_Access_U(ByVal SQL As String) As Boolean
        Dim sFct As String = "Function Tab_ArtikelBilderList.Fill_Access_U "
        Dim bRet As Boolean = False

        Try
            Dim myRecords As New DataTable
            Dim myConn As OleDb.OleDbConnection = dbMaterial.getConnOleDB

            If Not IsNothing(myConn) Then
                ' The mapping is the same as in Fill_MySQL_U, over the OleDb connection; a column
                ' change must be made in both.
                If DT_FromSQL_Access(myConn, myRecords, SQL, "ArtikelBilder", "ArtikelBilder") Then
                    For Each dr In myRecords.Rows
                        Dim people As New Tab_ArtikelBilder
                        people.ID = c_int(dr("ID"))
                        people.IdentNr = c_str(dr("IdentNr"))
                        people.BildID = c_int(dr("BildID"))
                        people.BildSize = c_dbl(dr("BildSize"))
                        people.KzStandard = c_bool(dr("KzStandard"))

                        Items.Add(people)
                    Next
                    bRet = True
                End If
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet
    End Function

End Class
