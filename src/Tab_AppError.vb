''' <summary>
''' Checks whether the AppErrors table already holds a row whose ErrText equals a given text.
''' ErrRec_exists escapes the text into a WHERE filter and passes it to the MySQL helper or the
''' OleDb (Access) helper, chosen by modGlobals.dbAdressen.IsMySQL. Each helper builds a count query
''' with modDB.SQL_getCountStr, opens its own connection, reads the scalar and closes the connection
''' again. The helpers are public and take a finished filter, so a direct caller has to escape
''' values itself. Errors are shown through modSonst.msgError and end in False, not in an exception.
''' </summary>
Public Class Tab_AppError
    Public Shared Function ErrRec_exists(ErrText As String) As Boolean
        Dim b As Boolean = False
        Const d As String = "Function Tab_AppError.ErrRec_exists "

        Try
            ' Sets up the ADRESSEN group before modGlobals.dbAdressen is read below.
            modDB.DB_Check_Init("ADRESSEN")
            ' Single quotes are doubled so the text stays one SQL string literal. For example,
            ' O'Brien becomes ErrText = 'O''Brien'. MySQL reads a backslash as an escape, so there
            ' it is doubled too: C:\Temp becomes 'C:\\Temp'.
            If modGlobals.dbAdressen.IsMySQL Then ErrText = Replace(ErrText, "\", "\\")
            Dim sFilter As String =
               "ErrText = '" & Replace(ErrText, "'", "''") & "'"

            If modGlobals.dbAdressen.IsMySQL Then
                b = ErrRec_existsMySql(sFilter)
            Else
                b = ErrRec_existsAccess(sFilter)
            End If
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try

        Return b
    End Function
    Public Shared Function ErrRec_existsAccess(sFilter As String) As Boolean
        Dim b As Boolean
        Const d As String = "Function Tab_AppError.ErrRec_existsAccess "

        Try

            Dim dbsadr As OleDb.OleDbConnection = modGlobals.dbAdressen.getConnOleDB()
            ' With no connection the function leaves here and returns False, the Boolean default,
            ' which looks the same as finding no record.
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim s As String = modDB.SQL_getCountStr("AppErrors", sFilter)
                Using sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(s, dbsadr)
                    Try
                        dbsadr.Open()
                        Dim oResult As Object = sqlCommand.ExecuteScalar()
                        ' ExecuteScalar returns the count as an Object, and this comparison is
                        ' late-bound: a count of 3 gives True, and a count of 0 gives False.
                        b = CBool(oResult > 0)
                        dbsadr.Close()
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try

        Return b
    End Function
    Public Shared Function ErrRec_existsMySql(sFilter As String) As Boolean
        Dim b As Boolean
        Const d As String = "Function Tab_AppError.ErrRec_existsMySql "

        Try
            Dim dbsadr As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbAdressen.getConnMySQL()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim s As String = modDB.SQL_getCountStr("AppErrors", sFilter)
                Using sqlCommand As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(s, dbsadr)
                    Try
                        dbsadr.Open()
                        Dim oResult As Object = sqlCommand.ExecuteScalar()
                        ' The MySQL scalar is first converted by modAf.c_int. For example, a count
                        ' of 2 gives i = 2 and b = True.
                        Dim i As Integer = modAf.c_int(oResult)
                        b = (i > 0)
                        dbsadr.Close()
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try

        Return b
    End Function
End Class
