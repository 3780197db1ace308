' Concrete class over Tab_FrmFld_Base that only adds constructors passing straight through.
Option Explicit On
Public Class Tab_FrmFld
    Inherits Tab_FrmFld_Base

    Sub New()

    End Sub
    Sub New(_ID As Integer)
        MyBase.New(_ID)
    End Sub


End Class
