' Single INI rows are looked up by Grp and Var. The two-argument constructor and Read build an
' escaped equality filter and pass it to the inherited ReadByFilter, which fills Wert and sets
' NoMatch. The shared helpers read afresh on every call and hand back Wert. Tab_INIList passes its
' filter unchanged to the generated list base.
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

'mit MySQL
Public Class Tab_INI
    Inherits Tab_INI_Base


    Sub New()
    End Sub

    ''' <summary>
    ''' The parameterless base constructor runs first, so DB_Check_Init is called twice here. On any
    ''' exception, NoMatch is forced True so callers see no row.
    ''' </summary>
    Sub New(_Grp As String, _Var As String)
        Dim P As String = "Sub Tab_INI.new " & _Var
        Try
            DB_Check_Init(Me.DBGrp)
            Grp = _Grp
            Var = _Var
            Me.Read(Grp, Var)
        Catch ex As Exception
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub


    Function Read(_Grp As String, _Var As String) As Boolean
        Dim P As String = "Function Tab_INI.Read " & _Var
        Try
            Grp = _Grp
            Var = _Var

            Dim sFilter As String = "Grp = '" & SqlText(Grp) & "' and Var = '" & SqlText(Var) & "'"
            Me.ReadByFilter(sFilter)


        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (Not Me.NoMatch)
    End Function

#Region "Shared"

    ''' <summary>
    ''' Returns "" both when no row matches and when anything throws, so an empty stored Wert looks
    ''' the same as a missing one.
    ''' </summary>
    Shared Function getWert(_grp As String, _Var As String) As String
        Dim Rc As String = ""

        Try
            Dim DB As New Tab_INI(_grp, _Var)   'Neu lesen
            If Not DB.NoMatch Then

                Rc = DB.Wert

            End If

        Catch ex As Exception

        End Try

        Return Rc
    End Function

    ''' <summary>
    ''' Same lookup as getWert, with the group fixed to "Optionen".
    ''' </summary>
    Shared Function getOpt(_Var As String) As String
        Dim Rc As String = ""

        Try
            Dim DB As New Tab_INI("Optionen", _Var)   'Neu lesen
            If Not DB.NoMatch Then

                Rc = DB.Wert

            End If

        Catch ex As Exception

        End Try

        Return Rc
    End Function

#End Region

End Class

Public Class Tab_INIList
    Inherits Tab_INIList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
