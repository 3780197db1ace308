' Stand-in for the project class COptimize, which hands PDF optimisation to the commercial DynaPDF
' library (not available here). With iTextSharp.LGPLv2.Core it drops unused objects and writes the
' file with full compression (object streams); images are not resampled, so the quality and
' resolution parameters have no effect.
Imports System.IO
Imports iTextSharp.text.pdf

Namespace DynaPDF

    Public Class COptimize

        Public Function Optimize(ByVal sFileIn As String, ByVal sFileOut As String, ByVal iJPEGQuality As Integer, ByVal iJP2KQuality As Integer, ByVal iMinColorRes As Integer) As Boolean
            Try
                Dim rdr As New PdfReader(File.ReadAllBytes(sFileIn))
                rdr.RemoveUnusedObjects()
                Using fs As New FileStream(sFileOut, FileMode.Create)
                    Dim st As New PdfStamper(rdr, fs, PdfWriter.VERSION_1_5)
                    st.SetFullCompression()
                    st.Close()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
