' Loads rows of the Bilder table into a list of Tab_Bilder objects. The constructor initializes
' the "MATERIAL" database group and calls Fill, which chooses the MySQL or Access path from
' dbMaterial.IsMySQL. Each private variant resets OK and Items, builds a SELECT of the same ten
' columns with an optional WHERE and ORDER BY, and passes it to the matching _U function. The _U
' function runs the query and maps every row to a new Tab_Bilder. OK holds the result of the last
' Fill.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class Tab_BilderList
    Inherits Tab_BilderList_Base
    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class

Public MustInherit Class Tab_BilderList_Base

    ''' <summary>
    ''' Passed to DB_Check_Init before the first Fill, so it must be set when the constructor runs.
    ''' </summary>
    Public Property DBGrp As String = "MATERIAL"
    Public Property OK As Boolean = False
    ''' <summary>
    ''' The private Fill variants clear Items first. The public _U functions only append, so calling
    ''' one of them directly adds to whatever is already loaded.
    ''' </summary>
    Public Property Items As New List(Of Tab_Bilder)


    ''' <summary>
    ''' Errors are passed to msgError. The object is still created, with OK False and Items empty or
    ''' partly filled.
    ''' </summary>
    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        Dim sFunction As String = "Sub Tab_BilderList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the query ran and the mapping finished. A successful query with no rows
    ''' still returns True and leaves Items empty.
    ''' </summary>
    Public Function Fill(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_BilderList.Fill "
        Dim bAnswer As Boolean = False
        Try
            If dbMaterial.IsMySQL Then
                bAnswer = Fill_MySQL(sFilter, sOrderBy)
            Else
                bAnswer = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bAnswer
    End Function

    Private Function Fill_MySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_BilderList.Fill " & sFilter
        Dim bAnswer As Boolean = False
        Try
            ' OK is reset before the query so that any failure leaves it False.
            OK = False
            Items.Clear()
            ' 20220112 strFrom ergänzt um: + KzExtern
            Dim strFrom As String = "SELECT `ID`, `BildGrp`, `BildName`, `BildNameUser`, `BildPfad`, `BildType`, `KzExtern`, `Beschreibung`, `Size`, `KzSync`  FROM Bilder "
            ' Filter and order text are appended as given, so they must be valid SQL in the active
            ' backend's dialect. For example, "BildGrp = 'A'" produces "... FROM Bilder  WHERE
            ' BildGrp = 'A'".
            If c_len(sFilter) Then
                strFrom &= " WHERE " & sFilter
            End If
            ' Len returns a number here, and any nonzero length counts as True.
            If Len(sOrderBy) Then
                strFrom &= " ORDER BY " & sOrderBy
            End If
            bAnswer = Fill_MySQL_U(strFrom)
            OK = bAnswer
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bAnswer
    End Function
    ''' <summary>
    ''' Runs any SQL it is given. Every row must contain all ten mapped columns, otherwise dr(...)
    ''' throws. The function then returns False, and the items already added stay in the list.
    ''' </summary>
    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean
        Dim sFunction As String = "Function Tab_BilderList.Fill_U "
        Dim bAnswer As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conn As MySqlConnection = dbMaterial.getConnMySQL
            ' A missing connection returns False without calling msgError.
            If IsNothing(conn) = False Then
                If DT_FromSQL_MySQL(conn, dt, SQL, "Bilder", "Bilder") Then
                    For Each dr In dt.Rows
                        Dim item As New Tab_Bilder()
                        item.ID = c_int(dr("ID"))
                        item.BildGrp = c_str(dr("BildGrp"))
                        item.BildName = c_str(dr("BildName"))
                        item.BildNameUser = c_str(dr("BildNameUser"))
                        item.BildPfad = c_str(dr("BildPfad"))
                        item.BildType = c_str(dr("BildType"))
                        ' 20220112 ergänzt: Items.add -> KzExtern
                        item.KzExtern = c_bool(dr("KzExtern"))

                        item.Beschreibung = c_str(dr("Beschreibung"))
                        ' Null or odd values are converted through the c_ helpers rather than cast
                        ' directly.
                        item.Size = c_dbl(dr("Size"))
                        item.KzSync = c_bool(dr("KzSync"))
                        Items.Add(item)
                    Next
                    bAnswer = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bAnswer
    End Function

    ''' <summary>
    ''' Same steps as Fill_MySQL, but the columns are quoted with brackets for Access instead of
    ''' backticks.
    ''' </summary>
    Private Function Fill_Access(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_BilderList.Fill_Access " & sFilter
        Dim bAnswer As Boolean = False
        Try
            OK = False
            Items.Clear()
            ' 20220112 strFrom ergänzt um: + KzExtern
            Dim strFrom As String = "SELECT [ID], [BildGrp], [BildName], [BildNameUser], [BildPfad], [BildType], [KzExtern], [Beschreibung], [Size], [KzSync]  FROM Bilder "
            If c_len(sFilter) Then
                strFrom &= " WHERE " & sFilter
            End If
            If Len(sOrderBy) Then
                strFrom &= " ORDER BY " & sOrderBy
            End If
            bAnswer = Fill_Access_U(strFrom)
            OK = bAnswer
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bAnswer
    End Function
    ''' <summary>
    ''' Mirrors Fill_MySQL_U over the OleDb connection, with identical column mapping. A change to
    ''' the columns has to be made in both functions and in both SELECT lists.
    ''' </summary>
    Public Function Fill_Access_U(ByVal SQL As String) As Boolean
        Dim sFunction As String = "Function Tab_BilderList.Fill_Access_U "
        Dim bAnswer As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conn As OleDbConnection = dbMaterial.getConnOleDB
            If IsNothing(conn) = False Then
                If DT_FromSQL_Access(conn, dt, SQL, "Bilder", "Bilder") Then
                    For Each dr In dt.Rows
                        Dim item As New Tab_Bilder()
                        item.ID = c_int(dr("ID"))
                        item.BildGrp = c_str(dr("BildGrp"))
                        item.BildName = c_str(dr("BildName"))
                        item.BildNameUser = c_str(dr("BildNameUser"))
                        item.BildPfad = c_str(dr("BildPfad"))
                        item.BildType = c_str(dr("BildType"))
                        ' 20220112 ergänzt: Items.add -> KzExtern
                        item.KzExtern = c_bool(dr("KzExtern"))

                        item.Beschreibung = c_str(dr("Beschreibung"))
                        item.Size = c_dbl(dr("Size"))
                        item.KzSync = c_bool(dr("KzSync"))
                        Items.Add(item)
                    Next
                    bAnswer = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bAnswer
    End Function
End Class
