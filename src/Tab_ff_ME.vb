' Thin concrete classes over Tab_ff_ME_Base and Tab_ff_MEList_Base that forward their
' constructors. Option Compare Text makes the string = in GetME ignore case.
Option Compare Text

Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public Class Tab_ff_ME
  Inherits Tab_ff_ME_Base

  Sub New()
    MyBase.New
  End Sub

  Sub New(_DN_ME As String)
    MyBase.New(_DN_ME)
  End Sub

End Class

Public Class Tab_ff_MEList
  Inherits Tab_ff_MEList_Base


  Sub New(sFilter As String, Optional sOrderBy As String = "")
    MyBase.New(sFilter, sOrderBy)
  End Sub

  ''' <summary>
  ''' Scans every item without stopping, so the last match wins. It returns an empty string when
  ''' nothing matches.
  ''' </summary>
  Function GetME(sDNME As String) As String
    Dim sPME As String = ""
    Try

      For Each item In Items
        If item.DN_ME = sDNME Then
          sPME = item.pME
        End If
      Next
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return sPME
  End Function

End Class
