' Loads FrmPage rows into a list of Tab_FrmPage objects, reading from MySQL or from an Access
' OleDb source depending on dbBriefe.IsMySQL at call time. The constructor calls Fill, which
' dispatches to Fill_MySQL or Fill_Access. Each of these resets OK and Items, builds a SELECT from
' the filter and order strings, and passes it to the matching _U method. That method runs the
' query into a DataTable and turns each row into a Tab_FrmPage. Errors are caught and sent to
' msgError rather than thrown, so callers see failure only through the Boolean result or OK.
Imports MySql.Data.MySqlClient

''' <summary>
''' Element type of the list; both constructors forward to Tab_FrmPage_Base, and the one taking an
''' ID loads that row straight away.
''' </summary>
Public Class Tab_FrmPage
    Inherits Tab_FrmPage_Base

    ''' <summary>
    ''' Gives a record with default values and runs no query; the _U methods then set the fields
    ''' through the With initializer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _ID As Integer)
        MyBase.New(_ID)
    End Sub
End Class
Public MustInherit Class Tab_FrmPageList_Base

    ''' <summary>
    ''' VB runs this initializer right after the implicit base constructor, so DBGrp already holds
    ''' BRIEFE when the constructor body passes it to DB_Check_Init.
    ''' </summary>
    Public Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' Set back to False at the start of Fill_MySQL and Fill_Access and then to their result, so it
    ''' reflects only the most recent fill through those two.
    ''' </summary>
    Public Property OK As Boolean = False

    ''' <summary>
    ''' Cleared by Fill_MySQL and Fill_Access before loading, so a second Fill replaces the contents
    ''' instead of adding to them.
    ''' </summary>
    Public Property Items As New List(Of Tab_FrmPage)

    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        Dim myFN As String = "Sub Tab_FrmPageList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            ' A failing fill is reported through msgError inside Fill, so the object is still
            ' created, with OK False and Items possibly empty.
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    Public Function Fill(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myFN As String = "Function Tab_FrmPageList.Fill "
        Dim myErg As Boolean = False
        Try

            ' The provider is chosen on every call, so one instance follows a change of
            ' dbBriefe.IsMySQL between fills.
            If dbBriefe.IsMySQL Then
                myErg = Fill_MySQL(sFilter, sOrderBy)
            Else
                myErg = Fill_Access(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return myErg
    End Function
    ''' <summary>
    ''' Alle Datensätze nach sFilter
    ''' </summary>
    Private Function Fill_MySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myFN As String = "Function Tab_FrmPageList.Fill " & sFilter
        Dim myErg As Boolean = False
        Try
            OK = False
            Items.Clear()

            Dim mySQL As String = "SELECT `ID`, `FrmID`, `Page`, `BerichtEinstID`, `UpdateKey`  FROM FrmPage "

            ' sFilter must be a complete SQL condition without the WHERE keyword. For example,
            ' sFilter "FrmID = 3" with sOrderBy "Page" yields SELECT … FROM FrmPage  WHERE FrmID =
            ' 3 ORDER BY Page.
            If c_len(sFilter) <> 0 Then mySQL &= " WHERE " & sFilter

            ' Len gives 0 for an empty string or Nothing, and 0 converts to False, so ORDER BY is
            ' added only when an order is given.
            If Len(sOrderBy) Then
                mySQL = mySQL & " ORDER BY " & sOrderBy
            End If

            myErg = Fill_MySQL_U(mySQL)
            OK = myErg
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return myErg
    End Function

    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean
        Dim myFN As String = "Function Tab_FrmPageList.Fill_U "

        Dim myErg As Boolean = False

        ' Items is not cleared here, so a direct call appends to the current contents. The result
        ' is True whenever the query succeeds, even with zero rows, and False if the connection is
        ' Nothing or DT_FromSQL_MySQL reports failure.
        Try

            Dim dT As DataTable = New DataTable
            Dim myConn As MySqlConnection = dbBriefe.getConnMySQL

            If (Not IsNothing(myConn)) Then
                If DT_FromSQL_MySQL(myConn, dT, SQL, "FrmPage", "FrmPage") Then
                    For Each dRow In dT.Rows
                        ' Every column goes through c_int or c_str, so the object holds converted
                        ' values rather than the raw DataRow objects.
                        Dim PRR As Tab_FrmPage = New Tab_FrmPage With {
                            .ID = c_int(dRow("ID")),
                            .FrmID = c_int(dRow("FrmID")),
                            .Page = c_int(dRow("Page")),
                            .BerichtEinstID = c_int(dRow("BerichtEinstID")),
                            .UpdateKey = c_str(dRow("UpdateKey"))
                        }
                        Items.Add(PRR)
                    Next

                    myErg = True
                End If

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return myErg
    End Function


    Private Function Fill_Access(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myFN As String = "Function Tab_FrmPageList.Fill_Access " & sFilter
        Dim myErg As Boolean = False
        Try
            OK = False
            Items.Clear()

            ' Same column list and clause building as Fill_MySQL, with Access bracket quoting in
            ' place of backticks.
            Dim mySQL As String = "SELECT [ID], [FrmID], [Page], [BerichtEinstID], [UpdateKey]  FROM FrmPage "

            If c_len(sFilter) <> 0 Then mySQL &= " WHERE " & sFilter

            If Len(sOrderBy) Then
                mySQL = mySQL & " ORDER BY " & sOrderBy
            End If

            myErg = Fill_Access_U(mySQL)
            OK = myErg
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return myErg
    End Function
    ''' <summary>
    ''' füllen der items von SQL
    ''' </summary>
    Public Function Fill_Access_U(ByVal SQL As String) As Boolean
        Dim myFN As String = "Function Tab_FrmPageList.Fill_Access_U "

        Dim myErg As Boolean = False

        Try

            ' Same mapping as Fill_MySQL_U, including appending without clearing, with the query
            ' run through DT_FromSQL_Access on the OleDb connection.
            Dim dT As DataTable = New DataTable
            Dim myConn As OleDb.OleDbConnection = dbBriefe.getConnOleDB

            If (Not IsNothing(myConn)) Then
                If DT_FromSQL_Access(myConn, dT, SQL, "FrmPage", "FrmPage") Then
                    For Each dRow In dT.Rows
                        Dim PRR As Tab_FrmPage = New Tab_FrmPage With {
                            .ID = c_int(dRow("ID")),
                            .FrmID = c_int(dRow("FrmID")),
                            .Page = c_int(dRow("Page")),
                            .BerichtEinstID = c_int(dRow("BerichtEinstID")),
                            .UpdateKey = c_str(dRow("UpdateKey"))
                        }
                        Items.Add(PRR)
                    Next

                    myErg = True
                End If

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return myErg
    End Function

End Class
