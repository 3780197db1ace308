' List subclass that hands its filter and optional sort clause unchanged to
' Tab_KalenderTermineMitarbeiterList_Base.
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public Class Tab_KalenderTermineMitarbeiterList
    Inherits Tab_KalenderTermineMitarbeiterList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
