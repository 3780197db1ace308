' Looks up the AnlTypeBez text of one AnlagenTypen row by its ID, from MySQL or Access depending
' on dbAdressen.IsMySQL. The shared Read_AnlTypeBez creates a throwaway instance and hands the ID
' to one of two instance readers that run the same single-column query. Each reader stores the
' requested ID, keeps NoMatch True until a row is read and takes only the first row. Every
' exception is written to both WriteErrorLog and cWSLog instead of being thrown, so callers get an
' empty string on failure.
Imports MySql.Data

Public Class Tab_AnlagenTypen
    Inherits Tab_AnlagenTypen_Base
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal _AnlTypeID As Integer)
        MyBase.New(_AnlTypeID)
    End Sub

    ''' <summary>
    ''' Returns "" when no row matches or any error occurs; a caller cannot tell these cases from a
    ''' stored empty text, because the instance holding NoMatch is discarded.
    ''' </summary>
    Public Shared Function Read_AnlTypeBez(ByVal _AnlTypeID As Integer) As String
        Dim errTxt As String = "Function Tab_AnlagenTypen.Read " & _AnlTypeID
        Dim sResult As String = ""
        Try
            ' A fresh instance is needed because the readers are instance methods that write
            ' AnlTypeID and NoMatch.
            Dim tab As New Tab_AnlagenTypen
            If dbAdressen.IsMySQL Then
                sResult = tab.Read_AnlTypeBez_Mysql(_AnlTypeID)
            Else
                sResult = tab.Read_AnlTypeBez_Access(_AnlTypeID)
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", errTxt, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return sResult
    End Function

    Public Function Read_AnlTypeBez_Mysql(ByVal _AnlTypeID As Integer) As String
        Dim errTxt As String = "Function Tab_AnlagenTypen.Read " & _AnlTypeID
        Dim sResult As String = ""
        Try
            AnlTypeID = _AnlTypeID
            ' NoMatch stays True unless a row is read, so after the call it tells whether the ID
            ' was found.
            NoMatch = True
            Using Conn As MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
                ' If getConnMySQL yields Nothing, no query runs; the method returns "" with
                ' NoMatch still True.
                If Not IsNothing(Conn) Then
                    Using Cmd As MySqlClient.MySqlCommand = New MySqlClient.MySqlCommand("SELECT AnlTypeBez FROM AnlagenTypen WHERE AnlTypeID = " & AnlTypeID & "", Conn)
                        Dim rec As MySqlClient.MySqlDataReader

                        ' This inner handler catches failures of Open, ExecuteReader and reading;
                        ' the outer one catches failures while creating the connection or command.
                        Try
                            Conn.Open()
                            rec = Cmd.ExecuteReader()

                            While rec.Read()
                                sResult = Col_Str(rec, "AnlTypeBez", 0)
                                NoMatch = False
                                ' Leaving after the first row means that if several rows share an
                                ' ID, only the first one the reader yields is returned.
                                Exit While
                            End While 'rec

                            Conn.Close()
                        Catch excmd As Exception
                            WriteErrorLog(excmd.Message & " " & excmd.StackTrace)
                            cWSLog.WriteLog("", errTxt, "", 1, excmd.Message, excmd.StackTrace)
                        End Try
                    End Using '  cmd
                End If
            End Using ' conn
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", errTxt, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return sResult
    End Function
    Public Function Read_AnlTypeBez_Access(ByVal _AnlTypeID As Integer) As String
        Dim errTxt As String = "Function Tab_AnlagenTypen.Read " & _AnlTypeID
        Dim sResult As String = ""
        Try
            AnlTypeID = _AnlTypeID
            ' The same steps as the MySQL reader, but the connection comes from getConnOleDB.
            NoMatch = True
            Using Conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
                If Not IsNothing(Conn) Then
                    Using Cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT AnlTypeBez FROM AnlagenTypen WHERE AnlTypeID = " & AnlTypeID & "", Conn)
                        Dim rec As OleDb.OleDbDataReader

                        Try
                            Conn.Open()
                            rec = Cmd.ExecuteReader()

                            While rec.Read()
                                sResult = Col_Str(rec, "AnlTypeBez", 0)
                                NoMatch = False
                                Exit While
                            End While 'rec

                            Conn.Close()
                        Catch excmd As Exception
                            WriteErrorLog(excmd.Message & " " & excmd.StackTrace)
                            cWSLog.WriteLog("", errTxt, "", 1, excmd.Message, excmd.StackTrace)
                        End Try
                    End Using '  cmd
                End If
            End Using ' conn
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", errTxt, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return sResult
    End Function
End Class
