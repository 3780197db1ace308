Imports DynaPDF

''' <summary>
''' Project side of the PDF jobs (Cmd10_PDF) around the DynaPDF library.
''' </summary>
Public Module modPDF

    ''' <summary>A new CPDF that reports every error to ErrProc.</summary>
    Public Function newPDF(ErrProc As TErrorProc) As CPDF
        Dim pdf As New CPDF
        Call pdf.SetOnErrorProc(ErrProc)
        Return pdf
    End Function

End Module

Partial Public Class ixneLiaResult
    ''' <summary>The result of CConvToPDFA as the job's result.</summary>
    Public Shared Widening Operator CType(r As CConvResult) As ixneLiaResult
        Return New ixneLiaResult With {.isOK = r.isOK, .ErrorMsg = r.ErrorMsg}
    End Operator
End Class
