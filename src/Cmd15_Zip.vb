Imports System.IO
Imports System.IO.Compression
''' <summary>
''' Zip archives (System.IO.Compression).
''' </summary>
Public Class Cmd15_Zip
    ''' <summary>
    ''' Puts the files of sFolder that match sMuster ("" = all) into the zip sZipFile: into a new zip
    ''' when bNeu (an old one is replaced), else added to the existing one. With bOhnePfad the entries
    ''' carry the file names alone, else below the folder's name. False on error (reported).
    ''' </summary>
    Public Shared Function AddFilesFromFolder(sZipFile As String, sFolder As String, sMuster As String, bNeu As Boolean, bOhnePfad As Boolean) As Boolean
        Try
            If bNeu Then File_Delete(sZipFile)
            Dim sOrdner As String = Path.GetFileName(Path.GetFullPath(sFolder).TrimEnd(Path.DirectorySeparatorChar))
            Using zip As ZipArchive = ZipFile.Open(sZipFile, ZipArchiveMode.Update)
                For Each f In Directory.GetFiles(sFolder, If(Len(sMuster), sMuster, "*"))
                    Dim sName As String = If(bOhnePfad, "", sOrdner & "/") & Path.GetFileName(f)
                    zip.GetEntry(sName)?.Delete()
                    zip.CreateEntryFromFile(f, sName)
                Next
            End Using
            Return True
        Catch ex As Exception
            msgError(ex, sZipFile)
            Return False
        End Try
    End Function
End Class
